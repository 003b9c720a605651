' Implements a custom-painted button control whose properties hold colours, images, offsets and
' rotation settings for a normal, hover and pushed look, with most setters calling Invalidate so
' OnPaint redraws. The mouse handlers keep two flags: ButtonEvent follows left-button press and
' release, and IsMouseEnter follows hover. OnPaint combines these flags with ByForcePushButton to
' choose the pushed, hover or normal values. Painting always runs in the same order: back colour
' fill, background image through ImageAttributes, then the icon and the text under an optional
' rotation. The BackgroundImageAttributes and OwnerDrawText events let handlers change the image
' attributes and the text settings in the middle of a paint, through one reused
' ImageButtonOwnerDrawTextEvent.
#Region ".Imports"
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
#End Region

Namespace Windows.Forms
	<DefaultEvent("Click")> _
	Public Class ImageButton
#Region "Designer"
		''' <summary>
		''' Raised on every paint when DrawText is OwnerDraw, after the icon is drawn and before the
		''' text is drawn, so a handler can replace the font, brush and offsets.
		''' </summary>
		Public Event OwnerDrawText As OwnerDrawTextEventHandler
		''' <summary>
		''' Raised on every paint that draws a background image, just before DrawImage, with the
		''' same ImageAttributes that the draw then uses.
		''' </summary>
		Public Event BackgroundImageAttributes As BackgroundImageAttributesEventHandler
		Public Event BackgroundImageChanged As BackgroundImageChangedEventHandler

		''' <summary>
		''' The background image for the normal state, and also for hover when
		''' MouseEnterBackgroundImage is Nothing; if this is Nothing too, the base BackgroundImage
		''' is drawn.
		''' </summary>
		<DefaultValue(GetType(Image), Nothing)> _
		Public Property NormalBackgroundImage() As Image
			Get
				Return Me._NormalImage
			End Get
			Set(ByVal Value As Image)
				Me._NormalImage = Value
				Me.Invalidate()
			End Set
		End Property
		''' <summary>
		''' The background image used while pushed. If it is Nothing, OnPaint keeps the normal image
		''' instead.
		''' </summary>
		<DefaultValue(GetType(Image), Nothing)> _
		Public Property PushBackgroundImage() As Image
			Get
				Return Me._PushImage
			End Get
			Set(ByVal Value As Image)
				Me._PushImage = Value
			End Set
		End Property
#End Region
#Region "Design Don't Visible"
		<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(True)> _
		Public Overrides Property Text() As String
			Get
				Return MyBase.Text
			End Get
			Set(ByVal Value As String)
				MyBase.Text = Value
				Me.Invalidate()
			End Set
		End Property
		''' <summary>
		''' Added to the text position while pushed; with OffsetText (0,0) and this at (1,1), pushed
		''' text is laid out from (1,1).
		''' </summary>
		<DefaultValue(GetType(Point), "1,1")> _
		Public Property OffsetTextOnPush() As Point
			Get
				Return Me._OffsetTextOnPush
			End Get
			Set(ByVal Value As Point)
				Me._OffsetTextOnPush = Value
			End Set
		End Property
		<DefaultValue(GetType(Color), "Black")> _
		Public Property PushTextColor() As Color
			Get
				Return Me._PushTextColor
			End Get
			Set(ByVal Value As Color)
				Me._PushTextColor = Value
			End Set
		End Property
		<DefaultValue(GetType(Color), "Black")> _
		Public Property NormalTextColor() As Color
			Get
				Return Me._NormalTextColor
			End Get
			Set(ByVal Value As Color)
				Me._NormalTextColor = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(GetType(DrawStyleEnum), "Normal")> _
		Public Property DrawText() As DrawStyleEnum
			Get
				Return Me._DrawText
			End Get
			Set(ByVal Value As DrawStyleEnum)
				Me._DrawText = Value
				Me.Invalidate()
			End Set
		End Property
		''' <summary>
		''' Transparent is treated as "not set": OnPaint keeps the normal back colour when this is
		''' Transparent.
		''' </summary>
		<DefaultValue(GetType(Color), "Transparent")> _
		Public Property MouseEnterBackColor() As Color
			Get
				Return Me._MouseEnterBackcolor
			End Get
			Set(ByVal Value As Color)
				Me._MouseEnterBackcolor = Value
			End Set
		End Property
		<DefaultValue(GetType(Image), Nothing)> _
		Public Property MouseEnterBackgroundImage() As Image
			Get
				Return Me._MouseEnterBackgroundImage
			End Get
			Set(ByVal Value As Image)
				Me._MouseEnterBackgroundImage = Value
			End Set
		End Property
		''' <summary>
		''' As with MouseEnterBackColor, Transparent keeps the normal text colour while hovering.
		''' </summary>
		<DefaultValue(GetType(Color), "Transparent")> _
		Public Property MouseEnterTextColor() As Color
			Get
				Return Me._MouseEnterTextColor
			End Get
			Set(ByVal Value As Color)
				Me._MouseEnterTextColor = Value
			End Set
		End Property

#Region "Don't Visible"
		<Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
		Public Shadows Property AutoScroll() As Boolean
			Get
			End Get
			Set(ByVal Value As Boolean)
			End Set
		End Property
		<Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
		Public Shadows Property AutoScrollMargin() As Size
			Get
			End Get
			Set(ByVal Value As Size)
			End Set
		End Property
		<Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
		Public Shadows Property AutoScrollMinSize() As Size
			Get
			End Get
			Set(ByVal Value As Size)
			End Set
		End Property
		<Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
		Public Shadows Property DockPadding() As DockStyle
			Get
			End Get
			Set(ByVal Value As DockStyle)
			End Set
		End Property
		<Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
		Public Shadows Property ForeColor() As Color
			Get
			End Get
			Set(ByVal Value As Color)
			End Set
		End Property
		<Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
		Public Shadows Property ImeMode() As ImeMode
			Get
			End Get
			Set(ByVal Value As ImeMode)
			End Set
		End Property
		<Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
		Public Shadows Property BackColor() As Color
			Get
			End Get
			Set(ByVal Value As Color)
			End Set
		End Property
		<Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
		Public Shadows Property RightToLeft() As Boolean
			Get
			End Get
			Set(ByVal Value As Boolean)
			End Set
		End Property
		<Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
		Public Shadows Property AllowDrop() As Boolean
			Get
			End Get
			Set(ByVal Value As Boolean)
			End Set
		End Property
#End Region
#End Region

#Region "Base Data & Imports"

		''' <summary>
		''' Shared by every paint. It centres the text both ways inside the layout rectangle that
		''' OnPaint shifts by the text offset.
		''' </summary>
		Private _SF As StringFormat

		''' <summary>
		''' Sets the values that the DefaultValue attributes name.
		''' </summary>
		Public Sub New()
			InitializeComponent()
			_SF = New StringFormat
			_SF.Alignment = StringAlignment.Center
			_SF.LineAlignment = StringAlignment.Center
			' One instance is created here and refilled on each paint, so handlers get the same
			' object every time.
			_OwnerDrawText = New ImageButtonOwnerDrawTextEvent
			_OffsetTextOnPush = New Point(1, 1)
			_PushTextColor = Color.Black
			_NormalTextColor = Color.Black
			_MouseEnterBackcolor = Color.Transparent
			_MouseEnterTextColor = Color.Transparent
			_ShowBackgroundImage = True
			_ShowImage = True
			_ImageRectangle = New Rectangle(0, 0, 16, 16)
			_OldColorInBackgroundImage = Color.Transparent
			_NewColorInBackgroundImage = Color.Transparent
			_CutColorInBackgroundImage = Color.Black
			_SetGammaInBackgroundImage = 1.0F
			_NormalBackColor = SystemColors.Control
			_PushBackColor = SystemColors.Control
		End Sub

		''' <summary>
		''' Refresh repaints at once because the background image rectangle and the rotation centre
		''' both depend on Width and Height.
		''' </summary>
		Private Sub ImageButton_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
			Me.Refresh()

		End Sub

		Private Sub ImageButton_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
			' The control paints itself fully in OnPaint with double buffering, and skips a
			' separate background erase.
			Me.SetStyle(ControlStyles.UserPaint, True)
			Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
			Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
			' The base colour is set through MyBase because this class shadows BackColor with an
			' empty property.
			MyBase.BackColor = _NormalBackColor
		End Sub

		''' <summary>
		''' Only the left mouse button moves between these two states; OnPaint also treats
		''' ByForcePushButton as Push.
		''' </summary>
		Public Enum StateEventEnum
			Normal
			Push
		End Enum
		''' <summary>
		''' Written by OnMouseDown and OnMouseUp. OnPaint reads it and passes it to owner-draw
		''' handlers, so those handlers do not see ByForcePushButton.
		''' </summary>
		Public ButtonEvent As StateEventEnum

		''' <summary>
		''' OnPaint multiplies the numeric value by 90 to get the angle in degrees, e.g. GoOnTo_270
		''' = 3 gives 270. GoOnTo_Castom instead takes its angle from TextAndImageCustomRotate.
		''' </summary>
		Public Enum CustomRotateEnum
			NoRotate = 0
			GoOnTo_90 = 1
			GoOnTo_180 = 2
			GoOnTo_270 = 3
			GoOnTo_Castom = 4
		End Enum

		''' <summary>
		''' Applied with RotateFlip to a copy of the background image, in quarter turns only.
		''' </summary>
		Public Enum RotateEnum
			NoRotate = 0
			GoOnTo_90 = 1
			GoOnTo_180 = 2
			GoOnTo_270 = 3
		End Enum
		''' <summary>
		''' Handlers receive the live ImageAttributes, so any change they make applies to the
		''' background image drawn in this paint.
		''' </summary>
		Public Delegate Sub BackgroundImageAttributesEventHandler(ByVal sender As Object, ByVal e As ImageAttributes)
		Public Delegate Sub BackgroundImageChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
		Public Delegate Sub OwnerDrawTextEventHandler(ByVal sender As Object, ByVal e As ImageButtonOwnerDrawTextEvent)

		Public Enum DrawStyleEnum
			Normal
			OwnerDraw
		End Enum

		''' <summary>
		''' Used as both the low and high colour key, so only this exact colour becomes transparent.
		''' </summary>
		Private _CutColorInBackgroundImage As Color
		Private _OldColorInBackgroundImage As Color
		Private _NewColorInBackgroundImage As Color
		Private _NormalBackColor As Color
		Private _PushBackColor As Color
		Private _NormalImage, _PushImage, _Image As Image
		Private _OffsetTextOnPush, _OffsetBackgroundImageOnPush, _OffsetText, _OffsetImageOnPush As Point
		Private _PushTextColor, _NormalTextColor As Color
		Private _DrawText As DrawStyleEnum
		Private _TextAndImageRotate As CustomRotateEnum
		Private _OwnerDrawText As ImageButtonOwnerDrawTextEvent
		Private _TextAndImageCustomRotate As Integer
		''' <summary>
		''' IsMouseEnter is set by MouseEnter and cleared by MouseLeave. It chooses the hover look
		''' only when the button is not pushed.
		''' </summary>
		Private _ShowBackgroundImage, _ByForcePushButton, _BorderDraw, _ShowImage, _AllowReplaceColorInBackgroundImage, _AllowCutColorInBackgroundImage, IsMouseEnter As Boolean
		''' <summary>
		''' Read as margins, not as a rectangle: X and Y are the left and top insets, and Width and
		''' Height are the right and bottom insets.
		''' </summary>
		Private _OffsetBackgroundImageRectangle As Rectangle
		Private _ImageRectangle As Rectangle
		Private _BackgroundImageRotate As RotateEnum
		Private _SetGammaInBackgroundImage As Single
		Private _MouseEnterBackcolor As Color
		Private _MouseEnterBackgroundImage As Image
		Private _MouseEnterTextColor As Color

#End Region

#Region "Image & Background"

		''' <summary>
		''' Quarter-turn rotation of the background image. A 90 or 270 turn swaps the copy's width
		''' and height, but the result is still stretched to fill the same target rectangle.
		''' </summary>
		<DefaultValue(GetType(RotateEnum), "NoRotate")> _
		Public Property BackgroundImageRotateCanvas() As RotateEnum
			Get
				Return Me._BackgroundImageRotate
			End Get
			Set(ByVal Value As RotateEnum)
				Me._BackgroundImageRotate = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(GetType(CustomRotateEnum), "NoRotate")> _
		Public Property TextAndImageRotateCanvas() As CustomRotateEnum
			Get
				Return Me._TextAndImageRotate
			End Get
			Set(ByVal Value As CustomRotateEnum)
				Me._TextAndImageRotate = Value
				Me.Invalidate()
			End Set
		End Property
		''' <summary>
		''' An angle in degrees, used only when TextAndImageRotateCanvas is GoOnTo_Castom; the
		''' rotation is about the control's centre.
		''' </summary>
		<DefaultValue(0)> _
		Public Property TextAndImageCustomRotate() As Integer
			Get
				Return Me._TextAndImageCustomRotate
			End Get
			Set(ByVal Value As Integer)
				Me._TextAndImageCustomRotate = Value
				Me.Invalidate()
			End Set
		End Property
		''' <summary>
		''' The top-left corner of the text layout rectangle. The text stays centred in a rectangle
		''' the size of the control, so this shifts the centred text.
		''' </summary>
		<DefaultValue(GetType(Point), "0,0")> _
		Public Property OffsetText() As Point
			Get
				Return Me._OffsetText
			End Get
			Set(ByVal Value As Point)
				Me._OffsetText = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(True)> _
		Public Property ShowBackgroundImage() As Boolean
			Get
				Return Me._ShowBackgroundImage
			End Get
			Set(ByVal Value As Boolean)
				Me._ShowBackgroundImage = Value
				Me.Invalidate()
			End Set
		End Property
		''' <summary>
		''' When True, OnPaint draws the pushed look whatever the mouse does.
		''' </summary>
		<DefaultValue(False)> _
		Public Property ByForcePushButton() As Boolean
			Get
				Return Me._ByForcePushButton
			End Get
			Set(ByVal Value As Boolean)
				Me._ByForcePushButton = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(GetType(Rectangle), "0,0,0,0")> _
		Public Property OffsetBackgroundImageRectangle() As Rectangle
			Get
				Return Me._OffsetBackgroundImageRectangle
			End Get
			Set(ByVal Value As Rectangle)
				Me._OffsetBackgroundImageRectangle = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(GetType(Point), "0,0")> _
		Public Property OffsetBackgroundImageOnPush() As Point
			Get
				Return Me._OffsetBackgroundImageOnPush
			End Get
			Set(ByVal Value As Point)
				Me._OffsetBackgroundImageOnPush = Value
			End Set
		End Property
		''' <summary>
		''' Hides the icon only; the text is still drawn.
		''' </summary>
		<DefaultValue(True)> _
		Public Property ShowImage() As Boolean
			Get
				Return Me._ShowImage
			End Get
			Set(ByVal Value As Boolean)
				Me._ShowImage = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(GetType(Image), "")> _
		Public Property Image() As Image
			Get
				Return Me._Image
			End Get
			Set(ByVal Value As Image)
				Me._Image = Value
				Me.Invalidate()
			End Set
		End Property
		''' <summary>
		''' Where the icon is drawn, in coordinates that are rotated along with the text. The image
		''' is scaled to this size.
		''' </summary>
		<DefaultValue(GetType(Rectangle), "0,0,16,16")> _
		Public Property ImageRectangle() As Rectangle
			Get
				Return Me._ImageRectangle
			End Get
			Set(ByVal Value As Rectangle)
				Me._ImageRectangle = Value
				Me.Invalidate()
			End Set
		End Property
		''' <summary>
		''' Shadows the base property so that setting it repaints. OnPaint falls back to it when the
		''' normal, pushed or hover image is Nothing.
		''' </summary>
		<DefaultValue(GetType(Image), "")> _
		Public Shadows Property BackgroundImage() As Image
			Get
				Return MyBase.BackgroundImage
			End Get
			Set(ByVal Value As Image)
				MyBase.BackgroundImage = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(GetType(Point), "0,0")> _
		Public Property OffsetImageOnPush() As Point
			Get
				Return Me._OffsetImageOnPush
			End Get
			Set(ByVal Value As Point)
				Me._OffsetImageOnPush = Value
			End Set
		End Property
		''' <summary>
		''' When True, every pixel of OldColorInBackgroundImage in the background image is drawn as
		''' NewColorInBackgroundImage through a one-entry remap table.
		''' </summary>
		<DefaultValue(False)> _
		Public Property AllowReplaceColorInBackgroundImage() As Boolean
			Get
				Return Me._AllowReplaceColorInBackgroundImage
			End Get
			Set(ByVal Value As Boolean)
				Me._AllowReplaceColorInBackgroundImage = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(False)> _
		Public Property AllowCutColorInBackgroundImage() As Boolean
			Get
				Return Me._AllowCutColorInBackgroundImage
			End Get
			Set(ByVal Value As Boolean)
				Me._AllowCutColorInBackgroundImage = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(GetType(Color), "Transparent")> _
		Public Property OldColorInBackgroundImage() As Color
			Get
				Return Me._OldColorInBackgroundImage
			End Get
			Set(ByVal Value As Color)
				Me._OldColorInBackgroundImage = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(GetType(Color), "Transparent")> _
		Public Property NewColorInBackgroundImage() As Color
			Get
				Return Me._NewColorInBackgroundImage
			End Get
			Set(ByVal Value As Color)
				Me._NewColorInBackgroundImage = Value
				Me.Invalidate()
			End Set
		End Property
		<DefaultValue(GetType(Color), "Black")> _
		Public Property CutColorInBackgroundImage() As Color
			Get
				Return Me._CutColorInBackgroundImage
			End Get
			Set(ByVal Value As Color)
				Me._CutColorInBackgroundImage = Value
				Me.Invalidate()
			End Set
		End Property
		''' <summary>
		''' Gamma for the background image; 1.0 leaves it unchanged.
		''' </summary>
		<DefaultValue(1.0F)> _
		Public Property SetGammaInBackgroundImage() As Single
			Get
				Return Me._SetGammaInBackgroundImage
			End Get
			Set(ByVal Value As Single)
				' Values outside 0.1 to 5.0 throw before the field is written, so the previous
				' gamma is kept.
				If Value < 0.1 OrElse Value > 5.0F Then
					Throw New ArgumentOutOfRangeException()
				End If
				Me._SetGammaInBackgroundImage = Value
				Me.Invalidate()
			End Set
		End Property

#End Region

#Region "Background Textures Event"

		''' <summary>
		''' Raised whenever the base class reports that its BackgroundImage changed.
		''' </summary>
		Public Event BackgroundTextureChanged As BackgroundTextureChangedEventHandler
		Public Delegate Sub BackgroundTextureChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)


#End Region

#Region "Background Textures Event Functions"


		Private Sub ImageButton_BackgroundImageChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.BackgroundImageChanged
			RaiseEvent BackgroundTextureChanged(Me, e)
		End Sub
#End Region

#Region "Back Colors"
		<DefaultValue(GetType(Color), "Control")> _
		Public Property NormalBackColor() As Color
			Get
				Return Me._NormalBackColor
			End Get
			Set(ByVal Value As Color)
				Me._NormalBackColor = Value
				Me.Invalidate()
			End Set
		End Property
		''' <summary>
		''' No Invalidate here; the new colour shows on the next repaint, for example when the
		''' button is pushed.
		''' </summary>
		<DefaultValue(GetType(Color), "Control")> _
		Public Property PushBackColor() As Color
			Get
				Return Me._PushBackColor
			End Get
			Set(ByVal Value As Color)
				Me._PushBackColor = Value
			End Set
		End Property
#End Region

#Region "Mouse Enter"
		''' <summary>
		''' The hover flag only changes what OnPaint picks, so each change of the flag is followed
		''' by a repaint.
		''' </summary>
		Private Sub ImageButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
			IsMouseEnter = True
			Me.Invalidate()
		End Sub

		Private Sub ImageButton_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave
			IsMouseEnter = False
			Me.Invalidate()
		End Sub

#End Region

#Region "Event Handlers"

		''' <summary>
		''' Shadows the base event. OnMouseDown raises it only for the left button.
		''' </summary>
		Public Shadows Event [MouseDown] As System.Windows.Forms.MouseEventHandler
		''' <summary>
		''' MyBase.OnMouseDown is not called, so a press with any other button changes nothing and
		''' raises nothing here.
		''' </summary>
		Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

			If e.Button = MouseButtons.Left Then
				ButtonEvent = StateEventEnum.Push
				Me.Invalidate()
				RaiseEvent MouseDown(Me, e)
			End If

		End Sub

		Public Shadows Event [MouseUp] As System.Windows.Forms.MouseEventHandler
		''' <summary>
		''' Releasing the left button returns to Normal, but ByForcePushButton can still keep the
		''' pushed look.
		''' </summary>
		Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

			If e.Button = MouseButtons.Left Then
				ButtonEvent = StateEventEnum.Normal
				Me.Invalidate()
				RaiseEvent MouseUp(Me, e)
			End If

		End Sub

		''' <summary>
		''' Paints the state's back colour and background image, the icon and the text, then lets
		''' the base class raise Paint and draw the border on top.
		''' </summary>
		Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
			Dim G As Graphics = e.Graphics
			' Pushed has priority over hover: a held left button or ByForcePushButton ignores
			' IsMouseEnter.
			Dim Pushed As Boolean = ButtonEvent = StateEventEnum.Push OrElse _ByForcePushButton
			Dim Back As Color = _NormalBackColor
			Dim BackImage As Image = _NormalImage
			Dim TextColor As Color = _NormalTextColor
			If Pushed Then
				Back = _PushBackColor
				If Not _PushImage Is Nothing Then BackImage = _PushImage
				TextColor = _PushTextColor
			ElseIf IsMouseEnter Then
				' Transparent, the default, leaves the normal colour.
				If _MouseEnterBackcolor <> Color.Transparent Then Back = _MouseEnterBackcolor
				If Not _MouseEnterBackgroundImage Is Nothing Then BackImage = _MouseEnterBackgroundImage
				If _MouseEnterTextColor <> Color.Transparent Then TextColor = _MouseEnterTextColor
			End If
			' The fallback applies in every state, so a control with only BackgroundImage set
			' shows that image throughout.
			If BackImage Is Nothing Then BackImage = MyBase.BackgroundImage
			Using BackBrush As New SolidBrush(Back)
				G.FillRectangle(BackBrush, ClientRectangle)
			End Using

			If _ShowBackgroundImage AndAlso Not BackImage Is Nothing Then
				Dim o As Rectangle = _OffsetBackgroundImageRectangle
				' The margins are subtracted from the control size. For example, a 100x40 control
				' with margins (4,2,6,3) gives the rectangle (4,2,90,35); pushed with
				' OffsetBackgroundImageOnPush (1,1), it becomes (5,3,90,35).
				Dim ImageRect As New Rectangle(o.X, o.Y, Width - o.X - o.Width, Height - o.Y - o.Height)
				If Pushed Then ImageRect.Offset(_OffsetBackgroundImageOnPush)
				' Rotation works on a clone so the stored image keeps its orientation. The Using
				' block disposes both the clone and the attributes after drawing.
				Using Rotated As Image = CType(BackImage.Clone(), Image), Attributes As New ImageAttributes
					Select Case _BackgroundImageRotate
						Case RotateEnum.GoOnTo_90 : Rotated.RotateFlip(RotateFlipType.Rotate90FlipNone)
						Case RotateEnum.GoOnTo_180 : Rotated.RotateFlip(RotateFlipType.Rotate180FlipNone)
						Case RotateEnum.GoOnTo_270 : Rotated.RotateFlip(RotateFlipType.Rotate270FlipNone)
					End Select
					Attributes.SetGamma(_SetGammaInBackgroundImage)
					If _AllowReplaceColorInBackgroundImage Then
						Dim Map As New ColorMap
						Map.OldColor = _OldColorInBackgroundImage
						Map.NewColor = _NewColorInBackgroundImage
						Attributes.SetRemapTable(New ColorMap() {Map})
					End If
					' Using the same colour as both bounds of the key makes only that one colour
					' transparent.
					If _AllowCutColorInBackgroundImage Then Attributes.SetColorKey(_CutColorInBackgroundImage, _CutColorInBackgroundImage)
					RaiseEvent BackgroundImageAttributes(Me, Attributes)
					' The source rectangle is taken after the rotation, so the whole rotated image
					' is scaled into ImageRect.
					G.DrawImage(Rotated, ImageRect, 0, 0, Rotated.Width, Rotated.Height, GraphicsUnit.Pixel, Attributes)
				End Using
			End If

			' The saved state is restored before MyBase.OnPaint, so the rotation applies only to
			' the icon and the text.
			Dim State As GraphicsState = G.Save()
			' For example, GoOnTo_90 (1) gives 90 degrees. NoRotate gives 0 and skips the
			' transforms.
			Dim Angle As Integer = CInt(_TextAndImageRotate) * 90
			If _TextAndImageRotate = CustomRotateEnum.GoOnTo_Castom Then Angle = _TextAndImageCustomRotate
			If Angle <> 0 Then
				' Moving the origin to the centre, rotating, then moving it back makes the
				' rotation turn about the control's centre and not about its top-left corner.
				G.TranslateTransform(Width / 2.0F, Height / 2.0F)
				G.RotateTransform(Angle)
				G.TranslateTransform(-Width / 2.0F, -Height / 2.0F)
			End If
			If _ShowImage AndAlso Not _Image Is Nothing Then
				Dim IconRect As Rectangle = _ImageRectangle
				If Pushed Then IconRect.Offset(_OffsetImageOnPush)
				G.DrawImage(_Image, IconRect)
			End If

			' The base offset plus the push offset. With OffsetText (2,0) and OffsetTextOnPush
			' (1,1), pushed text is laid out from (3,1).
			Dim TextOffset As Point = _OffsetText
			If Pushed Then TextOffset.Offset(_OffsetTextOnPush)
			Dim TextFont As Font = Font
			Dim TextBrush As Brush = New SolidBrush(TextColor)
			' The handler gets the unshifted OffsetText and the push offset separately, so after
			' it returns the pushed position is worked out again from whatever values it left.
			If _DrawText = DrawStyleEnum.OwnerDraw Then
				With _OwnerDrawText
					.Graphics = G
					._ButtonEvent = ButtonEvent
					.Font = TextFont
					.TextBrush = TextBrush
					.OffsetText = _OffsetText
					.OffsetTextOnPush = _OffsetTextOnPush
				End With
				RaiseEvent OwnerDrawText(Me, _OwnerDrawText)
				' The handler's values replace the ones computed above, so this paint uses a new
				' font, brush or offsets that the handler set.
				TextFont = _OwnerDrawText.Font
				TextBrush = _OwnerDrawText.TextBrush
				TextOffset = _OwnerDrawText.OffsetText
				If Pushed Then TextOffset.Offset(_OwnerDrawText.OffsetTextOnPush)
			End If
			' A handler that takes the brush away draws the text itself, or none.
			If Not TextBrush Is Nothing AndAlso Text <> "" Then
				' The layout rectangle has the control's full size, starting at the offset; for
				' example, offset (1,1) on a 100x40 control centres the text in (1,1,100,40).
				G.DrawString(Text, TextFont, TextBrush, New RectangleF(TextOffset.X, TextOffset.Y, Width, Height), _SF)
			End If
			G.Restore(State)

			MyBase.OnPaint(e)
		End Sub


#End Region

	End Class

	''' <summary>
	''' Carries the text settings to OwnerDrawText handlers. The control fills it before raising the
	''' event and reads Font, TextBrush and both offsets back afterwards.
	''' </summary>
	Public Class ImageButtonOwnerDrawTextEvent
		Private _Graphics As Graphics
		''' <summary>
		''' The paint's Graphics, already rotated for the text, valid only during the handler call.
		''' </summary>
		Public Property Graphics() As Graphics
			Get
				Return Me._Graphics
			End Get
			Set(ByVal Value As Graphics)
				Me._Graphics = Value
			End Set
		End Property
		''' <summary>
		''' Friend, so only code in this assembly sets it; handlers see it through the read-only
		''' ButtonEvent.
		''' </summary>
		Friend _ButtonEvent As ImageButton.StateEventEnum
		Public ReadOnly Property ButtonEvent() As ImageButton.StateEventEnum
			Get
				Return Me._ButtonEvent
			End Get
		End Property
		Private _Font As Font
		Public Property Font() As Font
			Get
				Return Me._Font
			End Get
			Set(ByVal Value As Font)
				Me._Font = Value
			End Set
		End Property
		Private _TextBrush As Brush
		''' <summary>
		''' Setting this to Nothing stops the control from drawing the text itself in this paint.
		''' </summary>
		Public Property TextBrush() As Brush
			Get
				Return Me._TextBrush
			End Get
			Set(ByVal Value As Brush)
				Me._TextBrush = Value
			End Set
		End Property
		Private _OffsetTextOnPush As Point
		''' <summary>
		''' Added to OffsetText only when the button is pushed, after the handler returns.
		''' </summary>
		Public Property OffsetTextOnPush() As Point
			Get
				Return Me._OffsetTextOnPush
			End Get
			Set(ByVal Value As Point)
				Me._OffsetTextOnPush = Value
			End Set
		End Property
		Private _OffsetText As Point
		''' <summary>
		''' The unshifted text offset; the control adds OffsetTextOnPush to it when pushed.
		''' </summary>
		Public Property OffsetText() As Point
			Get
				Return Me._OffsetText
			End Get
			Set(ByVal Value As Point)
				Me._OffsetText = Value
			End Set
		End Property
	End Class
End Namespace
