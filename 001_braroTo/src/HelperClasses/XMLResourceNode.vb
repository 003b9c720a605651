' Stores typed values in an XML document owned by XMLResource, in nested group elements addressed
' by a backslash path. Most operations first resolve the handle's path with SearchAndSelectNode;
' writes build any missing part of the path with CreateSubNodes first. They may then step into one
' named subgroup and work on elements called Name, whose first attribute holds the value and whose
' second holds a type name. SetValue overloads turn each supported type into that string pair, and
' GetValue parses it back, returning the caller's default on failure. The subgroup used last is
' kept in saveNamespace and reused when a later call passes Nothing. Edits are saved when
' XMLResource's _AutoSave is set, while path and group creation save right away.
Option Explicit On
Option Strict On
Imports System.Drawing
Imports System.Xml
Imports System.Text.RegularExpressions

Namespace HelperClasses
    ''' <summary>
    ''' Handle on one group path inside the resource refXMLres. _Namespace is a
    ''' backslash-separated path, and its first segment stands for _MainNode. A child path works
    ''' on the same refXMLres as its parent.
    ''' </summary>
    Public Class XMLResourceNode
        ''' <summary>
        ''' Result of IsExist: NoFind when nothing matches, Namespace for a group element, Name for
        ''' a value element found by its tag, ValueName when the match is the name of a value
        ''' element's first attribute.
        ''' </summary>
        Enum TypeNameEnum As Byte
            NoFind
            Name
            [Namespace]
            ValueName
        End Enum
        ''' <summary>
        ''' Subgroup used by the last successful SetValue or GetValue. A later call that passes
        ''' Nothing as the group falls back to it, and ClearNameSpace resets it.
        ''' </summary>
        Private saveNamespace As String
        ''' <summary>
        ''' Only SetValue reads this flag. GetValue always falls back to saveNamespace when given
        ''' Nothing.
        ''' </summary>
        Private _AutoMemberNamespaceName As Boolean = True
        ''' <summary>
        ''' Set through an object initializer when a handle is created, either by NamespaceNode or
        ''' by code in the same assembly.
        ''' </summary>
        Friend _Namespace As String
        Friend refXMLres As XMLResource
        ''' <summary>
        ''' Friend, so outside code gets handles only from the resource or from NamespaceNode, which
        ''' fill in _Namespace and refXMLres.
        ''' </summary>
        Friend Sub New()

        End Sub
        ''' <summary>
        ''' Builds a child handle that shares the same resource, without touching the XML. For a
        ''' handle on "Root", node("Win") gives "Root\Win" for a name that EncodeString leaves
        ''' unchanged. The elements are created only when a later SetValue calls CreateSubNodes.
        ''' </summary>
        Default Public ReadOnly Property NamespaceNode(ByVal Name As String) As XMLResourceNode
            Get
                Name = refXMLres.EncodeString(Name)
                Return New XMLResourceNode With {._Namespace = _Namespace & "\" & Name, .refXMLres = refXMLres}
            End Get
        End Property
        ''' <summary>
        ''' Walks segments 1 to the last one under _MainNode and appends each missing element, so
        ''' that "Root\Win\Pos" ensures that Win exists under the main node and Pos under Win. The
        ''' method returns True when the path is only the first segment, because nothing needs
        ''' creating then.
        ''' </summary>
        Private Function CreateSubNodes() As Boolean
            Dim refNode As XmlNode = refXMLres._MainNode
            Dim Paths As String() = _Namespace.Split(Convert.ToChar("\"))
            Dim UBPaths As Integer = Paths.Length - 1
            If UBPaths = -1 Then Return False
            If UBPaths = 0 Then Return True
            Dim i As Integer
            Dim Save As Byte
            Dim OldPath As XmlNode
            Dim NewPath As XmlNode
            For i = 1 To UBPaths
                OldPath = refNode.SelectSingleNode(Paths(i))
                If OldPath Is Nothing Then
                    NewPath = refNode.AppendChild(refXMLres._XMLRes.CreateElement(Paths(i)))
                    ' refNode moves into the new element so that the next segment is created under
                    ' it and not under the parent.
                    refNode = refNode.AppendChild(NewPath)
                    Save = 1
                Else
                    refNode = OldPath
                End If
            Next
            ' Saves only when something was created, and does so whether or not _AutoSave is set.
            If Save = 1 Then refXMLres.Save()
            Return True
        End Function
        ''' <summary>
        ''' Follows the path segments below _MainNode as far as they exist and returns the deepest
        ''' element found. For "Root\Win\Pos" with only Win present, it returns Win, so callers then
        ''' act on that ancestor and not on the full path.
        ''' </summary>
        Private Function SearchAndSelectNode() As XmlNode
            Dim refNode As XmlNode = refXMLres._MainNode
            Dim Paths As String() = _Namespace.Split(Convert.ToChar("\"))
            Dim UBPaths As Integer = Paths.Length
            ' A single-segment path stands for the main node itself.
            If UBPaths < 2 Then Return refNode
            Dim UB_SearchPath As Integer = UBPaths - 1
            Dim i As Integer
            Dim NewPath As XmlNode
            For i = 1 To UB_SearchPath
                NewPath = refNode.SelectSingleNode(Paths(i))
                If Not NewPath Is Nothing Then
                    refNode = NewPath
                Else
                    Return refNode
                End If
            Next
            Return refNode
        End Function
        ''' <summary>
        ''' These three-argument overloads pass Nothing as the group, so SetValue picks the
        ''' remembered subgroup or writes straight under the path node, depending on saveNamespace
        ''' and AutoMemberNamespaceName.
        ''' </summary>
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal Value As Integer) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal Value As Long) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal Value As Byte) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal Value As Color) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal Value As Font) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal Value As String) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal Value As Boolean) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal Value As Decimal) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal Value As Single) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal ParamArray Value() As Integer) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal ParamArray Value() As Long) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        Public Function SetValue(ByVal Name As String, ByVal ValueName As String, ByVal ParamArray Value() As Byte) As Boolean
            Return SetValue(Nothing, Name, ValueName, Value)
        End Function
        ''' <summary>
        ''' GetType.Name supplies the type tag, such as "Int32", "Int64", "Byte" or "Single", and
        ''' GetValue's Select Case matches that same text when reading back.
        ''' </summary>
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal Value As Integer) As Boolean
            Return SetValue([Namespace], Name, ValueName, Convert.ToString(Value), Value.GetType.Name)
        End Function
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal Value As Long) As Boolean
            Return SetValue([Namespace], Name, ValueName, Convert.ToString(Value), Value.GetType.Name)
        End Function
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal Value As Byte) As Boolean
            Return SetValue([Namespace], Name, ValueName, Convert.ToString(Value), Value.GetType.Name)
        End Function
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal Value As Color) As Boolean
            ' A color is kept as its ARGB integer, and GetValue rebuilds it with Color.FromArgb.
            Return SetValue([Namespace], Name, ValueName, Convert.ToString(Value.ToArgb), Value.GetType.Name)
        End Function
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal Value As Font) As Boolean
            ' Writes "Name Size Style". Arial at size 9 in Bold becomes "Arial 9 1", which is the
            ' layout the Font branch of GetValue splits with its regex.
            Return SetValue([Namespace], Name, ValueName, Value.Name & " " & Convert.ToString(Value.Size) & " " & Convert.ToString(CInt(Value.Style)), Value.GetType.Name)
        End Function
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal Value As String) As Boolean
            Return SetValue([Namespace], Name, ValueName, Value, Value.GetType.Name)
        End Function
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal Value As Boolean) As Boolean
            ' Convert.ToInt32 turns True into 1 and False into 0, so the attribute holds "1" or
            ' "0", and GetValue turns any nonzero number back into True.
            Return SetValue([Namespace], Name, ValueName, Convert.ToString(Convert.ToInt32(Value)), Value.GetType.Name)
        End Function
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal Value As Decimal) As Boolean
            Return SetValue([Namespace], Name, ValueName, Convert.ToString(Value), Value.GetType.Name)
        End Function
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal Value As Single) As Boolean
            Return SetValue([Namespace], Name, ValueName, Convert.ToString(Value), Value.GetType.Name)
        End Function
        ''' <summary>
        ''' Each number is followed by a space, so {1, 2, 3} is stored as "1 2 3 " with type
        ''' "Int32[]". An empty array is stored as "", which GetValue reads back as the default.
        ''' </summary>
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal ParamArray Value() As Integer) As Boolean
            Dim retStr As String = ""
            Dim i As Integer
            For i = 0 To Value.Length - 1
                retStr &= Convert.ToString(Value(i)) & " "
            Next
            Return SetValue([Namespace], Name, ValueName, retStr, Value.GetType.Name)
        End Function
        ''' <summary>
        ''' Same layout as the Int32 array, tagged "Int64[]".
        ''' </summary>
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal ParamArray Value() As Long) As Boolean
            Dim retStr As String = ""
            Dim i As Integer
            For i = 0 To Value.Length - 1
                retStr &= Convert.ToString(Value(i)) & " "
            Next
            Return SetValue([Namespace], Name, ValueName, retStr, Value.GetType.Name)
        End Function
        ''' <summary>
        ''' Same layout as the Int32 array, tagged "Byte[]", so each byte is written as a decimal
        ''' number.
        ''' </summary>
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal ParamArray Value() As Byte) As Boolean
            Dim retStr As String = ""
            Dim i As Integer
            For i = 0 To Value.Length - 1
                retStr &= Convert.ToString(Value(i)) & " "
            Next
            Return SetValue([Namespace], Name, ValueName, retStr, Value.GetType.Name)
        End Function
        ''' <summary>
        ''' Core writer. It makes sure the path exists, picks the target group, then either updates
        ''' the first element called Name whose first attribute is named ValueName or appends a new
        ''' element of the form &lt;Name ValueName="Value" Type="TypeName"/&gt;.
        ''' </summary>
        Public Function SetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal Value As String, ByVal TypeName As String) As Boolean
            If refXMLres._MainNode Is Nothing Then Return False
            [Namespace] = refXMLres.EncodeString([Namespace])
            Name = refXMLres.EncodeString(Name)
            ValueName = refXMLres.EncodeString(ValueName)
            ' Runs before CreateSubNodes and SearchAndSelectNode, which both start their walk from
            ' _MainNode.
            refXMLres.Rename_MainNode()
            If Not CreateSubNodes() Then Return False
            Dim NewNamespace As XmlNode
            Dim Save As Integer
            Dim NewName As XmlElement
            Dim checkNamespace As Boolean
            Dim NewValueName As XmlNode
            Dim NamesList As XmlNodeList
            Dim i As Integer

            ' The path was just built, so this should reach the full path node.
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return False
            Dim typeAttrName As String = "Type"

            ' The subgroup is used only if CheckValue accepts the encoded name. A Nothing name is
            ' then handled on its own below.
            checkNamespace = refXMLres.CheckValue([Namespace])
            If [Namespace] Is Nothing Then
                If saveNamespace Is Nothing Then
                    checkNamespace = False
                Else
                    ' With the flag set, a Nothing group means the group remembered from the last
                    ' call. With it cleared, the value goes directly under the path node.
                    If _AutoMemberNamespaceName Then
                        checkNamespace = True
                        [Namespace] = saveNamespace
                    Else
                        checkNamespace = False
                    End If
                End If
            End If
            If checkNamespace Then
                NewNamespace = LastNamespace.SelectSingleNode([Namespace])
                If NewNamespace Is Nothing Then
                    ' A new subgroup has no children, so the list found here is empty, and the
                    ' value is always appended as a new element.
                    NewName = refXMLres._XMLRes.CreateElement([Namespace])
                    LastNamespace.AppendChild(NewName)
                    NamesList = NewName.GetElementsByTagName(Name)
                Else
                    NamesList = NewNamespace.SelectNodes(Name)
                End If
            Else
                NamesList = LastNamespace.SelectNodes(Name)
            End If

            ' Matches on the name of the first attribute only. Among several entries called Name,
            ' the first one whose value attribute is named ValueName wins.
            For i = 0 To NamesList.Count - 1
                If NamesList.Item(i).Attributes.Item(0).Name = ValueName Then
                    NewValueName = NamesList.Item(i)
                    ' Here Save acts as a "found" flag and not as a save request.
                    Save = 1
                    Exit For
                End If
            Next
            If Save = 0 Then
                Dim newElement As XmlElement = refXMLres._XMLRes.CreateElement(Name)
                newElement.SetAttribute(ValueName, Value)
                newElement.SetAttribute(typeAttrName, TypeName)

                If checkNamespace Then
                    If NewNamespace Is Nothing Then
                        NewName.AppendChild(newElement)
                    Else
                        NewNamespace.AppendChild(newElement)
                    End If
                Else
                    LastNamespace.AppendChild(newElement)
                End If
            Else
                ' Updates by position, which relies on the layout made at creation: attribute 0
                ' holds the value and attribute 1 holds the type name.
                NewValueName.Attributes.Item(0).Value = Value
                NewValueName.Attributes().Item(1).Value = TypeName
            End If
            ' Remembers the group actually used, so the next call that passes Nothing reuses it.
            saveNamespace = [Namespace]

            If refXMLres._AutoSave Then refXMLres.Save()
            Return True
        End Function
        ''' <summary>
        ''' Reads from the remembered subgroup, if there is one, or else from the path node.
        ''' </summary>
        Public Function GetValue(ByVal Name As String, ByVal ValueName As String, ByVal DefaultValue As Object) As Object
            Return GetValue(Nothing, Name, ValueName, DefaultValue)
        End Function
        ''' <summary>
        ''' Finds the element called Name whose first attribute is named ValueName and converts that
        ''' attribute's value according to the type tag in its second attribute. It returns
        ''' DefaultValue when the resource, group, element or value is missing, when the tag is
        ''' unknown, or when conversion throws.
        ''' </summary>
        Public Function GetValue(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String, ByVal DefaultValue As Object) As Object
            If refXMLres._XMLRes Is Nothing OrElse refXMLres._MainNode Is Nothing Then Return DefaultValue
            [Namespace] = refXMLres.EncodeString([Namespace])
            Name = refXMLres.EncodeString(Name)
            ValueName = refXMLres.EncodeString(ValueName)

            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return DefaultValue

            Dim Attr As XmlAttributeCollection
            Dim attr2 As XmlNode
            Dim retObject As Object
            Dim NamesList As XmlNodeList
            Dim NewNode As XmlNode
            Dim i As Integer
            Dim ok As Byte
            Dim strTypeName As String = ""
            ' Falls back to the remembered group even when AutoMemberNamespaceName is False.
            If [Namespace] Is Nothing Then [Namespace] = saveNamespace
            ' In VB a Nothing string equals "", so with no group remembered the lookup happens on
            ' the path node itself.
            If [Namespace] = "" Then
                NewNode = LastNamespace
            Else
                If [Namespace] Is Nothing Then [Namespace] = ""
                NewNode = LastNamespace.SelectSingleNode([Namespace])
                If NewNode Is Nothing Then Return DefaultValue
            End If
            If Not refXMLres.CheckValue(Name) Then Return DefaultValue
            NamesList = NewNode.SelectNodes(Name)
            If NamesList.Count = 0 Then Return DefaultValue
            ' Entries with fewer than two attributes, such as group elements, are skipped.
            ' strTypeName is taken from each candidate, but the loop stops on the match, so the
            ' tag kept belongs to the matched entry.
            For i = 0 To NamesList.Count - 1
                Attr = NamesList.Item(i).Attributes
                attr2 = Attr.Item(0)
                If Attr.Count > 1 Then
                    strTypeName = Attr.Item(1).Value
                    If attr2.Name = ValueName Then
                        ok = 1
                        Exit For
                    End If
                End If
            Next
            If ok = 0 Then Return DefaultValue
            ' The remembered group changes only when a value was actually found.
            saveNamespace = [Namespace]
            Try
                Select Case strTypeName
                    Case "Int32"
                        retObject = Convert.ToInt32(attr2.Value)
                    Case "Int64"
                        retObject = Convert.ToInt64(attr2.Value)
                    Case "Byte"
                        retObject = Convert.ToByte(attr2.Value)
                    Case "Decimal"
                        retObject = Convert.ToDecimal(attr2.Value)
                    Case "Single"
                        retObject = Convert.ToSingle(attr2.Value)
                    Case "Font"
                        ' Expects "Name Size Style": the last two words are the size and style, all
                        ' before them the name, so "Courier New 8.25 0" gives Courier New, size
                        ' 8.25, Regular. A bad number throws inside the Try and yields the default.
                        Dim GroupList As GroupCollection = Regex.Match(attr2.Value, "^(.+) (\S+) (\d+)$").Groups
                        Dim newFont As New System.Drawing.Font(GroupList(1).Value, Convert.ToSingle(GroupList(2).Value), CType(Convert.ToInt32(GroupList(3).Value), System.Drawing.FontStyle))
                        retObject = newFont
                    Case "Color"
                        retObject = Color.FromArgb(Convert.ToInt32(attr2.Value))
                    Case "String"
                        retObject = attr2.Value
                    Case "Boolean"
                        retObject = Convert.ToBoolean(Convert.ToInt32(attr2.Value))
                    Case "Int32[]"
                        ' "10 20 " yields "10 " and "20 ". Convert.ToInt32 accepts the trailing
                        ' space, and no tokens at all gives the default.
                        Dim StringValues As String() = GetValuesFromString(attr2.Value)
                        If StringValues Is Nothing Then Return DefaultValue
                        Dim Ints(StringValues.Length - 1) As Integer
                        For i = 0 To StringValues.Length - 1
                            Ints(i) = Convert.ToInt32(StringValues(i))
                        Next
                        retObject = Ints
                    Case "Int64[]"
                        Dim StringValues As String() = GetValuesFromString(attr2.Value)
                        If StringValues Is Nothing Then Return DefaultValue
                        Dim Int64s(StringValues.Length - 1) As Long
                        For i = 0 To StringValues.Length - 1
                            Int64s(i) = Convert.ToInt64(StringValues(i))
                        Next
                        retObject = Int64s
                    Case "Byte[]"
                        Dim StringValues As String() = GetValuesFromString(attr2.Value)
                        If StringValues Is Nothing Then Return DefaultValue
                        Dim bytes(StringValues.Length - 1) As Byte
                        For i = 0 To StringValues.Length - 1
                            bytes(i) = Convert.ToByte(StringValues(i))
                        Next
                        retObject = bytes
                    ' Covers tags that SetValue never writes, or entries with no type attribute,
                    ' where the tag stays "".
                    Case Else
                        retObject = DefaultValue
                End Select
            Catch ex As Exception
                retObject = DefaultValue
            End Try
            Return retObject
        End Function
        ''' <summary>
        ''' Splits on runs of non-space characters, keeping one trailing space on each token, so "1
        ''' 2 3 " gives three tokens. It returns Nothing for an empty or all-space string, never an
        ''' empty array.
        ''' </summary>
        Private Function GetValuesFromString(ByVal ValueString As String) As String()
            Dim Matches As MatchCollection = Regex.Matches(ValueString, "\S+\ ?")
            If Matches.Count = 0 Then Return Nothing
            Dim i As Integer
            Dim retStr(Matches.Count - 1) As String
            For i = 0 To Matches.Count - 1
                retStr(i) = Matches(i).Value
            Next
            Return retStr
        End Function
        ''' <summary>
        ''' Removes every element called Name directly under the path node. Name is encoded in the
        ''' node overload.
        ''' </summary>
        Public Function RemoveAllName(ByVal Name As String) As Boolean
            If refXMLres._XMLRes Is Nothing OrElse refXMLres._MainNode Is Nothing Then Return False
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return False
            Return RemoveAllName(LastNamespace, Name)
        End Function
        ''' <summary>
        ''' Looks only inside the named subgroup of the path node, and returns False when that
        ''' subgroup is missing.
        ''' </summary>
        Public Function RemoveAllName(ByVal [Namespace] As String, ByVal Name As String) As Boolean
            If refXMLres._XMLRes Is Nothing OrElse refXMLres._MainNode Is Nothing Then Return False
            [Namespace] = refXMLres.EncodeString([Namespace])
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return False
            Dim NewNamespace As XmlNode = LastNamespace.SelectSingleNode([Namespace])
            If NewNamespace Is Nothing Then Return False
            Return RemoveAllName(NewNamespace, Name)
        End Function
        ''' <summary>
        ''' Returns True when at least one element was removed, and saves only when _AutoSave is
        ''' set.
        ''' </summary>
        Public Function RemoveAllName(ByVal Node As XmlNode, ByVal Name As String) As Boolean
            Name = refXMLres.EncodeString(Name)
            Dim NamesList As XmlNodeList = Node.SelectNodes(Name)
            Dim NamesListUB As Integer = NamesList.Count - 1
            If NamesListUB = -1 Then Return False
            Dim Save As Integer
            Dim i As Integer
            For i = 0 To NamesListUB
                Node.RemoveChild(NamesList.Item(i))
                Save = 1
            Next
            If Save = 1 Then
                If refXMLres._AutoSave Then refXMLres.Save()
            End If
            Return Convert.ToBoolean(Save)
        End Function
        ''' <summary>
        ''' Removes at most one entry: the first element called Name, under the path node, whose
        ''' value attribute is named ValueName.
        ''' </summary>
        Public Function RemoveName(ByVal Name As String, ByVal ValueName As String) As Boolean
            If refXMLres._XMLRes Is Nothing OrElse refXMLres._MainNode Is Nothing Then Return False
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return False
            Return RemoveName(LastNamespace, Name, ValueName)
        End Function
        Public Function RemoveName(ByVal [Namespace] As String, ByVal Name As String, ByVal ValueName As String) As Boolean
            If refXMLres._XMLRes Is Nothing OrElse refXMLres._MainNode Is Nothing Then Return False
            [Namespace] = refXMLres.EncodeString([Namespace])
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return False
            Dim NewNamespace As XmlNode = LastNamespace.SelectSingleNode([Namespace])
            If NewNamespace Is Nothing Then Return False
            Return RemoveName(NewNamespace, Name, ValueName)
        End Function
        ''' <summary>
        ''' Stops after the first match, so duplicates with the same value name stay in place.
        ''' </summary>
        Public Function RemoveName(ByVal Node As XmlNode, ByVal Name As String, ByVal ValueName As String) As Boolean
            Name = refXMLres.EncodeString(Name)
            ValueName = refXMLres.EncodeString(ValueName)
            Dim NamesList As XmlNodeList = Node.SelectNodes(Name)
            Dim NamesListUB As Integer = NamesList.Count - 1
            If NamesListUB = -1 Then Return False
            Dim i As Integer
            Dim selectNode As XmlNode
            For i = 0 To NamesListUB
                selectNode = NamesList.Item(i)
                If selectNode.Attributes.Item(0).Name = ValueName Then
                    Node.RemoveChild(selectNode)
                    If refXMLres._AutoSave Then refXMLres.Save()
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Removes the first child element with that name under the path node, together with
        ''' everything inside it.
        ''' </summary>
        Public Function RemoveNamespace(ByVal [Namespace] As String) As Boolean
            If refXMLres._XMLRes Is Nothing OrElse refXMLres._MainNode Is Nothing Then Return False
            [Namespace] = refXMLres.EncodeString([Namespace])
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return False
            Dim NewNamespace As XmlNode = LastNamespace.SelectSingleNode([Namespace])
            If Not NewNamespace Is Nothing Then
                LastNamespace.RemoveChild(NewNamespace)
                If refXMLres._AutoSave Then refXMLres.Save()
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' RemoveAll clears the node's children and attributes but keeps the element itself in the
        ''' document.
        ''' </summary>
        Public Function RemoveThisNamespace() As Boolean
            If refXMLres._XMLRes Is Nothing OrElse refXMLres._MainNode Is Nothing Then Return False
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return False
            LastNamespace.RemoveAll()
            If refXMLres._AutoSave Then refXMLres.Save()
            Return True
        End Function
        ''' <summary>
        ''' Lists the distinct decoded names of the subgroups, meaning children without attributes,
        ''' under the path node. It returns Nothing when there are none.
        ''' </summary>
        Public Function GetAllNamespaceNames() As String()
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return Nothing
            Return GetAllNames(LastNamespace, True)
        End Function
        ''' <summary>
        ''' Same as above, but for the children of the named subgroup, and Nothing if that subgroup
        ''' is missing.
        ''' </summary>
        Public Function GetAllNamespaceNames(ByVal [Namespace] As String) As String()
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return Nothing
            [Namespace] = refXMLres.EncodeString([Namespace])
            Dim NewNamespace As XmlNode = LastNamespace.SelectSingleNode([Namespace])
            If NewNamespace Is Nothing Then Return Nothing
            Return GetAllNames(NewNamespace, True)
        End Function
        ''' <summary>
        ''' Lists the distinct decoded tag names of value elements, meaning children that carry
        ''' attributes, under the path node.
        ''' </summary>
        Public Function GetAllNames() As String()
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return Nothing
            Return GetAllNames(LastNamespace, False)
        End Function
        Public Function GetAllNames(ByVal [Namespace] As String) As String()
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return Nothing
            [Namespace] = refXMLres.EncodeString([Namespace])
            Dim NewNamespace As XmlNode = LastNamespace.SelectSingleNode([Namespace])
            If NewNamespace Is Nothing Then Return Nothing
            Return GetAllNames(NewNamespace, False)
        End Function
        ''' <summary>
        ''' Keeps children whose group status matches IsNamespaceType and grows the array by one for
        ''' each new decoded name. Children &lt;A/&gt;, &lt;B Width=…/&gt; and &lt;B Height=…/&gt;
        ''' with False give {"B"}, and with True they give {"A"}. An empty result is Nothing, not a
        ''' zero-length array.
        ''' </summary>
        Public Function GetAllNames(ByVal Node As XmlNode, ByVal IsNamespaceType As Boolean) As String()
            If refXMLres._XMLRes Is Nothing OrElse refXMLres._MainNode Is Nothing Then Return Nothing
            Dim NamesList As XmlNodeList = Node.ChildNodes
            Dim NamesListUB As Integer = NamesList.Count - 1
            If NamesListUB = -1 Then Return Nothing
            Dim retStr As String()
            Dim i As Integer
            Dim d As Integer
            Dim areExist As Byte
            For i = 0 To NamesListUB
                Dim sNode As XmlNode = NamesList.Item(i)
                If _IsNamespace(sNode) = IsNamespaceType Then
                    areExist = 0
                    If Not retStr Is Nothing Then
                        Dim UBretStr As Integer = retStr.Length - 1
                        For d = 0 To UBretStr
                            ' Compares decoded names, so two encoded tags that decode to the same
                            ' text count once.
                            If retStr(d) = refXMLres.DecodeString(sNode.Name) Then
                                areExist = 1
                                Exit For
                            End If
                        Next
                    End If
                    If areExist = 0 Then
                        If retStr Is Nothing Then
                            ReDim Preserve retStr(0)
                        Else
                            ReDim Preserve retStr(retStr.Length)
                        End If
                        retStr(retStr.Length - 1) = refXMLres.DecodeString(sNode.Name)
                    End If
                End If
            Next
            Return retStr
        End Function
        ''' <summary>
        ''' Lists the decoded value names, taken from the first attribute, of every element called
        ''' Name under the path node.
        ''' </summary>
        Public Function GetAllValuesNames(ByVal Name As String) As String()
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return Nothing
            Return GetAllValuesNames(LastNamespace, Name)
        End Function
        Public Function GetAllValuesNames(ByVal [Namespace] As String, ByVal Name As String) As String()
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return Nothing
            [Namespace] = refXMLres.EncodeString([Namespace])
            Dim NewNamespace As XmlNode = LastNamespace.SelectSingleNode([Namespace])
            If NewNamespace Is Nothing Then Return Nothing
            Return GetAllValuesNames(NewNamespace, Name)
        End Function
        ''' <summary>
        ''' Unlike GetAllNames, this keeps duplicates. Two &lt;Size Width=…/&gt; entries give
        ''' {"Width", "Width"}. Elements called Name without attributes are skipped.
        ''' </summary>
        Public Function GetAllValuesNames(ByVal Node As XmlNode, ByVal Name As String) As String()
            If refXMLres._XMLRes Is Nothing OrElse refXMLres._MainNode Is Nothing Then Return Nothing
            Name = refXMLres.EncodeString(Name)
            Dim NamesList As XmlNodeList = Node.SelectNodes(Name)
            Dim NamesListUB As Integer = NamesList.Count - 1
            If NamesListUB = -1 Then Return Nothing
            Dim retStr As String()
            Dim i As Integer
            For i = 0 To NamesListUB
                Dim sNode As XmlNode = NamesList.Item(i)
                If Not _IsNamespace(sNode) Then
                    If retStr Is Nothing Then
                        ReDim Preserve retStr(0)
                    Else
                        ReDim Preserve retStr(retStr.Length)
                    End If
                    retStr(retStr.Length - 1) = refXMLres.DecodeString(sNode.Attributes.Item(0).Name)
                End If
            Next
            Return retStr
        End Function
        ''' <summary>
        ''' These counts turn the Nothing that the list methods return for an empty result into 0.
        ''' </summary>
        Public ReadOnly Property CountNamespaces() As Integer
            Get
                Dim List As String() = GetAllNamespaceNames()
                If List Is Nothing Then Return 0
                Return List.Length
            End Get
        End Property
        Public ReadOnly Property CountNamespaces(ByVal [Namespace] As String) As Integer
            Get
                Dim List As String() = GetAllNamespaceNames([Namespace])
                If List Is Nothing Then Return 0
                Return List.Length
            End Get
        End Property
        Public ReadOnly Property CountNames() As Integer
            Get
                Dim List As String() = GetAllNames()
                If List Is Nothing Then Return 0
                Return List.Length
            End Get
        End Property
        Public ReadOnly Property CountNames(ByVal [Namespace] As String) As Integer
            Get
                Dim List As String() = GetAllNames([Namespace])
                If List Is Nothing Then Return 0
                Return List.Length
            End Get
        End Property
        ''' <summary>
        ''' Counts value names including duplicates, since GetAllValuesNames does not remove them.
        ''' </summary>
        Public ReadOnly Property CountValues(ByVal Name As String) As Integer
            Get
                Dim List As String() = GetAllValuesNames(Name)
                If List Is Nothing Then Return 0
                Return List.Length
            End Get
        End Property
        Public ReadOnly Property CountValues(ByVal [Namespace] As String, ByVal Name As String) As Integer
            Get
                Dim List As String() = GetAllValuesNames([Namespace], Name)
                If List Is Nothing Then Return 0
                Return List.Length
            End Get
        End Property
        ''' <summary>
        ''' Searches under the path node, even when the path exists only in part.
        ''' </summary>
        Public Function IsExist(ByVal Name As String) As TypeNameEnum
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return TypeNameEnum.NoFind
            Return IsExist(LastNamespace, Name)
        End Function
        ''' <summary>
        ''' Returns NoFind when the named subgroup does not exist under the path node.
        ''' </summary>
        Public Function IsExist(ByVal [Namespace] As String, ByVal Name As String) As TypeNameEnum
            Dim LastNamespace As XmlNode = SearchAndSelectNode()
            If LastNamespace Is Nothing Then Return TypeNameEnum.NoFind
            [Namespace] = refXMLres.EncodeString([Namespace])
            Dim NewNamespace As XmlNode = LastNamespace.SelectSingleNode([Namespace])
            If NewNamespace Is Nothing Then Return TypeNameEnum.NoFind
            Return IsExist(NewNamespace, Name)
        End Function
        ''' <summary>
        ''' These wrappers reduce IsExist to one of its results. A missing name gives False for all
        ''' of them.
        ''' </summary>
        Public Function IsNamespace(ByVal Name As String) As Boolean
            Return (IsExist(Name) = TypeNameEnum.Namespace)
        End Function
        Public Function IsNamespace(ByVal [Namespace] As String, ByVal Name As String) As Boolean
            Return (IsExist([Namespace], Name) = TypeNameEnum.Namespace)
        End Function
        Public Function IsName(ByVal Name As String) As Boolean
            Return (IsExist(Name) = TypeNameEnum.Name)
        End Function
        Public Function IsName(ByVal [Namespace] As String, ByVal Name As String) As Boolean
            Return (IsExist([Namespace], Name) = TypeNameEnum.Name)
        End Function
        Public Function IsValueName(ByVal Name As String) As Boolean
            Return (IsExist(Name) = TypeNameEnum.ValueName)
        End Function
        Public Function IsValueName(ByVal [Namespace] As String, ByVal Name As String) As Boolean
            Return (IsExist([Namespace], Name) = TypeNameEnum.ValueName)
        End Function
        ''' <summary>
        ''' An element called Name that has child nodes or no attributes is reported as a group.
        ''' Another childless one is a ValueName if its first attribute has the same name, otherwise a Name. With no element
        ''' called Name, the first attribute names of all children are searched.
        ''' </summary>
        Public Function IsExist(ByVal Node As XmlNode, ByVal Name As String) As TypeNameEnum
            ' An element's first attribute is named by the value name that SetValue encoded, so
            ' encoding Name here lets both searches line up with the stored names.
            Name = refXMLres.EncodeString(Name)
            Dim SearchNode As XmlNode = Node.SelectSingleNode(Name)
            If SearchNode Is Nothing Then
                Dim NamesList As XmlNodeList = Node.ChildNodes
                Dim NamesListUB As Integer = NamesList.Count - 1
                If NamesListUB = -1 Then Return TypeNameEnum.NoFind
                Dim i As Integer
                Dim attr As XmlAttributeCollection
                For i = 0 To NamesListUB
                    attr = NamesList.Item(i).Attributes
                    If attr.Count > 0 Then
                        If attr.Item(0).Name = Name Then
                            Return TypeNameEnum.ValueName
                        End If
                    End If
                Next
                Return TypeNameEnum.NoFind
            Else
                If SearchNode.HasChildNodes OrElse _IsNamespace(SearchNode) Then
                    Return TypeNameEnum.Namespace
                Else
                    ' A childless element with attributes counts as ValueName only when its tag
                    ' and its first attribute share the same encoded name, as <Width Width="1"/>
                    ' would.
                    If SearchNode.Attributes.Item(0).Name = Name Then
                        Return TypeNameEnum.ValueName
                    Else
                        Return TypeNameEnum.Name
                    End If
                End If
            End If
        End Function
        ''' <summary>
        ''' After this, SetValue with a Nothing group writes directly under the path node, and
        ''' GetValue reads from it, until a call names a group again.
        ''' </summary>
        Public Sub ClearNameSpace()
            saveNamespace = Nothing
        End Sub
        ''' <summary>
        ''' Creates a group under the path node only if no element with that name exists directly
        ''' under _MainNode or under the path node. It saves right away, whatever _AutoSave is set
        ''' to.
        ''' </summary>
        Public Function CreateNamespace(ByVal Name As String) As Boolean
            ' Nothing converts to False in a Boolean function, so a missing resource or an
            ' existing name returns False.
            If refXMLres._XMLRes Is Nothing OrElse refXMLres._MainNode Is Nothing Then Return Nothing
            Name = refXMLres.EncodeString(Name)
            If refXMLres._MainNode.SelectSingleNode(Name) Is Nothing Then
                Dim LastNamespace As XmlNode = SearchAndSelectNode()
                If LastNamespace Is Nothing Then Return False
                Dim NewNamespace As XmlNode = LastNamespace.SelectSingleNode(Name)
                If NewNamespace Is Nothing Then
                    Dim nNamespace As XmlElement = refXMLres._XMLRes.CreateElement(Name)
                    LastNamespace.AppendChild(nNamespace)
                    refXMLres.Save()
                    Return True
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' When True, SetValue calls that pass Nothing as the group reuse the group from the last
        ''' call.
        ''' </summary>
        Public Property AutoMemberNamespaceName() As Boolean
            Get
                Return _AutoMemberNamespaceName
            End Get
            Set(ByVal Value As Boolean)
                _AutoMemberNamespaceName = Value
            End Set
        End Property
        ''' <summary>
        ''' An element counts as a group exactly when it has no attributes. SetValue gives every
        ''' value element two attributes, the value and Type, so the two kinds never overlap.
        ''' </summary>
        Private Function _IsNamespace(ByVal TestNode As XmlNode) As Boolean
            Return (TestNode.Attributes.Count = 0)
        End Function
    End Class
End Namespace
