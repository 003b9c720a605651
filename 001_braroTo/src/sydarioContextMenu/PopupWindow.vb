Namespace sydarioContextMenu

  ''' <summary>
  ''' The popup window's showing, mouse tracking and painting.
  ''' </summary>
  Partial Friend Class PopupWindow

    ''' <summary>
    ''' Shows the window at its bounds without taking the focus, and starts watching for a click
    ''' outside it.
    ''' </summary>
    Friend Sub ShowPopup()
      ' -1 means no row is lit; FirstDraw stays True until the end of the first OnPaint, which
      ' passes it to owner-draw handlers as IsFirstDraw.
      CursorIndex = -1
      FirstDraw = True
      ' A parentless control is visible from the start: creating its window shows it.
      Me.CreateControl()
      ScanTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Unhooking RefreshCursorPosition stops this window from being called after it is disposed;
    ''' the two timers are released only on an explicit Dispose, not during finalization.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
        RemoveHandler RefreshCursorPosition, AddressOf Me.RefreshCursorPosition_Event
        ScanTimer.Dispose()
        ShowHideTimer.Dispose()
      End If
      MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Another popup of the tree was entered: a popup whose child is open keeps that row lit and
    ''' its child open; the others clear their highlight.
    ''' </summary>
    Private Sub RefreshCursorPosition_Event(ByVal Handle As IntPtr)
      ' IsHandleCreated is tested before Me.Handle because reading Handle would create a window
      ' for a popup that has none; the popup named by Handle is the one entered, and it keeps its
      ' own highlight.
      If Me.IsDisposed OrElse Not Me.IsHandleCreated OrElse Handle.Equals(Me.Handle) Then Exit Sub
      If Not ShowCM Is Nothing Then
        ' This cancels any open or close still pending from MouseMove, so the child stays open.
        ShowHideTimer.Enabled = False
        CursorIndex = ShowCMIndex
        CursorRectangle = saveShowCMRectangle
      Else
        CursorIndex = -1
        CursorRectangle = Rectangle.Empty
      End If
      Me.Invalidate()
    End Sub

    Private Sub PopupWindow_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
      ' The pressed popup's menu and window are recorded in fields shared by every ContextMenu, so
      ' only one pair is held at a time.
      braroTo.sydarioContextMenu.ContextMenu.saveParentCM = refCM
      braroTo.sydarioContextMenu.ContextMenu.saveParentHandle = Me.Handle
    End Sub

    ''' <summary>
    ''' Moves the highlight to the visible row under the mouse, and after the menu's delay opens
    ''' that item's submenu or closes the one that is open.
    ''' </summary>
    Private Sub PopupWindow_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
      ' Index stays -1 when the pointer is on the border, below the last row, or anywhere not on a
      ' visible row.
      Dim Index As Integer = -1
      Dim Row As Rectangle
      ' Rows are stacked down from the top border, and invisible items take no height; with a
      ' border step of 2 and rows 20 high, Y = 25 falls in 22 to 41, which is the second visible
      ' row.
      NextTopPos = refCM._StepOnBorder
      For i As Integer = 0 To refCM._MIs._Items.Count - 1
        MI = refCM._MIs._Items(i)
        If MI._Visible Then
          tempInt = refCM.RowHeight(MI)
          If e.Y >= NextTopPos AndAlso e.Y < NextTopPos + tempInt Then
            Index = i
            Row = New Rectangle(refCM._MenuItemsRectangle.X, NextTopPos, refCM._MenuItemsRectangle.Width, tempInt)
            ' With LongCursor set, the highlight reaches left to the start of the image and check
            ' column.
            If refCM._LongCursor Then Row = Rectangle.FromLTRB(refCM._ImagesAndCheckBoxsPlaceRectangle.X, Row.Top, Row.Right, Row.Bottom)
            Exit For
          End If
          NextTopPos += tempInt
        End If
      Next
      ' Staying on the same row returns early, so a pending timer is not restarted.
      If Index = -1 OrElse Index = CursorIndex Then Exit Sub

      CursorIndex = Index
      _SelectedItem = MI
      ' A separator gets an empty highlight and never raises OnFocused; a disabled row is tracked
      ' but does not raise it either.
      If MI._Text = "-" Then CursorRectangle = Rectangle.Empty Else CursorRectangle = Row
      If MI._Enabled AndAlso MI._Text <> "-" Then refCM.OnFocused(MI)
      Me.Invalidate()

      ' Every row change restarts the delay from zero with the shared delay value, so passing
      ' quickly over rows opens nothing.
      ShowHideTimer.Enabled = False
      ShowHideTimer.Interval = braroTo.sydarioContextMenu.ContextMenu._DelayShowHideChildrenMenu
      ' A disabled item with a submenu falls to the ElseIf, so its menu never opens and hovering
      ' over it closes any open child.
      If Not MI._ParentMenu Is Nothing AndAlso MI._Enabled Then
        ' Coming back onto the row whose child is open leaves the timer off, which cancels a close
        ' that was pending.
        If ShowCM Is Nothing OrElse Index <> ShowCMIndex Then
          tempCM = MI._ParentMenu
          tempShowCMIndex = Index
          ShowHideTimer.Enabled = True
        End If
      ElseIf Not ShowCM Is Nothing Then
        ' The same index as the open child closes it without opening another.
        tempShowCMIndex = ShowCMIndex
        ShowHideTimer.Enabled = True
      End If
    End Sub

    ''' <summary>
    ''' Clears the highlight, or puts it back on the row whose submenu is open, and lets the menu
    ''' close again on a click outside.
    ''' </summary>
    Private Sub PopupWindow_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
      If ShowCM Is Nothing Then
        CursorIndex = -1
        CursorRectangle = Rectangle.Empty
        _SelectedItem = Nothing
      Else
        CursorIndex = ShowCMIndex
        CursorRectangle = saveShowCMRectangle
        _SelectedItem = refCM._MIs._Items(ShowCMIndex)
      End If
      braroTo.sydarioContextMenu.ContextMenu.BlockedHideMenu = False
      Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Raises OwnerDraw for a part whose owner-draw flag is set; the default drawing follows only
    ''' when the handler leaves BaseDraw set.
    ''' </summary>
    Private Function DrawPart(ByVal Part As OwnerDraw.OwnerDrawTypeEnum, ByVal OwnerDrawFlag As Boolean, ByVal G As Graphics, ByVal Rect As Rectangle, ByVal Item As MenuItem, ByVal Index As Integer) As Boolean
      ' When the flag is clear, no event is raised and the default drawing runs.
      If Not OwnerDrawFlag Then Return True
      ' OD is one object reused for every part, so each field is reset here, including Brush to
      ' Nothing and BaseDraw to True, and nothing a handler set for an earlier part carries over.
      With OD
        ._Graphics = G
        ._Rectangle = Rect
        ._Item = Item
        ._Index = Index
        ._CursorIndex = CursorIndex
        ._SelectedItem = _SelectedItem
        ._OwnerDrawType = Part
        ._IsFirstDraw = FirstDraw
        ._Brush = Nothing
        ._BaseDraw = True
      End With
      refCM.OnOwnerDraw(OD)
      Return OD._BaseDraw
    End Function

    ''' <summary>
    ''' Paints the background, the title strip, the image and check column, each visible item
    ''' with its highlight, image or check mark, text and submenu arrow, the separators and the
    ''' border.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
      Dim G As Graphics = e.Graphics
      Dim Column As Rectangle = refCM._ImagesAndCheckBoxsPlaceRectangle
      ' The whole window is cleared first, and item rows whose colours have zero alpha show this
      ' colour.
      G.Clear(refCM._GlobalBackColor)

      With refCM._Title
        If ._Enabled Then
          ' Background and foreground are two OwnerDraw calls under the same title flag, so a
          ' handler can keep the default for one and replace the other.
          If DrawPart(OwnerDraw.OwnerDrawTypeEnum.TitleBackground, ._OwnerDraw, G, refCM._TitleRectangle, Nothing, -1) Then
            G.FillRectangle(New SolidBrush(._BackColor), refCM._TitleRectangle)
          End If
          If DrawPart(OwnerDraw.OwnerDrawTypeEnum.TitleForeground, ._OwnerDraw, G, refCM._TitleRectangle, Nothing, -1) Then
            If ._ImageEnabled AndAlso Not ._Image Is Nothing Then
              ' The image sits at the strip's bottom-left, moved right by OffsetImageX and raised
              ' by OffsetImageY.
              G.DrawImage(._Image, refCM._TitleRectangle.X + ._OffsetImageX, refCM._TitleRectangle.Bottom - ._Image.Height - ._OffsetImageY)
            End If
            ' The title reads upwards along the strip.
            Dim State As Drawing2D.GraphicsState = G.Save()
            ' The origin moves to the strip's bottom-left, and a -90 degree turn makes the x axis
            ' point up, so the layout box is as wide as the strip is tall; a strip 20 wide and 200
            ' tall gives a 200 by 20 box that reads bottom to top.
            G.TranslateTransform(refCM._TitleRectangle.X + ._OffsetTextX, refCM._TitleRectangle.Bottom - ._OffsetTextY)
            G.RotateTransform(-90)
            G.DrawString(._Text, ._Font, New SolidBrush(._TextColor), New RectangleF(0, 0, refCM._TitleRectangle.Height, refCM._TitleRectangle.Width), braroTo.HelperClasses.Helper.AnaliseContentAligment(._TextAlignment))
            ' Restoring the saved state puts later drawing back in unrotated coordinates.
            G.Restore(State)
          End If
        End If
      End With

      ' Owner drawing comes last in the AndAlso chain, so OwnerDraw is raised only when the column
      ' would be filled; a transparent column shows the global background.
      If refCM._MIaCBP._Enabled AndAlso Not refCM._MIaCBP._Transparent AndAlso _
         DrawPart(OwnerDraw.OwnerDrawTypeEnum.MenuImagesAndCheckBoxsBackground, refCM._MIaCBP._OwnerDraw, G, Column, Nothing, -1) Then
        G.FillRectangle(New SolidBrush(refCM._MIaCBP._BackColor), Column)
      End If

      ' This walk matches the hit test in MouseMove row for row, and the two must change together
      ' or highlights will land on the wrong rows.
      NextTopPos = refCM._StepOnBorder
      For i As Integer = 0 To refCM._MIs._Items.Count - 1
        MI = refCM._MIs._Items(i)
        If Not MI._Visible Then Continue For
        tempInt = refCM.RowHeight(MI)
        tempRectangle = New Rectangle(refCM._MenuItemsRectangle.X, NextTopPos, refCM._MenuItemsRectangle.Width, tempInt)

        If MI._Text = "-" Then
          If DrawPart(OwnerDraw.OwnerDrawTypeEnum.Separator, refCM._Separate._OwnerDraw, G, tempRectangle, MI, i) Then
            ' The line is inset by CutWidth on each side and placed SpaceHeight below the row top;
            ' for a row 150 wide with CutWidth 5, it runs 140 pixels from X + 5.
            G.FillRectangle(New SolidBrush(refCM._Separate._Color), tempRectangle.X + refCM._Separate._CutWidth, NextTopPos + refCM._Separate._SpaceHeight, tempRectangle.Width - refCM._Separate._CutWidth * 2, refCM._Separate._Height)
          End If
        Else
          If DrawPart(OwnerDraw.OwnerDrawTypeEnum.MenuItemsBackground, refCM._MIs._OwnerDraw, G, tempRectangle, MI, i) Then
            ' An item's own colour wins when its alpha is above zero; otherwise the shared colour
            ' is used, and when both are fully transparent only the cleared background remains.
            If MI._BackColor.A > 0 Then
              G.FillRectangle(New SolidBrush(MI._BackColor), tempRectangle)
            ElseIf refCM._MIs._AllItemsBackColor.A > 0 Then
              G.FillRectangle(New SolidBrush(refCM._MIs._AllItemsBackColor), tempRectangle)
            End If
          End If

          ' A hovered disabled row keeps CursorIndex but gets no highlight, no cursor text colour
          ' and no lit arrow.
          Dim Lit As Boolean = i = CursorIndex AndAlso MI._Enabled
          If Lit AndAlso DrawPart(OwnerDraw.OwnerDrawTypeEnum.CursorBackground, MI._Cursor._OwnerDraw, G, CursorRectangle, MI, i) Then
            ' The fill takes its alpha from AlphaFillColor and only the RGB from the cursor's
            ' Color.
            G.FillRectangle(New SolidBrush(Color.FromArgb(MI._Cursor._AlphaFillColor, MI._Cursor._Color)), CursorRectangle)
            If refCM._DrawRectangleInSelectedItem Then
              ' DrawRectangle covers Width + 1 by Height + 1 pixels, so the - 1 keeps the outline
              ' inside the highlight.
              G.DrawRectangle(New Pen(MI._Cursor._BorderColor), CursorRectangle.X, CursorRectangle.Y, CursorRectangle.Width - 1, CursorRectangle.Height - 1)
            End If
          End If

          ' A 16 by 16 box is centred in the column and the row; a column 24 wide and a row 22
          ' high put it at X + 4 and row top + 3.
          tempRect = New Rectangle(Column.X + (Column.Width - 16) \ 2, NextTopPos + (tempInt - 16) \ 2, 16, 16)
          If DrawPart(OwnerDraw.OwnerDrawTypeEnum.MenuImagesAndCheckBoxsForeground, refCM._MIaCBP._OwnerDraw, G, tempRect, MI, i) Then
            If Not MI._Image Is Nothing OrElse MI._Checkable Then
              If refCM._MIaCBP._DrawRectangleUnderImages Then
                ' Inflating by 2 makes the backing square 20 by 20 around the image or check box.
                G.FillRectangle(New SolidBrush(Color.FromArgb(refCM._MIaCBP._AlphaRectangleUnderImageAndCheckBox, MI._FillColorRectangleUnderImageOrCheckBox)), Rectangle.Inflate(tempRect, 2, 2))
              End If
            End If
            ' An image takes the place of the check box, so a checkable item with an image never
            ' shows its check state.
            If Not MI._Image Is Nothing Then
              G.DrawImage(MI._Image, tempRect)
            ElseIf MI._Checkable Then
              ' The outline is 12 by 12 from offset 2, and the tick runs from (4, 8) down to (7,
              ' 11) and up to (12, 4) within the 16 by 16 box.
              G.DrawRectangle(New Pen(refCM._ColorMarkInCheckBox), tempRect.X + 2, tempRect.Y + 2, 11, 11)
              If MI._Checked Then
                tempPen = New Pen(refCM._ColorMarkInCheckBox, 2)
                tempPoints(0) = New Point(tempRect.X + 4, tempRect.Y + 8)
                tempPoints(1) = New Point(tempRect.X + 7, tempRect.Y + 11)
                tempPoints(2) = New Point(tempRect.X + 12, tempRect.Y + 4)
                G.DrawLines(tempPen, tempPoints)
              End If
            End If
          End If

          tempRectF = New RectangleF(refCM.OffsetText, NextTopPos, refCM.WidthText, tempInt)
          If DrawPart(OwnerDraw.OwnerDrawTypeEnum.MenuItemsForeground, refCM._MIs._OwnerDraw, G, Rectangle.Round(tempRectF), MI, i) Then
            ' The disabled colour comes first; the cursor's text colour is used only when the row
            ' is lit and that colour is not fully transparent.
            If Not MI._Enabled Then
              tempBrush = New SolidBrush(refCM._DisableColor)
            ElseIf Lit AndAlso MI._Cursor._TextColor.A > 0 Then
              tempBrush = New SolidBrush(MI._Cursor._TextColor)
            Else
              tempBrush = New SolidBrush(MI._TextColor)
            End If
            tempSF = braroTo.HelperClasses.Helper.AnaliseContentAligment(MI._TextAlignment, tempSF)
            G.DrawString(MI._Text, MI._Font, tempBrush, tempRectF, tempSF)
          End If

          If Not MI._ParentMenu Is Nothing Then
            ' The 4 by 8 arrow box sits 10 pixels in from the items' right edge and is centred on
            ' the row; a row 22 high puts its top at row top + 7, and the three points form a
            ' triangle pointing right.
            FlagRectangle = New Rectangle(refCM._MenuItemsRectangle.Right - 10, NextTopPos + tempInt \ 2 - 4, 4, 8)
            If DrawPart(OwnerDraw.OwnerDrawTypeEnum.Flag, refCM._Flag._OwnerDraw, G, FlagRectangle, MI, i) Then
              If Lit Then tempBrush = New SolidBrush(MI._Cursor._FlagColor) Else tempBrush = New SolidBrush(refCM._Flag._Color)
              G.FillPolygon(tempBrush, New Point() {FlagRectangle.Location, New Point(FlagRectangle.Right, FlagRectangle.Y + 4), New Point(FlagRectangle.X, FlagRectangle.Bottom)})
            End If
          End If
        End If
        ' Only visible rows reach this line, so hidden items add no height.
        NextTopPos += tempInt
      Next

      ' The border is drawn last so that nothing covers it.
      G.DrawRectangle(New Pen(refCM._BorderColor), 0, 0, Me.Width - 1, Me.Height - 1)
      FirstDraw = False
      ' The base call raises Paint after the menu is drawn, so Paint handlers draw on top of it.
      MyBase.OnPaint(e)
    End Sub

  End Class

End Namespace
