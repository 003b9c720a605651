' Shows the machine's drives and folders in a tree that loads each level only when it is expanded.
' Load reads Explorer's hidden-file setting into SearchHidden, then InitAllDrives adds one node
' per logical drive and gives it an empty-text child when it has a visible subfolder, so the tree
' shows an expand button. BeforeExpand swaps that placeholder for the real subfolders, each seeded
' with its own placeholder. CorrectPath turns a node's display path into a file-system path for
' each directory call. Listing failures go out through ErrorProvaider, plus a message box when
' ShowErrorMessage is set, and selections go out through NodeSelect.
Option Strict On
Imports braroTo.Win32
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Windows.Forms

    <System.ComponentModel.DefaultEvent("NodeSelect")> Public Class FoldersView

        Public Sub New()
            MyBase.New()

            'Chiamata richiesta da Progettazione Windows Form.
            InitializeComponent()

            _SelectedForeColor = Color.Black
            _ShowErrorMsg = False
            ' Blank placeholders: removable, fixed, CD-ROM, network, folder, open folder.
            For I As Integer = 1 To 6
                ' Index order matters: InitAllDrives assigns 0 to removable, 1 to fixed, 2 to
                ' CD-ROM and 3 to network drives, so real icons must replace these slots at the
                ' same positions.
                ImageList1.Images.Add(New Bitmap(16, 16))
            Next

        End Sub

        Public Delegate Sub ErrorProvaiderEventHandler(ByVal sender As Object, ByVal e As Exception)
        ''' <summary>
        ''' Raised with the exception when a folder can't be listed during an expand or a select,
        ''' before any message box is shown.
        ''' </summary>
        Public Event ErrorProvaider As ErrorProvaiderEventHandler
        Public Delegate Sub NodeSelectEventHandler(ByVal sender As Object, ByVal e As TreeNode)
        ''' <summary>
        ''' Raised from AfterSelect with the newly selected node, including the first drive, which
        ''' is selected during Load.
        ''' </summary>
        Public Event NodeSelect As NodeSelectEventHandler

        Dim _CursorColor As Color, _SelectedForeColor As Color, _ShowErrorMsg As Boolean


        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> Public Event ChangeBackLinerGradientSolid As EventHandler

        ''' <summary>
        ''' Keeps the tree filling the whole client area, so the control shows only the tree.
        ''' </summary>
        Private Sub FoldersView_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
            TreeView1.Left = 0
            TreeView1.Top = 0
            TreeView1.Width = CInt(Me.ClientSize.Width - 0)
            TreeView1.Height = CInt(Me.ClientSize.Height - 0)
        End Sub

        ''' <summary>
        ''' True only when Explorer is set to show both hidden and protected system files; it is
        ''' read once at Load, so later changes to that setting are not picked up.
        ''' </summary>
        Private SearchHidden As Boolean
        Private tempAttributes As FileAttributes

        Private Sub FoldersView_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' The test below treats a missing key, a Hidden value of 2 or a ShowSuperHidden value
            ' of 0 as hiding, and missing values default to exactly those numbers, so only a key
            ' with both values set otherwise turns SearchHidden on.
            Dim baseReg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced")
            'Check the visibility-status of hidden files
            If baseReg Is Nothing OrElse Convert.ToInt32(baseReg.GetValue("Hidden", 2)) = 2 OrElse Convert.ToInt32(baseReg.GetValue("ShowSuperHidden", 0)) = 0 Then
                SearchHidden = False
            Else
                SearchHidden = True
            End If
            ' Drives are added only after SearchHidden is known, because the placeholder test in
            ' InitAllDrives goes through UseFilter.
            InitAllDrives()
        End Sub

        ''' <summary>
        ''' Adds one top-level node per logical drive, in the order Directory.GetLogicalDrives
        ''' returns them, then selects the first node.
        ''' </summary>
        Private Sub InitAllDrives()
            Dim Drives As String(), drive As String, newNode As TreeNode
            Dim I As Integer
            Dim shfi As New shFileInfo
            Drives = Directory.GetLogicalDrives
            For Each Driv As String In Drives
                drive = Driv
                Dim Kind As Integer
                If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                    ' The shell call is expected to fill shfi.szDisplayName, and GetDriveType
                    ' returns a kind that is matched against DriveType below.
                    Call Declarations.SHGetFileInfo(drive, 0, shfi, Marshal.SizeOf(GetType(shFileInfo)), 17153)
                    Kind = Declarations.GetDriveType(drive)
                Else
                    ' shell32 and kernel32 are there on Windows alone.
                    shfi.szDisplayName = drive
                    Kind = New DriveInfo(drive).DriveType
                End If
                Dim g As Graphics = Me.CreateGraphics()
                ' On Windows the node text is the shell display name rather than the raw root, so
                ' every descendant's FullPath starts with it and must pass through CorrectPath.
                newNode = Me.TreeView1.Nodes.Add(shfi.szDisplayName)
                ' An IOException, such as one from a drive with no media, leaves the drive listed
                ' without a placeholder, so it shows no expand button.
                Try
                    Dim TrueDirectories As String() = Directory.GetDirectories(drive)
                    Dim tempDirectory As DirectoryInfo
                    For I = 0 To TrueDirectories.Length - 1
                        tempDirectory = New DirectoryInfo(TrueDirectories(I))
                        ' One subfolder that passes the filter is enough; the empty-text child
                        ' only makes the node expandable, and BeforeExpand recognises it by its
                        ' empty text.
                        If UseFilter(tempDirectory.Attributes) Then
                            newNode.Nodes.Add("")
                            Exit For
                        End If
                    Next
                Catch ex As IOException
                End Try
                ' Drive kinds other than the four handled keep the node's default image settings.
                Select Case Kind
                    Case DriveType.Removable
                        newNode.ImageIndex = 0
                        newNode.SelectedImageIndex = 0
                    Case DriveType.Fixed
                        newNode.ImageIndex = 1
                        newNode.SelectedImageIndex = 1
                    Case DriveType.Network
                        newNode.ImageIndex = 3
                        newNode.SelectedImageIndex = 3
                    Case DriveType.CDRom
                        newNode.ImageIndex = 2
                        newNode.SelectedImageIndex = 2
                    Case Else
                End Select
            Next
            ' Selecting node 0 raises AfterSelect, and so NodeSelect, while the control is still
            ' loading.
            TreeView1.SelectedNode = TreeView1.Nodes(0)
        End Sub

        ''' <summary>
        ''' Returns True when a folder should be shown. With SearchHidden on, every folder passes;
        ''' otherwise a folder that is only System and Directory, for example, still passes.
        ''' </summary>
        Private Function UseFilter(ByVal Attributes As FileAttributes) As Boolean
            If SearchHidden Then Return True
            ' Only the Hidden, System and Directory bits are compared, so folders that are
            ' Hidden+Directory or Hidden+System+Directory are filtered out whatever other flags
            ' they carry.
            Select Case Attributes And (FileAttributes.Hidden Or FileAttributes.System Or FileAttributes.Directory)
                Case FileAttributes.Hidden Or FileAttributes.Directory, FileAttributes.Hidden Or FileAttributes.System Or FileAttributes.Directory
                    Return False
                Case Else
                    Return True
            End Select
        End Function

        Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
            ' Any mouse button selects the node under the pointer, so a right-click also changes
            ' the selection and raises NodeSelect; a click on empty space changes nothing.
            Dim selNode As TreeNode = TreeView1.GetNodeAt(e.X, e.Y)
            If Not selNode Is Nothing Then TreeView1.SelectedNode = selNode
        End Sub

        ''' <summary>
        ''' This property and the others down to BackgroundImage are hidden from the designer and
        ''' the code editor; each getter returns a fixed value and each setter discards what it is
        ''' given.
        ''' </summary>
        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), ComponentModel.Browsable(False)> _
        Public Shadows Property AutoScroll() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), ComponentModel.Browsable(False)> _
        Public Shadows Property AutoScrollMargin() As Size
            Get
            End Get
            Set(ByVal value As Size)

            End Set
        End Property

        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), ComponentModel.Browsable(False)> _
        Public Shadows Property AutoScrollMinSize() As Size
            Get
            End Get
            Set(ByVal value As Size)

            End Set
        End Property

        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), ComponentModel.Browsable(False)> _
        Public Overloads Property DockPadding() As DockStyle
            Get
                Return DockStyle.Bottom
            End Get
            Set(ByVal value As DockStyle)

            End Set
        End Property

        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), ComponentModel.Browsable(False)> _
        Public Shadows Property ImeMode() As ImeMode
            Get
                Return ImeMode.Alpha
            End Get
            Set(ByVal value As ImeMode)

            End Set
        End Property

        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), ComponentModel.Browsable(False)> _
        Public Shadows Property AllowDrop() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        <ComponentModel.Browsable(False), ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
        Public Property BackgroundImageEnabled() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property
        <ComponentModel.Browsable(False), ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
        Public Overloads Property BackgroundImage() As Image
            Get
                Return Nothing
            End Get
            Set(ByVal Value As Image)

            End Set
        End Property

        Private Sub FoldersView_BackColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.BackColorChanged
            ' Colour and font changes on the control are copied to the tree, because the tree
            ' covers the whole surface.
            TreeView1.BackColor = MyBase.BackColor
        End Sub

        Private Sub FoldersView_ForeColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.ForeColorChanged
            TreeView1.ForeColor = MyBase.ForeColor
        End Sub

        Private Sub FoldersView_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FontChanged
            TreeView1.Font = MyBase.Font
        End Sub
        ''' <summary>
        ''' Passes straight through to the base; the visible change comes from the BackColorChanged
        ''' handler copying the colour to the tree.
        ''' </summary>
        Public Overloads Overrides Property BackColor() As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal Value As Color)
                MyBase.BackColor = Value
            End Set
        End Property

        <ComponentModel.Browsable(False)> Public ReadOnly Property GetFullPath() As String
            Get
                ' Assumes a node is selected, which Load ensures by selecting the first drive; the
                ' result is the file-system path after CorrectPath, such as C:\Windows.
                Return CorrectPath(TreeView1.SelectedNode.FullPath)
            End Get
        End Property

        <ComponentModel.Browsable(False)> Public ReadOnly Property GetFolderName() As String
            Get
                ' Returns the node text alone, which for a drive node is its display name rather
                ' than a path.
                Return TreeView1.SelectedNode.Text
            End Get
        End Property

        <ComponentModel.Browsable(False)> Public ReadOnly Property RefTreeView() As TreeView
            Get
                ' Exposes the inner tree itself, so callers can change nodes outside the
                ' lazy-loading scheme.
                Return TreeView1
            End Get
        End Property

        <ComponentModel.DefaultValue(False)> Public Property ShowErrorMessage() As Boolean
            Get
                Return _ShowErrorMsg
            End Get
            Set(ByVal value As Boolean)
                _ShowErrorMsg = value
            End Set
        End Property

        ''' <summary>
        ''' Lists the folder first; on failure the error is reported and the expansion is cancelled,
        ''' so an unreadable folder stays collapsed with its placeholder.
        ''' </summary>
        Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
            Dim dirs As String()
            Try
                dirs = Directory.GetDirectories(CorrectPath(e.Node.FullPath))
            Catch exp As Exception
                RaiseEvent ErrorProvaider(Me, exp)
                If _ShowErrorMsg Then MsgBox(exp.Message, MsgBoxStyle.Exclamation)
                e.Cancel = True
                Exit Sub
            End Try
            ' A non-empty first child means an earlier expansion already filled this node, so the
            ' listing is not repeated.
            If e.Node.Nodes(0).Text <> "" Then Exit Sub
            Dim Dir As String
            For Each Dir In dirs
                Dim Dir2 As New DirectoryInfo(Dir)
                If UseFilter(Dir2.Attributes) Then
                    ' The placeholder is removed only once a folder passes the filter; this test
                    ' runs on each pass but matches only the first time, because the first added
                    ' child has a name.
                    If e.Node.Nodes(0).Text = "" Then e.Node.Nodes(0).Remove()
                    ' Path.GetFileName of a directory path gives its last segment, so the node
                    ' text is the folder name and FullPath stays a backslash-joined chain.
                    Dim newNode As TreeNode = e.Node.Nodes.Add(Path.GetFileName(Dir))
                    ' A child gets a placeholder if it has any subfolder, hidden or not, whereas
                    ' the drive scan applies the filter. A child that can't be read gets none.
                    Try
                        If Directory.GetDirectories(Dir).Length > 0 Then
                            newNode.Nodes.Add("")
                        End If
                    Catch exp As Exception
                    End Try
                End If
            Next
        End Sub

        Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
            RaiseEvent NodeSelect(Me, e.Node)
        End Sub

        ''' <summary>
        ''' Turns a tree FullPath into a path the file system accepts. On Windows the display name
        ''' before the first backslash becomes the drive letter: for Data (C:)\Windows the letter
        ''' match gives C:, the pattern matches Data (C:) from the start through the two non-word
        ''' characters " (", the letter and ":)", and the result is C:\Windows.
        ''' </summary>
        Private Function CorrectPath(ByVal Path As String) As String
            Dim tempPath As String
            ' Off Windows the path has no drive letter: only the separators change, and the root's
            ' own "/" stands for the first one ("/\usr" is "/usr").
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return Path.Replace("\", "/").Replace("//", "/")
            Dim RegexObj As New System.Text.RegularExpressions.Regex("^(.*?)\W\W(.?)(:.)*")
            ' Takes the first character that is followed by a colon anywhere in the path.
            tempPath = System.Text.RegularExpressions.Regex.Match(Path, ".:").Value
            tempPath = RegexObj.Replace(Path, tempPath)
            ' A drive node alone yields just C:, so a backslash is added to make it the drive root
            ' C:\ rather than the current directory on that drive.
            If tempPath.Length = 2 Then tempPath = tempPath & "\"
            Return tempPath
        End Function

        ''' <summary>
        ''' Probes the folder before selection so an unreadable one is reported, but this handler
        ''' does not set e.Cancel, so the selection still goes ahead and NodeSelect fires.
        ''' </summary>
        Private Sub TreeView1_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect
            Try
                Directory.GetDirectories(CorrectPath(e.Node.FullPath))
            Catch exp As Exception
                RaiseEvent ErrorProvaider(Me, exp)
                If _ShowErrorMsg Then MsgBox(exp.Message, MsgBoxStyle.Exclamation)
                Exit Sub
            End Try
        End Sub

    End Class

End Namespace
