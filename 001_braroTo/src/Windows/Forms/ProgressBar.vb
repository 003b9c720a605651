' A hand-drawn Windows Forms progress bar. Value maps a position between Minimum and Maximum to a
' fill width in pixels and a percentage, and DrawProgress paints the fill, clears the rest, then
' draws the percentage and Text. Maximum computes the two scale factors Value divides by, and both
' Minimum and Resize pass back through Maximum so those factors follow the current range and
' width. The Value and Text setters cut down redraws with counters. In OwnerDraw mode the fill is
' handed to the CustomDrawStyle event through one shared argument object, whose flags and Value
' the handler may change before the rest is drawn.
Namespace Windows.Forms

   <System.ComponentModel.DefaultEvent("Click")> _
   Partial Public Class ProgressBar
      Inherits BaseControl

#Region "Local variable decleration"
      ''' <summary>
      ''' Minimum and Maximum keep _Min no larger than _Max. _RefreshInterval is how many Value
      ''' assignments pass between redraws.
      ''' </summary>
      Private _Max, _Min, _RefreshInterval As Integer, _Value As Integer
      ''' <summary>
      ''' Counts Value assignments since the last redraw. Value resets it to 0 when it draws, then
      ''' adds one.
      ''' </summary>
      Private _RefreshIntervalValue As Integer
      ''' <summary>
      ''' The Text counterparts of the two fields above, used only at run time.
      ''' </summary>
      Private _RefreshTextInterval As Integer
      Private _RefreshTextIntervalValue As Integer
      Private _ProgressColor, _ProgressDigitColor As System.Drawing.Color
      Private _ShowProgressDigit, _ShowTextLine, _WordWrap As Boolean
      ''' <summary>
      ''' _SF places the percentage and _SF2 places Text. AnalizeAlignment replaces each of them
      ''' whenever its alignment changes.
      ''' </summary>
      Private _SF, _SF2 As New System.Drawing.StringFormat
      ''' <summary>
      ''' Scale factors set by Maximum: _ProcentValue is the range per percent and _ProgressValue is
      ''' the range per pixel.
      ''' </summary>
      Private _ProcentValue, _ProgressValue As Double
      ''' <summary>
      ''' The fill width in pixels and the percentage from the last Value that drew. Both start at
      ''' 0.
      ''' </summary>
      Private _ProgressResultValue, _ProcentResultValue As Double
      Private _ProgressDigitAlignment, _TextAlignment As System.Drawing.ContentAlignment
      Private _CustomDrawStyle As DrawStyleEnum
      ''' <summary>
      ''' One argument object is reused for every OwnerDraw paint, and DrawProgress refills it
      ''' before each raise.
      ''' </summary>
      Private _CDS As New ProgressBarCustomDrawStyleEvent
      ''' <summary>
      ''' Raised from DrawProgress only in OwnerDraw mode, in place of the default fill.
      ''' </summary>
      Public Event CustomDrawStyle(ByVal sender As Object, ByVal e As ProgressBarCustomDrawStyleEvent)
#End Region

#Region "ProgressBar property"

      Sub New()
         MyBase.New()
         InitializeComponent()
         ' The size is set before Maximum so that the first per-pixel scale uses this width, which
         ' is 199 px when the border is on.
         Me.Width = 200
         Me.Height = 20
         _WordWrap = True
         _SF = AnalizeAlignment(System.Drawing.ContentAlignment.MiddleCenter)
         _SF2 = AnalizeAlignment(System.Drawing.ContentAlignment.MiddleCenter)
         _ProgressColor = Drawing.Color.Blue
         _TextAlignment = Drawing.ContentAlignment.MiddleCenter
         _ProgressDigitAlignment = Drawing.ContentAlignment.MiddleCenter
         _ProgressDigitColor = Drawing.Color.White
         _RefreshTextInterval = 1
         _RefreshInterval = 10
         ' Set through the property so both scale factors are computed. With Minimum 0 this makes
         ' _ProcentValue 1.
         Maximum = 100
         _ShowProgressDigit = True
         _CustomDrawStyle = DrawStyleEnum.Normal
      End Sub

      <System.ComponentModel.Browsable(True), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
      Public Overrides Property Text() As String
         Get
            Return MyBase.Text
         End Get
         Set(ByVal v As String)
            ' In the designer every assignment is stored and drawn at once.
            If Me.DesignMode = True Then
               MyBase.Text = v
               Me.DrawProgress()
            Else
               ' At run time only every RefreshTextInterval-th assignment is stored, counting this
               ' one, or one made when _Value plus the counter passes Maximum. Skipped assignments
               ' are discarded, so Text keeps the older string.
               _RefreshTextIntervalValue += 1
               If _RefreshTextIntervalValue >= _RefreshTextInterval OrElse _Value + _RefreshTextIntervalValue > _Max Then
                  MyBase.Text = v
                  _RefreshTextIntervalValue = 0
                  Me.DrawProgress()
               End If
            End If
         End Set
      End Property

      <System.ComponentModel.DefaultValue(GetType(DrawStyleEnum), "Normal")> _
      Public Property DrawMode() As DrawStyleEnum
         Get
            Return _CustomDrawStyle
         End Get
         Set(ByVal v As DrawStyleEnum)
            _CustomDrawStyle = v
            ' The base Refresh repaints through the Paint handler, so the new mode is drawn with
            ' the Graphics that Paint supplies.
            MyBase.Refresh()
         End Set
      End Property

      <System.ComponentModel.DefaultValue(1)> _
      Public Property RefreshTextInterval() As Integer
         Get
            Return _RefreshTextInterval
         End Get
         Set(ByVal v As Integer)
            ' 0 is allowed. With 0 or 1, every run-time Text assignment is stored, because the
            ' counter is at least 1 when it is compared.
            If v < 0 Then Throw New ArgumentOutOfRangeException()
            _RefreshTextInterval = v
         End Set
      End Property

      <System.ComponentModel.DefaultValue(False)> _
      Public Property ShowText() As Boolean
         Get
            Return _ShowTextLine
         End Get
         Set(ByVal v As Boolean)
            _ShowTextLine = v
            Me.DrawProgress()
         End Set
      End Property

      <System.ComponentModel.DefaultValue(True)> _
      Public Property WordWrap() As Boolean
         Get
            Return _WordWrap
         End Get
         Set(ByVal v As Boolean)
            _WordWrap = v
            ' FormatFlags is assigned outright, so any earlier flags on _SF2 are replaced.
            If v = True Then
               _SF2.FormatFlags = Drawing.StringFormatFlags.DisplayFormatControl
            Else
               _SF2.FormatFlags = Drawing.StringFormatFlags.NoWrap
            End If
            Me.DrawProgress()
         End Set
      End Property

      <System.ComponentModel.DefaultValue(GetType(System.Drawing.ContentAlignment), "MiddleCenter")> _
      Public Property TextAlignment() As System.Drawing.ContentAlignment
         Get
            Return _TextAlignment
         End Get
         Set(ByVal v As System.Drawing.ContentAlignment)
            _TextAlignment = v
            ' The new StringFormat has no flags set, so this does not carry over the flag chosen
            ' by WordWrap.
            _SF2 = AnalizeAlignment(v)
            Me.DrawProgress()
         End Set
      End Property

      <System.ComponentModel.DefaultValue(100)> _
      Public Property Maximum() As Integer
         Get
            Return _Max
         End Get
         Set(ByVal v As Integer)
            If v < 0 Then Throw New ArgumentOutOfRangeException()

            _Max = v
            ' Both scale factors span Minimum to Maximum; Value divides by them.
            _ProcentValue = CDbl((v - _Min) / 100)

            ' A pixel is taken off when the border is on. DrawProgress uses the same width for
            ' clearing and for the text boxes.
            Dim TempWidth As Integer
            If Border.Enabled = True Then
               TempWidth = Me.Width - 1
            Else
               TempWidth = Me.Width
            End If
            ' The width is read at this moment; a resize or a new Minimum sets the scale again.
            _ProgressValue = CDbl((v - _Min) / TempWidth)

            ' A Maximum below Minimum pulls both Minimum and Value down to it.
            If _Max < _Min Then
               _Min = v
               _Value = v
            End If
         End Set
      End Property

      <System.ComponentModel.DefaultValue(0)> _
      Public Property Minimum() As Integer
         Get
            Return _Min
         End Get
         Set(ByVal v As Integer)
            If v < 0 Then Throw New ArgumentOutOfRangeException()
            _Min = v
            ' A Minimum above Maximum lifts both Maximum and Value up to it.
            If _Min > _Max Then
               _Max = v
               _Value = v
            End If
            ' Reassigning Maximum recomputes both factors with the new Minimum. Example: Minimum
            ' 20 and Maximum 100 give _ProcentValue 0.8, so a value of 60 shows (60 - 20) / 0.8 =
            ' 50%.
            Maximum = _Max
         End Set
      End Property

      <System.ComponentModel.DefaultValue(10)> _
      Public Property RefreshInterval() As Integer
         Get
            Return _RefreshInterval
         End Get
         Set(ByVal v As Integer)
            ' The lowest interval allowed is 3, so away from Maximum at most every third
            ' assignment redraws.
            If v < 3 Then Throw New ArgumentOutOfRangeException()
            _RefreshInterval = v
         End Set
      End Property

      <System.ComponentModel.DefaultValue(0)> _
      Public Property Value() As Integer
         Get
            Return _Value
         End Get
         Set(ByVal v As Integer)
            ' _Value is stored even when no redraw follows, so the getter can be ahead of the
            ' drawn bar.
            If v < 0 Then Throw New ArgumentOutOfRangeException()
            _Value = v
            ' The counter starts at 0, so with the default of 10 the first redraw comes on the
            ' 11th assignment and then on every 10th. Near the end the second test draws sooner.
            ' With Maximum 100, a value of 95 draws once the counter is 6, and any value above 100
            ' draws at once.
            If _RefreshIntervalValue >= _RefreshInterval OrElse v + _RefreshIntervalValue > _Max Then
               _RefreshIntervalValue = 0
               ' _ProgressValue is the range per pixel. With Minimum 0, Maximum 100, width 200 and
               ' a border, it is 100 / 199, so value 50 gives a bar of about 99.5 px. Values whose
               ' bar would be wider than the control are not drawn.
               If (v - _Min) / _ProgressValue <= Me.Width Then
                  _ProgressResultValue = CDbl((v - _Min) / _ProgressValue)
                  ' _ProcentValue is the range / 100, so with Minimum 0 and Maximum 100 a value of
                  ' 50 shows as 50%.
                  _ProcentResultValue = CDbl((v - _Min) / _ProcentValue)
                  Me.DrawProgress()
               End If
            End If
            ' The counter also advances right after a reset, which puts the next redraw exactly
            ' RefreshInterval assignments later.
            _RefreshIntervalValue += 1
         End Set
      End Property

      <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Blue")> _
      Public Property ProgressColor() As System.Drawing.Color
         Get
            Return _ProgressColor
         End Get
         Set(ByVal v As System.Drawing.Color)
            _ProgressColor = v
            ' Colour and display changes draw at once on a Graphics made by DrawProgress.
            Me.DrawProgress()
         End Set
      End Property

      <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "White")> _
      Public Property ProgressDigitColor() As System.Drawing.Color
         Get
            Return _ProgressDigitColor
         End Get
         Set(ByVal v As System.Drawing.Color)
            _ProgressDigitColor = v
            Me.DrawProgress()
         End Set
      End Property

      <System.ComponentModel.DefaultValue(True)> _
      Public Property ShowProgressDigit() As Boolean
         Get
            Return _ShowProgressDigit
         End Get
         Set(ByVal v As Boolean)
            _ShowProgressDigit = v
            Me.DrawProgress()
         End Set
      End Property

      <System.ComponentModel.DefaultValue(GetType(System.Drawing.ContentAlignment), "MiddleCenter")> _
      Public Property ProgressDigitAlignment() As System.Drawing.ContentAlignment
         Get
            Return _ProgressDigitAlignment
         End Get
         Set(ByVal v As System.Drawing.ContentAlignment)
            _ProgressDigitAlignment = v
            ' Only the percentage layout changes. Text keeps using _SF2.
            _SF = AnalizeAlignment(v)
            Me.DrawProgress()
         End Set
      End Property

      Public Enum DrawStyleEnum As Integer
         Normal = 0
         OwnerDraw = 1
      End Enum

      ''' <summary>
      ''' Builds a StringFormat from the hex digits of a ContentAlignment. Its values use one bit
      ''' per cell, so the three rows are hex 1/2/4, 10/20/40 and 100/200/400. The digit count minus
      ''' one gives the line alignment (Near, Center, Far), and the leading digit divided by 2 gives
      ''' the horizontal one. Example: MiddleRight is 64, hex "40", which gives Alignment 4 \ 2 = 2
      ''' (Far) and LineAlignment 2 - 1 = 1 (Center).
      ''' </summary>
      Private Function AnalizeAlignment(ByVal Value As Drawing.ContentAlignment) As Drawing.StringFormat
         Dim temp As String
         Dim tempSF As New Drawing.StringFormat
         temp = Hex(Value)
         tempSF.Alignment = CInt(Strings.Left(temp, 1)) \ 2
         tempSF.LineAlignment = Len(temp) - 1

         Return tempSF
      End Function

      ''' <summary>
      ''' Paint supplies its own Graphics, so DrawProgress leaves it undisposed.
      ''' </summary>
      Private Sub sydarioProgressBar_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
         Me.DrawProgress(e.Graphics)
      End Sub

      Private Sub DrawProgress(Optional ByVal Graphics As System.Drawing.Graphics = Nothing)
         ' With no Graphics passed, it draws straight onto the control outside the Paint cycle,
         ' and releases the Graphics it made at the end.
         Dim Made As Boolean = Graphics Is Nothing
         If Graphics Is Nothing Then Graphics = Me.CreateGraphics
         Graphics.SmoothingMode = Drawing2D.SmoothingMode.None

         ' The fill is inset one pixel on top, left and bottom, and is one pixel narrower than the
         ' computed width. Example: 99.5 gives CInt(98.5), which rounds to even, so 98 px.
         Dim rT As New Rectangle(1, 1, CInt(_ProgressResultValue - 1), Me.Height - 2)
         Dim TempWidth As Integer
         If Border.Enabled = True Then
            TempWidth = Me.Width - 1
         Else
            TempWidth = Me.Width
         End If
         ' These start from the settings, and AutoClear always starts True. An OwnerDraw handler
         ' may change them, but only for this paint.
         Dim AutoClear, DrawProgressDigit, DrawText As Boolean
         AutoClear = True
         DrawProgressDigit = _ShowProgressDigit
         DrawText = _ShowTextLine
         ' Normal mode fills the bar here. OwnerDraw leaves all filling to the handler.
         If _CustomDrawStyle = DrawStyleEnum.Normal Then
            Graphics.FillRectangle(New Drawing.SolidBrush(_ProgressColor), rT)
         Else
            With _CDS
               .Graphics = Graphics 'oblast pro kresleni
               .AutoClear = AutoClear  'purouhelbar 1
               ._Rect = rT ' oblast pro pruhelbar 3
               .DrawProgressDigit = DrawProgressDigit 'kreslit procento 4
               .DrawText = DrawText ' kreslit text 5
               .Value = _Value '6
               .ProgressDigitColor = _ProgressDigitColor 'barva procenta 7
               ._Offset = _ProgressResultValue - 2
            End With
            RaiseEvent CustomDrawStyle(Me, _CDS)
            ' The handler's changes are read back. The flags affect only this paint, but a changed
            ' Value overwrites _Value without recomputing the fill width or percentage.
            AutoClear = _CDS.AutoClear
            DrawProgressDigit = _CDS.DrawProgressDigit
            DrawText = _CDS.DrawText
            _Value = _CDS.Value
         End If

         If AutoClear = True Then
            ' Clears from the end of the fill to the drawn width, so a bar that has shrunk leaves
            ' no old fill behind.
            Dim rT2 As New Rectangle(CInt(_ProgressResultValue), 1, CInt(TempWidth - _ProgressResultValue), Me.Height - 2)
            If Me.BackgroundImage Is Nothing Then
               Graphics.FillRectangle(New Drawing.SolidBrush(Me.BackColor), rT2)
            Else
               ' The source rectangle equals the target in pixels, and tile wrapping repeats the
               ' image where the strip lies beyond its size.
               Dim A As New System.Drawing.Imaging.ImageAttributes
               A.SetWrapMode(Drawing.Drawing2D.WrapMode.Tile)
               Graphics.DrawImage(Me.BackgroundImage, rT2, rT2.X, rT2.Y, rT2.Width, rT2.Height, GraphicsUnit.Pixel, A)
            End If
         End If

         If DrawProgressDigit = True Then
            ' The percentage is rounded with CInt, which rounds to even, so both 49.5 and 50.5
            ' show as 50%. _SF places it over the full drawn width and height.
            Graphics.DrawString(CStr(CInt(_ProcentResultValue)) & "%", Me.Font, New System.Drawing.SolidBrush(_ProgressDigitColor), New RectangleF(0, 0, TempWidth, Me.Height), _SF)
         End If

         If DrawText = True Then
            ' Text is boxed 4 px in from the left, 6 px in from the drawn width on the right, and
            ' 2 px in from the top and bottom.
            Graphics.DrawString(Me.Text, Me.Font, New System.Drawing.SolidBrush(Me.ForeColor), New RectangleF(4, 2, TempWidth - 10, Me.Height - 4), _SF2)
         End If
         If Made Then Graphics.Dispose()
      End Sub

      Private Sub ProgressBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
         ' The scale follows the new width. The base Refresh invalidates the control and repaints
         ' through the Paint handler.
         Maximum = _Max
         MyBase.Refresh()
      End Sub

      ''' <summary>
      ''' Callers using a ProgressBar reference get an immediate draw instead of an invalidate.
      ''' Because this is not an override, calls through a Control reference, and MyBase.Refresh,
      ''' still reach the base method.
      ''' </summary>
      Public Overloads Sub Refresh()
         Me.DrawProgress()
      End Sub

      ''' <summary>
      ''' These members shadow base ones by name and are kept out of the property grid and
      ''' IntelliSense.
      ''' </summary>
      <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
      Public Overloads Property AutoScroll() As Boolean
         Get
         End Get
         Set(ByVal v As Boolean)
         End Set
      End Property

      <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
      Public Overloads Property AutoScrollMargin() As System.Drawing.Size
         Get
         End Get
         Set(ByVal v As System.Drawing.Size)
         End Set
      End Property

      <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
      Public Overloads Property AutoScrollMinSize() As System.Drawing.Size
         Get
         End Get
         Set(ByVal v As System.Drawing.Size)
         End Set
      End Property

      <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
      Public Overloads Property DockPadding() As System.Windows.Forms.DockStyle
         Get
         End Get
         Set(ByVal v As System.Windows.Forms.DockStyle)
         End Set
      End Property

      <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
      Public Overloads Property ImeMode() As System.Windows.Forms.ImeMode
         Get
         End Get
         Set(ByVal v As System.Windows.Forms.ImeMode)
         End Set
      End Property

#End Region

   End Class

   ''' <summary>
   ''' Carries the paint state to a CustomDrawStyle handler and back. After the handler returns, the
   ''' control reads AutoClear, DrawProgressDigit, DrawText and Value from it.
   ''' </summary>
   Public Class ProgressBarCustomDrawStyleEvent

#Region "Local Variable Decleration"
      Private _AutoClear As Boolean
      Private _DrawProgressDigit As Boolean
      Private _DrawText As Boolean
      Private _G As System.Drawing.Graphics
      Private _Value As Integer
      Private _ProgressDigitColor As System.Drawing.Color
      ''' <summary>
      ''' These are Friend so the control can set them, while handlers can only read them through
      ''' the read-only properties.
      ''' </summary>
      Friend _Rect As System.Drawing.Rectangle
      Friend _Offset As Double
#End Region

      ''' <summary>
      ''' When left True, the control clears the unfilled strip after the handler returns.
      ''' </summary>
      Public Property AutoClear() As Boolean
         Get
            Return _AutoClear
         End Get
         Set(ByVal v As Boolean)
            _AutoClear = v
         End Set
      End Property

      ''' <summary>
      ''' The Graphics for the current paint. When DrawProgress created it, it is disposed as soon
      ''' as the paint ends, so a handler should not keep it.
      ''' </summary>
      Public Property Graphics() As System.Drawing.Graphics
         Get
            Return _G
         End Get
         Set(ByVal v As System.Drawing.Graphics)
            _G = v
         End Set
      End Property

      ''' <summary>
      ''' The fill area computed by the control: one pixel in from the top-left, with the fill width
      ''' less one.
      ''' </summary>
      Public ReadOnly Property RectangleForDrawing() As System.Drawing.Rectangle
         Get
            Return _Rect
         End Get
      End Property

      Public Property DrawProgressDigit() As Boolean
         Get
            Return _DrawProgressDigit
         End Get
         Set(ByVal v As Boolean)
            _DrawProgressDigit = v
         End Set
      End Property

      Public Property DrawText() As Boolean
         Get
            Return _DrawText
         End Get
         Set(ByVal v As Boolean)
            _DrawText = v
         End Set
      End Property

      ''' <summary>
      ''' Assigning this overwrites the control's stored value once the handler returns.
      ''' </summary>
      Public Property Value() As Integer
         Get
            Return _Value
         End Get
         Set(ByVal v As Integer)
            _Value = v
         End Set
      End Property

      ''' <summary>
      ''' This is filled in from ProgressDigitColor but never read back. The percentage is drawn
      ''' with the control's own colour, so changing this has no effect on it.
      ''' </summary>
      Public Property ProgressDigitColor() As System.Drawing.Color
         Get
            Return _ProgressDigitColor
         End Get
         Set(ByVal v As System.Drawing.Color)
            _ProgressDigitColor = v
         End Set
      End Property

      ''' <summary>
      ''' The fill width less two pixels, kept unrounded as a Double.
      ''' </summary>
      Public ReadOnly Property Offset() As Double
         Get
            Return _Offset
         End Get
      End Property

   End Class
End Namespace
