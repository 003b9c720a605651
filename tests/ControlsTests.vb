Imports braroTo.Windows.Forms

Public Class ControlsTests

    ''' <summary>
    ''' Puts the control on a new shown form so it has a window for mouse and key messages; tests
    ''' close that form through FindForm.
    ''' </summary>
    Friend Shared Function Host(ByVal Item As Control) As Control
        Dim Form As New System.Windows.Forms.Form
        Form.Controls.Add(Item)
        Form.Show()
        Return Item
    End Function

    <Fact>
    Public Sub Button_ClicksByMouseAndSpace_TriggerTogglesAndFrizeBlocks()
        Dim Button As braroTo.Windows.Forms.Button = CType(Host(New braroTo.Windows.Forms.Button), braroTo.Windows.Forms.Button)
        Dim Clicks As Integer
        AddHandler Button.Click, Sub() Clicks += 1
        ' A mouse click and the Space key each raise Click; without Trigger, Checked stays False.
        Mouse.Click(Button)
        Assert.Equal(1, Clicks)
        Assert.False(Button.Checked)
        Mouse.Key(Button, Keys.Space)
        Assert.Equal(2, Clicks)

        Button.Trigger = True
        ' With Trigger, each click toggles Checked; these are the third and fourth Click.
        Mouse.Click(Button)
        Assert.True(Button.Checked)
        Mouse.Click(Button)
        Assert.False(Button.Checked)

        Button.Frize = True
        ' Frize stops both the click and the Space key, so Click stays at 4 and Checked at False.
        Mouse.Click(Button)
        Mouse.Key(Button, Keys.Space)
        Assert.Equal(4, Clicks)
        Assert.False(Button.Checked)
        Button.FindForm().Close()
    End Sub

    <Fact>
    Public Sub NumericUpDown_StepsWithinMinMaxClampsTypedValuesAndLocks()
        Dim Box As NumericUpDown = CType(Host(New NumericUpDown), NumericUpDown)
        ' Twelve clicks stop at 10, the top of the default range; values show with two digits.
        For i As Integer = 1 To 12
            Mouse.Click(Box.Button1)
        Next
        Assert.Equal("10", Box.Value)
        Mouse.Click(Box.Button2)
        Assert.Equal("09", Box.Value)
        Box.TextBox1.Text = "25"
        ' A typed 25 is cut to the maximum 10 once Return is pressed.
        Mouse.Key(Box.TextBox1, Keys.Return)
        Assert.Equal("10", Box.Value)

        ' After Value is set to 99 from code, 99 is kept and TextBloced is True; the down arrow
        ' then leaves it at 99.
        Box.Value = "99"
        Assert.True(Box.TextBloced)
        Mouse.Click(Box.Button2)
        Assert.Equal("99", Box.Value)
        Box.Value = "4"
        Assert.Equal("04", Box.Value)

        ' Held down, the arrow steps again after ten ticks and reports the new value.
        Dim Reported As Integer
        AddHandler Box.ChangeValue, Sub(s, v) Reported = v
        Mouse.Down(Box.Button1, 2, 2)
        ' OnTick is called by reflection so the timer ticks without waiting for its interval; the
        ' press stepped 4 to 5, and eleven ticks give one more step, to 6.
        Dim Tick As Reflection.MethodInfo = GetType(Timer).GetMethod("OnTick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For i As Integer = 1 To 11
            Tick.Invoke(Box.Timer1, New Object() {EventArgs.Empty})
        Next
        Assert.Equal("06", Box.Value)
        Assert.Equal(6, Reported)
        Mouse.Up(Box.Button1, 2, 2)
        Box.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ProgressBar_DrawsItsShareOfMaximumEveryRefreshInterval()
        Dim Bar As New ProgressBar
        Bar.DrawMode = ProgressBar.DrawStyleEnum.OwnerDraw
        Bar.RefreshInterval = 3
        Dim Offsets As New List(Of Double)
        AddHandler Bar.CustomDrawStyle, Sub(s, e) Offsets.Add(e.Offset)
        For v As Integer = 1 To 7
            Bar.Value = v * 10
        Next
        ' Drawn at the fourth and the seventh value: 40 and 70 of 100 on 199 pixels.
        Assert.Equal(2, Offsets.Count)
        ' Offset is (Value - Minimum) * (Width - 1) / (Maximum - Minimum) - 2: 40 * 199 / 100 - 2
        ' = 77.6.
        Assert.Equal(40 * 199 / 100.0 - 2, Offsets(0), 6)
        Assert.Equal(70 * 199 / 100.0 - 2, Offsets(1), 6)
        ' A wider bar and a Minimum above 0 both change the scale: 50 of 20 to 100 on 399 pixels.
        Bar.Width = 400
        Bar.Minimum = 20
        For i As Integer = 1 To 4
            ' The same value set again still leads to a drawing, and the last one gives 30 * 399 /
            ' 80 - 2 = 147.625.
            Bar.Value = 50
        Next
        Assert.Equal(30 * 399 / 80.0 - 2, Offsets.Last(), 6)
        ' The first caption set at run time is kept.
        Bar.Text = "Copying"
        Assert.Equal("Copying", Bar.Text)
    End Sub

End Class
