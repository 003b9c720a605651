' Implements a custom vertical scroll bar built from three child buttons: an upper arrow
' (ImageButton1), a lower arrow (ImageButton2) and a draggable thumb (ImageButton3), with the
' control's own surface serving as the track. Value, Minimum, Maximum, SmallChange and LargeChange
' define a range whose usable top is Maximum - LargeChange. CalculateScrollButtonHeightAndTop
' turns that range into the thumb's height and position after every change. Arrow presses and
' track presses start one of two 50 ms timers that wait eight ticks before repeating, and the
' MouseUp handlers count a quick release as a single step, while dragging maps the thumb position
' back to Value. When DrawStyle is OwnerDraw, each paint and mouse handler raises OwnerDraw, and
' the handler can suppress the default drawing through _BaseDraw.
Imports System.ComponentModel
Imports System.ServiceProcess

Namespace Windows.Forms
<DefaultEvent("ValueChanged")> Public Class VScrollBar

#Region "Control"
    ''' <summary>
    ''' Shadows the base events so the control raises its own Scroll and ValueChanged; ValueChanged
    ''' can fire even when the value did not change, as on every thumb move and thumb press.
    ''' </summary>
    Public Shadows Event Scroll As ScrollEventHandler
    Public Shadows Event ValueChanged As EventHandler

    ''' <summary>
    ''' Raised only while DrawStyle is OwnerDraw; the same argument instance is passed each time
    ''' with part, trigger, graphics and rectangle filled in, and setting its _BaseDraw to False
    ''' suppresses that part's default drawing.
    ''' </summary>
    Public Event OwnerDraw(ByVal sender As Object, ByVal e As VScrollBarOwnerDraw)

#Region "Enumerations"

    Public Enum DrawStyleEnum
        Normal
        OwnerDraw
    End Enum

    Public Enum RotateEnum
        NoRotate
        GoOnTo_90
        GoOnTo_180
        GoOnTo_270
    End Enum

    ''' <summary>
    ''' Names the part an OwnerDraw raise concerns: Upper is ImageButton1, Lower is ImageButton2,
    ''' Thumb is ImageButton3, and Background is the control's own surface between them.
    ''' </summary>
    Public Enum OwnerDrawButtonEventEnum
        Upper
        Lower
        Thumb
        Background
    End Enum

    ''' <summary>
    ''' Names the trigger of an OwnerDraw raise; Paint raises pass the paint Graphics, while mouse
    ''' raises pass one obtained from CreateGraphics.
    ''' </summary>
    Public Enum OwnerDrawEventEnum
        Paint
        MouseDown
        MouseUp
        MouseEnter
        MouseLeave
    End Enum

#End Region

    ''' <summary>
    ''' Passes straight through to the base; it is only hidden from the code editor's member lists.
    ''' </summary>
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' This and each following shadowed property is hidden from the designer and editor; the getter
    ''' returns a fixed value and the setter discards its input.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property AutoScroll() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property AutoScrollMargin() As System.Drawing.Size
        Get
            Return System.Drawing.Size.Empty
        End Get
        Set(ByVal Value As System.Drawing.Size)
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property AutoScrollMinSize() As System.Drawing.Size
        Get
            Return System.Drawing.Size.Empty
        End Get
        Set(ByVal Value As System.Drawing.Size)
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property Font() As System.Drawing.Font
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Font)
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property ForeColor() As Color
        Get
            Return Color.Gray
        End Get
        Set(ByVal Value As Color)
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return System.Windows.Forms.ImeMode.Alpha
        End Get
        Set(ByVal Value As System.Windows.Forms.ImeMode)
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property DockPadding() As DockStyle
        Get
            Return DockStyle.Bottom
        End Get
        Set(ByVal Value As DockStyle)
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property RightToLeft() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property


#Region "Private variables"

    ''' <summary>
    ''' Default range 0 to 100 with LargeChange 10, so Value starts at 0 and can reach at most 90,
    ''' because the usable top is Maximum - LargeChange.
    ''' </summary>
    Private _Maximum As Integer = 100
    Private _Minimum As Integer
    Private _Value As Integer
    Private _SmallChange As Integer = 1
    Private _LargeChange As Integer = 10

    ''' <summary>
    ''' Scratch values reused by CalculateScrollButtonHeightAndTop, the track and thumb mouse
    ''' handlers and the thumb paint; nothing relies on them between calls.
    ''' </summary>
    Private tempInt As Integer
    Private tempInt2 As Integer
    ''' <summary>
    ''' Pointer Y inside the thumb at the moment it was pressed, so dragging keeps that same point
    ''' of the thumb under the pointer.
    ''' </summary>
    Private saveClientY As Integer

    ''' <summary>
    ''' Counts timer ticks since a press; the first eight ticks only count up, giving about 400 ms
    ''' before repeating starts at 50 ms intervals.
    ''' </summary>
    Private DelayLoop As Integer
    ''' <summary>
    ''' Direction and step of the current press: -1 or 1 for a track press, with LargeChange
    ''' multiplied in later, -SmallChange or SmallChange for an arrow press, and 0 when a track
    ''' press fell within the thumb's span or paging has ended.
    ''' </summary>
    Private ValueVector As Integer
    ''' <summary>
    ''' Target Value for track paging, computed from where the track was pressed.
    ''' </summary>
    Private LargeChangeLocate As Integer

    Private _ColorCenterLines As Color
    Private _BackColorUnderLargeChange As Color
    Private _DrawStyle As DrawStyleEnum
    Private _Buttons As VScrollBarButtonsStyle
    Private _ScrollButton As VScrollBarScrollButtonStyle
    ''' <summary>
    ''' LargeValueTimer drives track paging and SmallLargeValueTimer drives arrow repeat; both tick
    ''' every 50 ms once started.
    ''' </summary>
    Private LargeValueTimer, SmallLargeValueTimer As Timer
    Private LinesPen As Pen
    Private LargeChangeBrush As SolidBrush
    Private _OD As VScrollBarOwnerDraw

#End Region


#Region "Construct/Destruct"

    Public Sub New()
        InitializeComponent()
        ' Sizing comes after InitializeComponent because the resize handler moves the child
        ' buttons, which must already exist.
        Me.Width = 17
        Me.Height = 80

        ' Both timers are created stopped; the mouse-down handlers start them, and the mouse-up
        ' handlers or the limit checks stop them.
        LargeValueTimer = New Timer
        AddHandler LargeValueTimer.Tick, AddressOf LargeValueTimer_Elapsed
        LargeValueTimer.Interval = 50
        SmallLargeValueTimer = New Timer
        AddHandler SmallLargeValueTimer.Tick, AddressOf SmallValueTimer_Elapsed
        SmallLargeValueTimer.Interval = 50

        _ColorCenterLines = Color.White

        _Buttons = New VScrollBarButtonsStyle()
        _ScrollButton = New VScrollBarScrollButtonStyle()

        _BackColorUnderLargeChange = Color.FromArgb(232, 229, 218)

        ' Arrow height is set on the style object before Buttons_ChangeValue copies it to both
        ' arrow buttons.
        _Buttons._Height = 17
        _OD = New VScrollBarOwnerDraw()
        LargeChangeBrush = New SolidBrush(_BackColorUnderLargeChange)
        ' Pen for the thumb's grip lines; ScrollButton_ChangeValue rebuilds it whenever the thumb
        ' style changes.
        LinesPen = New Pen(_ScrollButton._LinesColor)
        ' The style objects report edits through ChangeValue, which re-applies them to the child
        ' buttons.
        AddHandler _Buttons.ChangeValue, AddressOf Buttons_ChangeValue
        AddHandler _ScrollButton.ChangeValue, AddressOf ScrollButton_ChangeValue
        _DrawStyle = DrawStyleEnum.Normal
        ' Applies the initial styles at once, which also places the lower arrow and sizes the
        ' thumb.
        Buttons_ChangeValue()
        ScrollButton_ChangeValue()

        AddHandler Me.MouseLeave, AddressOf VScrollBar_MouseLeave
        AddHandler Me.MouseDown, AddressOf VScrollBar_MouseDown
        AddHandler Me.MouseUp, AddressOf VScrollBar_MouseUp
        AddHandler Me.Paint, AddressOf VScrollBar_Paint
        AddHandler Me.MouseEnter, AddressOf VScrollBar_MouseEnter
    End Sub

    ''' <summary>
    ''' NewValue held to the range that Value accepts, Minimum to Maximum - LargeChange.
    ''' </summary>
    Private Function InRange(ByVal NewValue As Integer) As Integer
        ' Example: Minimum 0, Maximum 100, LargeChange 10: 95 becomes 90 and -5 becomes 0.
        Return Math.Max(_Minimum, Math.Min(_Maximum - _LargeChange, NewValue))
    End Function

    ''' <summary>
    ''' Raises OwnerDraw for the track between the arrows; returns whether the base drawing stays.
    ''' </summary>
    Private Function RaiseBackgroundOwnerDraw(ByVal [Event] As OwnerDrawEventEnum, ByVal G As System.Drawing.Graphics) As Boolean
        ' In Normal style nothing is raised and the default drawing always stays.
        If _DrawStyle <> DrawStyleEnum.OwnerDraw Then Return True
        With _OD
            ' _BaseDraw is reset to True before each raise because the same instance is reused, so
            ' a False left by an earlier handler would otherwise carry over.
            ._BaseDraw = True
            ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Background
            ._Event = [Event]
            ._Graphics = G
            ._Rectangle = Me.ClientRectangle
        End With
        RaiseEvent OwnerDraw(Me, _OD)
        Return _OD._BaseDraw
    End Function

    ''' <summary>
    ''' A press on the track above or below the thumb pages toward the pointer until the thumb
    ''' reaches it, as long as the button is held.
    ''' </summary>
    Private Sub VScrollBar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only the left button pages; other buttons leave ValueVector and the timer untouched.
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' A press above the thumb pages toward Minimum and a press below it pages toward Maximum;
        ' a Y within the thumb's span sets ValueVector to 0 and returns.
        If e.Y < ImageButton3.Top Then
            ValueVector = -1
        ElseIf e.Y >= ImageButton3.Top + ImageButton3.Height Then
            ValueVector = 1
        Else
            ValueVector = 0
            Exit Sub
        End If
        ' tempInt2 is the thumb's travel: the height minus both arrows, the two 1-pixel gaps and
        ' the thumb; it is forced to 1 so the division below is never by zero or a negative
        ' number.
        tempInt2 = Me.Height - ImageButton1.Height * 2 - 2 - ImageButton3.Height
        If tempInt2 <= 0 Then tempInt2 = 1
        ' Converts the pressed Y into the Value whose thumb would be centred there. Example:
        ' height 80, arrows 17, thumb 22, range 0 to 100, LargeChange 50 give a travel of 22, and
        ' a press at Y 50 gives (50 - 11 - 17 - 1) * 50 / 22 = 47.7, rounded to 48.
        LargeChangeLocate = CInt((e.Y - ImageButton3.Height \ 2 - ImageButton1.Height - 1) * (_Maximum - _Minimum - _LargeChange) / tempInt2) + _Minimum
        ' The press itself does not move the value; the timer starts repeating after the delay,
        ' and a release before that applies exactly one step in VScrollBar_MouseUp.
        DelayLoop = 0
        LargeValueTimer.Start()
        If ValueVector = 1 Then
            ' Scroll is reported with the old value here; the value changes only on timer ticks or
            ' on release.
            RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.LargeIncrement, _Value))
        Else
            RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.LargeDecrement, _Value))
        End If
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then RaiseBackgroundOwnerDraw(OwnerDrawEventEnum.MouseDown, Me.CreateGraphics)
        ' Repaints so VScrollBar_Paint fills the pressed side of the track while the timer runs.
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' A release before the repeat delay ran out counts as one LargeChange step.
    ''' </summary>
    Private Sub VScrollBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' ValueVector is 0 when the press fell within the thumb's span or was not the left button,
        ' so there is nothing to end.
        If ValueVector = 0 Then Exit Sub
        LargeValueTimer.Stop()
        ' DelayLoop below 8 means the repeat never started, so the click counts as one LargeChange
        ' toward the pressed side, held in range by InRange.
        If DelayLoop < 8 Then
            _Value = InRange(_Value + _LargeChange * ValueVector)
            CalculateScrollButtonHeightAndTop()
        End If
        DelayLoop = 0
        ValueVector = 0
        ' ValueChanged fires on every paging release, even after held paging has already raised it
        ' on each tick.
        RaiseEvent ValueChanged(Me, EventArgs.Empty)
        RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.EndScroll, _Value))
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' While the track is held, its pressed side is filled with BackColorUnderLargeChange.
    ''' </summary>
    Private Sub VScrollBar_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' If an owner-draw handler clears _BaseDraw, the default fill is skipped entirely.
        If Not RaiseBackgroundOwnerDraw(OwnerDrawEventEnum.Paint, e.Graphics) Then Exit Sub
        ' The fill shows only while paging is active; when LargeValueTimer stops, it calls
        ' Invalidate so the fill disappears.
        If LargeValueTimer.Enabled Then
            If ValueVector < 0 Then
                ' Above the thumb: from the upper arrow's bottom down to the thumb's top.
                e.Graphics.FillRectangle(LargeChangeBrush, 0, ImageButton1.Height, Me.Width, ImageButton3.Top - ImageButton1.Height)
            ElseIf ValueVector > 0 Then
                ' Below the thumb: from the thumb's bottom down to the lower arrow's top.
                e.Graphics.FillRectangle(LargeChangeBrush, 0, ImageButton3.Top + ImageButton3.Height, Me.Width, ImageButton2.Top - ImageButton3.Top - ImageButton3.Height)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Background MouseEnter and MouseLeave only notify an owner-draw handler; the returned flag is
    ''' ignored.
    ''' </summary>
    Private Sub VScrollBar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then RaiseBackgroundOwnerDraw(OwnerDrawEventEnum.MouseEnter, Me.CreateGraphics)
    End Sub

    Private Sub VScrollBar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then RaiseBackgroundOwnerDraw(OwnerDrawEventEnum.MouseLeave, Me.CreateGraphics)
    End Sub

#End Region


#Region "Private functions"

    ''' <summary>
    ''' Keeps the buttons as wide as the control, pins the lower arrow to the bottom and re-fits the
    ''' thumb to the new track length.
    ''' </summary>
    Private Sub VScrollBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ImageButton1.Width = Me.Width
        ImageButton2.Width = Me.Width
        ImageButton2.Top = Me.Height - ImageButton2.Height
        ImageButton3.Width = Me.Width
        CalculateScrollButtonHeightAndTop()
    End Sub

    <RefreshProperties(RefreshProperties.Repaint), DefaultValue(100)> Public Property Maximum() As Integer
        Get
            Return _Maximum
        End Get
        Set(ByVal Value As Integer)
            ' A maximum at or below Minimum drags Minimum down to it, and LargeChange is then
            ' capped to the range. Example: Minimum 0, LargeChange 10, Maximum set to 5 gives
            ' LargeChange 5.
            If Value <= _Minimum Then _Minimum = Value
            ' A Value above the new maximum is pulled down to it without raising ValueChanged.
            If _Value > Value Then _Value = Value
            _Maximum = Value
            If _LargeChange > _Maximum - _Minimum Then
                _LargeChange = _Maximum - _Minimum
            End If
            CalculateScrollButtonHeightAndTop()
        End Set
    End Property

    <RefreshProperties(RefreshProperties.Repaint), DefaultValue(0)> Public Property Minimum() As Integer
        Get
            Return _Minimum
        End Get
        Set(ByVal Value As Integer)
            ' A minimum above Maximum is capped to it, and a Value below the new minimum is raised
            ' to it without ValueChanged. Example: Maximum 100, LargeChange 10, Minimum set to 95
            ' caps LargeChange to 5.
            If Value >= _Maximum Then Value = _Maximum
            If _Value < Value Then _Value = Value
            _Minimum = Value
            If _LargeChange > _Maximum - _Minimum Then
                _LargeChange = _Maximum - _Minimum
            End If
            CalculateScrollButtonHeightAndTop()
        End Set
    End Property


    <DefaultValue(0)> Public Property Value() As Integer
        Get
            Return _Value
        End Get
        Set(ByVal Value As Integer)
            ' Out-of-range values are ignored rather than clamped: with range 0 to 100 and
            ' LargeChange 10, setting 95 leaves Value unchanged and raises nothing.
            If Value < _Minimum Then Return
            If Value > _Maximum - _LargeChange Then Return
            _Value = Value
            CalculateScrollButtonHeightAndTop()
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Set
    End Property

    <DefaultValue(1)> Public Property SmallChange() As Integer
        Get
            Return _SmallChange
        End Get
        Set(ByVal Value As Integer)
            ' Negative input is ignored, and anything beyond the range is capped to it.
            If Value < 0 Then Return
            If Value > _Maximum - _Minimum Then Value = _Maximum - _Minimum
            _SmallChange = Value
            CalculateScrollButtonHeightAndTop()
        End Set
    End Property

    <RefreshProperties(RefreshProperties.Repaint), DefaultValue(10)> Public Property LargeChange() As Integer
        Get
            Return _LargeChange
        End Get
        Set(ByVal Value As Integer)
            ' Zero is accepted and makes CalculateScrollButtonHeightAndTop use its fixed thumb
            ' height.
            If Value < 0 Then Return
            If Value > _Maximum - _Minimum Then Value = _Maximum - _Minimum
            _LargeChange = Value
            CalculateScrollButtonHeightAndTop()
        End Set
    End Property

    ''' <summary>
    ''' Read-only style object; content serialization makes the designer write its nested properties
    ''' rather than replace the object.
    ''' </summary>
    <TypeConverter(GetType(AllConverter)), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Buttons() As VScrollBarButtonsStyle
        Get
            Return _Buttons
        End Get
    End Property

    <TypeConverter(GetType(AllConverter)), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ScrollButton() As VScrollBarScrollButtonStyle
        Get
            Return _ScrollButton
        End Get
    End Property

    <DefaultValue(GetType(System.Drawing.Color), "White")> Public Property ColorCenterLines() As Color
        Get
            Return _ColorCenterLines
        End Get
        Set(ByVal Value As Color)
            _ColorCenterLines = Value
        End Set
    End Property

    ''' <summary>
    ''' Switching to OwnerDraw makes each paint and mouse handler here raise OwnerDraw and consult
    ''' its answer.
    ''' </summary>
    <DefaultValue(GetType(VScrollBar.DrawStyleEnum), "Normal")> Public Property DrawStyle() As VScrollBar.DrawStyleEnum
        Get
            Return _DrawStyle
        End Get
        Set(ByVal Value As VScrollBar.DrawStyleEnum)
            _DrawStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies every style setting from _Buttons to both arrow buttons, which differ only in
    ''' background-image rotation; it runs from the constructor, on load and whenever _Buttons
    ''' raises ChangeValue.
    ''' </summary>
    Private Sub Buttons_ChangeValue()
        With ImageButton1
            .Border.Color = _Buttons._ColorBorders
            .Border.Enabled = _Buttons._DrawBorder
            .NormalBackColor = _Buttons._NormalBackColor
            .NormalBackgroundImage = _Buttons._NormalImage
            .NormalTextColor = _Buttons._NormalArrowsColor
            .PushBackColor = _Buttons._PushBackColor
            .PushBackgroundImage = _Buttons._PushImage
            .PushTextColor = _Buttons._PushArrowsColor
            .CutColorInBackgroundImage = _Buttons._CutColorInBackgroundImage
            .NewColorInBackgroundImage = _Buttons._NewColorInBackgroundImage
            .OldColorInBackgroundImage = _Buttons._OldColorInBackgroundImage
            .BackgroundImageRotateCanvas = CType(_Buttons._UpperButtonRotateBackgroundImage, ImageButton.RotateEnum)
            .MouseEnterBackColor = _Buttons._MouseEnterBackColor
            .MouseEnterBackgroundImage = _Buttons._MouseEnterBackgroundImage
            ' Both arrows always get the same height, which CalculateScrollButtonHeightAndTop and
            ' the drag math rely on when they use one arrow's height for both ends.
            .Height = _Buttons._Height
            .MouseEnterTextColor = _Buttons._MouseEnterArrowsColor
        End With
        ' With arrows turned off, the buttons get empty text, leaving only back colour, image and
        ' border.
        If _Buttons._DrawArrows Then
            ImageButton1.Text = "5"
            ImageButton2.Text = "6"
        Else
            ImageButton1.Text = ""
            ImageButton2.Text = ""
        End If
        With ImageButton2
            .Border.Color = _Buttons._ColorBorders
            .Border.Enabled = _Buttons._DrawBorder
            .NormalBackColor = _Buttons._NormalBackColor
            .NormalBackgroundImage = _Buttons._NormalImage
            .NormalTextColor = _Buttons._NormalArrowsColor
            .PushBackColor = _Buttons._PushBackColor
            .PushBackgroundImage = _Buttons._PushImage
            .PushTextColor = _Buttons._PushArrowsColor
            .CutColorInBackgroundImage = _Buttons._CutColorInBackgroundImage
            .NewColorInBackgroundImage = _Buttons._NewColorInBackgroundImage
            .OldColorInBackgroundImage = _Buttons._OldColorInBackgroundImage
            .BackgroundImageRotateCanvas = CType(_Buttons._LowerButtonRotateBackgroundImage, ImageButton.RotateEnum)
            .MouseEnterBackColor = _Buttons._MouseEnterBackColor
            .MouseEnterBackgroundImage = _Buttons._MouseEnterBackgroundImage
            .Height = _Buttons._Height
            .MouseEnterTextColor = _Buttons._MouseEnterArrowsColor
        End With
        ' A new height moves the lower arrow's top and changes the track length, so the thumb is
        ' recomputed before repainting.
        ImageButton2.Top = Me.Height - ImageButton2.Height
        CalculateScrollButtonHeightAndTop()
        ImageButton2.Invalidate()
        ImageButton1.Invalidate()
    End Sub

    ''' <summary>
    ''' Copies the thumb style from _ScrollButton to ImageButton3; the thumb's height and top are
    ''' left to CalculateScrollButtonHeightAndTop.
    ''' </summary>
    Private Sub ScrollButton_ChangeValue()
        With ImageButton3
            .Border.Color = _ScrollButton._ColorBorders
            .Border.Enabled = _ScrollButton._DrawBorder
            .NormalBackColor = _ScrollButton._NormalBackColor
            .NormalBackgroundImage = _ScrollButton._NormalImage
            .PushBackColor = _ScrollButton._PushBackColor
            .PushBackgroundImage = _ScrollButton._PushImage
            .CutColorInBackgroundImage = _ScrollButton._CutColorInBackgroundImage
            .NewColorInBackgroundImage = _ScrollButton._NewColorInBackgroundImage
            .OldColorInBackgroundImage = _ScrollButton._OldColorInBackgroundImage
            .BackgroundImageRotateCanvas = CType(_ScrollButton._RotateBackgroundImage, ImageButton.RotateEnum)
            .MouseEnterBackColor = _ScrollButton._MouseEnterBackColor
            .MouseEnterBackgroundImage = _ScrollButton._MouseEnterBackgroundImage
        End With
        ' Rebuilt so the grip lines pick up a changed LinesColor on the next thumb paint.
        LinesPen = New Pen(_ScrollButton._LinesColor)
        ImageButton3.Invalidate()
    End Sub

    ''' <summary>
    ''' Thumb height is the track length scaled by LargeChange over the range, with an 8-pixel
    ''' floor; the thumb's top maps Value from Minimum..Maximum - LargeChange onto the travel below
    ''' the upper arrow.
    ''' </summary>
    Private Sub CalculateScrollButtonHeightAndTop()

        ' A zero LargeChange would divide by zero, so a fixed height is used instead.
        If _LargeChange = 0 Then
            tempInt = &H11
        Else
            ' Track length is the height minus both arrows and a 1-pixel gap at each end. Example:
            ' height 80, arrows 17 give 44 pixels; range 100 with LargeChange 50 gives 44 / 2 =
            ' 22, while LargeChange 10 gives 4.4, rounded to 4 and raised to 8.
            tempInt = CInt((Me.Height - ImageButton1.Height * 2 - 2) / ((_Maximum - _Minimum) / _LargeChange))
            If tempInt < 8 Then tempInt = 8
            ' With 8 pixels or less between the arrows, the thumb collapses to zero height.
            If Me.Height - ImageButton1.Height * 2 - 1 <= 8 Then tempInt = 0
        End If

        ImageButton3.Height = tempInt

        tempInt = _Minimum
        ' Usable span of Value; it is forced to 1 when LargeChange equals the range, so the
        ' division below stays defined.
        tempInt2 = (_Maximum - _Minimum) - _LargeChange
        If tempInt2 = 0 Then tempInt2 = 1
        ' Example: height 80, arrows 17, thumb 22, range 0 to 100, LargeChange 50 give a travel of
        ' 80 - 56 - 2 = 22, and Value 25 gives 25 * 22 / 50 + 18 = 29.
        tempInt = CInt((_Value - tempInt) * (Me.Height - (ImageButton1.Height * 2 + ImageButton3.Height) - 2) / tempInt2 _
                  + ImageButton1.Height + 1.0)

        ' Keeps the thumb above the lower arrow even when Value exceeds the usable span; Value 50
        ' in the example lands exactly on this limit of 40.
        If tempInt > Me.Height - ImageButton2.Height - 1 - ImageButton3.Height Then
            tempInt = Me.Height - ImageButton2.Height - 1 - ImageButton3.Height
        End If

        ImageButton3.Top = tempInt

    End Sub

#End Region


#Region "Mouse Events"


    ''' <summary>
    ''' Dragging works in the scroll bar's own coordinates: the pointer's Y minus the grab offset
    ''' gives the new thumb top.
    ''' </summary>
    Private Sub ImageButton3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImageButton3.MouseMove
        If e.Button = MouseButtons.Left Then
            tempInt = Me.PointToClient(Control.MousePosition).Y - saveClientY

            ' Clamps the top between one pixel below the upper arrow and one pixel above the lower
            ' arrow, less the thumb height.
            If tempInt < (ImageButton1.Height + 1) Then
                tempInt = ImageButton1.Height + 1
            End If

            If tempInt > (ImageButton2.Top - ImageButton3.Height - 1) Then
                tempInt = ImageButton2.Top - ImageButton3.Height - 1
            End If
            ImageButton3.Top = tempInt

            tempInt2 = _Minimum

            ' Zero travel means the thumb fills the track, so Value falls to Minimum instead of
            ' dividing by zero.
            If (((Me.Height - (ImageButton2.Height * 2) - 2) - ImageButton3.Height) = 0) Then
                _Value = tempInt2
            Else
                ' Reverses the top calculation: with travel 22, range 100 and LargeChange 50, a
                ' top of 29 gives 50 * 11 / 22 + 0 = 25. The thumb top is set directly, not
                ' recomputed from the rounded value.
                _Value = CInt(((_Maximum - _Minimum - _LargeChange) * (ImageButton3.Top - ImageButton1.Height - 1)) _
                    / (Me.Height - ImageButton2.Height * 2 - 2 - ImageButton3.Height) + tempInt2)
            End If
            ' Both events fire on every move with the button down, even when the move has not
            ' changed Value.
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
            RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.ThumbTrack, _Value))
        End If
    End Sub

    Private Sub ImageButton3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImageButton3.MouseDown
        ' e.Y is in the thumb's own coordinates, which makes it the grab offset that
        ' ImageButton3_MouseMove subtracts.
        saveClientY = e.Y
        RaiseEvent ValueChanged(Me, EventArgs.Empty)
        RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.ThumbTrack, _Value))
        tempBaseDraw = True
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = tempBaseDraw
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Thumb
                ._Event = VScrollBar.OwnerDrawEventEnum.MouseDown
                ._Graphics = ImageButton3.CreateGraphics
                ._Rectangle = ImageButton3.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
            tempBaseDraw = _OD._BaseDraw
        End If
        ' The owner-draw answer decides whether the thumb's default paint draws grip lines until
        ' it is next set; it is written through the public ScrollButton property.
        ScrollButton._DrawLines = tempBaseDraw
    End Sub

    ''' <summary>
    ''' Arrow repeat waits out the same eight-tick delay as paging, then steps by ValueVector each
    ''' tick until a limit is reached, where it stops the timer and pins Value.
    ''' </summary>
    Private Sub SmallValueTimer_Elapsed(ByVal sender As Object, ByVal e As System.EventArgs)
        If DelayLoop < 8 Then
            DelayLoop = DelayLoop + 1
            Exit Sub
        End If
        If ValueVector > 0 Then
            If _Value >= _Maximum - _LargeChange Then
                SmallLargeValueTimer.Stop()
                _Value = _Maximum - _LargeChange
                Exit Sub
            End If
        ElseIf ValueVector < 0 Then
            If _Value <= _Minimum Then
                SmallLargeValueTimer.Stop()
                _Value = _Minimum
                Exit Sub
            End If
        End If
        ' InRange also covers a step that would overshoot the limit. Example: range 0 to 100,
        ' LargeChange 10, SmallChange 3, Value 89: 92 is held to 90.
        _Value = InRange(_Value + ValueVector)
        CalculateScrollButtonHeightAndTop()


        RaiseEvent ValueChanged(Me, EventArgs.Empty)
        If ValueVector > 0 Then
            RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.SmallIncrement, _Value))
        ElseIf ValueVector < 0 Then
            RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.SmallDecrement, _Value))
        End If
    End Sub

    Private Sub ImageButton1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImageButton1.MouseDown
        ' The upper arrow steps toward Minimum; as with track paging, the press alone reports
        ' Scroll without changing Value.
        ValueVector = -_SmallChange
        SmallLargeValueTimer.Start()

        RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.SmallDecrement, _Value))
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = True
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Upper
                ._Event = VScrollBar.OwnerDrawEventEnum.MouseDown
                ._Graphics = ImageButton1.CreateGraphics
                ._Rectangle = ImageButton1.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
        End If
    End Sub

    Private Sub ImageButton2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImageButton2.MouseDown
        ' The lower arrow steps toward Maximum.
        ValueVector = _SmallChange
        SmallLargeValueTimer.Start()

        RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.SmallIncrement, _Value))
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = True
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Lower
                ._Event = VScrollBar.OwnerDrawEventEnum.MouseDown
                ._Graphics = ImageButton2.CreateGraphics
                ._Rectangle = ImageButton2.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
        End If
    End Sub

    Private Sub ImageButton1_2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImageButton1.MouseUp, ImageButton2.MouseUp
        ' Actually this method handles MouseUp for Button1 and Button2
        SmallLargeValueTimer.Stop()

        ' Released before the delay ran out, so exactly one small step is applied, as for a single
        ' click.
        If DelayLoop < 8 Then
            DelayLoop = 0
            _Value = InRange(_Value + ValueVector)
            CalculateScrollButtonHeightAndTop()
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End If
        DelayLoop = 0
        RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.EndScroll, _Value))

        ' sender tells which arrow was released, so the MouseUp raise names the right part.
        If sender Is ImageButton1 Then
            If _DrawStyle = DrawStyleEnum.OwnerDraw Then
                With _OD
                    ._BaseDraw = True
                    ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Upper
                    ._Event = VScrollBar.OwnerDrawEventEnum.MouseUp
                    ._Graphics = ImageButton1.CreateGraphics
                    ._Rectangle = ImageButton1.ClientRectangle
                End With
                RaiseEvent OwnerDraw(Me, _OD)
                tempBaseDraw = _OD._BaseDraw
            End If
        Else
            If _DrawStyle = DrawStyleEnum.OwnerDraw Then
                With _OD
                    ._BaseDraw = True
                    ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Lower
                    ._Event = VScrollBar.OwnerDrawEventEnum.MouseUp
                    ._Graphics = ImageButton2.CreateGraphics
                    ._Rectangle = ImageButton2.ClientRectangle
                End With
                RaiseEvent OwnerDraw(Me, _OD)
                tempBaseDraw = _OD._BaseDraw
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scratch flag shared by the owner-draw handlers: set before each raise and read back from
    ''' _BaseDraw after it.
    ''' </summary>
    Dim tempBaseDraw As Boolean
    ''' <summary>
    ''' Graphics used for the grip lines; an owner-draw handler may replace _Graphics to redirect
    ''' them.
    ''' </summary>
    Dim tempG As System.Drawing.Graphics
    Private Sub ImageButton3_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ImageButton3.Paint
        tempBaseDraw = True
        tempG = e.Graphics

        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = tempBaseDraw
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Thumb
                ._Event = VScrollBar.OwnerDrawEventEnum.Paint
                ._Graphics = e.Graphics
                ._Rectangle = ImageButton3.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
            tempBaseDraw = _OD._BaseDraw
            tempG = _OD._Graphics
        End If


        ' Grip lines are drawn only when enabled, when the thumb is taller than 16 pixels and when
        ' owner-draw did not suppress base drawing.
        If _ScrollButton._DrawLines AndAlso _
           ImageButton3.Height > 16 AndAlso tempBaseDraw Then
            ' Three lines, each spanning 4 pixels either side of the thumb's centre column: one at
            ' the middle row and one 3 pixels above and below it.
            tempInt = ImageButton3.Width \ 2
            tempInt2 = ImageButton3.Height \ 2
            tempG.DrawLine(LinesPen, tempInt - 4, tempInt2, tempInt + 4, tempInt2)
            tempG.DrawLine(LinesPen, tempInt - 4, tempInt2 + 3, tempInt + 4, tempInt2 + 3)
            tempG.DrawLine(LinesPen, tempInt - 4, tempInt2 - 3, tempInt + 4, tempInt2 - 3)
        End If
    End Sub


    ''' <summary>
    ''' Track paging waits out the eight-tick delay, then moves Value one LargeChange per tick
    ''' toward LargeChangeLocate and stops once Value reaches or passes it.
    ''' </summary>
    Private Sub LargeValueTimer_Elapsed(ByVal sender As Object, ByVal e As System.EventArgs)
        If DelayLoop < 8 Then
            DelayLoop = DelayLoop + 1
            Exit Sub
        End If
        If ValueVector = 1 Then
            ' The stop test runs before the step, so the last step may pass the target. Example:
            ' Value 0, LargeChange 10, target 25 step to 10, 20 and 30, then stop.
            If _Value >= LargeChangeLocate Then
                LargeValueTimer.Stop()
                Me.Invalidate()
                Exit Sub
            End If
        Else
            If _Value <= LargeChangeLocate Then
                LargeValueTimer.Stop()
                Me.Invalidate()
                Exit Sub
            End If
        End If

        _Value = _Value + (_LargeChange * ValueVector)
        ' Clamped into Minimum..Maximum - LargeChange, the same range InRange enforces.
        If _Value > _Maximum - _LargeChange Then
            _Value = _Maximum - _LargeChange
        End If
        If _Value < _Minimum Then
            _Value = _Minimum
        End If
        CalculateScrollButtonHeightAndTop()
        ' Invalidate keeps the track fill in step with the moving thumb.
        Me.Invalidate()
        RaiseEvent ValueChanged(Me, EventArgs.Empty)
        If ValueVector = 1 Then
            RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.LargeIncrement, _Value))
        ElseIf ValueVector = -1 Then
            RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.LargeDecrement, _Value))
        End If
    End Sub


    ''' <summary>
    ''' A new brush is made on each set so VScrollBar_Paint uses the new colour.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Color), "232,229,218")> Public Property BackColorUnderLargeChange() As Color
        Get
            Return _BackColorUnderLargeChange
        End Get
        Set(ByVal Value As Color)
            _BackColorUnderLargeChange = Value
            LargeChangeBrush = New SolidBrush(Value)
        End Set
    End Property

    ''' <summary>
    ''' Arrow enter and leave only notify an owner-draw handler; nothing in these handlers acts on
    ''' the returned flag.
    ''' </summary>
    Private Sub ImageButton1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton1.MouseEnter
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = True
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Upper
                ._Event = VScrollBar.OwnerDrawEventEnum.MouseEnter
                ._Graphics = ImageButton1.CreateGraphics
                ._Rectangle = ImageButton1.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
            tempBaseDraw = _OD._BaseDraw
        End If
    End Sub

    Private Sub ImageButton1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton1.MouseLeave
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = True
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Upper
                ._Event = VScrollBar.OwnerDrawEventEnum.MouseLeave
                ._Graphics = ImageButton1.CreateGraphics
                ._Rectangle = ImageButton1.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
            tempBaseDraw = _OD._BaseDraw
        End If
    End Sub

    Private Sub ImageButton2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton2.MouseEnter
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = True
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Lower
                ._Event = VScrollBar.OwnerDrawEventEnum.MouseEnter
                ._Graphics = ImageButton2.CreateGraphics
                ._Rectangle = ImageButton2.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
        End If
    End Sub

    Private Sub ImageButton2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton2.MouseLeave
        tempBaseDraw = True
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = True
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Lower
                ._Event = VScrollBar.OwnerDrawEventEnum.MouseLeave
                ._Graphics = ImageButton2.CreateGraphics
                ._Rectangle = ImageButton2.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
        End If
    End Sub

    Private Sub ImageButton3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImageButton3.MouseUp
        ' Releasing the thumb reports the final position, then the end of the scroll.
        RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.ThumbPosition, _Value))
        RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.EndScroll, _Value))

        tempBaseDraw = True
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = tempBaseDraw
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Thumb
                ._Event = VScrollBar.OwnerDrawEventEnum.MouseUp
                ._Graphics = ImageButton3.CreateGraphics
                ._Rectangle = ImageButton3.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
            tempBaseDraw = _OD._BaseDraw
        End If
        ScrollButton._DrawLines = tempBaseDraw
    End Sub

    ''' <summary>
    ''' Hovering over or leaving the thumb also re-decides whether grip lines are drawn, from the
    ''' owner-draw answer.
    ''' </summary>
    Private Sub ImageButton3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton3.MouseEnter
        tempBaseDraw = True
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = tempBaseDraw
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Thumb
                ._Event = VScrollBar.OwnerDrawEventEnum.MouseEnter
                ._Graphics = ImageButton3.CreateGraphics
                ._Rectangle = ImageButton3.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
            tempBaseDraw = _OD._BaseDraw
        End If
        ScrollButton._DrawLines = tempBaseDraw
    End Sub

    Private Sub ImageButton3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton3.MouseLeave
        tempBaseDraw = True
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = tempBaseDraw
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Thumb
                ._Event = VScrollBar.OwnerDrawEventEnum.MouseLeave
                ._Graphics = ImageButton3.CreateGraphics
                ._Rectangle = ImageButton3.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
            tempBaseDraw = _OD._BaseDraw
        End If
        ScrollButton._DrawLines = tempBaseDraw
    End Sub

    ''' <summary>
    ''' Raised by the upper arrow while drawing its text; a False from the owner-draw handler clears
    ''' e.TextBrush, and the lower arrow does the same below.
    ''' </summary>
    Private Sub ImageButton1_OwnerDraw(ByVal sender As Object, ByVal e As ImageButtonOwnerDrawTextEvent) Handles ImageButton1.OwnerDrawText
        tempBaseDraw = True
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = tempBaseDraw
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Upper
                ._Event = VScrollBar.OwnerDrawEventEnum.Paint
                ._Graphics = e.Graphics
                ._Rectangle = ImageButton1.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
            tempBaseDraw = _OD._BaseDraw
        End If
        If Not tempBaseDraw Then e.TextBrush = Nothing
    End Sub

    Private Sub ImageButton2_OwnerDraw(ByVal sender As Object, ByVal e As ImageButtonOwnerDrawTextEvent) Handles ImageButton2.OwnerDrawText
        tempBaseDraw = True
        If _DrawStyle = DrawStyleEnum.OwnerDraw Then
            With _OD
                ._BaseDraw = tempBaseDraw
                ._ButtonEvent = VScrollBar.OwnerDrawButtonEventEnum.Lower
                ._Event = VScrollBar.OwnerDrawEventEnum.Paint
                ._Graphics = e.Graphics
                ._Rectangle = ImageButton2.ClientRectangle
            End With
            RaiseEvent OwnerDraw(Me, _OD)
            tempBaseDraw = _OD._BaseDraw
        End If
        If Not tempBaseDraw Then e.TextBrush = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Re-applies both style objects when the control loads, so the child buttons match the style
    ''' values in effect at that point.
    ''' </summary>
    Private Sub VScrollBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Buttons_ChangeValue()
        ScrollButton_ChangeValue()

    End Sub

#End Region

End Class
End Namespace
