''' <summary>
''' The library's example: one form that creates braroTo's parts and sets them going.
''' </summary>
Public Class ExampleForm
    Inherits Form

    Private WithEvents AboutButton As New Button
    Private WithEvents PlainButton As New braroTo.Windows.Forms.Button
    Private TriggerButton As New braroTo.Windows.Forms.Button
    Private Numeric As New braroTo.Windows.Forms.NumericUpDown
    Private Progress As New braroTo.Windows.Forms.ProgressBar
    Private Check As New braroTo.Windows.Forms.CheckBox
    Private Group As New braroTo.Windows.Forms.GroupBoxCheckable
    Private Info As New braroTo.Windows.Forms.InformationField
    Private Combo As New braroTo.Windows.Forms.ComboBoxEx
    Private Wait As New braroTo.Windows.Forms.WaitProgress
    Private TextLight As New braroTo.Windows.Forms.TextBoxLight
    Private WithEvents FormButton As New Button
    Private WithEvents MenuLabel As New Label
    Private Menu As New braroTo.sydarioContextMenu.ContextMenu
    Private Tip As braroTo.Windows.Forms.ToolTip
    Private Grid As New braroTo.Windows.Forms.Properties
    Private Folders As New braroTo.Windows.Forms.FoldersView
    Private WithEvents SoundButton As New Button
    Private WithEvents BugButton As New Button
    Private Sound As braroTo.HelperClasses.DXSound

    ''' <summary>
    ''' Positions are client-area pixels in a 640 by 480 area, laid out in rows: buttons at y 10 and
    ''' 45, the smaller controls from y 80, the menu label at 185, and the property grid, folder
    ''' view and sound buttons from 235.
    ''' </summary>
    Public Sub New()
        Text = "braroTo example"
        ClientSize = New Size(640, 480)
        AboutButton.Text = "About..."
        AboutButton.SetBounds(10, 10, 100, 25)
        Controls.Add(AboutButton)

        PlainButton.Text = "Advance"
        PlainButton.SetBounds(10, 45, 100, 25)
        TriggerButton.Text = "Trigger"
        TriggerButton.Trigger = True
        TriggerButton.SetBounds(120, 45, 100, 25)
        Numeric.SetBounds(230, 45, 60, 20)
        Progress.SetBounds(300, 45, 200, 20)
        Progress.RefreshInterval = 3
        Controls.AddRange(New Control() {PlainButton, TriggerButton, Numeric, Progress})

        Check.Text = "Check box"
        Check.SetBounds(10, 80, 110, 20)
        Group.Text = "Checkable group"
        Group.SetBounds(10, 105, 200, 70)
        Info.TitleText = "Information"
        Info.Text = "A field with a title"
        Info.SetBounds(220, 80, 140, 58)
        Combo.SetBounds(370, 80, 130, 21)
        Combo.Items.Add("Red", Color.Red)
        Combo.Items.Add("Green", Color.Green)
        Combo.Items.Add("Picture", New Bitmap(25, 10))
        ' Index 0 is the first item added, so the box opens on "Red".
        Combo.SelectedIndex = 0
        Wait.SetBounds(370, 110, 70, 18)
        Wait.Start()
        TextLight.Text = "Light text box"
        TextLight.SetBounds(220, 145, 140, 20)
        FormButton.Text = "Borderless form"
        FormButton.SetBounds(370, 140, 130, 25)
        Controls.AddRange(New Control() {Check, Group, Info, Combo, Wait, TextLight, FormButton})

        MenuLabel.Text = "Right-click here for the menu; rest the mouse here for a tip."
        MenuLabel.BorderStyle = BorderStyle.FixedSingle
        MenuLabel.SetBounds(10, 185, 490, 40)
        Controls.Add(MenuLabel)
        Menu.MenuItems.Items.Add("Say hello", Sub() MenuLabel.Text = "Hello from the menu.")
        ' PopupWindow draws an item whose text is "-" as a separator line, which never gets a
        ' highlight and never raises OnFocused.
        Menu.MenuItems.Items.Add("-")
        Menu.MenuItems.Items.Add("Checkable", False)
        Dim More As New braroTo.sydarioContextMenu.MenuItem("More")
        ' Giving an item a ParentMenu makes PopupWindow draw its arrow and, after the hover delay,
        ' open that menu.
        More.ParentMenu = New braroTo.sydarioContextMenu.ContextMenu
        More.ParentMenu.MenuItems.Items.Add("From the submenu", Sub() MenuLabel.Text = "Hello from the submenu.")
        Menu.MenuItems.Items.Add(More)
        ' The tip is tied to MenuLabel here, and the label's MouseEnter and MouseLeave handlers
        ' show and close it.
        Tip = New braroTo.Windows.Forms.ToolTip(MenuLabel)
        Tip.Text = "A braroTo tooltip"
        Tip.DelayShowToolTip = 5

        Grid.SetBounds(10, 235, 300, 130)
        Grid.LabelEdit = True
        ' Each Add picks its editor by overload: Boolean gives ComboBox, an index with a list
        ' gives ComboBoxList, String gives TextBox, and the four-integer form gives NumericUpDown
        ' with limits 0 and 10, which are not checked against 5.
        Grid.Items.Add("Yes/no", True, False)
        Grid.Items.Add("List", 0, New String() {"One", "Two", "Three"}, 0)
        Grid.Items.Add("Text", "Some text", "")
        Grid.Items.Add("Number", 5, 0, 10, 0)
        ' The Colour row must pass a default because that overload has no Optional default, and
        ' the Font row uses the form's own font as both value and default.
        Grid.Items.Add("Colour", Color.SteelBlue, Color.Black)
        Grid.Items.Add("Font", Font, Font)
        ' The Image overload leaves DefaultValue as Nothing.
        Grid.Items.Add("Image", New Bitmap(16, 16))
        Controls.Add(Grid)

        Folders.SetBounds(320, 235, 180, 130)
        SoundButton.Text = "Play a sound"
        SoundButton.SetBounds(510, 235, 120, 25)
        BugButton.Text = "Report an error"
        BugButton.SetBounds(510, 265, 120, 25)
        Controls.AddRange(New Control() {Folders, SoundButton, BugButton})
        ' The silent WAV files beside the example; DirectSound here is a silent stand-in.
        Sound = New braroTo.HelperClasses.DXSound(Me, IO.Path.Combine(Application.StartupPath, "Sounds"))
        Sound.Search()
        Sound.Enabled = True
        Sound.GlobalVolume = 80
    End Sub

    Private Sub AboutButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AboutButton.Click
        Dim Box As New braroTo.Dialogs.About("Code and design: ", "Version: ", "Build date: ", "E-mail: ", "Site: ", _
            "The braroTo authors", "1.0", "2005", _
            "braroTo is a library of controls and dialogs for Windows Forms." & vbNewLine & vbNewLine & "This example shows its parts at work. Scroll this text with the bar on the right or the mouse wheel; drag the box by any free spot; OK closes it.", _
            "author@mail.example", "software.example")
        Box.Show()
    End Sub

    Private Sub PlainButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlainButton.Click
        ' The value steps by 10 and wraps through Maximum + 10; with a Maximum of 100, 90 becomes
        ' 100, and then (100 + 10) Mod 110 = 0, so the bar empties after it has shown full.
        Progress.Value = (Progress.Value + 10) Mod (Progress.Maximum + 10)
        Progress.Refresh()
    End Sub

    Private Sub FormButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FormButton.Click
        Dim Borderless As New braroTo.Windows.Forms.Form
        Borderless.FormBorderStyle = FormBorderStyle.None
        Borderless.BackColor = Color.LightSteelBlue
        Borderless.Controls.Add(New Label With {.Text = "Drag to move, drag an edge to resize, double-click to close.", .AutoSize = True, .Enabled = False})
        ' The lambda captures Borderless, so a double-click closes only the form it was added to.
        AddHandler Borderless.DoubleClick, Sub() Borderless.Close()
        Borderless.Show()
    End Sub

    Private Sub MenuLabel_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MenuLabel.MouseUp
        ' MousePosition is in screen coordinates, not relative to MenuLabel.
        If e.Button = MouseButtons.Right Then Menu.Show(MenuLabel, MousePosition)
    End Sub

    Private Sub MenuLabel_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLabel.MouseEnter
        ' The tip is placed 12 pixels right of and 16 pixels below the cursor's screen position.
        Tip.Show(MousePosition.X + 12, MousePosition.Y + 16)
    End Sub

    Private Sub MenuLabel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLabel.MouseLeave
        Tip.Close()
    End Sub

    Private Sub SoundButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SoundButton.Click
        Sound.Play("bell")
        SoundButton.Text = "Playing: bell"
    End Sub

    Private Sub BugButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BugButton.Click
        Try
            ' Throwing the exception, rather than only constructing it, fills StackTrace and
            ' Source, which the error window prints under the type and message.
            Throw New InvalidOperationException("An example error")
        Catch ex As Exception
            braroTo.Dialogs.BugDialog.ShowDialog(ex, "braroTo example error")
        End Try
    End Sub

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread for dialogs, the clipboard
    ''' and drag-and-drop.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main()
        ' Visual styles must be enabled before the first control is created, so this call comes
        ' before New ExampleForm.
        Application.EnableVisualStyles()
        Application.Run(New ExampleForm)
    End Sub

End Class
