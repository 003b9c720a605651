' Defines a painted push button and the argument object it hands to custom painting. A left-mouse
' or Space press runs DownEvent and a release runs UpEvent. These set the checked state, the press
' phase in _TypeEvent and the reason code in _SaveCustomStyle, then invalidate. OnPaint turns
' those fields into the background, an On/Off indicator or tinted colours, the image, the text and
' the border. With Style Custom, OnPaint copies the state into one reused ButtonCusomStyle and
' raises CustomStyle, so a handler can draw with the same Graphics. Property setters store their
' value and invalidate, and several also record which change last happened for that handler.
Option Explicit On
Option Strict On

Imports braroTo.HelperClasses
Imports System.ComponentModel

Namespace Windows.Forms
    <DefaultEvent("Click")> Partial Public Class Button : Inherits BaseControl

#Region "Declarations"

        ''' <summary>
        ''' Raised again from the base class's ChangeBorderColor event by the handler below,
        ''' carrying the colour GetBorderColor reads at that moment.
        ''' </summary>
        Public Event BorderColorChenged(ByVal sender As Object, ByVal BorderColor As System.Drawing.Color)
        Private Sub Button_ChangeBorderColor(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ChangeBorderColor
            RaiseEvent BorderColorChenged(Me, GetBorderColor)
        End Sub
        ''' <summary>
        ''' Rectangle and Circle draw an 8-pixel indicator in the state colour. BackColor and
        ''' TextColor put the state colour in place of the background or the text colour. Custom
        ''' leaves the drawing to a CustomStyle handler.
        ''' </summary>
        Public Enum DrawStyleEnum As Byte
            Rectangle = 0
            Circle = 1
            BackColor = 2
            TextColor = 3
            Custom = 4
        End Enum
        ''' <summary>
        ''' Tells a CustomStyle handler, through GetEventName, what kind of change last wrote
        ''' _SaveCustomStyle; the latest write wins and painting does not reset it.
        ''' </summary>
        Public Enum CustomEventEnum As Byte
            ChangeStyle = 0
            Paint = 1
            [Event] = 2
            ChangeBackColor = 3
            ChangeTriggerValue = 4
            ChangeForeColor = 5
        End Enum

        Public Event CustomStyle(ByVal sender As Object, ByVal e As ButtonCusomStyle)

        Private _ColorOffMode As Color
        Private _BackColor As System.Drawing.Color
        Private _ColorOnMode As System.Drawing.Color
        Private _ForeColor As System.Drawing.Color
        ''' <summary>
        ''' _Checkable is the storage behind Trigger; _Checked is the state that picks ColorOnMode
        ''' over ColorOffMode when painting.
        ''' </summary>
        Private _Checkable As Boolean
        Private _GraphicsMode As Boolean
        Private _SetColorBorder As Boolean
        Private _Checked As Boolean
        Private _BackWarning As Boolean
        Private _Frize As Boolean
        Private _TextAlign As ContentAlignment
        Private _Picture As System.Drawing.Image
        Private _StyleConstants As DrawStyleEnum
        ''' <summary>
        ''' Press phase passed to the custom painter. While Border.NotChangeByClick is false,
        ''' DownEvent sets 0 and UpEvent sets 1; when it is true, a press sets 1 and a release
        ''' leaves the value alone. Leaving the control resets it to 0.
        ''' </summary>
        Private _TypeEvent As Byte
        Private _Format As System.Drawing.StringFormat
        Private _TextOffset As System.Drawing.Point
        ''' <summary>
        ''' One instance is reused for every CustomStyle raise, and OnPaint overwrites its fields
        ''' before each raise, so a handler sees only the current paint's values in it.
        ''' </summary>
        Private _Custom As New ButtonCusomStyle
        Private _ImageRectangle As Rectangle
        Private _SaveCustomStyle As CustomEventEnum

#End Region

        ''' <summary>
        ''' Sets the values that the DefaultValue attributes name.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
            _ColorOffMode = Color.Red
            _ColorOnMode = Color.Lime
            _ImageRectangle = New Rectangle(0, 0, 16, 16)
            _BackColor = SystemColors.Control
            _ForeColor = Color.Black
            ' Going through the property rather than the field also builds _Format, which OnPaint
            ' passes to DrawString.
            TextAlign = ContentAlignment.MiddleCenter
        End Sub

        ''' <summary>
        ''' Repaint on resize because the indicator position and the text rectangle depend on Height
        ''' and Width.
        ''' </summary>
        Private Sub Button_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
            Invalidate()
        End Sub

        <DefaultValue(GetType(Color), "Red")> Public Property ColorOffMode() As System.Drawing.Color
            Get
                Return _ColorOffMode
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _ColorOffMode = Value
                Invalidate()
            End Set
        End Property
        <DefaultValue(GetType(System.Drawing.Color), "Lime")> Public Property ColorOnMode() As System.Drawing.Color
            Get
                Return _ColorOnMode
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _ColorOnMode = Value
                Invalidate()
            End Set
        End Property
        <DefaultValue(False)> Public Property Trigger() As Boolean
            Get
                Return _Checkable
            End Get
            Set(ByVal Value As Boolean)
                _Checkable = Value
                _SaveCustomStyle = CustomEventEnum.ChangeTriggerValue
                ' Switching Trigger off also clears _Checked, so a latched On state does not stay
                ' lit once the button becomes momentary.
                If Not Value Then _Checked = False
                Invalidate()
            End Set
        End Property
        <DefaultValue(False)> Public Property GraphicsMode() As Boolean
            Get
                Return _GraphicsMode
            End Get
            Set(ByVal Value As Boolean)
                _GraphicsMode = Value
                Invalidate()
            End Set
        End Property
        Private Sub Button_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
            ' Leaving the control resets the press phase reported to a custom painter; no repaint
            ' is requested.
            _TypeEvent = 0
        End Sub
        <DefaultValue(GetType(System.Drawing.Image), "Nothing")> Public Overloads Property Image() As System.Drawing.Image
            Get
                Return _Picture
            End Get
            Set(ByVal Value As System.Drawing.Image)
                _Picture = Value
                Invalidate()
            End Set
        End Property
        <DefaultValue(GetType(System.Drawing.Rectangle), "0,0,16,16")> Public Property ImageRectangle() As Rectangle
            Get
                Return _ImageRectangle
            End Get
            Set(ByVal Value As Rectangle)
                _ImageRectangle = Value
                Invalidate()
            End Set
        End Property
        <DefaultValue(GetType(DrawStyleEnum), "Rectangle")> Public Property Style() As DrawStyleEnum
            Get
                Return _StyleConstants
            End Get
            Set(ByVal Value As DrawStyleEnum)
                _StyleConstants = Value
                _SaveCustomStyle = CustomEventEnum.ChangeStyle
                Invalidate()
            End Set
        End Property
        <DefaultValue(GetType(Color), "Control")> Public Overridable Shadows Property BackColor() As System.Drawing.Color
            Get
                Return _BackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _BackColor = Value
                Invalidate()
                ' Invalidate only queues a repaint, so setting the reason after it still takes
                ' effect before OnPaint runs.
                _SaveCustomStyle = CustomEventEnum.ChangeBackColor
            End Set
        End Property

        Private Sub Button_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
            Invalidate()
        End Sub

        ''' <summary>
        ''' Release handling. In trigger mode each release flips _Checked, so successive clicks
        ''' alternate On and Off; otherwise the release clears the On state that DownEvent set.
        ''' </summary>
        Private Sub UpEvent()
            If _Checkable Then _Checked = Not _Checked Else _Checked = False
            If Not Border.NotChangeByClick Then _TypeEvent = 1
            ' A single-line If governs both statements after Then, so the border flag and the
            ' reason are both left alone when NotChangeByClick is true.
            If Not Border.NotChangeByClick Then _
            _SetColorBorder = False : _SaveCustomStyle = CustomEventEnum.Event
            Invalidate()
        End Sub
        ''' <summary>
        ''' Press handling. A momentary button (Trigger False) shows On while held, and a trigger
        ''' button keeps its state until release. Example: with Trigger False, press then release
        ''' gives Checked True then False; with Trigger True starting Off, press then release gives
        ''' Off then On.
        ''' </summary>
        Private Sub DownEvent()
            If Not _Checkable Then _Checked = True
            ' The phase is 0 on a press normally, or 1 when NotChangeByClick is true.
            If Not Border.NotChangeByClick Then _TypeEvent = 0 Else _TypeEvent = 1
            If Not Border.NotChangeByClick Then _
            _SetColorBorder = True : _SaveCustomStyle = CustomEventEnum.Event
            Invalidate()
        End Sub

        <Browsable(True)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal Value As String)
                MyBase.Text = Value
                Invalidate()
            End Set
        End Property
        <Browsable(True)> <DefaultValue(False)> Public Property Checked() As Boolean
            Get
                Return _Checked
            End Get
            Set(ByVal Value As Boolean)
                _Checked = Value
                Invalidate()
            End Set
        End Property
        <DefaultValue(GetType(System.Drawing.ContentAlignment), "MiddleCenter")> Public Shadows Property TextAlign() As System.Drawing.ContentAlignment
            Get
                Return _TextAlign
            End Get
            Set(ByVal Value As System.Drawing.ContentAlignment)
                _TextAlign = Value
                ' The StringFormat is rebuilt here from the alignment, so OnPaint does not compute
                ' it on each paint.
                _Format = Helper.AnaliseContentAligment(Value)
                Invalidate()
            End Set
        End Property

        Private Sub Button_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' Load raises _SetColorBorder and rebuilds _Format from the stored alignment.
            _SetColorBorder = True : _Format = Helper.AnaliseContentAligment(_TextAlign)
        End Sub

        ''' <summary>
        ''' The offset moves the origin of the text rectangle while its size stays Width by Height.
        ''' A positive offset therefore shifts the text right or down and can push it past the edge.
        ''' </summary>
        <DefaultValue(GetType(System.Drawing.Point), "0,0")> Public Shadows Property TextOffset() As System.Drawing.Point
            Get
                Return _TextOffset
            End Get
            Set(ByVal Value As System.Drawing.Point)
                _TextOffset = Value
                Invalidate()
            End Set
        End Property

        <DefaultValue(False)> Public Property BackWarning() As Boolean
            Get
                Return _BackWarning
            End Get
            Set(ByVal Value As Boolean)
                _BackWarning = Value
                Invalidate()
            End Set
        End Property

        <DefaultValue(GetType(Color), "Black")> Public Overridable Shadows Property ForeColor() As System.Drawing.Color
            Get
                Return _ForeColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _ForeColor = Value
                _SaveCustomStyle = CustomEventEnum.ChangeForeColor
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' While true, the press, release, key, click and double-click overrides return before
        ''' reaching the base class, so no Click events are raised and the look does not change.
        ''' Setting it does not repaint.
        ''' </summary>
        <DefaultValue(False)> Public Property Frize() As Boolean
            Get
                Return _Frize
            End Get
            Set(ByVal Value As Boolean)
                _Frize = Value
            End Set
        End Property
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            If _Frize Then Exit Sub
            ' Only the left button starts a press.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then DownEvent()
            MyBase.OnMouseDown(e)
        End Sub
        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            If _Frize Then Exit Sub
            ' Runs for whichever mouse button is released.
            UpEvent()
            MyBase.OnMouseUp(e)
        End Sub
        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            If _Frize Then Exit Sub
            If e.KeyCode = Keys.Space Then DownEvent()
            MyBase.OnKeyDown(e)
        End Sub
        Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
            If _Frize Then Exit Sub
            ' Both calls belong to the single-line If. A Space release completes the press and
            ' raises Click through the base OnClick, passing the key arguments as the EventArgs.
            If e.KeyCode = Keys.Space Then UpEvent() : MyBase.OnClick(e)
            MyBase.OnKeyUp(e)
        End Sub
        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            If _Frize Then Exit Sub
            MyBase.OnClick(e)
        End Sub
        Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
            If _Frize Then Exit Sub
            MyBase.OnDoubleClick(e)
        End Sub

        ''' <summary>
        ''' Paints the background in the button's own BackColor, the On/Off colour as Style says,
        ''' the picture and the text, then the border.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim G As Graphics = e.Graphics
            ' StateColor is the On colour when checked and the Off colour otherwise. It fills the
            ' indicator and, under the BackColor and TextColor styles, replaces the background or
            ' the text colour.
            Dim StateColor As Color = _ColorOffMode
            If _Checked Then StateColor = _ColorOnMode
            Dim Back As Color = _BackColor
            Dim Fore As Color = _ForeColor
            If _StyleConstants = DrawStyleEnum.BackColor Then Back = StateColor
            If _StyleConstants = DrawStyleEnum.TextColor Then Fore = StateColor
            Using BackBrush As New SolidBrush(Back)
                G.FillRectangle(BackBrush, ClientRectangle)
            End Using
            ' An 8-pixel square 4 pixels from the left edge, centred vertically: for Height 30 it
            ' spans y 11 to 19.
            Dim Indicator As New Rectangle(4, Height \ 2 - 4, 8, 8)
            Using StateBrush As New SolidBrush(StateColor)
                ' BackColor and TextColor match no Case, so under those styles no indicator is
                ' drawn.
                Select Case _StyleConstants
                    Case DrawStyleEnum.Rectangle
                        G.FillRectangle(StateBrush, Indicator)
                        G.DrawRectangle(Pens.Black, Indicator)
                    Case DrawStyleEnum.Circle
                        G.FillEllipse(StateBrush, Indicator)
                        G.DrawEllipse(Pens.Black, Indicator)
                    Case DrawStyleEnum.Custom
                        ' Copies the current state into the shared argument just before raising,
                        ' including the reason last recorded and this paint's Graphics.
                        With _Custom
                            ._ColorOnMode = _ColorOnMode
                            ._ColorOffMode = _ColorOffMode
                            ._Checked = _Checked
                            ._TypeEvent = _TypeEvent
                            ._GetEventName = _SaveCustomStyle
                            ._Graphics = G
                            ._Rectangle = ClientRectangle
                        End With
                        ' The handler draws after the background and before the image, text and
                        ' border, so those are painted over its output.
                        RaiseEvent CustomStyle(Me, _Custom)
                End Select
            End Using
            If Not _Picture Is Nothing Then G.DrawImage(_Picture, _ImageRectangle)
            ' Applies to the text drawn below in this paint call.
            If _GraphicsMode Then G.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            Using TextBrush As New SolidBrush(Fore)
                G.DrawString(Text, Font, TextBrush, New RectangleF(_TextOffset.X, _TextOffset.Y, Width, Height), _Format)
            End Using
            ' The border is drawn last, so it stays on top of everything else.
            BaseControl_DrawBorder(Nothing, G)
        End Sub

        ''' <summary>
        ''' Exposes the base class's border colour without showing it in the property grid;
        ''' BorderColorChenged passes this value.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property GetBorderColor() As System.Drawing.Color
            Get
                Return MyBase.GetBorderColor()
            End Get
        End Property

        ''' <summary>
        ''' These Shadows properties hide the inherited scrolling, dock padding and IME settings
        ''' from the designer and the editor. Their empty getters return the type's default value,
        ''' and their setters discard the value.
        ''' </summary>
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Shadows Property AutoScroll() As Boolean
            Get
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Shadows Property AutoScrollMargin() As System.Drawing.Size
            Get
            End Get
            Set(ByVal Value As System.Drawing.Size)
            End Set
        End Property
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Shadows Property AutoScrollMinSize() As System.Drawing.Size
            Get
            End Get
            Set(ByVal Value As System.Drawing.Size)
            End Set
        End Property
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Shadows Property DockPadding() As System.Windows.Forms.DockStyle
            Get
            End Get
            Set(ByVal Value As System.Windows.Forms.DockStyle)
            End Set
        End Property
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Shadows Property ImeMode() As System.Windows.Forms.ImeMode
            Get
            End Get
            Set(ByVal Value As System.Windows.Forms.ImeMode)
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Read-only view of the button state for a CustomStyle handler. Button fills the Friend fields
    ''' in OnPaint, so code outside the assembly can only read them through the properties.
    ''' </summary>
    Public Class ButtonCusomStyle

        Private _ChangeForeColor As Boolean
        Private _ChangeBackColor As Boolean

        Public ReadOnly Property GetEventName() As Button.CustomEventEnum
            Get
                Return _GetEventName
            End Get
        End Property
        Public Property ChangeBackColor() As Boolean
            Get
                Return _ChangeBackColor
            End Get
            Set(ByVal Value As Boolean)
                _ChangeBackColor = Value
            End Set
        End Property
        Public Property ChangeForeColor() As Boolean
            Get
                Return _ChangeForeColor
            End Get
            Set(ByVal Value As Boolean)
                _ChangeForeColor = Value
            End Set
        End Property
        ''' <summary>
        ''' The Graphics of the paint call that raised the event; it belongs to that call.
        ''' </summary>
        Public ReadOnly Property Graphics() As System.Drawing.Graphics
            Get
                Return _Graphics
            End Get
        End Property
        Public ReadOnly Property GetColorOnMode() As System.Drawing.Color
            Get
                Return _ColorOnMode
            End Get
        End Property
        Public ReadOnly Property GetColorOffMode() As System.Drawing.Color
            Get
                Return _ColorOffMode
            End Get
        End Property
        Public ReadOnly Property Checked() As Boolean
            Get
                Return _Checked
            End Get
        End Property
        ''' <summary>
        ''' 0 or 1, as written by the press handlers and by Leave.
        ''' </summary>
        Public ReadOnly Property GetTypeEvent() As Byte
            Get
                Return _TypeEvent
            End Get
        End Property

        ''' <summary>
        ''' The whole client area, not just the indicator square.
        ''' </summary>
        Public ReadOnly Property GetRectangle() As System.Drawing.Rectangle
            Get
                Return _Rectangle
            End Get
        End Property

        Friend _ColorOnMode As System.Drawing.Color
        Friend _ColorOffMode As System.Drawing.Color
        Friend _Checked As Boolean
        Friend _TypeEvent As Byte
        Friend _GetEventName As Button.CustomEventEnum
        Friend _Graphics As System.Drawing.Graphics
        Friend _Rectangle As System.Drawing.Rectangle
    End Class
End Namespace
