' A user control that paints its own background and draws a border whose colour follows focus,
' pointer and enabled state. Border settings live in a BaseControlBorderStyleEnum and background
' gradient settings in a BaseControlLinerGradient. Each of these raises Change when a property is
' set, and the control turns that into an Invalidate plus a public notification. Focus and mouse
' handlers set cIsFocused and cIsColorBorder, then either draw the border at once in a chosen
' colour or invalidate so OnPaint redraws it. BaseControl_DrawBorder is the single drawing path:
' it resolves the colour, decides whether to draw at all, builds brush and pen, and draws a
' rectangle or hands the work to DrawCustomBorder handlers.
Imports System.ComponentModel

'desculpe mas não traduzi os comentários para o inglês... é mais fácil escrever o próprio idioma <3
'veja os comentários das classes em que eu fiz, pois existem algumas coisas úteis que você gostaria de saber
Namespace Windows.Forms
<ToolboxItem(True)> Partial Public Class BaseControl
    Inherits System.Windows.Forms.UserControl


    'Enum dos estilos de borda
    Public Enum BorderStyleEnum As Byte
        A
        B
        C
        D
        E
        F
        G
        H
        I
        J
        ''' <summary>
        ''' Flat is the default style of a new border object. BaseControl_DrawBorder treats every
        ''' value except Custom the same way, drawing a plain rectangle.
        ''' </summary>
        Flat
        L
        M
        N
        ''' <summary>
        ''' Custom makes BaseControl_DrawBorder skip its own rectangle. It fills the shared
        ''' BorderControlDrawCustomBorder and raises DrawCustomBorder instead.
        ''' </summary>
        Custom
    End Enum

    ''' <summary>
    ''' The border and gradient objects are created before the handlers are attached, because
    ''' AddHandler binds to these particular instances. Objects assigned later through the setters
    ''' are not wired here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        _Border = New BaseControlBorderStyleEnum
        _BackgroundLineGradiendSolid = New BaseControlLinerGradient
        DCB = New BorderControlDrawCustomBorder
        _BackgroundImageEnabled = True
        ' These three styles make background and border painting happen in one buffered pass,
        ' which limits flicker when the border is redrawn on every focus or pointer change.
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        ' Change leads to Invalidate and ChangeBorderParameters. ChangeWidth goes through the
        ' resize path instead, so a width change also raises Resize.
        AddHandler _Border.Change, AddressOf BorderChange
        AddHandler _Border.ChangeWidth, AddressOf RefreshResizeBy_BorderWidthMessage
        AddHandler _BackgroundLineGradiendSolid.Change, AddressOf ChangeBackLinerGradientSolidNow
    End Sub

#Region "Propriedades"

    'Propriedade de Borda
    Private _Border As BaseControlBorderStyleEnum

    ''' <summary>
    ''' Content serialization makes the designer write out the nested settings of the border object
    ''' rather than replacing the object.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)> _
    <System.ComponentModel.TypeConverter(GetType(AllConverter))> _
    Public Property Border() As BaseControlBorderStyleEnum
        Get
            Return _Border
        End Get
        Set(ByVal Value As BaseControlBorderStyleEnum)
            ' Assigning a new object neither invalidates nor attaches the Change handlers. Later
            ' edits to that object therefore do not repaint the control on their own.
            _Border = Value
        End Set
    End Property

    'Variável usada pra saber se o controle está em foco 
    'serve para alguns efeitos, para trabalhar apenas quando for mudança de foco
    Private cIsFocused As Boolean

  
    'Saber se o evento no momento é uma mudança de cor
    Private cIsColorBorder As Boolean

    'Propriedade BackgroundImageEnabled
    <System.ComponentModel.DefaultValue(True)> _
    Public Property BackgroundImageEnabled() As Boolean
        Get
            Return _BackgroundImageEnabled
        End Get
        Set(ByVal Value As Boolean)
            _BackgroundImageEnabled = Value
            ' Invalidate so OnPaintBackground runs again and applies or drops the tiled image.
            Invalidate()
        End Set
    End Property
    Private _BackgroundImageEnabled As Boolean

    'Propriedade AllowForceDrawBorder
    <System.ComponentModel.DefaultValue(False)> _
    Public Property AllowForceDrawBorder() As Boolean
        Get
            Return _AllowForceDrawBorder
        End Get
        Set(ByVal Value As Boolean)
            _AllowForceDrawBorder = Value
            ' The flag switches OnPaint between ForceDrawBorderColor and the colour resolved from
            ' the control's state.
            Me.Invalidate()
        End Set
    End Property
    Private _AllowForceDrawBorder As Boolean

    'Cor de borda
    Private _GetBorderColor As Drawing.Color
    ''' <summary>
    ''' Returns the colour last resolved by BaseControl_DrawBorder, which is Color.Empty until the
    ''' first visible draw. It is not updated while the border is hidden.
    ''' </summary>
    Public Function GetBorderColor() As Drawing.Color
        Return _GetBorderColor
    End Function

    'Borda desenhada pelo usuário
    Private DCB As BorderControlDrawCustomBorder

    '#########   LINEAR GRADIENT  ############
    Private _BackgroundLineGradiendSolid As BaseControlLinerGradient
    ''' <summary>
    ''' Same designer treatment as Border, so the gradient's settings are serialized one by one.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(AllConverter))> _
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)> _
        Public Property BackgroundLineGradientSolid() As BaseControlLinerGradient
        Get
            Return _BackgroundLineGradiendSolid
        End Get
        Set(ByVal Value As BaseControlLinerGradient)
            ' As with Border, a replaced object is not wired to ChangeBackLinerGradientSolidNow.
            _BackgroundLineGradiendSolid = Value
        End Set
    End Property
    ''' <summary>
    ''' Set by ForceDrawBorder and read by OnPaint only while AllowForceDrawBorder is True. While it
    ''' is still Empty, OnPaint falls back to the state colour.
    ''' </summary>
    Private ForceDrawBorderColor As Drawing.Color
#End Region

#Region "Bases Eventos"

    ''' <summary>
    ''' Both the background region and the border rectangle are derived from Width and Height, so
    ''' any resize needs a full repaint.
    ''' </summary>
    Protected Overridable Sub BaseControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Invalidate()
    End Sub


    Private Sub BorderChange(ByVal sender As Object, ByVal e As System.EventArgs)
        Invalidate()
        ' The event is raised with Nothing as its EventArgs, so handlers must not read e.
        RaiseEvent ChangeBorderParameters(Me, Nothing)
    End Sub
    Private Sub ChangeBackLinerGradientSolidNow(ByVal sender As Object, ByVal e As EventArgs)
        Invalidate()
        ' Raised with Nothing as its EventArgs, like ChangeBorderParameters.
        RaiseEvent ChangeBackLinerGradientSolid(Me, Nothing)
    End Sub


    ''' <summary>
    ''' Entering sets both flags and draws immediately on a new surface. The cursor colour wins over
    ''' the focus colour while the pointer is inside the control.
    ''' </summary>
    Protected Overridable Sub BaseControl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        cIsColorBorder = True
        cIsFocused = True
        If CursorInRegion() Then
            BaseControl_DrawBorder(_Border.UnderCursorColor, Nothing)
        Else
            BaseControl_DrawBorder(_Border.ByFocusColor, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Only the colour flag is set here; the focus flag is left unchanged.
    ''' </summary>
    Protected Overridable Sub BaseControl_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        cIsColorBorder = True
        BaseControl_DrawBorder(_Border.UnderCursorColor, Nothing)
    End Sub
    ''' <summary>
    ''' The colour state is kept only while the control is focused. Invalidate lets OnPaint resolve
    ''' the colour afresh, giving ByFocusColor or the plain Color.
    ''' </summary>
    Protected Overridable Sub BaseControl_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.MouseLeave
        cIsColorBorder = cIsFocused
        Invalidate()
    End Sub
    ''' <summary>
    ''' The colour state survives leaving focus while the pointer is still inside, so the cursor
    ''' colour stays until MouseLeave.
    ''' </summary>
    Protected Overridable Sub BaseControl_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Leave
        cIsColorBorder = CursorInRegion()
        cIsFocused = False
        Invalidate()
    End Sub

    ''' <summary>
    ''' Converts the display rectangle to screen coordinates and compares it with
    ''' Control.MousePosition, which is also in screen coordinates. For example, a control at screen
    ''' (100,50) sized 80x20 gives (100,50)-(180,70), and a pointer at (150,60) returns True.
    ''' </summary>
    Private Function CursorInRegion() As Boolean
        Dim Region As Rectangle = RectangleToScreen(DisplayRectangle)
        Return Region.Contains(MousePosition.X, MousePosition.Y)
    End Function

    ''' <summary>
    ''' Releasing the button counts as focused and shows the under-cursor colour. This undoes the
    ''' focus-colour state that MouseDown set.
    ''' </summary>
    Protected Overridable Sub BaseControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        cIsFocused = True
        cIsColorBorder = True
        BaseControl_DrawBorder(_Border.UnderCursorColor, Nothing)
    End Sub

    ''' <summary>
    ''' Unless NotChangeByClick is set, the border shows ByFocusColor while the button is held. The
    ''' focus flag is cleared until MouseUp sets it again.
    ''' </summary>
    Protected Overridable Sub BaseControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If Not _Border.NotChangeByClick Then
            cIsFocused = False
            cIsColorBorder = True
            BaseControl_DrawBorder(_Border.ByFocusColor, Nothing)
        End If
    End Sub
#End Region

#Region "Pintar Fundo"

    'Sobscrever a função OnPaintBackground
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)

        'é melhor não comentar nada sobre este código, existem várias duplicidades e coisas mal feitas
        'isso aqui é essencial para o caso de contolar componentes como por exemplo: um groupBox, aí você para de 
        'apresentar problemas visuais, não destroi por completo a border e consegue fazer uma visualização mais legal
        'lembrando que esse tipo de controle só é feito devido a dificuldade que eu estou encontrando do modo padrão 
        'pintar as bordas acima de todos os contorles

        'mas não sei que horas consigo resolver isso...


        'Criar Regiao para Background
        Dim Position As Integer = _Border.Width \ Me.Width - 1
        ' Position comes from integer division. With border width 1 on a 100-wide control, 1\100 =
        ' 0 and 0 - 1 = -1, so the region starts at (-1,-1) and is 102 wide. With width 200 the
        ' result is 2 - 1 = 1, an inset of one pixel.
        Dim Region As New Rectangle(Position, Position, Me.Width - Position * 2, Me.Height - Position * 2)

        ''''''''''''''''''''''OPÇÕES DE DESENHO
        Dim BackgroundBrush As Brush
        ' The gradient brush spans the same region it fills, so the colour runs from edge to edge
        ' of the background.
        If BackgroundLineGradientSolid.Enabled Then
            BackgroundBrush = New Drawing2D.LinearGradientBrush(Region, _BackgroundLineGradiendSolid.StartColor, _BackgroundLineGradiendSolid.EndColor, _BackgroundLineGradiendSolid.Mode)
        Else
            ' Without a gradient, the background is filled with BackColor.
            BackgroundBrush = New SolidBrush(BackColor)
        End If

        'Pintar Background 
        pevent.Graphics.FillRectangle(BackgroundBrush, Region)

        'Criar regiao para imagem caso Haja
        If Not MyBase.BackgroundImage Is Nothing AndAlso _BackgroundImageEnabled Then Dim ImageRegion As New RectangleF(Position, Position, Me.Width - Position * 2, Me.Height - Position * 2) : pevent.Graphics.FillRectangle(New TextureBrush(MyBase.BackgroundImage, Drawing2D.WrapMode.Tile), ImageRegion)

    End Sub

    ''' <summary>
    ''' Calling the base OnResize raises Resize, so BaseControl_Resize invalidates with the new
    ''' width. Passing Nothing means Resize handlers receive no EventArgs.
    ''' </summary>
    Private Sub RefreshResizeBy_BorderWidthMessage(ByVal sender As Object, ByVal e As System.EventArgs)
        'no Enter não é necessário redimencionar pois o Enter já ativa um evento para redimencionar, mas para colocar os métodos
        'em um CustomControl, ele deve replicar o Enter, MouseEnter... nota-se que o onResize() significa o mesmo que 
        'o evento enter, Leave... (vulgo Gambiarra) desistir de entender o que aconteceu é a forma mais fácil enter nessa...
        MyBase.OnResize(Nothing)
    End Sub

    'sobrescrever a função e apresentar bugs sem resolução fica mais fácil.... acho que todos pensam assim, por isso 
    'ninguem sobre escreve...
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The border is drawn after the base OnPaint, so it lands on top of anything Paint
        ' handlers draw.
        MyBase.OnPaint(e)     ''dessa forma o conteudo de trás deixa de existir evitando o efeito loop'''''
        'Ao chamar o controle OnPaint, isso já vai chamar o ONPAINTBACKGROUND, então não precisa redesenhar o BACKGROUND
        'Desenhar Borda
        If _AllowForceDrawBorder Then
            ' While forcing is on, a colour set by ForceDrawBorder is reused on every repaint.
            BaseControl_DrawBorder(ForceDrawBorderColor, e.Graphics)
        Else
            ' Nothing converts to Color.Empty, which makes BaseControl_DrawBorder resolve the
            ' colour from state.
            BaseControl_DrawBorder(Nothing, e.Graphics)
        End If
    End Sub
    ''' <summary>
    ''' Stores the colour for later repaints and draws at once on a surface from CreateGraphics.
    ''' Because G is not Nothing, BaseControl_DrawBorder does not dispose that surface.
    ''' </summary>
    Public Sub ForceDrawBorder(ByVal Color As System.Drawing.Color)
        ForceDrawBorderColor = Color
        BaseControl_DrawBorder(Color, CreateGraphics)
    End Sub

    ''' <summary>
    ''' Draws the border in BorderColor, or, when it is Empty, in the colour the control's state
    ''' asks for. With G Nothing it draws on a new surface of the control.
    ''' </summary>
    Protected Sub BaseControl_DrawBorder(ByVal BorderColor As Drawing.Color, ByVal G As Graphics)
        ' Order of precedence: disabled control, then pointer inside, then focus, then the plain
        ' colour. For example, with the control enabled, both flags True, ColorBorderEnabled on
        ' and the pointer outside, the result is ByFocusColor.
        If BorderColor.IsEmpty Then
            If Not Enabled Then
                BorderColor = _Border.DisabledColor
            ElseIf cIsColorBorder AndAlso _Border.ColorBorderEnabled AndAlso CursorInRegion() Then
                BorderColor = _Border.UnderCursorColor
            ElseIf cIsColorBorder AndAlso _Border.ColorBorderEnabled AndAlso cIsFocused Then
                BorderColor = _Border.ByFocusColor
            Else
                BorderColor = _Border.Color
            End If
        End If
        ' A border with Enabled False still draws when focus or pointer forcing applies. Exiting
        ' here also skips the colour record below, so ChangeBorderColor is not raised while the
        ' border is hidden.
        If Not _Border.Enabled AndAlso Not (_Border.ForceShowBorderByFocus AndAlso cIsFocused) _
           AndAlso Not (_Border.ForceShowBorderUnderCursor AndAlso CursorInRegion()) Then Exit Sub

        Dim w As Integer = _Border.Width
        ' The pen is centred on the rectangle's edges, so half the width is inset. With w = 4 on a
        ' 100x40 control, Rect is (2,2,96,36) and the stroke covers pixels 0 to 100 across.
        Dim Rect As New Rectangle(w \ 2, w \ 2, Me.Width - w, Me.Height - w)
        ' A zero width, or a control smaller than the border, draws nothing but still updates the
        ' recorded colour.
        If w > 0 AndAlso Rect.Width > 0 AndAlso Rect.Height > 0 Then
            ' Only a surface created here is disposed at the end. A caller's Graphics is left
            ' open.
            Dim OwnGraphics As Boolean = G Is Nothing
            If OwnGraphics Then G = CreateGraphics()
            Dim BorderBrush As Brush
            ' Brush priority is texture, then gradient, then solid. With a texture or gradient,
            ' BorderColor does not affect the stroke but is still recorded below. The gradient
            ' spans ClientRectangle.
            If Not _Border.Texture Is Nothing Then
                BorderBrush = New TextureBrush(_Border.Texture, Drawing2D.WrapMode.Tile)
            ElseIf _Border.LinerGradientDraw.Enabled Then
                BorderBrush = New Drawing2D.LinearGradientBrush(ClientRectangle, _Border.LinerGradientDraw.StartColor, _Border.LinerGradientDraw.EndColor, _Border.LinerGradientDraw.Mode)
            Else
                BorderBrush = New SolidBrush(BorderColor)
            End If
            Dim BorderPen As New Pen(BorderBrush, w)
            ' For Custom, the reused DCB object is filled and handlers must draw during the event.
            ' The pen, and any surface created here, are disposed right after the event returns.
            If _Border.Style = BorderStyleEnum.Custom Then
                DCB._Graphics = G
                DCB._Pen = BorderPen
                DCB._Width = w
                ' Both widths carry the same value here.
                DCB._StaticWidth = _Border.Width
                DCB._Rectangle = Rect
                RaiseEvent DrawCustomBorder(Me, DCB)
            Else
                ' Every style other than Custom draws the plain rectangle.
                G.DrawRectangle(BorderPen, Rect)
            End If
            BorderPen.Dispose()
            BorderBrush.Dispose()
            If OwnGraphics Then G.Dispose()
        End If

        ' Color comparison here includes how the colour was named as well as its value. The event
        ' fires only when the resolved colour changes, not on every draw.
        If BorderColor <> _GetBorderColor Then
            _GetBorderColor = BorderColor
            RaiseEvent ChangeBorderColor(Me, EventArgs.Empty)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Raised by BaseControl_DrawBorder when the resolved colour differs from the last one
    ''' recorded.
    ''' </summary>
    Public Event ChangeBorderColor As EventHandler
    ''' <summary>
    ''' Raised after any border setting raises Change, following the Invalidate.
    ''' </summary>
    Public Event ChangeBorderParameters As EventHandler
    Public Event ChangeBackLinerGradientSolid As EventHandler
    ''' <summary>
    ''' Raised only for the Custom style. The argument's pen and surface are valid only during the
    ''' call.
    ''' </summary>
    Public Event DrawCustomBorder(ByVal sender As Object, ByVal e As BorderControlDrawCustomBorder)
End Class

''''''''''''''''CLASS BORDER ENUM'''''''''''

#Region "Border Extra Class"

''' <summary>
''' Holds every border setting. Each setter stores its value and calls RaiseChange, which the owning
''' control turns into a repaint. The events are Friend, so only this assembly can handle them.
''' </summary>
Public Class BaseControlBorderStyleEnum
    ''' <summary>
    ''' This gradient object is created inline, and its Change events are forwarded through
    ''' RaiseChange by the constructor.
    ''' </summary>
    Private _BorderLinerGradient As New BaseControlLinerGradient
    Private _Color As Drawing.Color = Drawing.Color.Black
    Private _ByFocusColor As Drawing.Color = Drawing.Color.DodgerBlue
    Private _UnderCursorColor As Drawing.Color = Drawing.Color.Magenta
    Private _Enabled As Boolean = True
    Private _ColorBorderEnabled As Boolean = True
    Private _ForceShowBorderByFocus As Boolean
    Private _NotChangeByClick As Boolean
    Private _ForceShowBorderUnderCursor As Boolean
    Private _Width As Integer = 1
    Private _DisabledColor As Drawing.Color = Drawing.Color.Gray
    Private _Texture As Drawing.Image
    Friend Event Change As EventHandler
    ''' <summary>
    ''' Raised only by the Width setter, after Change.
    ''' </summary>
    Friend Event ChangeWidth As EventHandler
    Private _Style As BaseControl.BorderStyleEnum = BaseControl.BorderStyleEnum.Flat

    ''' <summary>
    ''' Wires the initial gradient object. A gradient later assigned through LinerGradientDraw is
    ''' not wired.
    ''' </summary>
    Public Sub New()
        AddHandler _BorderLinerGradient.Change, AddressOf ChangeInLinerGradientDraw
    End Sub
    Private Sub ChangeInLinerGradientDraw(ByVal sender As Object, ByVal e As EventArgs)
        RaiseChange()
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)> _
    <System.ComponentModel.TypeConverter(GetType(AllConverter))> _
    Public Property LinerGradientDraw() As BaseControlLinerGradient
        Get
            Return _BorderLinerGradient
        End Get
        Set(ByVal Value As BaseControlLinerGradient)
            _BorderLinerGradient = Value
        End Set
    End Property


    ''' <summary>
    ''' Each DefaultValue matches its field initialiser, so the designer omits settings that were
    ''' never changed.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(BaseControl.BorderStyleEnum), "Flat")> _
    Public Property Style() As BaseControl.BorderStyleEnum
        Get
            Return _Style
        End Get
        Set(ByVal Value As BaseControl.BorderStyleEnum)
            _Style = Value
            RaiseChange()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Drawing.Color), "Gray")> _
    Public Property DisabledColor() As Drawing.Color
        Get
            Return _DisabledColor
        End Get
        Set(ByVal Value As Drawing.Color)
            _DisabledColor = Value
            RaiseChange()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Drawing.Image), "")> _
    Public Property Texture() As Drawing.Image
        Get
            Return _Texture
        End Get
        Set(ByVal Value As Drawing.Image)
            _Texture = Value
            RaiseChange()
        End Set
    End Property

    ''' <summary>
    ''' Read by BaseControl_MouseDown to keep the border colour unchanged when the control is
    ''' clicked.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property NotChangeByClick() As Boolean
        Get
            Return _NotChangeByClick
        End Get
        Set(ByVal Value As Boolean)
            _NotChangeByClick = Value
            RaiseChange()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Drawing.Color), "Black")> _
    Public Property Color() As Drawing.Color
        Get
            Return _Color
        End Get
        Set(ByVal Value As Drawing.Color)
            _Color = Value
            RaiseChange()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Drawing.Color), "DodgerBlue")> _
    Public Property ByFocusColor() As Drawing.Color
        Get
            Return _ByFocusColor
        End Get
        Set(ByVal Value As Drawing.Color)
            _ByFocusColor = Value
            RaiseChange()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Drawing.Color), "Magenta")> _
    Public Property UnderCursorColor() As Drawing.Color
        Get
            Return _UnderCursorColor
        End Get
        Set(ByVal Value As Drawing.Color)
            _UnderCursorColor = Value
            RaiseChange()
        End Set
    End Property

    ''' <summary>
    ''' When False, the cursor and focus colours are ignored and the border uses Color, or
    ''' DisabledColor while the control is disabled.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    Public Property ColorBorderEnabled() As Boolean
        Get
            Return _ColorBorderEnabled
        End Get
        Set(ByVal Value As Boolean)
            _ColorBorderEnabled = Value
            RaiseChange()
        End Set
    End Property

    ''' <summary>
    ''' Lets the border appear while the control is focused even if Enabled is False.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property ForceShowBorderByFocus() As Boolean
        Get
            Return _ForceShowBorderByFocus
        End Get
        Set(ByVal Value As Boolean)
            _ForceShowBorderByFocus = Value
            RaiseChange()
        End Set
    End Property

    ''' <summary>
    ''' Lets the border appear while the pointer is over the control even if Enabled is False.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property ForceShowBorderUnderCursor() As Boolean
        Get
            Return _ForceShowBorderUnderCursor
        End Get
        Set(ByVal Value As Boolean)
            _ForceShowBorderUnderCursor = Value
            RaiseChange()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(1)> _
    Public Property Width() As Integer
        Get
            Return _Width
        End Get
        Set(ByVal Value As Integer)
            _Width = Value
            RaiseChange()
            ' Change fires first and invalidates. ChangeWidth then runs the control's resize path,
            ' which invalidates again.
            RaiseEvent ChangeWidth(Me, Nothing)
        End Set
    End Property

    <System.ComponentModel.DefaultValue(True)> _
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' False hides the border unless one of the ForceShow settings applies.
            _Enabled = Value
            RaiseChange()
        End Set
    End Property


    ''' <summary>
    ''' Shared by every setter and by the gradient forwarding, so all edits reach one Change event.
    ''' </summary>
    Private Sub RaiseChange()
        RaiseEvent Change(Me, New EventArgs)
    End Sub

End Class

#End Region

#Region "class Gradient Linear"
''' <summary>
''' Stores gradient colours and direction. Enabled starts False, so fills stay solid until it is
''' turned on. Every setter raises Change with Nothing as EventArgs, even when the value is
''' unchanged.
''' </summary>
Public Class BaseControlLinerGradient
    Private _StartColor As Drawing.Color = Drawing.Color.Blue
    Private _EndColor As Drawing.Color = Drawing.Color.White
    Private _Enabled As Boolean
    ''' <summary>
    ''' Mode is passed to LinearGradientBrush along with the rectangle it spans.
    ''' </summary>
    Private _Mode As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
    Public Event Change As EventHandler

    <System.ComponentModel.DefaultValue(False)> _
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal Value As Boolean)
            _Enabled = Value
            RaiseEvent Change(Me, Nothing)
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Drawing.Color), "Blue")> _
    Public Property StartColor() As Drawing.Color
        Get
            Return _StartColor
        End Get
        Set(ByVal Value As Drawing.Color)
            _StartColor = Value
            RaiseEvent Change(Me, Nothing)
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Drawing.Color), "White")> _
    Public Property EndColor() As Drawing.Color
        Get
            Return _EndColor
        End Get
        Set(ByVal Value As Drawing.Color)
            _EndColor = Value
            RaiseEvent Change(Me, Nothing)
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Drawing.Drawing2D.LinearGradientMode), "Horizontal")> _
    Public Property Mode() As Drawing2D.LinearGradientMode
        Get
            Return _Mode
        End Get
        Set(ByVal Value As Drawing2D.LinearGradientMode)
            _Mode = Value
            RaiseEvent Change(Me, Nothing)
        End Set
    End Property
End Class
#End Region

#Region "DrawCustomBorderClass"

''' <summary>
''' Carries drawing state to DrawCustomBorder handlers. Handlers can only read it; BaseControl fills
''' the Friend fields before each raise, and one instance is reused for the control's whole life.
''' </summary>
Public Class BorderControlDrawCustomBorder
    ''' <summary>
    ''' This may be the paint surface or one created by CreateGraphics. When BaseControl_DrawBorder
    ''' created it, it is disposed after the event.
    ''' </summary>
    Friend _Graphics As System.Drawing.Graphics
    Public ReadOnly Property Graphics() As System.Drawing.Graphics
        Get
            Return _Graphics
        End Get
    End Property
    ''' <summary>
    ''' A pen built from the border's brush at the border width. It is disposed as soon as the
    ''' handlers return.
    ''' </summary>
    Friend _Pen As System.Drawing.Pen
    Public ReadOnly Property Pen() As System.Drawing.Pen
        Get
            Return _Pen
        End Get
    End Property
    Friend _Width As Integer
    Public ReadOnly Property Width() As Integer
        Get
            Return _Width
        End Get
    End Property
    Friend _StaticWidth As Integer
    Public ReadOnly Property StaticWidth() As Integer
        Get
            Return _StaticWidth
        End Get
    End Property
    ''' <summary>
    ''' The rectangle is inset by half the border width on each side, matching what the plain style
    ''' would stroke.
    ''' </summary>
    Friend _Rectangle As System.Drawing.Rectangle
    Public ReadOnly Property Rectangle() As System.Drawing.Rectangle
        Get
            Return _Rectangle
        End Get
    End Property
End Class

#End Region

End Namespace
