' Manages a folder of XML resource files. Search lists the files with a given extension by name,
' and choosing an active resource by name or index loads that file into one shared XmlDocument and
' finds its root element. Create writes a new file that holds only a root element and then rescans
' the folder, while Save writes the in-memory document back to the active file's path. The root
' can be renamed by rebuilding it, and MainNode hands out a wrapper that keeps a reference back to
' this object. Search has to run before the index, removal and indexer members, since they read
' the name list it fills.
Imports System.Xml

Namespace HelperClasses
Public Class XMLResource
    Private _Path As String
    Private _Extension As String
    Private _AllResourcesName() As String
    Private _ActiveResourceName As String
    Private _MainNodeName As String
    ''' <summary>
    ''' Holds the text of a comment when it is the first top-level node of the loaded file,
    ''' otherwise Nothing.
    ''' </summary>
    Private Comment As String
    ''' <summary>
    ''' -1 means no resource has been chosen yet; Search picks index 0 only while it is still -1, so
    ''' a later Search keeps the current choice.
    ''' </summary>
    Private _ActiveResourceIndex As Integer = -1
    Private tempInt As Integer
    Private Lock As Byte

    Friend _AutoSave As Boolean
    Friend _MainNode As XmlNode
    Friend _XMLRes As New XmlDocument
#Region "Constructors"
    Public Sub New()

    End Sub
    Public Sub New(ByVal Path As String)
        _Path = Path
    End Sub
    Public Sub New(ByVal Path As String, ByVal Extension As String)
        ' A path failing CheckPath or a blank extension leaves the field unset; with no path the
        ' parameterless Search exits at once, and with no extension it falls back to xml.
        If CheckPath(Path) Then _Path = Path
        If CheckValue(Extension) Then _Extension = Extension
    End Sub
#End Region

#Region "Search"
    Public Sub Search()
        Search(_Path, _Extension)
    End Sub
    Public Sub Search(ByVal Path As String)
        Search(Path, _Extension)
    End Sub
    Public Sub Search(ByVal Path As String, ByVal Extension As String)
        If Not CheckPath(Path) Then Exit Sub
        ' A blank argument falls back to the stored extension, and if that is blank too it becomes
        ' xml; e.g. Search(dir, "") with a stored "res" scans *.res.
        If Not CheckValue(Extension) AndAlso Not CheckValue(_Extension) Then Extension = "xml"
        If Not CheckValue(Extension) Then Extension = _Extension
        _Path = Path
        _Extension = Extension

        Dim ArrayPath() As String = System.IO.Directory.GetFiles(_Path, "*." & _Extension)
        ' With no matching files this makes an empty array (upper bound -1), so CountResources
        ' reports 0 instead of the list staying Nothing.
        ReDim _AllResourcesName(ArrayPath.Length - 1)
        For i As Integer = 0 To ArrayPath.Length - 1
            _AllResourcesName(i) = System.IO.Path.GetFileNameWithoutExtension(ArrayPath(i))
        Next
        ' Setting the property already loads the resource; the next call reloads whatever is
        ' active, so a repeated Search also refreshes the document from disk.
        If _ActiveResourceIndex = -1 AndAlso _AllResourcesName.Length > 0 Then ActiveResourceIndex = 0 ' активирум первый ресурс - 0 индекс в массиве имён
        SetActiveResource()
    End Sub
#End Region

#Region "Set, Get properies (-Active resource-)"
    Public Property Path() As String 'путь к файлам
        Get
            Return _Path
        End Get
        Set(ByVal Value As String)
            _Path = Value

        End Set
    End Property
    Public Property Extension() As String 'расширение файлов ресурсов
        Get
            Return _Extension
        End Get
        Set(ByVal Value As String)
            _Extension = Value
        End Set
    End Property
    Public Property AutoSave() As Boolean 'автоматически сохранять документ при выполнении функций изменяющих его
        Get
            Return _AutoSave
        End Get
        Set(ByVal Value As Boolean)
            _AutoSave = Value
        End Set
    End Property

    Public Property ActiveResourceName() As String 'задать ресурс по его имени
        Get
            Return _ActiveResourceName
        End Get
        Set(ByVal Value As String)
            ' SearchName writes the found index straight into the field through ByRef, and only on
            ' a match; an unknown name changes nothing.
            If SearchName(Value, _ActiveResourceIndex) Then ' проверяем если такое имя
                _ActiveResourceName = Value
                SetActiveResource()
            End If
        End Set
    End Property
    Public Property ActiveResourceIndex() As Integer 'задать ресурс по индексу в списке
        Get
            Return _ActiveResourceIndex
        End Get
        Set(ByVal Value As Integer)
            If Value >= 0 Then
                ' Out-of-range values are ignored without error.
                If Value <= _AllResourcesName.Length - 1 Then ' проверка если нет то выйти
                    _ActiveResourceIndex = Value
                    _ActiveResourceName = _AllResourcesName(Value)
                    SetActiveResource()
                End If
            End If

        End Set
    End Property
#End Region

#Region "Active resource [load to memory]"
    Private Sub SetActiveResource()
        Dim SR As IO.StreamReader = Nothing
        Dim Str As String = GetPath() 'можно и сразу использовать путь, но проверка по пути это дополнительная защита
        If CheckValue(Str) Then
            ' Clearing first means a load that fails below leaves an empty document rather than
            ' the previous resource's content.
            _XMLRes.RemoveAll() 'на всякий случай очищаем xml документ
            Try
                SR = New IO.StreamReader(Str)

                ' Any read or parse error is swallowed; the empty document then makes the loop
                ' below set the root to Nothing.
                _XMLRes.Load(SR)
            Catch ex As Exception
            Finally
                If Not SR Is Nothing Then
                    SR.Close()
                    SR = Nothing
                End If

            End Try
            Comment = Nothing 'сбрасываем предыдущий комментарий so resource
            Dim Nav As XPath.XPathNavigator = _XMLRes.CreateNavigator()

            ' Only the first top-level node is checked for a comment; for a file made by Create
            ' that is the fixed first comment, not the caller's one.
            Nav.MoveToFirstChild() 'at first Node
            If Nav.NodeType = XPath.XPathNodeType.Comment Then
                Comment = Nav.Value
                Nav.MoveToNext()
            End If
            ' Skips other top-level nodes until the first element; if there is none, the root name
            ' and node are cleared and the method ends.
            Do Until (Nav.NodeType = XPath.XPathNodeType.Element) ' поиск до первой ноды
                If Not Nav.MoveToNext() Then
                    _MainNodeName = Nothing
                    _MainNode = Nothing
                    Exit Sub
                End If
            Loop
            _MainNodeName = Nav.Name
            ' The XPath is a plain element name evaluated from the document, so it selects the
            ' root element found above.
            _MainNode = _XMLRes.SelectSingleNode(_MainNodeName)
        End If
    End Sub
    ''' <summary>
    ''' Case-sensitive linear scan that returns the first match and leaves Index untouched when
    ''' nothing matches.
    ''' </summary>
    Private Function SearchName(ByVal Name As String, ByRef Index As Integer) As Boolean 'поиск имени в списке имён
        For i As Integer = 0 To _AllResourcesName.Length - 1
            If _AllResourcesName(i) = Name Then
                Index = i
                Return True
            End If
        Next
        Return False
    End Function
    Public ReadOnly Property GetAllResourcesName() As String() 'получить список доступных ресурсов
        Get
            Return _AllResourcesName
        End Get
    End Property
    Public ReadOnly Property CountResources() As Integer 'получить количество ресурсов
        Get
            If _AllResourcesName Is Nothing Then
                Return 0
            Else
                Return _AllResourcesName.Length
            End If
        End Get
    End Property
    Public Property MainNodeName() As String 'задать корневую ноду
        Get
            Return _MainNodeName
        End Get
        Set(ByVal Value As String)
            If CheckValue(Value) Then
                _MainNodeName = Value
                ' The document is rebuilt only when the new name differs from the current root's
                ' name; the change reaches disk only through AutoSave or a later Save.
                Rename_MainNode()
                If _AutoSave Then Save()
            End If
        End Set
    End Property

#End Region
#Region "Create"
    Public Sub Create(ByVal ResourceName As String, ByVal MainNodeName As String, ByVal Comment As String, ByVal Overwrite As Boolean, ByVal Path As String)
        Create(ResourceName, MainNodeName, Comment, Overwrite, Path, _Extension)
    End Sub
    Public Sub Create(ByVal ResourceName As String, ByVal MainNodeName As String, ByVal Comment As String, ByVal Overwrite As Boolean, ByVal Path As String, ByVal Extension As String)
        If Not CheckValue(Extension) AndAlso Not CheckValue(_Extension) Then Extension = "xml"
        If Not CheckValue(Extension) Then Extension = _Extension
        ' A blank root name becomes resource; the extension is resolved the same way as in Search.
        If Not CheckValue(MainNodeName) Then MainNodeName = "resource" ' проверка главного узла по умолчанию
        ' e.g. Create("en", "", Nothing, False, "C:\res", "") with no stored extension writes
        ' C:\res\en.xml.
        Dim str As String = Path + "\" + ResourceName + "." + Extension
        ' An existing file is kept when Overwrite is False, but the folder is still rescanned so
        ' the list includes it.
        If Not Overwrite AndAlso System.IO.File.Exists(str) Then Search(Path, Extension) : Exit Sub
        Dim xmlDOC As XmlTextWriter = New XmlTextWriter(str, New System.Text.UTF8Encoding)
        xmlDOC.WriteStartDocument()
        ' A fixed comment is always written first; the caller's comment follows it only when not
        ' blank.
        xmlDOC.WriteComment("Copyright© Example Software")
        If CheckValue(Comment) Then xmlDOC.WriteComment(Comment)
        xmlDOC.WriteStartElement(MainNodeName)
        xmlDOC.WriteEndElement()
        xmlDOC.WriteEndDocument()
        xmlDOC.Flush()
        xmlDOC.Close()
        ' Rescanning adds the new name to the list; if a resource was already active it stays
        ' active and the new file is not loaded.
        Search(Path, Extension)
    End Sub
    Public Sub Create(ByVal ResourceName As String, ByVal MainNodeName As String, ByVal Comment As String, ByVal Overwrite As Boolean)
        Create(ResourceName, MainNodeName, Comment, Overwrite, _Path, _Extension)
    End Sub
    Public Sub Create(ByVal ResourceName As String, ByVal MainNodeName As String, ByVal Overwrite As Boolean)
        Create(ResourceName, MainNodeName, Nothing, Overwrite, _Path, _Extension)
    End Sub

#End Region
#Region "Accesory subs"
    ''' <summary>
    ''' True when the directory exists or the string merely has an extension, so a file path passes
    ''' whether or not the file exists.
    ''' </summary>
    Private Function CheckPath(ByVal Path As String) As Boolean ' проверка пути на наличие
        If Not System.IO.Directory.Exists(Path) AndAlso Not System.IO.Path.HasExtension(Path) Then Return False
        Return True
    End Function
    Friend Function CheckValue(ByVal Value As String) As Boolean ' проверка значения на наличие
        If Value Is Nothing OrElse Len(Trim(Value)) = 0 Then Return False
        Return True
    End Function
    Private Function GetPath() As String ' получение полного пути до файла
        If CheckValue(_Path) AndAlso CheckValue(_ActiveResourceName) Then
            ' e.g. path C:\res, name en and extension xml give C:\res\en.xml.
            Dim Str As String = _Path + "\" + _ActiveResourceName + "." + _Extension
            If Not CheckPath(Str) Then ' эти проверки здесь избыточны, так как есть проверка в функции SetActiveResource
                Return Nothing
            Else
                Return Str
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes the whole in-memory document over the active resource's file; with no path or active
    ''' name nothing happens.
    ''' </summary>
    Public Sub Save() 'сохранение xml файла в заданной ноде документа
        If _XMLRes Is Nothing Then Exit Sub ' проверка на наличие xml документа
        Dim Str As String = GetPath()
        If Str Is Nothing Then Exit Sub ' проверка на наличие пути
        _XMLRes.Save(Str) ' сохраняем
    End Sub
    Public Sub RemoveResourceAt(ByVal Name As String) 'удаление файла по его имени
        If Not CheckValue(Name) Then Exit Sub
        Dim Ix As Integer
        If Not SearchName(Name, Ix) Then Exit Sub
        RemoveResourceAt(Ix)
    End Sub
    Public Sub RemoveResourceAt(ByVal Index As Integer) 'удаление файла по его индексу
        ' Deletes the file on disk only; the name list and the loaded document stay as they are
        ' until the next Search, and only IOException is caught.
        If Index < 0 OrElse Index > _AllResourcesName.Length - 1 Then Exit Sub
        Dim Str As String = _Path + "\" + _AllResourcesName(Index) + "." + _Extension
        If CheckPath(Str) AndAlso System.IO.File.Exists(Str) Then
            Try
                System.IO.File.Delete(Str)
            Catch ex As IO.IOException

            End Try
        End If
    End Sub
#End Region
    ''' <summary>
    ''' An XML element cannot be renamed in place. So a new root with the new name is built, and
    ''' the attributes and every child of the old root are deep-copied into it.
    ''' </summary>
    Friend Sub Rename_MainNode()
        ' Runs only when a root was found on load and a non-blank new name is set.
        If Not _XMLRes Is Nothing AndAlso CheckValue(_MainNodeName) AndAlso Not _MainNode Is Nothing Then
            If _MainNodeName <> _MainNode.Name Then
                ' The old root's children and attributes are captured before the document is
                ' cleared; the detached old element still holds them, so they can be imported
                ' afterwards.
                Dim xnl As XmlNodeList = _MainNode.ChildNodes
                Dim xac As XmlAttributeCollection = _MainNode.Attributes
                Dim Count As Integer = xnl.Count - 1
                _XMLRes.RemoveAll() ' на всякий случай очищаем xml документ от остатков ресурса        
                Dim xmlnewDecl As XmlDeclaration = _XMLRes.CreateXmlDeclaration("1.0", "utf-8", Nothing) ' xml заголовок
                ' After RemoveAll there is no document element, so inserting before Nothing
                ' appends the declaration as the first node; top-level comments of the old file
                ' are not carried over.
                _XMLRes.InsertBefore(xmlnewDecl, _XMLRes.DocumentElement) ' в xml документ вставляем новый заголовок
                _MainNode = _XMLRes.CreateElement(_MainNodeName) ' создаём новую ноду
                _XMLRes.AppendChild(_MainNode) ' вставляем новую ноду как узел документа
                ' ImportNode with deep set copies each attribute and child, nested content
                ' included, into the same document under the new root.
                For Each xa As XmlAttribute In xac
                    _MainNode.Attributes.Append(CType(_XMLRes.ImportNode(xa, True), XmlAttribute))
                Next
                For i As Integer = 0 To Count 'перекидываем все дочернии ноды в основную
                    _MainNode.AppendChild(_XMLRes.ImportNode(xnl.Item(i), True))
                Next
            End If
        End If
    End Sub

#Region "Indexer"
    Default Public ReadOnly Property IsResourceExist(ByVal Name As String) As Boolean
        Get
            ' Nothing converts to False for a Boolean, so a blank name reports False; the index
            ' found is thrown away.
            If Not CheckValue(Name) Then Return Nothing
            Return SearchName(Name, 0)
        End Get
    End Property
    Default Public ReadOnly Property IsResourceExist(ByVal Index As Integer) As Boolean
        Get
            ' True for any index inside the list bounds, otherwise False.
            If Index < 0 OrElse Index > _AllResourcesName.Length - 1 Then Return Nothing
            Return True
        End Get
    End Property
#End Region
    Public ReadOnly Property refNative_MainNode() As XmlNode
        Get
            Return _MainNode
        End Get
    End Property
    Public ReadOnly Property MainNode() As XMLResourceNode
        Get
            ' A new wrapper is built on each access.
            Dim XMLResNode As New XMLResourceNode
            ' The node, and every node made from it, works on this resource.
            XMLResNode.refXMLres = Me 'передаём себя
            XMLResNode._Namespace = _MainNodeName ' MainNode = RootNode
            ' The encoded root name replaces the raw one assigned just before, so the wrapper
            ' keeps the XML-encoded form.
            XMLResNode._Namespace = EncodeString(_MainNodeName)
            Return XMLResNode
        End Get
    End Property


    ''' <summary>
    ''' Clears the root's children and attributes in memory only, without consulting AutoSave; with
    ''' no root loaded the exception is caught and False is returned.
    ''' </summary>
    Public Function RemoveAll() As Boolean
        Try
            _MainNode.RemoveAll() ' Remove At Xmlnode method
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function EncodeString(ByVal Value As String) As String
        If Value Is Nothing Then Return Nothing
        ' An empty string becomes an encoded space, _x0020_, so the result is never empty; Nothing
        ' passes through unchanged.
        If Value = "" Then Return System.Xml.XmlConvert.EncodeName(" ") ' если строка пустая то закодировать пробел
        ' e.g. "my name" becomes "my_x0020_name".
        Return XmlConvert.EncodeName(Value)
    End Function
    Public Function DecodeString(ByVal Value As String) As String
        If Value Is Nothing Then Return Nothing
        ' Reverses EncodeString, except that the empty case comes back as a single space.
        Return XmlConvert.DecodeName(Value)
    End Function
End Class

End Namespace
