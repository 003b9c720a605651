' Shows a borderless, top-most popup window that draws a text tip at a screen point once the mouse
' has stayed still for a number of timer ticks. ToolTip holds all appearance and layout state in
' Friend fields. ToolTipPopupWindow reads those fields directly when it is shown and painted, and
' hands its mouse, click and paint notifications back so ToolTip can raise them as its own events.
' Show starts a timer whose Tick handler counts still ticks, then creates the popup, sizes it
' through CalculatePositionAndSize and shows it. ShowWindow skips the timer and shows the popup at
' once, and Close hides and disposes the popup so a later Show can create a fresh one.
Imports braroTo.Win32

Namespace Windows.Forms

    Partial Public Class ToolTip

        Public Event Click As EventHandler

        Public Event MouseEnter As EventHandler
        Public Event MouseLeave As EventHandler

        Public Event MouseUp As System.Windows.Forms.MouseEventHandler
        Public Event MouseDown As System.Windows.Forms.MouseEventHandler
        Public Event MouseMove As System.Windows.Forms.MouseEventHandler
        Public Event MouseHover As EventHandler


        Public Event Paint As System.Windows.Forms.PaintEventHandler

        Public Event TimerElapsed As EventHandler

        ''' <summary>
        ''' The live popup window. Show and ShowWindow return at once while it is set, so a new
        ''' popup can only be made after Close has cleared it.
        ''' </summary>
        Private PW As ToolTipPopupWindow
        Dim _Tag As Object
        Dim refControl As System.Windows.Forms.Control

        Private _CheckScreenBounds As Boolean

        ''' <summary>
        ''' A tooltip for Control, drawn in its font with the system's tooltip colours.
        ''' </summary>
        Public Sub New(ByVal Control As System.Windows.Forms.Control)
            refControl = Control
            refTT = Control
            _Font = Control.Font
            _ForeColor = SystemColors.InfoText
            _BackColor = SystemColors.Info
            _BorderColor = SystemColors.WindowFrame
            _DrawBorder = True
            _Text = ""
            _TextAlignment = ContentAlignment.MiddleLeft
            ' Filled from TextAlignment by AnaliseContentAligment at each size calculation, and
            ' used when the popup paints its text.
            SF = New StringFormat
            ' Counted in timer ticks: with 1, the tip appears on the first tick at which the
            ' cursor is still where it was at Show.
            _DelayShowToolTip = 1
            ' Clamping to this area happens only once CheckScreenBounds is set.
            _ScreenBounds = Screen.PrimaryScreen.WorkingArea
        End Sub

        ''' <summary>
        ''' Sizes the popup from FixedSize, or from the measured text with OffsetText, AddSize,
        ''' AddWidth and AddHeight; keeps it inside ScreenBounds when CheckScreenBounds is set;
        ''' aligns the text as TextAlignment says.
        ''' </summary>
        Private Sub CalculatePositionAndSize()
            ' An empty FixedSize means the popup is sized to the text. Example: text measuring
            ' 80x15 with OffsetText (4,2), AddSize (10,4) and no AddWidth or AddHeight gives
            ' 94x21.
            If _FixedSize.IsEmpty Then
                Dim TextSize As Size
                ' A throwaway 1x1 bitmap supplies a Graphics for measuring, so the size is known
                ' before the popup has a handle; Ceiling rounds fractional pixels up.
                Using G As Graphics = Graphics.FromImage(New Bitmap(1, 1))
                    TextSize = Size.Ceiling(G.MeasureString(_Text, _Font))
                End Using
                _Width = TextSize.Width + _OffsetText.X + _AddSize.Width + _AddWidth
                _Height = TextSize.Height + _OffsetText.Y + _AddSize.Height + _AddHeight
            Else
                _Width = _FixedSize.Width
                _Height = _FixedSize.Height
            End If
            ' Right and bottom are checked before left and top, so a popup larger than the bounds
            ' keeps its left and top edges inside. Example: bounds 0 to 1024, X 1000, width 100
            ' gives X 924.
            If _CheckScreenBounds Then
                If _Position.X + _Width > _ScreenBounds.Right Then _Position.X = _ScreenBounds.Right - _Width
                If _Position.Y + _Height > _ScreenBounds.Bottom Then _Position.Y = _ScreenBounds.Bottom - _Height
                If _Position.X < _ScreenBounds.Left Then _Position.X = _ScreenBounds.Left
                If _Position.Y < _ScreenBounds.Top Then _Position.Y = _ScreenBounds.Top
            End If
            ' Kept for GetPopupWindowRectangle. SF is rebuilt here, so a TextAlignment change
            ' takes effect only at the next calculation.
            _GetPopupWindowRectangle = New Rectangle(_Position.X, _Position.Y, _Width, _Height)
            HelperClasses.Helper.AnaliseContentAligment(_TextAlignment, SF)
            ResizeOver()
        End Sub

        ''' <summary>
        ''' Applies _Position, _Width and _Height to a live popup without recalculating them. Before
        ''' a popup exists it does nothing, and PW.Show applies the values later. Setters that only
        ''' call this (AddHeight, AddSize, AddWidth) change the size only at the next
        ''' CalculatePositionAndSize.
        ''' </summary>
        Private Sub ResizeOver()
            If PW Is Nothing Then Exit Sub
            ' Outside Windows NT platforms the Control's own SetBounds replaces the native call.
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                PW.SetBounds(_Position.X, _Position.Y, _Width, _Height)
                Exit Sub
            End If
            Declarations.SetWindowPos(PW.Handle, IntPtr.Zero, _Position.X, _Position.Y, _Width, _Height, Win32.ShowWindowPosition.swpNoActivate Or Win32.ShowWindowPosition.swpNoOwnerZOrder)
        End Sub

        ''' <summary>
        ''' Centres the popup horizontally on the cursor, with its bottom edge at the cursor's Y.
        ''' Example: cursor (500,300) and size 120x20 give (440,280). _Position is not updated and
        ''' no clamping is done, so a later ResizeOver moves the popup back to Position.
        ''' </summary>
        Public Sub Resize()
            If PW Is Nothing Then Exit Sub
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                PW.SetBounds(Control.MousePosition.X - _Width \ 2, Control.MousePosition.Y - _Height, _Width, _Height)
                Exit Sub
            End If
            Declarations.SetWindowPos(PW.Handle, IntPtr.Zero, Control.MousePosition.X - _Width \ 2, Control.MousePosition.Y - _Height, _Width, _Height, Win32.ShowWindowPosition.swpNoActivate)
        End Sub


        ''' <summary>
        ''' Disposes the popup without hiding it or clearing PW, and leaves the timer alone; Close
        ''' is the call that clears PW.
        ''' </summary>
        Public Sub Dispose()
            If PW Is Nothing Then Exit Sub
            PW.Dispose()
        End Sub

        Friend _ClippingWidth As Integer
        Friend _ClippingHeight As Integer
        Public Property ClippingWidth() As Integer
            Get
                Return _ClippingWidth
            End Get
            Set(ByVal Value As Integer)
                _ClippingWidth = Value
            End Set
        End Property
        Public Property ClippingHeight() As Integer
            Get
                Return _ClippingHeight
            End Get
            Set(ByVal Value As Integer)
                _ClippingHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' Tick handler of the Windows Forms timer made in Show. Its interval is not set here, so
        ''' it keeps the timer's default. TimerElapsed is raised on every tick, before any check.
        ''' </summary>
        Private Sub ToolTip_Timer_Elapsed(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent TimerElapsed(Me, EventArgs.Empty)
            ' The cursor is compared with the position saved by Show, not with the previous tick.
            ' Only the tick on which the count equals _DelayShowToolTip goes on. Later ticks
            ' overshoot and return, and a delay below 1 is never reached.
            If tt_SaveXPos = Control.MousePosition.X AndAlso tt_SaveYPos = Control.MousePosition.Y Then
                tt_Index += 1
                If tt_Index <> _DelayShowToolTip Then Exit Sub
            Else
                ' Any cursor movement ends the cycle. The timer is disposed, so the next Show
                ' makes a new one, and the popup, if any, is closed. FreeMemory runs only when a
                ' popup had existed.
                Dim RePosition As Boolean = PW IsNot Nothing
                ToolTip_Timer.Stop()
                ToolTip_Timer.Dispose()
                ToolTip_Timer = Nothing
                Close()
                If Not RePosition Then Exit Sub
                HelperClasses.Helper.FreeMemory()
                Exit Sub
            End If
            ' With AutoDestroyWindow off, the timer stops and the popup stays until Close. With it
            ' on, the timer keeps ticking, so the movement branch above closes the popup as soon
            ' as the cursor leaves the saved point.
            If Not _AutoDestroyWindow Then
                ToolTip_Timer.Stop()
                tt_Index = 0
            End If
            ' The popup is created before sizing so that CalculatePositionAndSize can apply its
            ' bounds; PW.Show then places and shows it with the computed values.
            PW = New ToolTipPopupWindow(Me)
            PW.Cursor = _Cursor
            CalculatePositionAndSize()
            PW.Show()
        End Sub

        ''' <summary>
        ''' Tick count and reference cursor position, set by Show and compared on each tick.
        ''' </summary>
        Dim tt_Index As Integer
        Dim tt_SaveXPos As Integer
        Dim tt_SaveYPos As Integer

        Dim ToolTip_Timer As Timer
        Private _DelayShowToolTip As Integer

        Private _AutoDestroyWindow As Boolean
        Public Sub Show()

            Show(_Position)

        End Sub
        Public Sub Show(ByVal X As Integer, ByVal Y As Integer)

            Show(New Point(X, Y))

        End Sub

        Public Sub Show(ByVal Position As Point)

            ' A tip already on screen is left as it is; Close must run first for a new Show to
            ' take effect.
            If Not PW Is Nothing Then Exit Sub

            tt_Index = 0
            tt_SaveXPos = Control.MousePosition.X
            tt_SaveYPos = Control.MousePosition.Y
            ' Stored now but used only when the tip appears, and it may be clamped then.
            _Position = Position
            ' The timer and its handler are created only once, and started on every Show. A second
            ' Show during the wait resets the count and reference position without adding another
            ' Tick handler.
            If ToolTip_Timer Is Nothing Then
                ToolTip_Timer = New Timer
                AddHandler ToolTip_Timer.Tick, AddressOf ToolTip_Timer_Elapsed
            End If
            ToolTip_Timer.Start()

        End Sub

        Public Sub Close()
            ' Does nothing when there is no popup or it is already disposed. Clearing PW lets Show
            ' and ShowWindow create a new one.
            If Not PW Is Nothing AndAlso Not PW.IsDisposed Then
                PW.Hide()
                PW.Dispose()
                PW = Nothing
            End If
        End Sub

        '***********************Events***********************

        Friend Sub OnMouseEnter()
            ' These Friend methods are called by ToolTipPopupWindow's overrides and raise each
            ' notification with the ToolTip, not the popup control, as sender.
            RaiseEvent MouseEnter(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnMouseLeave()
            RaiseEvent MouseLeave(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnMouseDown(ByVal e As MouseEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub
        Friend Sub OnMouseUp(ByVal e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub
        Friend Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnPaint(ByVal e As PaintEventArgs)
            RaiseEvent Paint(Me, e)
        End Sub
        Friend Sub OnMouseMove(ByVal e As MouseEventArgs)
            RaiseEvent MouseMove(Me, e)
        End Sub
        Friend Sub OnMouseHover()
            RaiseEvent MouseHover(Me, EventArgs.Empty)
        End Sub




        Public ReadOnly Property IsShow() As Boolean
            Get
                ' True only once the popup's native handle exists; after Close, PW is Nothing, so
                ' this reads False.
                If Not PW Is Nothing AndAlso PW.IsHandleCreated Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property


        ''' <summary>
        ''' These Friend fields are read directly by ToolTipPopupWindow when it is shown and
        ''' painted.
        ''' </summary>
        Friend _Text As String
        Friend _Font As Font
        Friend _BackColor As Color
        Friend _ForeColor As Color

        Friend _BorderColor As Color

        Friend _Position As Point
        Friend _OffsetText As Point
        Friend _MousePosition As Point

        Friend _AddHeight As Integer
        Friend _TextAlignment As ContentAlignment

        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal Value As String)
                ' Nothing and empty both become "", so this setter never stores Nothing.
                ' ShowToolTip writes _Text directly instead.
                If Value Is Nothing OrElse Value.Length = 0 Then
                    Value = ""
                End If
                _Text = Value
                CalculatePositionAndSize()
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return _Font
            End Get
            Set(ByVal Value As Font)
                ' No recalculation here: the new font changes the measured size only at the next
                ' CalculatePositionAndSize, though the next paint already uses it.
                _Font = Value
            End Set
        End Property

        Public Property BackColor() As Color
            Get
                Return _BackColor
            End Get
            Set(ByVal Value As Color)
                ' Copied to the popup only in its Show, so a change while the tip is on screen
                ' appears the next time it is shown.
                _BackColor = Value
            End Set
        End Property

        Public Property ForeColor() As Color
            Get
                Return _ForeColor
            End Get
            Set(ByVal Value As Color)
                _ForeColor = Value
            End Set
        End Property

        Public Property Position() As Point
            Get
                Return _Position
            End Get
            Set(ByVal Value As Point)
                ' Moves a live popup at once, without screen clamping.
                _Position = Value
                ResizeOver()
            End Set
        End Property

        Public Property AddHeight() As Integer
            Get
                Return _AddHeight
            End Get
            Set(ByVal Value As Integer)
                _AddHeight = Value
                ResizeOver()
            End Set
        End Property

        Public Property OffsetText() As Point
            Get
                Return _OffsetText
            End Get
            Set(ByVal Value As Point)
                _OffsetText = Value
                CalculatePositionAndSize()
            End Set
        End Property

        Public Property TextAlignment() As ContentAlignment
            Get
                Return _TextAlignment
            End Get
            Set(ByVal Value As ContentAlignment)
                ' Takes effect at the next CalculatePositionAndSize, which rebuilds SF.
                _TextAlignment = Value
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return _BorderColor
            End Get
            Set(ByVal Value As Color)
                _BorderColor = Value
            End Set
        End Property

        Friend _Cursor As Cursor

        Public Property Cursor() As Cursor
            Get
                Return _Cursor
            End Get
            Set(ByVal Value As Cursor)
                _Cursor = Value
                ' A live popup gets the cursor at once; new popups take it from _Cursor.
                If Not PW Is Nothing Then PW.Cursor = Value
            End Set
        End Property

        Friend _GetPopupWindowRectangle As Rectangle

        Public ReadOnly Property GetPopupWindowRectangle() As Rectangle
            Get
                ' The clamped rectangle from the last size calculation; Resize and the Position,
                ' Width and Height setters do not update it.
                Return _GetPopupWindowRectangle
            End Get
        End Property

        Public ReadOnly Property GetMousePosition() As Point
            Get
                ' Screen coordinates recorded on the last mouse move over the popup, and (0,0)
                ' before any move.
                Return _MousePosition
            End Get
        End Property

        Public Property Tag() As Object
            Get
                Return _Tag
            End Get
            Set(ByVal Value As Object)
                _Tag = Value
            End Set
        End Property

        Friend _FixedSize As Size
        ''' <summary>
        ''' Comes from the popup's CreateGraphics and is replaced on each popup Show, which disposes
        ''' the old one. Close does not dispose it.
        ''' </summary>
        Friend _Graphics As System.Drawing.Graphics
        ''' <summary>
        ''' Set to the popup on each popup Show and not cleared by Close; GetControl returns it, and
        ''' it is Nothing before the first show.
        ''' </summary>
        Friend _refControl As Control
        Friend _AddSize As Size
        Friend _DrawBorder As Boolean

        ''' <summary>
        ''' A non-empty size overrides text measuring and every added size and offset.
        ''' </summary>
        Public Property FixedSize() As Size
            Get
                Return _FixedSize
            End Get
            Set(ByVal Value As Size)
                _FixedSize = Value
                CalculatePositionAndSize()
            End Set
        End Property

        Public ReadOnly Property Graphics() As System.Drawing.Graphics
            Get
                Return _Graphics
            End Get
        End Property

        Public Property AddSize() As Size
            Get
                Return _AddSize
            End Get
            Set(ByVal Value As Size)
                _AddSize = Value
                ResizeOver()
            End Set
        End Property
        Public Sub Invalidate()
            If PW Is Nothing Then Exit Sub
            PW.Invalidate()
        End Sub
        Public Sub Refresh()
            If PW Is Nothing Then Exit Sub
            PW.Refresh()
        End Sub

        Public Function GetControl() As Control
            Return _refControl
        End Function

        Friend SF As StringFormat
        Friend _ScreenBounds As Rectangle

        Friend _Width As Integer
        Friend _Height As Integer

        Friend _AddWidth As Integer

        Public Property Width() As Integer
            Get
                Return _Width
            End Get
            Set(ByVal Value As Integer)
                ' Width and Height add AddWidth and AddHeight: setting Width to 100 with AddWidth
                ' 10 stores 110. The next CalculatePositionAndSize overwrites both from the text
                ' or FixedSize.
                _Width = Value + _AddWidth
                ResizeOver()
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return _Height
            End Get
            Set(ByVal Value As Integer)
                _Height = Value + _AddHeight
                ResizeOver()
            End Set
        End Property
        Public Property DrawBorder() As Boolean
            Get
                Return _DrawBorder
            End Get
            Set(ByVal Value As Boolean)
                _DrawBorder = Value
            End Set
        End Property

        Public Property ScreenBounds() As Rectangle
            Get
                Return _ScreenBounds
            End Get
            Set(ByVal Value As Rectangle)
                _ScreenBounds = Value
                CalculatePositionAndSize()
            End Set
        End Property
        Public Property CheckScreenBounds() As Boolean
            Get
                Return _CheckScreenBounds
            End Get
            Set(ByVal Value As Boolean)
                _CheckScreenBounds = Value
                CalculatePositionAndSize()
            End Set
        End Property
        Public Property AddWidth() As Integer
            Get
                Return _AddWidth
            End Get
            Set(ByVal Value As Integer)
                _AddWidth = Value
                ResizeOver()
            End Set
        End Property

        Public Property DelayShowToolTip() As Integer
            Get
                Return _DelayShowToolTip
            End Get
            Set(ByVal Value As Integer)
                _DelayShowToolTip = Value
            End Set
        End Property

        ''' <summary>
        ''' Writes _Text without the Text setter's Nothing handling or recalculation; the size is
        ''' computed when the timer shows the tip.
        ''' </summary>
        Public Sub ShowToolTip(ByVal Text As String)
            _Text = Text
            Show()
        End Sub
        Public Sub ShowWindow(ByVal Position As Point)

            _Position = Position
            ShowWindow()

        End Sub
        ''' <summary>
        ''' Shows at once, without the delay or the cursor check. Unless a timer from an earlier
        ''' Show is still running, only Close removes this popup.
        ''' </summary>
        Public Sub ShowWindow()

            If Not PW Is Nothing Then Exit Sub

            PW = New ToolTipPopupWindow(Me)
            PW.Cursor = _Cursor
            CalculatePositionAndSize()
            PW.Show()

        End Sub
        Public Property AutoDestroyWindow() As Boolean
            Get
                Return _AutoDestroyWindow
            End Get
            Set(ByVal Value As Boolean)
                _AutoDestroyWindow = Value
            End Set
        End Property

        Friend refTT As Control

    End Class

    ''' <summary>
    ''' Native popup that draws the tip. It keeps no layout state of its own and reads ToolTip's
    ''' Friend fields when shown and painted.
    ''' </summary>
    Friend Class ToolTipPopupWindow
        Inherits System.Windows.Forms.Control

        Private ToolTipSize As SizeF

        Private refTT As ToolTip

        Public Sub New(ByVal TT As ToolTip)

            refTT = TT
            ' Zero-sized until Show sets its bounds from the ToolTip.
            ClientSize = New Size(0, 0)
            Name = "Traffic Monitor ToolTip_PopupWindow"
            ' Double-buffered, with background and content both painted during WM_PAINT.
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or _
               ControlStyles.UserPaint Or _
               ControlStyles.AllPaintingInWmPaint, True)

        End Sub

        ''' <summary>
        ''' Hides Control.Show. ToolTip calls it through a ToolTipPopupWindow variable, so this
        ''' version runs.
        ''' </summary>
        Friend Sub Show()

            BackColor = refTT._BackColor
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                ' user32 is there on Windows alone.
                SetBounds(refTT._Position.X, refTT._Position.Y, refTT._Width, refTT._Height)
                Visible = True
            Else
                Declarations.SetWindowPos(Handle, IntPtr.Zero, refTT._Position.X, refTT._Position.Y, refTT._Width, refTT._Height, Win32.ShowWindowPosition.swpNoActivate Or Win32.ShowWindowPosition.swpShowWindow)
            End If
            If Not refTT._Graphics Is Nothing Then refTT._Graphics.Dispose()
            refTT._Graphics = CreateGraphics
            refTT._refControl = Me
        End Sub


        Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
            ' User Paint handlers run first, so the border and text are drawn over what they draw.
            refTT.OnPaint(pevent)
            If refTT._DrawBorder Then
                Using BorderPen As New Pen(refTT._BorderColor)
                    ' Width - 1 and Height - 1, because DrawRectangle with a one-pixel pen covers
                    ' one pixel more than the given size.
                    pevent.Graphics.DrawRectangle(BorderPen, 0, 0, Width - 1, Height - 1)
                End Using
            End If
            If refTT._Text IsNot Nothing AndAlso Len(refTT._Text) > 0 Then

                Using TextBrush As New SolidBrush(refTT._ForeColor)
                    ' Example: AddSize.Width 10 and OffsetText (4,2) give a layout origin of (9,2)
                    ' and a size of (Width - 4, Height - 2), so half of AddSize.Width becomes left
                    ' padding. SF aligns the text inside this rectangle.
                    pevent.Graphics.DrawString(refTT._Text, refTT._Font, TextBrush, New RectangleF(refTT._AddSize.Width \ 2 + refTT._OffsetText.X, refTT._OffsetText.Y, Width - refTT._OffsetText.X, Height - refTT._OffsetText.Y), refTT.SF)
                End Using

            End If
            MyBase.OnPaint(pevent)
        End Sub

        Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
            Get
                Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
                cp.Caption = "sydarioToolTip(NativeWindow)"
                ' Of the base style only WS_VISIBLE is kept next to WS_POPUP.
                cp.Style = Win32.WindowStyles.wsPopUp Or (cp.Style And Win32.WindowStyles.wsVisible)
                ' Replaces the base extended style entirely instead of adding to it.
                cp.ExStyle = Win32.WindowStylesEx.wsTopMost Or Win32.WindowStylesEx.wsToolWindow
                Return cp
            End Get
        End Property

        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            refTT.OnClick()
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Each mouse override raises the ToolTip event before the base handler runs.
            refTT.OnMouseDown(e)
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
            refTT.OnMouseEnter()
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
            refTT.OnMouseLeave()
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' MousePosition here is Control's shared screen position, not e.Location.
            refTT._MousePosition = MousePosition
            refTT.OnMouseMove(e)
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            refTT.OnMouseUp(e)
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseHover(ByVal e As System.EventArgs)
            refTT.OnMouseHover()
            MyBase.OnMouseHover(e)
        End Sub

        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            ' WM_MOUSEACTIVATE is answered with MA_NOACTIVATE and never reaches the base WndProc.
            If m.Msg = &H21 Then
                ' MA_NOACTIVATE does not discard the mouse message, so clicks on the popup are
                ' still handled while activation stays with the window that has it.
                m.Result = New IntPtr(Win32.MouseActivations.maNoActivate)
            Else
                MyBase.WndProc(m)
            End If
        End Sub

    End Class

End Namespace
