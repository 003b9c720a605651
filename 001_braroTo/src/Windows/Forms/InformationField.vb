' Draws a bordered field with a title band across the top and a label area below it, and paints
' both itself on every Paint. Each property setter stores its value and calls Refresh, so any
' change repaints at once. The two alignment setters also turn a ContentAlignment into the
' StringFormat that Paint uses. The label text uses the control's Font unless a font file has been
' accepted through InterceptPathToFontFile. In that case a font is built from that file's first
' family on each paint. In OwnerDraw mode Paint fills an InformationFieldOwnerDrawStyle, raises
' OwnerDrawLabel, and reads the handler's choices back before drawing.
Imports System.ComponentModel
Imports System.Drawing.Text
Namespace Windows.Forms
    <DefaultEvent("Click")> Public Class InformationField : Inherits BaseControl
        ''' <summary>
        ''' Raised from Paint only when DrawStyle is OwnerDraw, before anything is drawn. The
        ''' handler's changes to the passed object decide the label brush and whether the label text
        ''' is drawn. They also set the control's back color, background image and fore color.
        ''' </summary>
        Public Event OwnerDrawLabel(ByVal sender As Object, ByRef Byrefe As InformationFieldOwnerDrawStyle)
        Dim _TitleText As String
        Dim _FontPath As String
        Dim _TitleBackColor As Color
        Dim _TitleForeColor As Color
        Dim _TitleHeight As Integer
        ''' <summary>
        ''' Shifts only the label text rectangle, both in Paint and in GetLabelRectangle; the title
        ''' band ignores it.
        ''' </summary>
        Dim _OffsetText As Point
        Dim _TitleAlignment As ContentAlignment
        ''' <summary>
        ''' Backs LabelTextAlignment, while TitleTextAlignment is stored in _TitleAlignment.
        ''' </summary>
        Dim _TitleTextAlignment As ContentAlignment
        ''' <summary>
        ''' Both formats are built once and changed in place by AnaliseContentAligment whenever an
        ''' alignment property is set.
        ''' </summary>
        Dim _StrTitleFormat As StringFormat
        Dim _StrLabelFormat As StringFormat
        Dim _TitleFont As Font
        Dim _TitleBackgroundImage As Image
        Dim _DrawStyle As DrawStyleEnum
        ''' <summary>
        ''' Reused for every owner-draw paint; Paint refills all of its values before raising the
        ''' event.
        ''' </summary>
        Dim _ODS As InformationFieldOwnerDrawStyle
        ''' <summary>
        ''' Holds the font file accepted by InterceptPathToFontFile; Paint reads it only while
        ''' _FontPath is set.
        ''' </summary>
        Dim _PrivateFontCollection As PrivateFontCollection
        Dim _PrivateFontHeight As Integer
        Dim _PrivateFontStyle As FontStyle
        Public Enum DrawStyleEnum
            Normal
            OwnerDraw
        End Enum

        ''' <summary>
        ''' Sets the values that the DefaultValue attributes name.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
            ' The formats must exist before the two alignment properties below are set, because
            ' their setters write into them.
            _StrTitleFormat = New StringFormat
            _StrLabelFormat = New StringFormat
            _ODS = New InformationFieldOwnerDrawStyle
            _TitleText = ""
            _TitleBackColor = Color.PeachPuff
            _TitleHeight = 20
            ' Set through the properties rather than the fields, so the StringFormats get their
            ' alignment too.
            TitleTextAlignment = ContentAlignment.MiddleCenter
            LabelTextAlignment = ContentAlignment.MiddleCenter
            _TitleForeColor = Color.Blue
            _TitleFont = New Font("Arial", 8)
            _PrivateFontHeight = 8
        End Sub

#Region " Properties "
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(True)> Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal Value As String)
                ' Text is the label body, drawn below the title band; a change repaints at once.
                MyBase.Text = Value
                Refresh()
            End Set
        End Property
        <DefaultValue("")> Public Property TitleText() As String
            Get
                Return _TitleText
            End Get
            Set(ByVal Value As String)
                _TitleText = Value
                Refresh()
            End Set
        End Property
        <DefaultValue(GetType(Color), "PeachPuff")> Public Property TitleBackColor() As Color
            Get
                Return _TitleBackColor
            End Get
            Set(ByVal Value As Color)
                _TitleBackColor = Value
                Refresh()
            End Set
        End Property
        <DefaultValue(20)> Public Property TitleHeight() As Integer
            Get
                Return _TitleHeight
            End Get
            Set(ByVal Value As Integer)
                ' Also moves the top of the label area, since the label rectangle starts this many
                ' pixels below the border.
                _TitleHeight = Value
                Refresh()
            End Set
        End Property
        <DefaultValue(GetType(ContentAlignment), "MiddleCenter")> Public Property TitleTextAlignment() As ContentAlignment
            Get
                Return _TitleAlignment
            End Get
            Set(ByVal Value As ContentAlignment)
                _TitleAlignment = Value
                AnaliseContentAligment(_StrTitleFormat, Value)
                Refresh()
            End Set
        End Property
        <DefaultValue(GetType(ContentAlignment), "MiddleCenter")> Public Property LabelTextAlignment() As ContentAlignment
            Get
                Return _TitleTextAlignment
            End Get
            Set(ByVal Value As ContentAlignment)
                _TitleTextAlignment = Value
                AnaliseContentAligment(_StrLabelFormat, Value)
                Refresh()
            End Set
        End Property
        <DefaultValue(GetType(Color), "Blue")> Public Property TitleForeColor() As Color
            Get
                Return _TitleForeColor
            End Get
            Set(ByVal Value As Color)
                _TitleForeColor = Value
                Refresh()
            End Set
        End Property
        <DefaultValue(GetType(Font), "Arial,8")> Public Property TitleFont() As Font
            Get
                Return _TitleFont
            End Get
            Set(ByVal Value As Font)
                _TitleFont = Value
                Refresh()
            End Set
        End Property
        <DefaultValue(GetType(Image), "")> Public Property TitleBackgroundImage() As Image
            Get
                Return _TitleBackgroundImage
            End Get
            Set(ByVal Value As Image)
                _TitleBackgroundImage = Value
                Refresh()
            End Set
        End Property
        <DefaultValue(GetType(DrawStyleEnum), "Normal")> Public Property DrawStyle() As DrawStyleEnum
            Get
                Return _DrawStyle
            End Get
            Set(ByVal Value As DrawStyleEnum)
                _DrawStyle = Value
                Refresh()
            End Set
        End Property
        <Browsable(False)> Public ReadOnly Property GetLabelRectangle() As RectangleF
            Get
                ' Same formula as the label rectangle in Paint: the area under the title band
                ' inside the border, shifted by OffsetText. For example, Width 100, Height 60,
                ' border width 1, TitleHeight 20 and no offset give X 1, Y 21, width 97 and height
                ' 37.
                Return New RectangleF(_OffsetText.X + Border.Width, _OffsetText.Y + Border.Width + _TitleHeight, Width - Border.Width * 2 - 1, Height - (_TitleHeight + Border.Width * 2) - 1)
            End Get
        End Property
        <DefaultValue("")> Public Property InterceptPathToFontFile() As String
            Get
                Return _FontPath
            End Get
            Set(ByVal Value As String)
                ' The file is first loaded into a throwaway collection, so a file that fails to
                ' load leaves the current collection and path untouched.
                Dim _TestCollection As PrivateFontCollection
                ' An empty, Nothing or nonexistent path clears the path, so Paint falls back to
                ' the control's Font; the loaded collection itself is kept.
                If Value <> "" AndAlso Not Value Is Nothing AndAlso IO.File.Exists(Value) Then
                    Try
                        _TestCollection = New PrivateFontCollection
                        _TestCollection.AddFontFile(Value)
                        ' Some systems take a file that is no font without an error, and add no family.
                        If _TestCollection.Families.Length = 0 Then Exit Property
                    Catch
                        ' A file that fails to load leaves everything as it was and skips the
                        ' repaint.
                        Exit Property
                    End Try
                    _FontPath = Value
                    ' The file is loaded again into a fresh collection that replaces any earlier
                    ' one, so Paint reads families from this file alone.
                    _PrivateFontCollection = New PrivateFontCollection
                    _PrivateFontCollection.AddFontFile(Value)
                Else
                    _FontPath = Nothing
                End If
                Refresh()
            End Set
        End Property
        <DefaultValue(GetType(Point), "0.0")> Public Property OffsetText() As Point
            Get
                Return _OffsetText
            End Get
            Set(ByVal Value As Point)
                _OffsetText = Value
                Refresh()
            End Set
        End Property
        ''' <summary>
        ''' Size in points of the font built from the font file; it has no effect while no font file
        ''' is set.
        ''' </summary>
        <DefaultValue(8)> Public Property InterceptFontHeight() As Integer
            Get
                Return _PrivateFontHeight
            End Get
            Set(ByVal Value As Integer)
                _PrivateFontHeight = Value
                Refresh()
            End Set
        End Property
        <DefaultValue(GetType(FontStyle), "Regular")> Public Property InterceptFontStyle() As FontStyle
            Get
                Return _PrivateFontStyle
            End Get
            Set(ByVal Value As FontStyle)
                _PrivateFontStyle = Value
                Refresh()
            End Set
        End Property
#End Region

#Region " Events "
        Private Sub InformationField_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
            ' Paint draws the whole control itself, and double buffering keeps the frequent
            ' Refresh calls from flickering.
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Private Sub InformationField_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
            ' Default label brush in the control's fore color; an owner-draw handler may replace
            ' it.
            Dim _LabelBrush As Brush = New SolidBrush(ForeColor)
            Dim _TitleRect, _LabelrectText As RectangleF
            Dim _LabelFont As Font
            ' Starts False, so the label text is drawn unless a handler asks otherwise.
            Dim NotToDraw As Boolean
            ' The area under the title band inside the border, shifted by OffsetText.
            _LabelrectText = New RectangleF(_OffsetText.X + Border.Width, _OffsetText.Y + Border.Width + _TitleHeight, Width - Border.Width * 2 - 1, Height - (_TitleHeight + Border.Width * 2) - 1)
            If _DrawStyle = DrawStyleEnum.OwnerDraw Then
                _ODS._Graphics = e.Graphics
                _ODS._TitleTextRect = _LabelrectText
                With _ODS
                    .Brash = _LabelBrush
                    .NotToDrawString = NotToDraw
                    .LabelBackColor = BackColor
                    .LabelBackgroundImage = BackgroundImage
                    .LabelForeColor = ForeColor
                End With
                RaiseEvent OwnerDrawLabel(Me, _ODS)
                ' The handler's choices are read back. The colors and the image are written to the
                ' control's own properties, so they remain after this paint ends.
                NotToDraw = _ODS.NotToDrawString
                _LabelBrush = _ODS.Brash
                BackColor = _ODS.LabelBackColor
                BackgroundImage = _ODS.LabelBackgroundImage
                ForeColor = _ODS.LabelForeColor
            End If
            ' The title band spans the full inner width and is TitleHeight tall; OffsetText does
            ' not move it.
            _TitleRect = New RectangleF(Border.Width, Border.Width, Width - Border.Width * 2, _TitleHeight)
            If _TitleBackgroundImage Is Nothing Then
                e.Graphics.FillRectangle(New SolidBrush(_TitleBackColor), _TitleRect)
            Else
                ' A title background image replaces the plain color and is tiled across the band
                ' by the texture brush.
                e.Graphics.FillRectangle(New TextureBrush(_TitleBackgroundImage), _TitleRect)
            End If
            e.Graphics.DrawString(_TitleText, _TitleFont, New SolidBrush(_TitleForeColor), _TitleRect, _StrTitleFormat)
            If _FontPath = "" OrElse _FontPath Is Nothing Then
                _LabelFont = Font
            Else
                ' Built from the first family of the loaded file at every paint, sized
                ' InterceptFontHeight points in InterceptFontStyle.
                _LabelFont = New Font(_PrivateFontCollection.Families(0), _PrivateFontHeight, _PrivateFontStyle)
            End If
            If Not NotToDraw Then e.Graphics.DrawString(Text, _LabelFont, _LabelBrush, _LabelrectText, _StrLabelFormat)
            ' Only a font created in this paint is disposed; the control's own Font stays in use.
            If Not _LabelFont Is Font Then _LabelFont.Dispose()
        End Sub
        Private Sub InformationField_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
            ' All rectangles derive from Width and Height, so a resize needs a full repaint.
            Refresh()
        End Sub
        Private Sub AnaliseContentAligment(ByRef strFormat As StringFormat, ByVal Alignment As ContentAlignment)
            ' Single-value ContentAlignment members are powers of two, so the hex string encodes
            ' the column as its first digit (1, 2 or 4) and the row as its length. Halving the
            ' digit gives 0, 1 or 2, and length minus one gives the same range, which map to Near,
            ' Center and Far. For example, MiddleRight is 64, hex "40": 4 \ 2 = 2 gives Far, and
            ' length 2 - 1 = 1 gives Center.
            Dim s As String = Hex(CInt(Alignment))
            strFormat.Alignment = CInt(Strings.Left(s, 1)) \ 2
            strFormat.LineAlignment = Len(s) - 1
        End Sub
#End Region

#Region "Not Implements function"
        ''' <summary>
        ''' These members are hidden from the designer and the code editor. Each getter returns its
        ''' type's default value and each setter discards the value.
        ''' </summary>
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property AutoScroll() As Boolean
            Get
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property AutoScrollMargin() As Size
            Get
            End Get
            Set(ByVal Value As Size)
            End Set
        End Property

        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property AutoScrollMinSize() As Size
            Get
            End Get
            Set(ByVal Value As Size)
            End Set
        End Property

        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property DockPadding() As System.Windows.Forms.DockStyle
            Get
            End Get
            Set(ByVal Value As System.Windows.Forms.DockStyle)
            End Set
        End Property

        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property ImeMode() As System.Windows.Forms.ImeMode
            Get
            End Get
            Set(ByVal Value As System.Windows.Forms.ImeMode)
            End Set
        End Property

        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property AllowDrop() As Boolean
            Get
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Carries the data of one owner-draw paint between InformationField and an OwnerDrawLabel
    ''' handler.
    ''' </summary>
    Public Class InformationFieldOwnerDrawStyle
        Dim _Brush As Brush
        Dim _NotToDrawString As Boolean
        Dim _TitleTextForeColor As Color
        Dim _TitleTextBackColor As Color
        Dim _TitleTextBackgroundImage As Image
        ''' <summary>
        ''' Set by InformationField before the event is raised; handlers can only read them through
        ''' Graphics and LabelRectangle.
        ''' </summary>
        Friend _Graphics As Graphics
        Friend _TitleTextRect As RectangleF
        ''' <summary>
        ''' The Graphics of the Paint event that raised OwnerDrawLabel.
        ''' </summary>
        Public ReadOnly Property Graphics() As Graphics
            Get
                Return _Graphics
            End Get
        End Property
        ''' <summary>
        ''' Brush used for the label text; a handler may assign another one.
        ''' </summary>
        Public Property Brash() As Brush
            Get
                Return _Brush
            End Get
            Set(ByVal Value As Brush)
                _Brush = Value
            End Set
        End Property
        ''' <summary>
        ''' Set to True to stop the control drawing the label text; the title band is still drawn.
        ''' </summary>
        Public Property NotToDrawString() As Boolean
            Get
                Return _NotToDrawString
            End Get
            Set(ByVal Value As Boolean)
                _NotToDrawString = Value
            End Set
        End Property
        ''' <summary>
        ''' Same rectangle Paint uses for the label text, already shifted by OffsetText.
        ''' </summary>
        Public ReadOnly Property LabelRectangle() As RectangleF
            Get
                Return _TitleTextRect
            End Get
        End Property
        ''' <summary>
        ''' Written back to the control's ForeColor after the handler returns.
        ''' </summary>
        Public Property LabelForeColor() As Color
            Get
                Return _TitleTextForeColor
            End Get
            Set(ByVal Value As Color)
                _TitleTextForeColor = Value
            End Set
        End Property
        Public Property LabelBackColor() As Color
            Get
                Return _TitleTextBackColor
            End Get
            Set(ByVal Value As Color)
                _TitleTextBackColor = Value
            End Set
        End Property
        Public Property LabelBackgroundImage() As Image
            Get
                Return _TitleTextBackgroundImage
            End Get
            Set(ByVal Value As Image)
                _TitleTextBackgroundImage = Value
            End Set
        End Property
    End Class
End Namespace
