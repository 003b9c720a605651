' Holds the look of a vertical scroll bar as plain option objects. The abstract base keeps the
' settings shared by every button: border and back colours for the normal, pushed and mouse-over
' states, colours used on the background image, and one image per state. Each setter stores its
' value and raises BaseChangeValue. The arrow-button style and the centre-button style each add
' their own settings and relay the base event as their own ChangeValue, so a listener needs only
' ChangeValue to hear about any change. VScrollBarOwnerDraw carries a Graphics, a rectangle and
' event kinds for owner drawing; only its BaseDraw flag can be written back.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms


Namespace Windows.Forms


    ''' <summary>
    ''' Stile dei pulsanti di Scroll di VScrollBar
    ''' </summary>
    Public MustInherit Class VScrollBarBaseButtonStyle
        ''' <summary>
        ''' Raised by every base setter. It is Friend, so only code in this assembly can handle it.
        ''' Each subclass forwards it as ChangeValue.
        ''' </summary>
        Friend Event BaseChangeValue()
        ''' <summary>
        ''' The backing fields are Friend, so code in the assembly can read or write them directly;
        ''' such writes skip the properties and raise no event.
        ''' </summary>
        Friend _ColorBorders As Color = Color.Black
        Friend _NormalBackColor As Color = Color.FromArgb(186, 209, 252)
        Friend _PushBackColor As Color = Color.FromArgb(161, 189, 250)
        Friend _DrawBorder As Boolean = True
        Friend _CutColorInBackgroundImage As Color = Color.Black
        Friend _NewColorInBackgroundImage As Color = Color.Transparent
        Friend _OldColorInBackgroundImage As Color = Color.Transparent
        Friend _MouseEnterBackColor As Color = Color.FromArgb(202, 224, 255)
        ''' <summary>
        ''' All three images start as Nothing until they are assigned.
        ''' </summary>
        Friend _NormalImage, _PushImage, _MouseEnterBackgroundImage As Image
        ''' <summary>
        ''' No property in this class exposes this field, so it stays 0 unless assembly code sets
        ''' it.
        ''' </summary>
        Friend _GammaInBackgroundImage As Integer

#Region "Proprietà"

#Region "Chrome"

        ''' <summary>
        ''' The designer compares the current value with this default to decide whether to serialize
        ''' it and what Reset restores. The string goes through the Color type converter, so it must
        ''' name the same colour as the field initializer.
        ''' </summary>
        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Black")> _
        Public Property ColorBorders() As Color
            Get
                Return _ColorBorders
            End Get
            Set(ByVal Value As Color)
                ' The event is raised on every assignment, even when the new value equals the old
                ' one.
                _ColorBorders = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property

        ''' <summary>
        ''' The text "186, 209, 252" is read as R, G, B by the Color converter and matches the
        ''' initializer on _NormalBackColor.
        ''' </summary>
        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "186, 209, 252")> _
        Public Property NormalBackColor() As Color
            Get
                Return _NormalBackColor
            End Get
            Set(ByVal Value As Color)
                _NormalBackColor = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "161, 189, 250")> _
        Public Property PushBackColor() As Color
            Get
                Return _PushBackColor
            End Get
            Set(ByVal Value As Color)
                _PushBackColor = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "202, 224, 255")> _
        Public Property MouseEnterBackColor() As Color
            Get
                Return _MouseEnterBackColor
            End Get
            Set(ByVal Value As Color)
                _MouseEnterBackColor = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(True)> _
        Public Property DrawBorder() As Boolean
            Get
                Return _DrawBorder
            End Get
            Set(ByVal Value As Boolean)
                _DrawBorder = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property

#End Region

#Region "Image"

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Black")> _
        Public Property CutColorInBackgroundImage() As Color
            Get
                Return _CutColorInBackgroundImage
            End Get
            Set(ByVal Value As Color)
                _CutColorInBackgroundImage = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Transparent")> _
        Public Property NewColorInBackgroundImage() As Color
            Get
                Return _NewColorInBackgroundImage
            End Get
            Set(ByVal Value As Color)
                _NewColorInBackgroundImage = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Transparent")> _
        Public Property OldColorInBackgroundImage() As Color
            Get
                Return _OldColorInBackgroundImage
            End Get
            Set(ByVal Value As Color)
                _OldColorInBackgroundImage = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property

        ''' <summary>
        ''' A default of Nothing means no image is written to designer code unless one has been
        ''' assigned.
        ''' </summary>
        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Image), Nothing)> _
        Public Property NormalImage() As Image
            Get
                Return _NormalImage
            End Get
            Set(ByVal Value As Image)
                _NormalImage = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Image), Nothing)> _
        Public Property PushImage() As Image
            Get
                Return _PushImage
            End Get
            Set(ByVal Value As Image)
                _PushImage = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Image), Nothing)> _
        Public Property MouseEnterBackgroundImage() As Image
            Get
                Return _MouseEnterBackgroundImage
            End Get
            Set(ByVal Value As Image)
                _MouseEnterBackgroundImage = Value
                RaiseEvent BaseChangeValue()
            End Set
        End Property


#End Region

#End Region

    End Class

    ''' <summary>
    ''' Stile del pulsante frecce
    ''' </summary>
    Public Class VScrollBarButtonsStyle
        Inherits VScrollBarBaseButtonStyle

#Region "Variabili"
        ''' <summary>
        ''' All three arrow colours start as the same RGB value, so the normal, pushed and hover
        ''' states look alike until one of them is changed.
        ''' </summary>
        Friend _NormalArrowsColor As Color = Color.FromArgb(77, 97, 133)
        Friend _PushArrowsColor As Color = Color.FromArgb(77, 97, 133)
        Friend _MouseEnterArrowsColor As Color = Color.FromArgb(77, 97, 133)
        Friend _DrawArrows As Boolean = True
        Friend _UpperButtonRotateBackgroundImage As VScrollBar.RotateEnum = VScrollBar.RotateEnum.NoRotate
        Friend _LowerButtonRotateBackgroundImage As VScrollBar.RotateEnum = VScrollBar.RotateEnum.NoRotate
        ''' <summary>
        ''' No initializer is given, so the field starts at 0 until Height is set.
        ''' </summary>
        Friend _Height As Integer
        ''' <summary>
        ''' This is the single notification for this class. It is raised by its own setters and,
        ''' through Base_ChangeValue, by every inherited setter.
        ''' </summary>
        Friend Event ChangeValue()
#End Region


#Region "Proprietà"

        ''' <summary>
        ''' Does nothing beyond the base constructor. The defaults come from the field initializers.
        ''' </summary>
        Public Sub New()
            MyBase.New()

        End Sub

        <System.ComponentModel.DefaultValue(GetType(VScrollBar.RotateEnum), "NoRotate")> _
        Public Property UpperButtonRotateBackgroundImage() As VScrollBar.RotateEnum
            Get
                Return _UpperButtonRotateBackgroundImage
            End Get
            Set(ByVal Value As VScrollBar.RotateEnum)
                _UpperButtonRotateBackgroundImage = Value
                RaiseEvent ChangeValue()
            End Set
        End Property
        <System.ComponentModel.DefaultValue(GetType(VScrollBar.RotateEnum), "NoRotate")> _
        Public Property LowerButtonRotateBackgroundImage() As VScrollBar.RotateEnum
            Get
                Return _LowerButtonRotateBackgroundImage
            End Get
            Set(ByVal Value As VScrollBar.RotateEnum)
                _LowerButtonRotateBackgroundImage = Value
                RaiseEvent ChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "77, 97, 133")> _
        Public Property NormalArrowsColor() As Color
            Get
                Return _NormalArrowsColor
            End Get
            Set(ByVal Value As Color)
                _NormalArrowsColor = Value
                RaiseEvent ChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "77, 97, 133")> _
        Public Property MouseEnterArrowsColor() As Color
            Get
                Return _MouseEnterArrowsColor
            End Get
            Set(ByVal Value As Color)
                _MouseEnterArrowsColor = Value
                RaiseEvent ChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "77, 97, 133")> _
        Public Property PushArrowsColor() As Color
            Get
                Return _PushArrowsColor
            End Get
            Set(ByVal Value As Color)
                _PushArrowsColor = Value
                RaiseEvent ChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(True)> _
        Public Property DrawArrows() As Boolean
            Get
                Return _DrawArrows
            End Get
            Set(ByVal Value As Boolean)
                _DrawArrows = Value
                RaiseEvent ChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(17)> _
        Public Property Height() As Integer
            Get
                Return _Height

            End Get
            Set(ByVal Value As Integer)
                ' A negative height is clamped rather than rejected. For example, setting -5
                ' stores 0 and still raises ChangeValue.
                If Value < 0 Then
                    Value = 0
                End If
                _Height = Value
                RaiseEvent ChangeValue()
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Relays the base event, so a change to an inherited property such as NormalBackColor
        ''' reaches handlers of ChangeValue. Without this handler, those changes would not be heard
        ''' through ChangeValue.
        ''' </summary>
        Private Sub Base_ChangeValue() Handles MyBase.BaseChangeValue
            RaiseEvent ChangeValue()
        End Sub

    End Class

    ''' <summary>
    ''' Stile del pulsante centrale
    ''' </summary>
    Public Class VScrollBarScrollButtonStyle
        Inherits VScrollBarBaseButtonStyle

#Region "Variabili"
        ''' <summary>
        ''' Like the arrow style, these fields start at their defaults and are changed through the
        ''' properties below, each of which raises ChangeValue.
        ''' </summary>
        Friend _RotateBackgroundImage As VScrollBar.RotateEnum = VScrollBar.RotateEnum.NoRotate
        Friend _LinesColor As Color = Color.Blue
        Friend _DrawLines As Boolean = True
        Friend Event ChangeValue()
#End Region


#Region "Proprietà"

        Public Sub New()
            MyBase.New()

        End Sub


        <System.ComponentModel.DefaultValue(GetType(VScrollBar.RotateEnum), "NoRotate")> _
        Public Property RotateBackgroundImage() As VScrollBar.RotateEnum
            Get
                Return _RotateBackgroundImage
            End Get
            Set(ByVal Value As VScrollBar.RotateEnum)
                _RotateBackgroundImage = Value
                RaiseEvent ChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Blue")> _
        Public Property LinesColor() As Color
            Get
                Return _LinesColor
            End Get
            Set(ByVal Value As Color)
                _LinesColor = Value
                RaiseEvent ChangeValue()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(True)> _
        Public Property DrawLines() As Boolean
            Get
                Return _DrawLines
            End Get
            Set(ByVal Value As Boolean)
                _DrawLines = Value
                RaiseEvent ChangeValue()
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Forwards inherited property changes to this class's ChangeValue, just as the arrow style
        ''' does.
        ''' </summary>
        Private Sub Base_ChangeValue() Handles MyBase.BaseChangeValue
            RaiseEvent ChangeValue()
        End Sub
    End Class

    ''' <summary>
    ''' The fields are Friend, so only code in this assembly fills them. Outside code sees read-only
    ''' Graphics, Rectangle, ButtonEvent and Event.
    ''' </summary>
    Public Class VScrollBarOwnerDraw


        Friend _Graphics As System.Drawing.Graphics
        Friend _Rectangle As System.Drawing.Rectangle
        Friend _ButtonEvent As VScrollBar.OwnerDrawButtonEventEnum
        Friend _Event As VScrollBar.OwnerDrawEventEnum
        Friend _BaseDraw As Boolean


        Public ReadOnly Property Graphics() As System.Drawing.Graphics
            Get
                Return _Graphics
            End Get
        End Property

        Public ReadOnly Property Rectangle() As System.Drawing.Rectangle
            Get
                Return _Rectangle
            End Get
        End Property


        Public ReadOnly Property ButtonEvent() As VScrollBar.OwnerDrawButtonEventEnum
            Get
                Return _ButtonEvent
            End Get
        End Property

        Public ReadOnly Property [Event]() As VScrollBar.OwnerDrawEventEnum
            Get
                Return _Event
            End Get
        End Property

        ''' <summary>
        ''' The only writable member, so it is the one value a receiver of this object can set for
        ''' the code that created it.
        ''' </summary>
        Public Property BaseDraw() As Boolean
            Get
                Return _BaseDraw
            End Get
            Set(ByVal Value As Boolean)
                _BaseDraw = Value
            End Set
        End Property

    End Class


End Namespace
