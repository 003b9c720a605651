Imports braroTo.sydarioContextMenu

Public Class MenuAndToolTipTests

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so every test starts with an empty
    ''' list and can assert the exact order of the clicks it caused.
    ''' </summary>
    Private Clicked As New List(Of String)

    ''' <summary>
    ''' Items by index are 0 Open, 1 Hidden, 2 separator, 3 Locked, 4 Wrap and 5 More, whose own
    ''' menu holds Deep; each handler records its own name.
    ''' </summary>
    Private Function NewMenu(ByVal Owner As Control) As ContextMenu
        Dim Menu As New ContextMenu
        Menu.MenuItems.Items.Add("Open", Sub(s, e) Clicked.Add("Open"))
        Menu.MenuItems.Items.Add("Hidden", Sub(s, e) Clicked.Add("Hidden"))
        Menu.MenuItems.Items.Add("-")
        Menu.MenuItems.Items.Add("Locked", Sub(s, e) Clicked.Add("Locked"))
        Menu.MenuItems.Items.Add("Wrap", False, Sub(s, e) Clicked.Add("Wrap"))
        Dim More As New MenuItem("More")
        More.ParentMenu = New ContextMenu
        More.ParentMenu.MenuItems.Items.Add("Deep", Sub(s, e) Clicked.Add("Deep"))
        Menu.MenuItems.Items.Add(More)
        ' Hiding index 1 leaves four item rows and the separator to lay out, and disabling index 3
        ' gives the click tests a row that must do nothing.
        Menu.MenuItems.Items(1).Visible = False
        Menu.MenuItems.Items(3).Enabled = False
        Return Menu
    End Function

    Private Shared Function Owner() As Control
        Dim Form As New Form
        Form.SetBounds(50, 50, 300, 300)
        Form.Show()
        Return Form
    End Function

    ''' <summary>
    ''' Moves the mouse over the row at Y of the menu's window and clicks there.
    ''' </summary>
    Private Shared Sub ClickRow(ByVal Menu As ContextMenu, ByVal Y As Integer)
        Hover(Menu, Y)
        Mouse.Click(Menu.PW, 20, Y)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Puts the pointer over the row at Y, so that the window system agrees with the message.
    ''' </summary>
    Private Shared Sub Hover(ByVal Menu As ContextMenu, ByVal Y As Integer)
        ' The screen position comes from the menu's client point, so the real pointer and the
        ' coordinates in the sent message name the same spot.
        System.Windows.Forms.Cursor.Position = Menu.PW.PointToScreen(New Point(20, Y))
        ' Pointer motion still queued from an earlier test lands first.
        For i As Integer = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
        Mouse.Send(Menu.PW, &H200, 20, Y, 0)
    End Sub

    <Fact>
    Public Sub Show_LaysOutVisibleItemsAndRaisesPopup()
        Dim Form As Control = Owner()
        Dim Menu As ContextMenu = NewMenu(Form)
        Dim Popups As Integer
        AddHandler Menu.Popup, Sub() Popups += 1
        Menu.Show(Form, New Point(100, 100))
        Assert.Equal(1, Popups)
        Assert.True(Menu.IsShow)
        Assert.True(Menu.PW.IsHandleCreated)
        ' Four rows of 20 and a separator of 1 + 2 * 3.
        Assert.Equal(4 * 20 + 7, Menu.MenuItemsRectangle.Height)
        Assert.Equal(New Point(100, 100), Menu.PW.Location)
        Menu.Close()
        Form.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Click_RunsTheItemAndClosesOnlyForEnabledItems_CheckableToggles()
        Dim Form As Control = Owner()
        Dim Menu As ContextMenu = NewMenu(Form)
        Menu.Show(Form, New Point(100, 100))
        ' Rows: Open 2-22, separator 22-29, Locked 29-49, Wrap 49-69, More 69-89.
        ClickRow(Menu, 35)
        ' Y = 35 lies in the disabled Locked row, so nothing runs and the menu stays open.
        Assert.Empty(Clicked)
        Assert.True(Menu.IsShow)
        ClickRow(Menu, 55)
        ' Y = 55 lies in Wrap, so its handler runs, its check mark turns on and the whole menu
        ' closes, leaving PW as Nothing.
        Assert.Equal({"Wrap"}, Clicked.ToArray())
        Assert.True(Menu.MenuItems.Items(4).Checked)
        Assert.False(Menu.IsShow)
        Assert.Null(Menu.PW)

        ' With Wrap disabled, the same click leaves Checked True and adds nothing to Clicked; Y =
        ' 10 then hits Open, which still works.
        Menu.MenuItems.Items(4).Enabled = False
        Menu.Show(Form, New Point(100, 100))
        ClickRow(Menu, 55)
        Assert.True(Menu.MenuItems.Items(4).Checked)
        ClickRow(Menu, 10)
        Assert.Equal({"Wrap", "Open"}, Clicked.ToArray())
        Form.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Submenu_OpensAfterTheDelayAndAClickClosesTheTree()
        Dim Form As Control = Owner()
        Dim Menu As ContextMenu = NewMenu(Form)
        Menu.DelayShowHideChildrenMenu = 100
        Menu.Show(Form, New Point(100, 100))
        Dim Child As ContextMenu = Menu.MenuItems.Items(5).ParentMenu
        ' Y = 75 falls in the More row, 69 to 89; right after the hover the child is not yet
        ' shown, because of the delay of 100 set above.
        Hover(Menu, 75)
        Assert.False(Child.IsShow)
        Dim Until As Date = Now.AddSeconds(3)
        Do Until Child.IsShow OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(Child.IsShow)
        Assert.True(Child.PW.Left >= Menu.PW.Right)
        ' Y = 10 hits Deep, the child's first row, and the click closes the child and its parent
        ' as well.
        ClickRow(Child, 10)
        Assert.Equal({"Deep"}, Clicked.ToArray())
        Assert.False(Child.IsShow)
        Assert.Null(Menu.PW)
        Form.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ToolTip_FitsItsTextInsideItsBoundsAndShowsAgainAfterClose()
        Dim Form As Control = Owner()
        Dim Tip As New braroTo.Windows.Forms.ToolTip(Form)
        Tip.Text = "A tip"
        Dim Narrow As Integer = Tip.Width
        Tip.Text = "A much longer tip than that"
        Assert.True(Tip.Width > Narrow)
        Tip.ScreenBounds = New Rectangle(0, 0, 400, 300)
        Tip.CheckScreenBounds = True
        ' At (390, 295) the tip would run past the 400 by 300 bounds, so the bounds check must
        ' move it back inside them.
        Tip.ShowWindow(New Point(390, 295))
        Assert.True(Tip.IsShow)
        Dim Placed As Rectangle = Tip.GetPopupWindowRectangle
        Assert.True(New Rectangle(0, 0, 400, 300).Contains(Placed))
        Assert.Equal(Placed, Tip.GetControl().Bounds)
        Tip.Close()
        Assert.False(Tip.IsShow)

        ' Two rounds show that Show works again after Close; IsShow is polled for up to 3 seconds,
        ' since it may not turn True at once.
        For Round As Integer = 1 To 2
            Tip.Show(10, 10)
            Dim Until As Date = Now.AddSeconds(3)
            Do Until Tip.IsShow OrElse Now > Until
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            Assert.True(Tip.IsShow)
            Tip.Close()
        Next
        Form.FindForm().Close()
    End Sub

End Class
