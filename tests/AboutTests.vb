Imports braroTo.Dialogs
Imports System.Linq
Imports braroTo.Windows.Forms

Public Class AboutTests

    ''' <summary>
    ''' Counts come from Application.OpenForms, so a popup left open would change the next test's
    ''' counts; the tests below close theirs with Button1.
    ''' </summary>
    Private Shared Function OpenPopups() As List(Of System.Windows.Forms.Form)
        Return Application.OpenForms.Cast(Of System.Windows.Forms.Form)().Where(Function(f) TypeOf f Is AboutPopup).ToList()
    End Function

    Private Shared Function NewAbout(ByVal Licence As String) As About
        ' Only the licence text varies; the tenth argument is what the popup's LinkLabel1 shows.
        Return New About("Code: ", "Version: ", "Date: ", "Mail: ", "Site: ", "Someone", "1.0", "2005", Licence, "a@b.example", "b.example")
    End Function

    <Fact>
    Public Sub AboutBox_OpensOnceAndOkClosesIt()
        Dim Box As About = NewAbout("Short.")
        Box.Show()
        Box.Show()
        ' A second Show while the popup is open must not open another, so exactly one AboutPopup
        ' is found.
        Application.DoEvents()
        Assert.Single(OpenPopups())
        Dim Popup As AboutPopup = CType(OpenPopups()(0), AboutPopup)
        Assert.Equal("a@b.example", Popup.LinkLabel1.Text)
        Mouse.Click(Popup.Button1)
        Application.DoEvents()
        Assert.Empty(OpenPopups())
        Box.Show()
        Assert.Single(OpenPopups())
        Mouse.Click(CType(OpenPopups()(0), AboutPopup).Button1)
    End Sub

    <Fact>
    Public Sub LicenceText_ScrollsWithTheBar()
        ' Sixty copies of the sentence make the licence taller than its box, which the next assert
        ' checks as a scroll range larger than one page.
        Dim Box As About = NewAbout(String.Join(" ", Enumerable.Repeat("Many words of a long licence text.", 60)))
        Box.Show()
        Dim Popup As AboutPopup = CType(OpenPopups()(0), AboutPopup)
        Try
            Assert.True(Popup.VScrollBar1.Maximum > Popup.VScrollBar1.LargeChange)
            Dim Before As Bitmap = Shot(Popup)
            Popup.VScrollBar1.Value = 3
            ' Moving the bar to 3 must redraw the text at another offset, so the sampled pixels of
            ' the two shots differ.
            Assert.False(SamePixels(Before, Shot(Popup)))
        Finally
            Mouse.Click(Popup.Button1)
        End Try
    End Sub

    Private Shared Function Shot(ByVal Target As System.Windows.Forms.Form) As Bitmap
        Dim B As New Bitmap(Target.Width, Target.Height)
        Target.DrawToBitmap(B, New Rectangle(0, 0, B.Width, B.Height))
        Return B
    End Function

    Private Shared Function SamePixels(ByVal A As Bitmap, ByVal B As Bitmap) As Boolean
        ' Compares every third pixel of the area from x 120 to 429 and y 116 to 270 only; a change
        ' elsewhere on the form goes unseen.
        For x As Integer = 120 To 429 Step 3
            For y As Integer = 116 To 270 Step 3
                If A.GetPixel(x, y) <> B.GetPixel(x, y) Then Return False
            Next
        Next
        Return True
    End Function

    <Fact>
    Public Sub ImageButton_RaisesClickAndMouseUpThenReturnsToNormal()
        Dim Host As New System.Windows.Forms.Form
        Dim Button As New ImageButton
        Host.Controls.Add(Button)
        Host.Show()
        Dim Clicks, Ups As Integer
        AddHandler Button.Click, Sub() Clicks += 1
        AddHandler Button.MouseUp, Sub() Ups += 1
        ' Held down, the button is in Push; released, it is Normal again, and Click and MouseUp
        ' have each fired exactly once.
        Mouse.Down(Button, 5, 5)
        Assert.Equal(ImageButton.StateEventEnum.Push, Button.ButtonEvent)
        Mouse.Up(Button, 5, 5)
        Assert.Equal(ImageButton.StateEventEnum.Normal, Button.ButtonEvent)
        Assert.Equal(1, Clicks)
        Assert.Equal(1, Ups)
        Host.Close()
    End Sub

    Private Shared Function NewScrollBar() As VScrollBar
        Dim Host As New System.Windows.Forms.Form
        Dim Bar As New VScrollBar
        Bar.Height = 186
        Host.Controls.Add(Bar)
        Host.Show()
        ' With Maximum 50 and LargeChange 10, the highest value the bar reaches is 50 - 10 = 40,
        ' and Minimum 5 is the lowest.
        Bar.Maximum = 50
        Bar.Minimum = 5
        Bar.LargeChange = 10
        Bar.SmallChange = 3
        Bar.Value = 5
        Return Bar
    End Function

    <Fact>
    Public Sub ScrollBarArrows_StepBySmallChangeWithinRange()
        Dim Bar As VScrollBar = NewScrollBar()
        Try
            Assert.Equal(Bar.ImageButton1.Height + 1, Bar.ImageButton3.Top)
            ' Each down-arrow click adds SmallChange: 5, 8, ... 38, then 41 is held at 40, and the
            ' extra clicks leave it there.
            For i As Integer = 1 To 20
                Mouse.Click(Bar.ImageButton2)
                Assert.InRange(Bar.Value, 5, 40)
            Next
            Assert.Equal(40, Bar.Value)
            ' At the top value the thumb sits one pixel above the bottom arrow ImageButton2, just
            ' as it started one pixel below ImageButton1.
            Assert.Equal(Bar.ImageButton2.Top - 1 - Bar.ImageButton3.Height, Bar.ImageButton3.Top)
            Mouse.Click(Bar.ImageButton1)
            Assert.Equal(37, Bar.Value)
            For i As Integer = 1 To 20
                Mouse.Click(Bar.ImageButton1)
            Next
            Assert.Equal(5, Bar.Value)
        Finally
            Bar.FindForm().Close()
        End Try
    End Sub

    <Fact>
    Public Sub ScrollBarTrackAndThumb_MoveValueWithinRange()
        Dim Bar As VScrollBar = NewScrollBar()
        Try
            Dim Pages As New List(Of ScrollEventType)
            AddHandler Bar.Scroll, Sub(s, e) Pages.Add(e.Type)
            ' A click on the track below the thumb pages by LargeChange, 5 + 10 = 15; the Scroll
            ' events begin with LargeIncrement and end with EndScroll.
            Mouse.Click(Bar, 8, Bar.Height - 20)
            Assert.Equal(15, Bar.Value)
            Assert.Equal(ScrollEventType.LargeIncrement, Pages(0))
            Assert.Equal(ScrollEventType.EndScroll, Pages(Pages.Count - 1))
            ' A click near the top, now above the thumb, pages back: 15 - 10 = 5.
            Mouse.Click(Bar, 8, 18)
            Assert.Equal(5, Bar.Value)

            ' The thumb follows the pointer while the left button is held.
            Cursor.Position = Bar.PointToScreen(New Point(8, Bar.Height - 1))
            ' 0x200 is the mouse-move message; the value follows where Cursor.Position was put,
            ' with the bottom edge giving 40 and the top edge 5.
            Mouse.Send(Bar.ImageButton3, &H200, 2, 2)
            Assert.Equal(40, Bar.Value)
            Cursor.Position = Bar.PointToScreen(New Point(8, 0))
            Mouse.Send(Bar.ImageButton3, &H200, 2, 2)
            Assert.Equal(5, Bar.Value)
        Finally
            Bar.FindForm().Close()
        End Try
    End Sub

End Class
