Imports braroTo.Windows.Forms
Imports System.Linq

Public Class PropertiesTests

    Private Grid As Properties
    ''' <summary>
    ''' Collects "row text:reason" for each ChangeValue event in the order raised; each test
    ''' instance starts with it empty.
    ''' </summary>
    Private Reasons As New List(Of String)

    ''' <summary>
    ''' A grid with one row of each editor type, shown and painted once.
    ''' </summary>
    Private Function NewGrid() As Properties
        ' Rows by index are 0 Yes/no, 1 List, 2 Text, 3 Number, 4 Colour, 5 Font and 6 Image;
        ' seven rows of 18 need 126 pixels, more than the grid's 100.
        Dim Form As New System.Windows.Forms.Form
        Grid = New Properties
        Grid.SetBounds(0, 0, 250, 100)
        With Grid.Items
            .Add("Yes/no", True, False)
            .Add("List", 0, New String() {"One", "Two", "Three"}, 0)
            .Add("Text", "abc", "default")
            .Add("Number", 5, 0, 6, 1)
            .Add("Colour", Color.Red, Color.Blue)
            .Add("Font", New Font("Arial", 8), New Font("Arial", 10))
            .Add("Image", New Bitmap(4, 4))
        End With
        AddHandler Grid.ChangeValue, Sub(s, e) Reasons.Add(e.SelectedItem.Text & ":" & e.ReceivedFromEvent.ToString)
        Form.Controls.Add(Grid)
        Form.Show()
        Grid.Refresh()
        Application.DoEvents()
        Return Grid
    End Function

    Private Shared Sub Row(ByVal Grid As Properties, ByVal Index As Integer)
        ' Rows are 18 pixels high, so Index * 18 + 9 is a row's middle; row 3, for example, is at
        ' y = 63.
        Mouse.Click(Grid.Panel1, 10, Index * 18 + 9)
    End Sub

    <Fact>
    Public Sub YesNoListAndText_ChangeTheirValues()
        NewGrid()
        Row(Grid, 0)
        ' After the first click selects the row, the &H203 double-click and its button-up flip
        ' True to False.
        Mouse.Send(Grid.Panel1, &H203, 10, 9)
        Mouse.Up(Grid.Panel1, 10, 9)
        Assert.False(CBool(Grid.Items(0).Value))
        Assert.Equal("Yes/no:DblClickForChengeValue", Reasons(0))

        Row(Grid, 1)
        Mouse.Click(Grid.Button1)
        Assert.True(Grid.ListBox1.Visible)
        ' Clicking 2 pixels into the third item's rectangle makes index 2 the List value.
        Dim Third As Rectangle = Grid.ListBox1.GetItemRectangle(2)
        Mouse.Click(Grid.ListBox1, Third.X + 2, Third.Y + 2)
        Assert.Equal(2, CInt(Grid.Items(1).Value))
        Assert.Equal("List:ChangeValue", Reasons(Reasons.Count - 1))

        Row(Grid, 2)
        Grid.TextBox1.Text = "typed"
        ' A key-up in the editor box commits its text to the row.
        Mouse.Send(Grid.TextBox1, &H101, 0, 0, CInt(Keys.A))
        Assert.Equal("typed", Grid.Items(2).Value)
        Grid.FindForm().Close()
    End Sub

    <Fact>
    Public Sub NumberEditor_StaysWithinMinAndMax()
        NewGrid()
        Row(Grid, 3)
        Mouse.Click(Grid.Button3)
        Assert.Equal(6, CInt(Grid.Items(3).Value))
        Mouse.Click(Grid.Button3)
        Assert.Equal(6, CInt(Grid.Items(3).Value))
        Assert.Equal("Number:ChangeValue", Reasons(0))
        ' Enter commits -4, which ends as 0, just as the step button stopped at 6 above.
        Grid.TextBox1.Text = "-4"
        Mouse.Send(Grid.TextBox1, &H101, 0, 0, CInt(Keys.Enter))
        Assert.Equal(0, CInt(Grid.Items(3).Value))
        ' An emptied box steps from the stored value.
        Grid.TextBox1.Text = ""
        Mouse.Click(Grid.Button3)
        Assert.Equal(1, CInt(Grid.Items(3).Value))
        Grid.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Wheel_OnAGridWithoutItemsDoesNothing()
        NewGrid()
        Dim Empty As New Properties
        Grid.FindForm().Controls.Add(Empty)
        ' A wheel message on a grid with no items must simply not throw; 120 << 16 puts one notch
        ' of 120 in the high word of WParam.
        Mouse.Send(Empty, &H20A, 10, 10, 120 << 16)
        Grid.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ColourEditor_TakesTheDialogsColour()
        NewGrid()
        Row(Grid, 4)
        ' The colour dialog is closed with OK as soon as it is open.
        Dim Closer As New Timer
        Closer.Interval = 200
        AddHandler Closer.Tick, Sub()
                                    For Each Open As System.Windows.Forms.Form In Application.OpenForms.Cast(Of System.Windows.Forms.Form)().ToList()
                                        If Open.Modal Then Closer.Stop() : Open.DialogResult = DialogResult.OK
                                    Next
                                End Sub
        Closer.Start()
        Mouse.Click(Grid.Button2)
        Assert.NotEqual(Color.Red, Grid.Items(4).Value)
        ' The colour row reports the dialog opening, the new value and the dialog closing, in that
        ' order.
        Assert.Equal({"Colour:DialogShow", "Colour:ChangeValue", "Colour:DialogClose"}, Reasons.ToArray())
        Grid.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Rename_RaisesBeforeAndAfterAndCanBeCancelled()
        NewGrid()
        Grid.LabelEdit = True
        Dim Cancel As Boolean = True
        Dim Names As New List(Of String)
        AddHandler Grid.BeforeLabelEdit, Sub(s, e) Names.Add("before " & e.LabelOldName)
        AddHandler Grid.AfterLabelEdit, Sub(s, e)
                                            Names.Add("after " & e.LabelNewName)
                                            e.Cancel = Cancel
                                        End Sub
        ' The first round's handler cancels, so the name stays; both rounds still raise the before
        ' and after events with the old and the typed names.
        Grid.LabelEditBegin()
        Grid.TextBox2.Text = "Renamed"
        Mouse.Send(Grid.TextBox2, &H100, 0, 0, CInt(Keys.Enter))
        Assert.Equal("Yes/no", Grid.Items(0).Text)
        Cancel = False
        Grid.LabelEditBegin()
        Grid.TextBox2.Text = "Renamed"
        Mouse.Send(Grid.TextBox2, &H100, 0, 0, CInt(Keys.Enter))
        Assert.Equal("Renamed", Grid.Items(0).Text)
        Assert.Equal({"before Yes/no", "after Renamed", "before Yes/no", "after Renamed"}, Names.ToArray())
        Grid.FindForm().Close()
    End Sub

    <Fact>
    Public Sub MenuReset_RestoresTheDefaultAndHidesRenameWithoutLabelEdit()
        NewGrid()
        Row(Grid, 2)
        ' A right-button release on row 2 opens the grid's menu, which lives in a private field
        ' named DefMenu and so is read by reflection.
        Mouse.Send(Grid.Panel1, &H205, 10, 2 * 18 + 9, 0)
        Dim Menu As braroTo.sydarioContextMenu.ContextMenu = Nothing
        For Each Field As Reflection.FieldInfo In GetType(Properties).GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If Field.Name = "DefMenu" Then Menu = CType(Field.GetValue(Grid), braroTo.sydarioContextMenu.ContextMenu)
        Next
        Assert.True(Menu.IsShow)
        ' Items(2) must stay hidden while LabelEdit is not turned on, as in this test.
        Assert.False(Menu.MenuItems.Items(2).Visible)
        System.Windows.Forms.Cursor.Position = Menu.PW.PointToScreen(New Point(20, 10))
        Mouse.Send(Menu.PW, &H200, 20, 10, 0)
        ' Y = 10 is the menu's first row; clicking it resets the Text row to "default" and closes
        ' the menu.
        Mouse.Click(Menu.PW, 20, 10)
        Assert.Equal("default", Grid.Items(2).Value)
        Assert.Equal("Text:DefaultSetValue", Reasons(Reasons.Count - 1))
        Assert.False(Menu.IsShow)
        Grid.FindForm().Close()
    End Sub

    <Fact>
    Public Sub KeysAndWheel_MoveTheSelection()
        NewGrid()
        Row(Grid, 0)
        Grid.Panel1.Focus()
        ' Five Down keys from row 0 reach row 5, which spans y 90 to 108 and so runs below the
        ' 100-pixel grid; the test expects the scroll bar past 0.
        For i As Integer = 1 To 5
            Grid.PreProcessMessage(Message.Create(Grid.Panel1.Handle, &H100, New IntPtr(CInt(Keys.Down)), IntPtr.Zero))
        Next
        Assert.Equal(5, Grid.SelectedIndex)
        Assert.True(Grid.VScrollBar1.Value > 0)
        Grid.PreProcessMessage(Message.Create(Grid.Panel1.Handle, &H100, New IntPtr(CInt(Keys.Up)), IntPtr.Zero))
        Assert.Equal(4, Grid.SelectedIndex)
        Dim Before As Integer = Grid.VScrollBar1.Value
        ' A positive wheel delta of 120 scrolls up by exactly one step.
        Mouse.Send(Grid, &H20A, 10, 10, 120 << 16)
        Assert.Equal(Before - 1, Grid.VScrollBar1.Value)
        Grid.FindForm().Close()
    End Sub

End Class
