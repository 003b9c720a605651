Imports braroTo.Windows.Forms

Public Class MoreControlsTests

    ''' <summary>
    ''' Every test casts the result back to the type it passed in and later calls FindForm on it, so
    ''' Host must return the same control placed on a form.
    ''' </summary>
    Private Shared Function Host(ByVal Item As Control) As Control
        Return ControlsTests.Host(Item)
    End Function

    <Fact>
    Public Sub CheckBoxAndGroupBox_ToggleAndRaiseCheckedChangedOnce()
        Dim Box As braroTo.Windows.Forms.CheckBox = CType(Host(New braroTo.Windows.Forms.CheckBox), braroTo.Windows.Forms.CheckBox)
        Dim Changes As Integer
        AddHandler Box.CheckedChanged, Sub() Changes += 1
        Mouse.Click(Box)
        Assert.True(Box.Checked)
        Assert.Equal(1, Changes)
        Box.Checked = False
        Box.Checked = False
        Assert.Equal(2, Changes)

        Dim Group As New GroupBoxCheckable
        Host(Group)
        Dim GroupChanges As Integer
        AddHandler Group.CheckedChanged, Sub() GroupChanges += 1
        Group.Checked = True
        Assert.True(Group.Checked)
        Assert.Equal(1, GroupChanges)
        Group.FindForm().Close()
        Box.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ComboBoxEx_HoldsColourAndImageItems()
        Dim Combo As ComboBoxEx = CType(Host(New ComboBoxEx), ComboBoxEx)
        ' One item carries a colour and one an image; SelectedColor and SelectedImage read
        ' whichever the selected item has, giving Color.Empty or Nothing for the other kind.
        Combo.Items.Add("Red", Color.Red)
        Combo.Items.Add("Picture", New Bitmap(8, 8))
        ' With nothing selected, there is no colour, and a new one goes nowhere.
        Combo.SelectedColor = Color.Blue
        Assert.Equal(Color.Empty, Combo.SelectedColor)
        Combo.SelectedIndex = 0
        Assert.Equal(Color.Red, Combo.SelectedColor)
        Assert.Null(Combo.SelectedImage)
        Assert.Equal("Red", Combo.Text)
        Combo.SelectedIndex = 1
        Assert.NotNull(Combo.SelectedImage)
        Assert.Equal(Color.Empty, Combo.SelectedColor)
        Assert.Equal(1, Combo.FindString("Picture"))
        Assert.Equal(-1, Combo.FindString("Blue"))
        Combo.FindForm().Close()
    End Sub

    <Fact>
    Public Sub InformationField_KeepsItsFontWhenAFileFailsToLoad()
        Dim Field As InformationField = CType(Host(New InformationField), InformationField)
        Dim NotAFont As String = IO.Path.GetTempFileName()
        ' Plain text is no font, so the setter must not take this file as its path.
        IO.File.WriteAllText(NotAFont, "not a font")
        Field.InterceptPathToFontFile = NotAFont
        Assert.NotEqual(NotAFont, Field.InterceptPathToFontFile)
        ' Drawing after the failed load shows that painting still works; the DejaVu path is a
        ' Linux system font that must exist for the second assertion to hold.
        Using Shot As New Bitmap(Field.Width, Field.Height)
            Field.DrawToBitmap(Shot, Field.ClientRectangle)
            Dim Real As String = "/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf"
            Field.InterceptPathToFontFile = Real
            Assert.Equal(Real, Field.InterceptPathToFontFile)
            Field.DrawToBitmap(Shot, Field.ClientRectangle)
        End Using
        Field.FindForm().Close()
    End Sub

    <Fact>
    Public Sub BorderlessForm_MovesAndResizesByMouseWithinItsMinimum()
        Dim Form As New braroTo.Windows.Forms.Form
        Form.FormBorderStyle = FormBorderStyle.None
        Form.StartPosition = FormStartPosition.Manual
        Form.SetBounds(100, 100, 300, 200)
        Form.MinimumWindowWidth = 100
        Form.MinimumWindowHeight = 80
        Form.Show()
        Application.DoEvents()
        ' The form sits at (100, 100), so client point (50, 50) is screen (150, 150); the cursor
        ' moves 30 right and 20 down, and the drag leaves the form at (130, 120).
        Mouse.Send(Form, &H200, 50, 50, 0)
        Mouse.Down(Form, 50, 50)
        Cursor.Position = New Point(100 + 50 + 30, 100 + 50 + 20)
        Mouse.Send(Form, &H200, 80, 70)
        Mouse.Up(Form, 80, 70)
        Assert.Equal(New Point(130, 120), Form.Location)

        ' (299, 199) is the bottom-right pixel of the 300 by 200 form; dragging it to screen (135,
        ' 125), 5 by 5 from the top-left, asks for a size that the minimum raises to 100 by 80.
        Mouse.Send(Form, &H200, 299, 199, 0)
        Mouse.Down(Form, 299, 199)
        Cursor.Position = New Point(135, 125)
        Mouse.Send(Form, &H200, 5, 5)
        Mouse.Up(Form, 5, 5)
        Assert.Equal(New Size(100, 80), Form.Size)
        Assert.Equal(New Point(130, 120), Form.Location)
        Form.Close()
    End Sub

    <Fact>
    Public Sub WaitProgress_LightsEachDotInTurnAndWraps()
        Dim Wait As WaitProgress = CType(Host(New WaitProgress), WaitProgress)
        Dim Seen As New List(Of Integer)
        Wait.Start()
        Dim Until As Date = Now.AddSeconds(5)
        ' The loop ends once dot 6 has lit and the latest lit dot is 0, so the lights have
        ' wrapped, or after 5 seconds; dot i is sampled at x = i * 10 + 2, y = 8.
        Do While Now < Until AndAlso Not (Seen.Contains(6) AndAlso Seen(Seen.Count - 1) = 0)
            Application.DoEvents()
            Using B As New Bitmap(Wait.Width, Wait.Height)
                Wait.DrawToBitmap(B, New Rectangle(0, 0, B.Width, B.Height))
                For i As Integer = 0 To 6
                    ' A dot is recorded only when it differs from the last one recorded, so a dot
                    ' lit over several frames counts once, giving for example 0, 1, ..., 6, 0.
                    If B.GetPixel(i * 10 + 2, 8).ToArgb = Color.Blue.ToArgb AndAlso (Seen.Count = 0 OrElse Seen(Seen.Count - 1) <> i) Then Seen.Add(i)
                Next
            End Using
            Threading.Thread.Sleep(20)
        Loop
        Wait.Stop()
        Assert.Contains(6, Seen)
        Assert.Equal(0, Seen(Seen.Count - 1))
        Wait.FindForm().Close()
    End Sub

    ''' <summary>
    ''' Keys go through PreProcessMessage rather than WndProc, so the control's own key
    ''' preprocessing, mnemonics included, is what the tests exercise.
    ''' </summary>
    Private Shared Sub Press(ByVal Box As Control, ByVal Key As Keys)
        Dim M As Message = Message.Create(Box.Handle, &H100, New IntPtr(CInt(Key)), IntPtr.Zero)
        Box.PreProcessMessage(M)
    End Sub

    ''' <summary>
    ''' Each character goes as its own &amp;H102 message, with its code point in WParam.
    ''' </summary>
    Private Shared Sub Type(ByVal Box As Control, ByVal Text As String)
        For Each C As Char In Text
            Dim M As Message = Message.Create(Box.Handle, &H102, New IntPtr(AscW(C)), IntPtr.Zero)
            Box.PreProcessMessage(M)
        Next
    End Sub

    <Fact>
    Public Sub TextBoxLight_EditsAtTheCaretAndAligns()
        Dim Box As TextBoxLight = CType(Host(New TextBoxLight), TextBoxLight)
        Box.Width = 200
        Box.Focus()
        Type(Box, "ab cd")
        Assert.Equal("ab cd", Box.Text)
        ' From the caret at 5 in "ab cd", two Lefts put it at 3; Back removes the space at 2,
        ' Delete then removes "c", and X goes in at 2, giving "abXd".
        Press(Box, Keys.Left)
        Press(Box, Keys.Left)
        Press(Box, Keys.Back)
        Assert.Equal("abcd", Box.Text)
        Press(Box, Keys.Delete)
        Assert.Equal("abd", Box.Text)
        Type(Box, "X")
        Assert.Equal("abXd", Box.Text)

        ' Right aligned, the last letter stands at the right edge: a click there puts the caret
        ' before it.
        Box.TextAlign = HorizontalAlignment.Right
        Box.Refresh()
        Mouse.Click(Box, Box.Width - 6, Box.Height \ 2)
        Type(Box, "Y")
        Assert.Equal("abXYd", Box.Text)

        ' A shorter text set in code takes the caret back to its end.
        Box.Text = "z"
        Type(Box, "w")
        Assert.Equal("zw", Box.Text)
        ' A typed letter stays in the box, and does not press a button with that mnemonic.
        Dim Go As New System.Windows.Forms.Button With {.Text = "&Go"}
        Dim Pressed As Integer
        AddHandler Go.Click, Sub() Pressed += 1
        Box.FindForm().Controls.Add(Go)
        Type(Box, "g")
        Assert.Equal(0, Pressed)
        Box.FindForm().Close()
    End Sub

End Class
