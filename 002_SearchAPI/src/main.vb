' Lists and shows declarations from one of two embedded API texts: AddType pulls every function,
' sub, type or constant name out of SelectedDocument into ComboBox4 by regex, and CreateCode turns
' the chosen declaration, plus the structures its parameters use, into coloured RTF in
' RichTextBox1. CreateCode runs again on each option or name change; CorrectCode renames Integer
' to Short and Long to Integer and adds ByRef and the ComboBox2 keyword, and ChrW(12) marks line
' breaks until the last RTF step. Typing in ComboBox4 also filters its names into Popup through
' CreatePopupList, and SetLocation places that popup beside the typed text. main_Load must find a
' language file, then build XMLres, apply the language and restore the saved options that
' FormClosing writes back. The copy buttons send the declaration, the whole view or the selection
' to the clipboard, either replacing it or appending to it.
Imports braroTo
Imports System.Text.RegularExpressions

Public Class main

#Region "Константы"
    ''' <summary>
    ''' Passed to the About dialog as its build date.
    ''' </summary>
    Const BuildDate As String = "30.07.2005"
    ''' <summary>
    ''' Group names passed as the second argument to Res.GetString; in Languages only the first call
    ''' of each block passes a group.
    ''' </summary>
    Const Lang_G As String = "GLOBAL"
    Const Lang_M As String = "MENU"
    Const Lang_TT As String = "TOOL_TIP"
#End Region

#Region "Переменные"
    ''' <summary>
    ''' Full text of the chosen embedded resource; every search in AddType, CreateCode and the link
    ''' functions runs over it.
    ''' </summary>
    Dim SelectedDocument As String
    Dim Popup As Popup
    ''' <summary>
    ''' True while the last filter found names; stays False after a keystroke with no match, so the
    ''' full list is pushed to Popup only once.
    ''' </summary>
    Dim IsSearched As Boolean
    ''' <summary>
    ''' Pixel width of the typed ComboBox4 text, measured on each text change, so SetLocation can
    ''' put the popup at the end of the text.
    ''' </summary>
    Dim OffsetX As Integer
    Dim XMLres As braroTo.HelperClasses.XMLResource
    Dim fontRTB As System.Drawing.Font
    Dim Res As braroTo.HelperClasses.Resource
    ''' <summary>
    ''' The declaration alone, after CorrectCode but without RTF colouring or linked structures; the
    ''' copy-declaration button sends it to the clipboard.
    ''' </summary>
    Dim SelectedType As String
    Dim Lang As LangStructure
    Dim langMenu As ToolStripDropDownMenu
    ''' <summary>
    ''' Set False while CreatePopupList shows or moves the popup, so the Leave and Move handlers do
    ''' not hide it in the middle; set back to True at the end.
    ''' </summary>
    Friend AllowClosePopup As Boolean
    ''' <summary>
    ''' Caret start and length in ComboBox4, saved on text change and mouse up and restored after
    ''' the popup takes focus.
    ''' </summary>
    Friend selStart As Integer
    Friend selCount As Integer

    ''' <summary>
    ''' Status bar prefixes, filled by Languages and used by AddType and CreatePopupList.
    ''' </summary>
    Private Structure LangStructure
        Dim AllSearched As String
        Dim FoundOnFilter As String
    End Structure
#End Region

#Region "Основные"
    Private Sub main_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If My.Application.SS IsNot Nothing Then
            My.Application.SS.Close()
        End If
    End Sub

    Private Sub main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim group As String = "Global"
        ' These keys and groups must match the ones read back in main_Load.
        ' Nothing is saved when the program stopped at start for want of a language file.
        If XMLres Is Nothing Then Exit Sub
        XMLres.MainNode.SetValue(group, "CB1", Me.ToolStripComboBox1.SelectedIndex)
        XMLres.MainNode.SetValue(group, "B6", Me.ToolStripButton6.Checked)
        XMLres.MainNode.SetValue(group, "B7", Me.ToolStripButton7.Checked)
        XMLres.MainNode.SetValue(group, "B8", Me.ToolStripButton8.Checked)
        XMLres.MainNode.SetValue(group, "B9", Me.ToolStripButton9.Checked)
        ' The Font object itself is stored; main_Load casts the stored value back to Font.
        XMLres.MainNode.SetValue(group, "RTB1", fontRTB)
        XMLres.MainNode.SetValue("Language", "Selected", Res.SelectedNameLanguage)
        ' AutoSave is switched off in CreateXMLres, so values reach the file only through this
        ' call.
        XMLres.Save()
    End Sub

    Private Sub main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Created first so the handlers that later call Popup.Show or Hide find an instance.
        Popup = New Popup(Me)
        Dim group As String = "Global"

        'Создание языкового меню
        Res = New braroTo.HelperClasses.Resource()
        ' Each .txt file in the Language folder under the startup path counts as one language;
        ' Search finds them.
        Res.ExtensionFile = ".txt"
        Res.DirPath = Application.StartupPath & "\Language"
        Res.Search()

        If Res.GetCountLanguage = 0 Then
            MsgBox("Error! Any file with language in folder Language is not found." & vbNewLine & "Performance of the program will be interrupted!", MsgBoxStyle.Critical)
            Me.Close()
            Exit Sub
        End If
        ' Must run before any saved value is read below, and needs Res for its error message.
        CreateXMLres()

        Dim langName As String() = Res.GetAllLanguageNames
        langMenu = New ToolStripDropDownMenu
        ' One menu item per language, all sharing SetLanguage, which passes the item's Text on as
        ' the language name.
        For i As Integer = 0 To langName.Length - 1
            Dim menu As New ToolStripMenuItem
            AddHandler menu.Click, AddressOf SetLanguage
            menu.Text = langName(i)
            langMenu.Items.Add(menu)
        Next
        Me.ToolStripMenuItem7.DropDown = langMenu

        ' With no saved language, the first name found is used.
        Res.SelectedNameLanguage = Convert.ToString(XMLres.MainNode.GetValue("Language", "Selected", Res.GetAllLanguageNames(0)))
        ' Languages also refills ToolStripComboBox1 with its two items, which the index restore
        ' below needs.
        Languages(Res.SelectedNameLanguage)

        'Инициализация
        Me.ToolStripButton6.Checked = Convert.ToBoolean(XMLres.MainNode.GetValue(group, "B6", True))
        Me.ToolStripButton7.Checked = Convert.ToBoolean(XMLres.MainNode.GetValue(group, "B7", True))
        Me.RichTextBox1.WordWrap = Me.ToolStripButton7.Checked
        Me.ToolStripButton8.Checked = Convert.ToBoolean(XMLres.MainNode.GetValue(group, "B8", False))
        Me.ToolStripButton9.Checked = Convert.ToBoolean(XMLres.MainNode.GetValue(group, "B9", True))
        ' From this point CreateCode builds output, so the index assignments after it raise real
        ' rebuilds.
        fontRTB = CType(XMLres.MainNode.GetValue(group, "RTB1", Me.RichTextBox1.Font), System.Drawing.Font)
        ' Setting the index raises ToolStripComboBox1_SelectedIndexChanged, which loads
        ' SelectedDocument and fills ComboBox4 through AddType.
        Me.ToolStripComboBox1.SelectedIndex = Convert.ToInt32(XMLres.MainNode.GetValue(group, "CB1", 0))
        ' When this changes the index, ComboBox1's handler enables ComboBox2 for Function and
        ' refills the name list.
        Me.ComboBox1.SelectedIndex = 0
        Me.ComboBox2.SelectedIndex = 1
        Me.AllowClosePopup = True
        IsSearched = True
    End Sub

    Private Sub SetLanguage(ByVal sender As Object, ByVal e As EventArgs)
        Me.Languages(CType(sender, ToolStripMenuItem).Text)
    End Sub

#End Region

#Region "Combobox Type"
    ''' <summary>
    ''' Refills ComboBox4 with every name of the kind chosen in ComboBox1, selects the first one and
    ''' reports the count; with no kind chosen nothing changes.
    ''' </summary>
    Private Sub AddType()
        If Me.ComboBox1.SelectedIndex = -1 Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Dim Mat As Match
        Dim MatColl As MatchCollection

        ' Multiline makes ^ match at each line start, so only declarations that begin a line
        ' count; for "Declare Function GetTickCount Lib ..." the group captures GetTickCount.
        ' Function and Sub need a space after the name.
        Select Case Me.ComboBox1.SelectedIndex
            Case 0
                MatColl = Regex.Matches(SelectedDocument, "^Declare Function (\w+) ", RegexOptions.Multiline)

            Case 1
                MatColl = Regex.Matches(SelectedDocument, "^Declare Sub (\w+) ", RegexOptions.Multiline)

            Case 2
                MatColl = Regex.Matches(SelectedDocument, "^Type (\w+)", RegexOptions.Multiline)

            ' Index 3 and any higher index search constants.
            Case Else
                MatColl = Regex.Matches(SelectedDocument, "^Const (\w+)", RegexOptions.Multiline)

        End Select

        With ToolStripProgressBar1
            .Maximum = MatColl.Count
            .Value = 0
            .Visible = True
        End With

        Me.ComboBox4.BeginUpdate()
        ' Items go in unsorted and Sorted is switched on after the loop, so the list is sorted
        ' once instead of item by item. Duplicate names are each added and counted.
        Me.ComboBox4.Sorted = False
        Me.ComboBox4.FormattingEnabled = False
        Me.ComboBox4.Items.Clear()
        For Each Mat In MatColl
            Me.ComboBox4.Items.Add(Mat.Groups(1).Value)
            Me.ToolStripProgressBar1.Value += 1
        Next
        Me.ComboBox4.Sorted = True
        ' Selecting the first name raises ComboBox4_SelectedIndexChanged, which builds the code
        ' view for it.
        Me.ComboBox4.SelectedIndex = 0
        Me.ComboBox4.EndUpdate()

        Me.ToolStripProgressBar1.Visible = False
        Me.Cursor = Cursors.Default
        Me.ToolStripStatusLabel1.Text = Lang.AllSearched & ": " & Convert.ToString(Me.ComboBox4.Items.Count)
        ' Clears the red that CreatePopupList sets when a filter finds nothing.
        Me.ComboBox4.ForeColor = Color.Black
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Indexes 0 and 1 are Function and Sub, the only kinds where CorrectCode places the
        ' ComboBox2 choice.
        If ComboBox1.SelectedIndex < 2 Then
            ComboBox2.Enabled = True
            Label2.Enabled = True
        Else
            ComboBox2.Enabled = False
            Label2.Enabled = False
        End If

        AddType()
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' Index 0 picks the first embedded API text and any other index the second; the name list
        ' is then rebuilt from the new text.
        Select Case ToolStripComboBox1.SelectedIndex
            Case 0
                SelectedDocument = My.Resources.API_Microsoft

            Case Else
                SelectedDocument = My.Resources.API_Desaware

        End Select

        AddType()
    End Sub
#End Region

#Region "Выбор типа"
    ''' <summary>
    ''' Hides the filter popup while the combo's own list is open.
    ''' </summary>
    Private Sub ComboBox4_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.DropDown
        Popup.Hide()
    End Sub

    ''' <summary>
    ''' A caret placed by mouse is saved so CreatePopupList can restore it after refocusing.
    ''' </summary>
    Private Sub ComboBox4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox4.MouseUp
        selCount = Me.ComboBox4.SelectionLength
        selStart = Me.ComboBox4.SelectionStart
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        Me.ComboBox4.ForeColor = Color.Black
        CreateCode()
    End Sub
#End Region

#Region "Вывод кода"

    ''' <summary>
    ''' Draws a one-pixel frame just outside RichTextBox1 in GroupBox3's coordinates: a box at (8,
    ''' 20) sized 300 by 200 gets a rectangle at (7, 19) sized 302 by 202.
    ''' </summary>
    Private Sub GroupBox3_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles GroupBox3.Paint
        e.Graphics.DrawRectangle(SystemPens.InactiveCaption, Me.RichTextBox1.Left - 1, Me.RichTextBox1.Top - 1, Me.RichTextBox1.Width + 2, Me.RichTextBox1.Height + 2)
    End Sub

    ''' <summary>
    ''' Finds the declaration named by ComboBox4.Text, attaches linked structures through
    ''' SearghLinks, drops comments if asked, runs CorrectCode, wraps the text in an RTF header,
    ''' colours keywords and types and shows the result. ChrW(12) (\f in the patterns) marks line
    ''' breaks until they become \par.
    ''' </summary>
    Private Sub CreateCode()
        ' fontRTB is set late in main_Load, but setting the combobox indexes earlier already
        ' raises CreateCode; nothing is built until the font is loaded.
        If fontRTB Is Nothing Then Exit Sub

        Dim reOptions As RegexOptions
        Dim Code As String = ""

        ' The same button sets case-insensitive filtering in CreatePopupList.
        If Me.ToolStripButton6.Checked Then
            reOptions = RegexOptions.IgnoreCase Or RegexOptions.Multiline

        Else
            reOptions = RegexOptions.Multiline

        End If

        Dim temp As String

        Select Case Me.ComboBox1.SelectedIndex
            Case 0
                ' The typed ComboBox4 text, escaped, becomes part of the pattern. Matching ignores case
                ' only while ToolStripButton6 is checked.
                temp = Regex.Match(SelectedDocument, "^Declare Function " & Regex.Escape(Me.ComboBox4.Text) & "\s[^\n]+\n", reOptions).Value
                SelectedType = temp
                ' Checked puts linked structures after the declaration; unchecked puts them first,
                ' followed by the declaration and two markers.
                If Me.ToolStripButton9.Checked Then
                    Code = temp & ChrW(12) & SearghLinks(temp)
                Else
                    Code = SearghLinks(temp) & temp & ChrW(12) & ChrW(12)
                End If

                ' The name between a space and " Lib" is marked with \highlight3, the pale yellow
                ' (255, 255, 220) fourth colour table entry; in RTF the space after a control word
                ' only ends the word, so the doubled space keeps one visible space before Lib.
                Code = Regex.Replace(Code, " (" & Regex.Escape(Me.ComboBox4.Text) & ") Lib", " \highlight3 $1\highlight0  Lib")

            Case 1
                temp = Regex.Match(SelectedDocument, "^Declare Sub " & Regex.Escape(Me.ComboBox4.Text) & "\s[^\n]+\n", reOptions).Value
                SelectedType = temp

                If Me.ToolStripButton9.Checked Then
                    Code = temp & ChrW(12) & SearghLinks(temp)
                Else
                    Code = SearghLinks(temp) & temp & ChrW(12) & ChrW(12)
                End If

                Code = Regex.Replace(Code, " (" & Regex.Escape(Me.ComboBox4.Text) & ") Lib", " \highlight3 $1\highlight0  Lib")

            Case 2
                ' Takes the Type header line and each following line that begins with whitespace,
                ' stopping at the first line that does not, such as End Type. Traced: "Type
                ' POINTAPI", "   x As Long", "   y As Long" become "Structure POINTAPI" with two
                ' member lines, each starting with a marker and "   Public ", and CorrectCode
                ' later turns Long into Integer.
                temp = Regex.Match(SelectedDocument, "Type " & Regex.Escape(Me.ComboBox4.Text) & "\s[^\r]*\r\n(\s[^\r]+\r\n)*", reOptions).Value
                temp = Regex.Replace(temp, "(\ {3}(?!\s*\'))", ChrW(12) & "$1Public ", RegexOptions.Multiline)
                temp = Regex.Replace(temp, "\f(?=\ {4,})", "", RegexOptions.Multiline)
                ' Each run of tabs gets a line marker in front, so tab-indented members also start
                ' new lines.
                temp = Regex.Replace(temp, "(\t+)", ChrW(12) & "$1", RegexOptions.Multiline)
                temp = Regex.Replace(temp, "(^[^\r]*)Type", "${1}Structure", RegexOptions.Multiline)
                ' Stands in for the End Type line, which the match above stops before.
                temp &= ChrW(12) & "End Structure"
                SelectedType = temp

                If Me.ToolStripButton9.Checked Then
                    ' No marker is placed between the two parts here because temp already ends
                    ' with End Structure, and SearghLinks starts its text with two markers when
                    ' this button is checked.
                    Code = temp & SearghLinks(temp)
                Else
                    Code = SearghLinks(temp) & temp & ChrW(12) & ChrW(12)
                End If

                Code = Regex.Replace(Code, "(Structure )(" & Regex.Escape(Me.ComboBox4.Text) & ")\s", "$1\highlight3 $2\highlight0 ")

            Case Else
                ' Constants take only their own line and get no linked structures.
                Code = Regex.Match(SelectedDocument, "^Const " & Regex.Escape(Me.ComboBox4.Text) & "\s[^\n]*\n", reOptions).Value
                SelectedType = Code
                Code = Regex.Replace(Code, "(Const )(" & Regex.Escape(Me.ComboBox4.Text) & ")\s", "$1\highlight3 $2\highlight0  ")

        End Select

        If Not Me.ToolStripButton8.Checked Then
            ' Keeps the text before the first apostrophe and drops the rest of that line, so
            ' "Const X = 1 ' note" becomes "Const X = 1 ". Text with no apostrophe is left as it
            ' is.
            Code = Regex.Replace(Code, "([^\']*)[^\n]*", "$1")
        End If

        SelectedType = CorrectCode(SelectedType)
        Code = CorrectCode(Code)
        ' \fs is in half-points and takes Size plus Height rounded to an integer: an 8.25 point
        ' font with Height 13 gives 21.25, so \fs21, shown as 10.5 points.
        Code = "{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss\fcharset204{\*\fname " & _
            fontRTB.Name & ";}" & fontRTB.Name & ";}}" & vbNewLine & _
            "{\colortbl ;\red0\green0\blue255;\red200\green0\blue0;\red255\green255\blue220;}" & vbNewLine & _
            "\viewkind4\uc1\pard\lang1049\f0\cf0\fs" & Convert.ToString(Convert.ToInt32(fontRTB.Size + fontRTB.Height)) & vbNewLine & Code & "}"

        ' These patterns also run over the header; a keyword must be followed by a non-word
        ' character, so " As Long" becomes "\cf1  As\cf0  Long" (blue) while a longer word that
        ' only begins with Lib is left alone.
        Code = Regex.Replace(Code, "( As)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "(Declare)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "(Lib)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "(Alias)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "(Function)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "(Sub)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "(ByRef)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "(ByVal)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, " (Auto)([^\w]+)", "\cf1  ${1}\cf0 $2")
        Code = Regex.Replace(Code, " (Ansi)([^\w]+)", "\cf1  ${1}\cf0 $2")
        Code = Regex.Replace(Code, " (Unicode)([^\w]+)", "\cf1  ${1}\cf0 $2")
        Code = Regex.Replace(Code, "(Const)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "( Or)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "( And)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "(End)([^\w]+)", "\cf1 ${1}\cf0 $2")
        ' Structure is coloured only after a newline, a space or a marker, so names ending in
        ' Structure are not coloured.
        Code = Regex.Replace(Code, "(\n|\ )(Structure)([^\w]+)", "$1\cf1 ${2}\cf0 $3")
        Code = Regex.Replace(Code, "(\f)(Structure)([^\w]+)", "$1\cf1 ${2}\cf0 $3")
        Code = Regex.Replace(Code, "(Public)([^\w]+)", "\cf1 ${1}\cf0 $2")
        Code = Regex.Replace(Code, "( Integer(\r|\W))", "\cf1 ${1}\cf0 ")
        Code = Regex.Replace(Code, "( String(\r|\W))", "\cf1 ${1}\cf0 ")
        Code = Regex.Replace(Code, "( Byte(\r|\W))", "\cf1 ${1}\cf0 ")
        Code = Regex.Replace(Code, "( Long(\r|\W))", "\cf1 ${1}\cf0 ")
        Code = Regex.Replace(Code, "( Short(\r|\W))", "\cf1 ${1}\cf0 ")
        Code = Regex.Replace(Code, "( Object(\r|\W))", "\cf1 ${1}\cf0 ")
        Code = Regex.Replace(Code, "( Single(\r|\W))", "\cf1 ${1}\cf0 ")
        Code = Regex.Replace(Code, "( Decimal(\r|\W))", "\cf1 ${1}\cf0 ")
        Code = Regex.Replace(Code, "( Double(\r|\W))", "\cf1 ${1}\cf0 ")

        ' Built-in types above are already wrapped in \cf1 and no longer sit right after As, so
        ' this gives only other type names, such as a structure name, the dark red \cf2 colour.
        Code = Regex.Replace(Code, "(As(\\cf. )?)( [A-Za-z0-9_]+)", "$1\cf2 $3\cf0 ")
        ' The ChrW(12) line markers become paragraph breaks.
        Code = Code.Replace(ChrW(12), "\par ")
        Me.RichTextBox1.ScrollBars = RichTextBoxScrollBars.None
        Me.RichTextBox1.ScrollBars = RichTextBoxScrollBars.ForcedBoth
        Me.RichTextBox1.Rtf = Code
    End Sub

    ''' <summary>
    ''' Integer becomes Short before Long becomes Integer; in the other order every Long would end
    ''' up as Short. "x As Long, y As Integer" becomes "x As Integer, y As Short".
    ''' </summary>
    Private Function CorrectCode(ByVal InCode As String) As String
        CorrectCode = Regex.Replace(InCode, "Integer", "Short")
        CorrectCode = Regex.Replace(CorrectCode, "Long", "Integer")
        ' Puts the ComboBox2 choice (Ansi, Auto or Unicode) after a Declare at the start of each
        ' line or after a ChrW(12) line marker; this is why ComboBox2 is enabled only for Function
        ' and Sub.
        CorrectCode = Regex.Replace(CorrectCode, "((?:^|\f)Declare )", "$1" & Me.ComboBox2.Text & " ", RegexOptions.Multiline)
        If Me.ComboBox1.SelectedIndex < 2 Then
            ' After the closing quote of the Lib or Alias string and the opening bracket, a first
            ' parameter without ByVal gets ByRef; an empty list gets nothing. The next line does the
            ' same for every later parameter.
            CorrectCode = Regex.Replace(CorrectCode, "((" & Chr(34) & " \()(?!ByVal |\)))", "$1ByRef ")
            CorrectCode = Regex.Replace(CorrectCode, ", (?!ByVal)", ", ByRef ")
        End If
        ' A parameter typed As Any that follows a comma gets a MarshalAs(UnmanagedType.AsAny)
        ' attribute wrapped in \cf3 and \cf0, and the next line turns Any into Object.
        CorrectCode = Regex.Replace(CorrectCode, ", ((?:ByRef |ByVal )?\w+ As Any)", ", \cf3<MarshalAs(UnmanagedType.AsAny)> \cf0 $1")
        CorrectCode = Regex.Replace(CorrectCode, " Any", " Object")
        CorrectCode = Regex.Replace(CorrectCode, "^(\s+)[^\w]+", "$1", RegexOptions.Multiline)
    End Function

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Rebuilds so the new ComboBox2 keyword shows in the declaration.
        CreateCode()
    End Sub

    Private Sub ComboBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.TextChanged
        ' Each keystroke rebuilds the whole code view for the new text.
        OffsetX = TextRenderer.MeasureText(Me.ComboBox4.Text, Me.ComboBox4.Font).Width
        selCount = Me.ComboBox4.SelectionLength
        selStart = Me.ComboBox4.SelectionStart

        CreateCode()
    End Sub

#End Region

#Region "Подсказки"

    ''' <summary>
    ''' Filters ComboBox4's names by the typed prefix into Popup and shows or moves it; when the
    ''' combo has lost focus it only hides the popup.
    ''' </summary>
    Private Sub CreatePopupList()
        If Me.ComboBox4.Focused Then
            Dim max As Integer = (Me.ComboBox4.Items.Count - 1)
            Dim i As Integer
            Dim r As RegexOptions
            Dim newItems() As String
            Dim popCount As Integer

            If Me.ToolStripButton6.Checked Then
                r = RegexOptions.IgnoreCase

            Else
                r = RegexOptions.None

            End If

            For i = 0 To max
                ' The typed text is escaped, so regex characters match literally; with items
                ' GetDC, GetTickCount and SetParent, typing "get" with case ignored keeps two
                ' names.
                If Regex.IsMatch(Convert.ToString(Me.ComboBox4.Items(i)), "^" & Regex.Escape(Me.ComboBox4.Text), r) Then
                    ' The array grows by one per match and stays Nothing when nothing matches,
                    ' which the check below catches.
                    ReDim Preserve newItems(popCount)
                    newItems(popCount) = Convert.ToString(Me.ComboBox4.Items(i))
                    popCount += 1

                End If
            Next

            If newItems Is Nothing OrElse newItems.Length = 0 Then
                ' On the first keystroke without a match, the popup shows the full list. IsSearched
                ' then stays False, so later keystrokes without a match do not rebuild it.
                If IsSearched Then
                    ReDim newItems(max)
                    For i = 0 To max
                        newItems(i) = Convert.ToString(Me.ComboBox4.Items(i))
                    Next
                    Popup.UpdateList(newItems, Me.ComboBox4.Text)
                End If

                IsSearched = False
                ' Red marks a prefix with no match; AddType and choosing a name reset it to black.
                Me.ComboBox4.ForeColor = Color.Red
                Me.ToolStripStatusLabel2.Text = Lang.FoundOnFilter & ": " & 0

            Else
                Me.ComboBox4.ForeColor = Color.Black
                IsSearched = True
                Popup.UpdateList(newItems, Me.ComboBox4.Text)
                Me.ToolStripStatusLabel2.Text = Lang.FoundOnFilter & ": " & Convert.ToString(newItems.Length)

            End If

            Me.AllowClosePopup = False
            If Not Popup.Visible Then
                With Popup
                    SetLocation()
                    .Show()
                End With

                ' Showing the popup can take focus, so focus and the saved caret return to the
                ' combo.
                Me.ComboBox4.Focus()
                Me.ComboBox4.Select(selStart, selCount)

            Else
                ' An already visible popup is only moved, following the text width.
                SetLocation()

            End If

        Else
            Popup.Hide()

        End If

        Me.AllowClosePopup = True
    End Sub

    Private Sub SetLocation()
        ' X starts at the combo's Left plus the text width minus 7, Y at its Top plus 2, both
        ' converted through ComboBox4.PointToScreen.
        Dim loc As Point = ComboBox4.PointToScreen(New Point(Me.ComboBox4.Left + OffsetX - 7, Me.ComboBox4.Top + 2))
        Dim x As Integer = loc.X
        Dim y As Integer = loc.Y

        ' Keeps the popup 10 pixels inside the primary screen's working area: width 1024, popup
        ' width 200 and x 900 give 1100 > 1014, so x becomes 814.
        If (x + Popup.Width) > (Screen.PrimaryScreen.WorkingArea.Width - 10) Then
            x = Screen.PrimaryScreen.WorkingArea.Width - Popup.Width - 10
        End If

        If (y + Popup.Height) > (Screen.PrimaryScreen.WorkingArea.Height - 10) Then
            y = Screen.PrimaryScreen.WorkingArea.Height - Popup.Height - 10
        End If

        Me.Popup.Location = New Point(x, y)
    End Sub

    Private Sub main_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' Popup sits at a fixed screen point and does not follow the form, so it is hidden on
        ' move.
        If Me.AllowClosePopup Then Me.Popup.Hide()
    End Sub

    Private Sub ComboBox4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.Leave
        If Me.AllowClosePopup Then Me.Popup.Hide()
    End Sub


#End Region

#Region "Сохранение настроек"

    Private Sub ComboBox4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox4.KeyUp
        ' Pending window messages are handled before the filter runs.
        Application.DoEvents()
        CreatePopupList()
    End Sub
#End Region

#Region "Вспомогательные функции"

    ''' <summary>
    ''' For each "As Name" in refText, looks up "Type Name" in SelectedDocument, converts it the way
    ''' CreateCode converts a Type and appends it with End Structure and two markers, then searches
    ''' the added text for further nested types. Built-in names such as Long find no Type block and
    ''' add nothing.
    ''' </summary>
    Private Function SearghLinks(ByVal refText As String) As String
        Dim Mat As Match
        Dim MatColl As MatchCollection = Regex.Matches(refText, "As ([A-Za-z0-9_]+)")
        Dim temp As String = ""

        SearghLinks = ""
        Dim ColletText As String = ""

        For Each Mat In MatColl
            ' ColletText holds everything added so far; a type already present as "Structure Name"
            ' is not added twice.
            If Not Regex.IsMatch(ColletText, "Structure " & Mat.Groups(1).Value) Then
                temp = Regex.Match(SelectedDocument, "Type " & Mat.Groups(1).Value & "[^\r]*\r\n(\s[^\r]+\r\n+)+", RegexOptions.Multiline).Value
                temp = Regex.Replace(temp, "(\ {3}(?!\s*\'))", ChrW(12) & "$1Public ", RegexOptions.Multiline)
                temp = Regex.Replace(temp, "\f(?=\ {4,})", "", RegexOptions.Multiline)
                temp = Regex.Replace(temp, "(\t+)", ChrW(12) & "$1", RegexOptions.Multiline)
                temp = Regex.Replace(temp, "(^[^\r]*)Type", "${1}Structure", RegexOptions.Multiline)

                If temp <> "" Then
                    ' When structures follow the declaration, two leading markers leave an empty
                    ' line before the first one.
                    If SearghLinks = "" AndAlso Me.ToolStripButton9.Checked Then SearghLinks += ChrW(12) & ChrW(12)
                    SearghLinks += temp & ChrW(12) & "End Structure"
                    ' The recursive call gets the whole text built so far and shares ColletText by
                    ' reference, so names found at any depth are checked against it.
                    SearghLinks += ChrW(12) & ChrW(12) & RecursionSearghLinks(SearghLinks, ColletText)
                    ColletText += SearghLinks
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Same lookup as the loop in SearghLinks, run on text that has already been added; CollectText
    ''' is ByRef so its additions reach the caller.
    ''' </summary>
    Private Function RecursionSearghLinks(ByVal tempText As String, ByRef CollectText As String) As String
        Dim Mat As Match
        Dim MatColl As MatchCollection = Regex.Matches(tempText, "As ([A-Za-z0-9_]+)")
        Dim temp As String = ""

        RecursionSearghLinks = ""

        For Each Mat In MatColl
            If Not Regex.IsMatch(CollectText, "Structure " & Mat.Groups(1).Value) Then
                temp = Regex.Match(SelectedDocument, "Type " & Mat.Groups(1).Value & "[^\r]*\r\n(\s[^\r]+\r\n+)+", RegexOptions.Multiline).Value
                temp = Regex.Replace(temp, "(\ {3}(?!\s*\'))", ChrW(12) & "$1Public ", RegexOptions.Multiline)
                temp = Regex.Replace(temp, "\f(?=\ {4,})", "", RegexOptions.Multiline)
                temp = Regex.Replace(temp, "(\t+)", ChrW(12) & "$1", RegexOptions.Multiline)
                temp = Regex.Replace(temp, "(^[^\r]*)Type", "${1}Structure", RegexOptions.Multiline)

                If temp <> "" Then
                    RecursionSearghLinks += temp & ChrW(12) & "End Structure"
                    RecursionSearghLinks += ChrW(12) & ChrW(12) & RecursionSearghLinks(RecursionSearghLinks, CollectText)
                    CollectText += RecursionSearghLinks
                End If
            End If
        Next

    End Function
#End Region

#Region "Обработчики"
    ''' <summary>
    ''' Opens the settings file in the startup folder with auto-save off and makes the Config
    ''' resource active; on an exception it shows a localized message and tries once more, and a
    ''' second failure is rethrown to main_Load.
    ''' </summary>
    Friend Sub CreateXMLres()
        Dim f As Boolean
        Do
            Try
                XMLres = New braroTo.HelperClasses.XMLResource()
                XMLres = New braroTo.HelperClasses.XMLResource(Application.StartupPath)
                XMLres.Search()
                XMLres.AutoSave = False
                XMLres.Create("Config", "Search_API_ConfigFile", "This file is necessary for preservation of your options, do not delete it!", False)
                XMLres.ActiveResourceName = "Config"

            Catch ex As Exception
                MsgBox(Res.GetString("5", Lang_G), MsgBoxStyle.Exclamation)
                If Not f Then
                    f = True
                    ' The first failure sets f and restarts the loop; Exit Do ends it after a
                    ' successful pass.
                    Continue Do
                Else
                    Throw
                End If
            End Try
            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Markers become newlines. With ToolStripButton4 checked the clipboard is replaced; otherwise
    ''' Text is appended after a blank line, so "A" on the clipboard plus "B" gives "A", an empty
    ''' line, then "B", and an empty clipboard gives two leading newlines.
    ''' </summary>
    Private Sub AddInClipboard(ByVal Text As String)
        Text = Regex.Replace(Text, ChrW(12), vbNewLine)
        If Me.ToolStripButton4.Checked Then
            Clipboard.Clear()
            Clipboard.SetText(Text)

        Else
            If Not Clipboard.ContainsText Then Clipboard.Clear()
            Dim s As String = Clipboard.GetText()
            s += vbNewLine & vbNewLine & Text
            Clipboard.SetText(s)

        End If
    End Sub

    Private Sub Languages(ByVal Language As String)
        Dim selLang As String
        selLang = Language
        ' An empty or blank name falls back to the first word of the current culture's English
        ' name, so "English (United States)" gives English.
        If selLang Is Nothing OrElse Trim(selLang).Length = 0 Then
            selLang = Regex.Match(Application.CurrentCulture.EnglishName, "^\w+").Value
        End If

        Res.LinkResourceFile = selLang

        'Меню GUI
        Dim j As Integer
        MenuStrip1.Items(0).Text = Res.GetString("1", Lang_M)
        MenuStrip1.Items(1).Text = Res.GetString("2")
        MenuStrip1.Items(2).Text = Res.GetString("7")
        Me.ToolStripMenuItem2.Text = Res.GetString("4") & "..."
        Me.ToolStripMenuItem3.Text = Res.GetString("5") & "..."
        Me.ToolStripMenuItem4.Text = Res.GetString("8")
        Me.ToolStripMenuItem6.Text = Res.GetString("6")
        Me.ToolStripMenuItem7.Text = Res.GetString("9")
        Me.ToolStripMenuItem9.Text = Res.GetString("3")

        'Тултипы
        Me.ToolStripButton1.ToolTipText = Res.GetString("1", Lang_TT)
        Me.ToolStripButton2.ToolTipText = Res.GetString("2")
        Me.ToolStripButton3.ToolTipText = Res.GetString("3")
        Me.ToolStripButton4.ToolTipText = Res.GetString("4")
        Me.ToolStripButton5.ToolTipText = Res.GetString("5")
        Me.ToolStripButton6.ToolTipText = Res.GetString("6")
        Me.ToolStripButton7.ToolTipText = Res.GetString("7")
        Me.ToolStripButton8.ToolTipText = Res.GetString("8")
        Me.ToolStripButton9.ToolTipText = Res.GetString("9")
        Me.ToolStripComboBox1.ToolTipText = Res.GetString("10")

        'Статус бар
        ' Read before the list refill below, which writes them into the status bar.
        Lang.AllSearched = Res.GetString("10", Lang_G)
        Lang.FoundOnFilter = Res.GetString("11")

        'Комбобокс
        j = Me.ToolStripComboBox1.SelectedIndex
        With Me.ToolStripComboBox1
            .BeginUpdate()
            With .Items
                .Clear()
                .Add(Res.GetString("8", Lang_G))
                .Add(Res.GetString("9"))
            End With
            .SelectedIndex = j
            .EndUpdate()
        End With

        'Надписи
        Me.Label1.Text = Res.GetString("1", Lang_G)
        Me.Label2.Text = Res.GetString("2")
        Me.GroupBox1.Text = Res.GetString("3")
        Me.GroupBox2.Text = Res.GetString("6")
        Me.GroupBox3.Text = Res.GetString("7")

        'ContextMenu
        Me.ToolStripMenuItem10.Text = Res.GetString("10", Lang_M)
        Me.ToolStripMenuItem11.Text = Res.GetString("11")
        Me.ToolStripMenuItem12.Text = Res.GetString("12")
        ' The context menu exit item shares the main exit item's handler, so it copies that label.
        Me.ToolStripMenuItem13.Text = Me.ToolStripMenuItem4.Text
    End Sub

    Private Sub RichTextBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox1.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' Opens the context menu at the click point relative to RichTextBox1.
            Me.ContextMenuStrip1.Show(Me.RichTextBox1, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' Writes the first embedded API text to a .txt file the user picks; Using closes the writer.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim fs As New SaveFileDialog
        With fs
            .AddExtension = True
            .CheckFileExists = False
            .CheckPathExists = True
            .DefaultExt = "txt"
            .FileName = "API_Microsoft.txt"
            .Filter = "Текстовый документ (*.txt)|*.txt"
            .FilterIndex = 0
            If fs.ShowDialog() = DialogResult.OK Then
                Using sr As New System.IO.StreamWriter(fs.FileName)
                    sr.Write(My.Resources.API_Microsoft)
                    sr.Flush()
                End Using
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same export for the second embedded API text.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Dim fs As New SaveFileDialog
        With fs
            .AddExtension = True
            .CheckFileExists = False
            .CheckPathExists = True
            .DefaultExt = "txt"
            .FileName = "API_Desaware.txt"
            .Filter = "Текстовый документ (*.txt)|*.txt"
            .FilterIndex = 0
            If fs.ShowDialog() = DialogResult.OK Then
                Using sr As New System.IO.StreamWriter(fs.FileName)
                    sr.Write(My.Resources.API_Desaware)
                    sr.Flush()

                End Using
            End If
        End With
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click, ToolStripMenuItem13.Click
        ' Both exit items close the form, which goes through FormClosing and saves the settings.
        Me.Close()
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        Dim fo As New FontDialog
        With fo
            .AllowVectorFonts = True
            .AllowVerticalFonts = True
            ' The dialog starts from the current font; on OK the view is rebuilt, because the font
            ' name and size go into the RTF header.
            .Font = fontRTB
            .ShowColor = False
            .ShowEffects = False
            If .ShowDialog() = DialogResult.OK Then
                fontRTB = .Font
                CreateCode()
            End If
        End With
    End Sub

    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        ' UCase makes the language name comparison case-insensitive; the branches differ only in
        ' the script of one dialog argument. The dialog opens modeless.
        If UCase(Res.SelectedNameLanguage) = "RUSSIAN" Then
            Dim ab As New braroTo.Dialogs.About(Res.GetString("1", "ABOUT"), Res.GetString("2"), Res.GetString("3"), Res.GetString("6"), Res.GetString("5"), "Петров Пётр Петрович", Application.ProductVersion, BuildDate, Res.GetString("4"), "author@mail.example", "software.example")
            ab.Show()

        Else
            Dim ab As New braroTo.Dialogs.About(Res.GetString("1", "ABOUT"), Res.GetString("2"), Res.GetString("3"), Res.GetString("6"), Res.GetString("5"), "Petrov Petr Petrovich", Application.ProductVersion, BuildDate, Res.GetString("4"), "author@mail.example", "software.example")
            ab.Show()

        End If
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click, ToolStripMenuItem10.Click
        ' Markers are removed from SelectedType itself, so later copies get the same text.
        SelectedType = Regex.Replace(SelectedType, ChrW(12), "")
        AddInClipboard(SelectedType)
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click, ToolStripMenuItem11.Click
        ' RichTextBox1.Text is the shown plain text, including linked structures and comments as
        ' the options left them.
        AddInClipboard(Me.RichTextBox1.Text)
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click, ToolStripMenuItem12.Click
        If Me.RichTextBox1.SelectedText = "" Then Exit Sub

        AddInClipboard(Me.RichTextBox1.SelectedText)
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        Clipboard.Clear()
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        ' Case sensitivity changes both the lookup and the name filter, so both are rebuilt.
        CreateCode()
        CreatePopupList()
    End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        Me.RichTextBox1.WordWrap = Me.ToolStripButton7.Checked
        CreateCode()
    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        CreateCode()
    End Sub

    Private Sub ToolStripButton9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        CreateCode()
    End Sub

    Private Sub ToolStripMenuItem7_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.DropDownOpened
        Dim menu As ToolStripMenuItem
        For Each menu In ToolStripMenuItem7.DropDown.Items
            ' Ticks only the item whose text exactly equals the current language name.
            menu.Checked = (menu.Text = Res.SelectedNameLanguage)
        Next
    End Sub

#End Region

End Class
