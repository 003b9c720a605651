Imports Search_API
Imports System.Linq

''' <summary>
''' Drives the main window of a declaration generator through its own controls and checks what it
''' produces. Each test opens a fresh form with OpenMain, sets a kind and a name through ShowCode or
''' toolbar items, then reads the result from RichTextBox1, the clipboard or the status labels, and
''' closes the form in Finally. OpenMain deletes Config.xml unless told to keep it, so each test
''' starts from the default settings. The settings test relies on that order: one form is closed to
''' save, and a second is opened with KeepSettings True. The tests share the clipboard, the settings
''' file and the language folder of the whole process.
''' </summary>
Public Class SearchAPITests

    ''' <summary>
    ''' Starts the main window as the program does. The program reads its language files and
    ''' keeps its settings beside the program that runs it, here the test host.
    ''' </summary>
    Friend Shared Function OpenMain(Optional ByVal KeepSettings As Boolean = False) As main
        ' Application.StartupPath is the test host's folder, not this assembly's output folder, so
        ' the language files are copied from BaseDirectory to where the program reads them.
        Dim Dir As String = IO.Path.Combine(Application.StartupPath, "Language")
        IO.Directory.CreateDirectory(Dir)
        For Each File As String In IO.Directory.GetFiles(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Language"))
            Dim Target As String = IO.Path.Combine(Dir, IO.Path.GetFileName(File))
            ' A file is copied only when it is missing or its length differs, so a changed file of
            ' equal length keeps its old copy.
            If Not IO.File.Exists(Target) OrElse New IO.FileInfo(Target).Length <> New IO.FileInfo(File).Length Then IO.File.Copy(File, Target, True)
        Next
        ' File.Delete does not throw when the file is absent, so the first run needs no check.
        If Not KeepSettings Then IO.File.Delete(IO.Path.Combine(Application.StartupPath, "Config.xml"))
        Dim Form As New main()
        Form.Show()
        ' Handles the messages queued by Show before any test touches a control.
        Application.DoEvents()
        Return Form
    End Function

    ''' <summary>
    ''' The kind is set before the name and the text is read at once, so the form must rebuild
    ''' RichTextBox1 synchronously from these property changes.
    ''' </summary>
    Private Shared Function ShowCode(ByVal Form As main, ByVal Kind As Integer, ByVal Name As String) As String
        Form.ComboBox1.SelectedIndex = Kind
        Form.ComboBox4.Text = Name
        Return Form.RichTextBox1.Text
    End Function

    <Fact>
    Public Sub ChosenFunction_BecomesCodeWithItsStructure()
        Dim Form As main = OpenMain()
        Try
            ' Index 0 puts structures before the Declare, which the RECT assertion below relies
            ' on.
            Form.ToolStripComboBox1.SelectedIndex = 0
            Dim Code As String = ShowCode(Form, 0, "GetWindowRect")
            Assert.Contains("Declare Auto Function GetWindowRect Lib ""user32"" Alias ""GetWindowRect"" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer", Code)
            Assert.Contains("Structure RECT" & vbLf & "  Public Left As Integer" & vbLf, Code)
            ' The assertions together require the structure's whole block, not just its first
            ' field.
            Assert.Contains("End Structure", Code)
            ' A later parameter As Any gets its marshalling attribute.
            Assert.Contains(", <MarshalAs(UnmanagedType.AsAny)> ByRef Source As Object,", ShowCode(Form, 1, "CopyMemory"))
            ' A typed bracket is taken as text.
            Assert.Equal("", ShowCode(Form, 0, "GetWindowRect(").Trim())
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ContextMenu_CopiesDeclarationAndAllCode()
        Dim Form As main = OpenMain()
        Try
            Form.ToolStripButton4.Checked = True
            ShowCode(Form, 3, "WM_CLOSE")
            Form.ToolStripMenuItem10.PerformClick()
            ' Item 10 copies only the declaration line, ending in vbCrLf; item 11 copies the whole
            ' box.
            Assert.Equal("Const WM_CLOSE = &H10" & vbCrLf, Clipboard.GetText())
            Form.ToolStripMenuItem11.PerformClick()
            Assert.Equal(Form.RichTextBox1.Text, Clipboard.GetText())
            Form.ToolStripMenuItem13.PerformClick()
            ' The Exit item only hides the form here, so Close in Finally still runs on a live
            ' form.
            Assert.False(Form.Visible)
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IgnoreCase_FindsNameTypedInOtherCase()
        Dim Form As main = OpenMain()
        Try
            Form.ToolStripButton6.Checked = False
            ' Without items the box keeps the text as typed.
            Form.ComboBox4.Items.Clear()
            ' With matching case-sensitive, the lowercase name finds nothing.
            Assert.DoesNotContain("GetTickCount", ShowCode(Form, 0, "gettickcount"))
            ' The click turns Checked on and rebuilds the code with the same typed text.
            Form.ToolStripButton6.PerformClick()
            Assert.True(Form.ToolStripButton6.Checked)
            Assert.Contains("GetTickCount", Form.RichTextBox1.Text)
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NameBox_FiltersThePopupByTheTypedPrefix()
        Dim Form As main = OpenMain()
        Try
            Form.ToolStripComboBox1.SelectedIndex = 0
            Form.ComboBox4.Focus()
            Application.DoEvents()
            ' Setting Text alone does not filter; the key event sent next does. The status label
            ' then ends with the match count, 1 for "GetWindowR" in list 0.
            Form.ComboBox4.Text = "GetWindowR"
            Mouse.Key(Form.ComboBox4, Keys.R)
            Assert.EndsWith(": 1", Form.ToolStripStatusLabel2.Text)
            Form.ComboBox4.Text = "GetWindow["
            ' "[" is matched literally, so the count is 0 instead of an error.
            Mouse.Key(Form.ComboBox4, Keys.OemOpenBrackets)
            Assert.EndsWith(": 0", Form.ToolStripStatusLabel2.Text)
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EmptyParameterList_GetsNoByRef()
        Dim Form As main = OpenMain()
        Try
            Assert.Contains("Alias ""GetTickCount"" () As Integer", ShowCode(Form, 0, "GetTickCount"))
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StructureLookup_BringsNestedTypesOnceEach()
        Dim Form As main = OpenMain()
        Try
            ' List 1 holds InvertRect, whose RECTL nests POINTL twice; each structure must still
            ' be emitted once.
            Form.ToolStripComboBox1.SelectedIndex = 1
            Dim Code As String = ShowCode(Form, 0, "InvertRect")
            Assert.Equal(1, Text.RegularExpressions.Regex.Matches(Code, "Structure RECTL").Count)
            Assert.Equal(1, Text.RegularExpressions.Regex.Matches(Code, "Structure POINTL").Count)
            Assert.Contains("Public TopLeft As POINTL", Code)
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Charset_IsWrittenAfterDeclare()
        Dim Form As main = OpenMain()
        Try
            ' Charset index 2 writes Unicode after Declare.
            Form.ComboBox2.SelectedIndex = 2
            Assert.Contains("Declare Unicode Sub Sleep Lib", ShowCode(Form, 1, "Sleep"))
            ' With the structures first, the Declare follows a line marker and still gets it.
            Form.ToolStripComboBox1.SelectedIndex = 0
            ShowCode(Form, 0, "GetWindowPlacement")
            ' One click turns ToolStripButton9 off and rebuilds the code, and the assertion shows
            ' Unicode survives the line marker before the Declare.
            Form.ToolStripButton9.PerformClick()
            Assert.False(Form.ToolStripButton9.Checked)
            Assert.Contains("Declare Unicode Function GetWindowPlacement Lib", Form.RichTextBox1.Text)
            ' Structures take no charset, and the choice is closed to them.
            Form.ComboBox1.SelectedIndex = 2
            Assert.False(Form.ComboBox2.Enabled)
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WordWrapAndFont_ComeBackFromTheSettingsFile()
        Dim Form As main = OpenMain()
        ' Unchecked, then two clicks, ends unchecked through the click handler, which is the path
        ' a user takes.
        Form.ToolStripButton7.Checked = False
        Form.ToolStripButton7.PerformClick()
        Form.ToolStripButton7.PerformClick()
        Assert.False(Form.RichTextBox1.WordWrap)
        ' The font is held in a private field, so reflection is the only way to set and read it.
        Dim Field As Reflection.FieldInfo = GetType(main).GetField("fontRTB", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Field.SetValue(Form, New Font("DejaVu Sans Mono", 12.5!, FontStyle.Bold))
        ' The reopened form is expected to show these values, so closing must write them to
        ' Config.xml.
        Form.Close()

        Form = OpenMain(True)
        Try
            Assert.False(Form.ToolStripButton7.Checked)
            Assert.False(Form.RichTextBox1.WordWrap)
            Dim Saved As Font = CType(Field.GetValue(Form), Font)
            Assert.Equal("DejaVu Sans Mono", Saved.Name)
            Assert.Equal(12.5!, Saved.Size)
            Assert.Equal(FontStyle.Bold, Saved.Style)
            ' The selection font proves the saved font is applied to the text, not only stored.
            Form.RichTextBox1.Select(0, 1)
            Assert.Equal("DejaVu Sans Mono", Form.RichTextBox1.SelectionFont.Name)
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LanguageSwitch_RenamesMenusAndStatusBar()
        Dim Form As main = OpenMain()
        Try
            ' Items are found by their current Text, and the status prefix changes with the
            ' language.
            Dim English As ToolStripItem = Form.ToolStripMenuItem7.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "English")
            English.PerformClick()
            Assert.Equal("File", Form.MenuStrip1.Items(0).Text)
            Assert.Equal("Exit", Form.ToolStripMenuItem13.Text)
            Assert.StartsWith("Found: ", Form.ToolStripStatusLabel1.Text)
            Dim Russian As ToolStripItem = Form.ToolStripMenuItem7.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Russian")
            Russian.PerformClick()
            Assert.Equal("Файл", Form.MenuStrip1.Items(0).Text)
            Assert.StartsWith("Найдено: ", Form.ToolStripStatusLabel1.Text)
        Finally
            Form.Close()
        End Try
    End Sub

End Class
