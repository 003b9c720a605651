' Draws an engraved rectangular frame and uses a child CheckBox as its caption. The group box's
' Text, Font, BackColor, ForeColor and Enabled are copied to that check box. Its width is measured
' again from the text whenever the text, font or control size changes. The check box's
' CheckedChanged is raised again as this control's CheckedChanged. Paint draws two offset
' rectangles whose top edge sits at half the check box height, so the frame line runs behind the
' caption.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Windows.Forms
<DefaultEvent("CheckedChanged")> Partial Public Class GroupBoxCheckable
  Inherits ContainerControl
#Region "Override one"
  Public Event CheckedChanged As EventHandler
  ''' <summary>
  ''' These Shadows declarations hide the inherited events of the same names from the Properties
  ''' window and IntelliSense.
  ''' </summary>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event Click As EventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event DoubleClick As EventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event KeyUp As KeyEventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event KeyDown As KeyEventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event KeuPress As KeyEventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event MouseEnter As EventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event MouseLeave As EventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event MouseDown As MouseEventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event MouseUp As MouseEventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event MouseHover As EventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event MouseWheel As MouseEventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event TabStopChanged As EventHandler
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event MouseMove As MouseEventHandler
#End Region
#Region "Controls"
  ''' <summary>
  ''' The caption check box sits at (10,0) with a fixed height of 18, so the frame's top line passes
  ''' through its middle.
  ''' </summary>
  Private CheckBox As CheckBox
#End Region
#Region "Properties"
  Private _BorderColor As Color = SystemColors.GrayText
  Private _BorderEngraveColor As Color = Color.White
  ''' <summary>
  ''' Paint draws with these pens, not with the colour fields, so each colour setter replaces its
  ''' pen.
  ''' </summary>
  Private BorderPen As New Pen(_BorderColor)
  Private BorderEngravePen As New Pen(_BorderEngraveColor)
  Private SF As New StringFormat
  ''' <summary>
  ''' Scratch fields shared by SetCheckBoxSize and the Paint handler instead of locals.
  ''' </summary>
  Private tempG As Graphics
  Private tempRect As Rectangle
  Private tempInt As Integer
#End Region
  Sub New()
    MyBase.new()
    ' The check box must exist before Width and Height are set below, because those raise Resize,
    ' which calls SetCheckBoxSize.
    CheckBox = New CheckBox
    Me.Controls.Add(CheckBox)
    With CheckBox
      .Left = 10
      .Top = 0
      .Height = 18
    End With
    ' Wired by hand because the field is not declared WithEvents.
    AddHandler CheckBox.CheckedChanged, AddressOf CheckBox_ChekedChanged
    MyBase.ForeColor = SystemColors.ControlText
    Width = 200
    Height = 100
    TabStop = False
    AddHandler Paint, AddressOf CheckableGroupBox_Paint
  End Sub
  ''' <summary>
  ''' The frame depends on Width and Height, so the whole control is repainted.
  ''' </summary>
  Private Sub CheckableGroupBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    SetCheckBoxSize()
    Invalidate()
  End Sub
  Private Sub CheckableGroupBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
    CheckBox.Text = Text
    SetCheckBoxSize()
  End Sub
  Private Sub CheckableGroupBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
    CheckBox.Font = Font
    SetCheckBoxSize()
  End Sub
  ''' <summary>
  ''' For example, text measuring 57.3 px rounds up to 58, plus 20 for the box glyph, giving a width
  ''' of 78. Text is wrapped at Width + 30, and the height stays at 18.
  ''' </summary>
  Private Sub SetCheckBoxSize()
    tempG = CreateGraphics()
    CheckBox.Width = Size.Ceiling(tempG.MeasureString(Text, Font, Width + 30, SF)).Width
    CheckBox.Width += 20
    tempG.Dispose()
  End Sub
  Private Sub CheckableGroupBox_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
    CheckBox.Enabled = Enabled
  End Sub
  Private Sub CheckableGroupBox_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
    CheckBox.BackColor = BackColor
  End Sub
  Private Sub CheckableGroupBox_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
    CheckBox.ForeColor = ForeColor
  End Sub
#Region "properties"
  ''' <summary>Gets or Sets the BorderColor</summary>
  <DefaultValue(GetType(Color), "GrayText")> Public Property BorderColor() As Color
    Get
      Return _BorderColor
    End Get
    Set(ByVal Value As Color)
      _BorderColor = Value
      ' The old pen is disposed before it is replaced, which frees its GDI handle.
      BorderPen.Dispose()
      BorderPen = New Pen(Value)
      Invalidate()
    End Set
  End Property
  ''' <summary>Gets or Sets the BorderEngraveColor</summary>
  <DefaultValue(GetType(Color), "White")> Public Property BorderEngraveColor() As Color
    Get
      Return _BorderEngraveColor
    End Get
    Set(ByVal Value As Color)
      _BorderEngraveColor = Value
      BorderEngravePen.Dispose()
      BorderEngravePen = New Pen(Value)
      Invalidate()
    End Set
  End Property
  ''' <summary>
  ''' The value goes to the base property, so ForeColorChanged still fires and reaches the check
  ''' box.
  ''' </summary>
  Public Overridable Shadows Property ForeColor() As Color
    Get
      Return MyBase.ForeColor
    End Get
    Set(ByVal Value As Color)
      MyBase.ForeColor = Value
    End Set
  End Property
  ''' <summary>
  ''' No separate state is kept; the check box holds the value, and setting it raises CheckedChanged
  ''' through the forwarding handler.
  ''' </summary>
  <DefaultValue(False)> Public Property Checked() As Boolean
    Get
      Return CheckBox.Checked
    End Get
    Set(ByVal Value As Boolean)
      CheckBox.Checked = Value
    End Set
  End Property
  ''' <summary>
  ''' Always reads False; the setter ignores its value.
  ''' </summary>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Advanced)> Public Shadows Property AllowDrop() As Boolean
    Get
      Return False
    End Get
    Set(ByVal Value As Boolean)
    End Set
  End Property
#End Region
  ''' <summary>
  ''' The engraved frame: the engrave colour one pixel down and right, the border colour over it,
  ''' its top line at half the caption check box's height.
  ''' </summary>
  Private Sub CheckableGroupBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
    ' For example, with a check box height of 18 and a 200×100 control, the rectangle is
    ' (0,9,198,89). The engrave copy is drawn at (1,10), and the -2 keeps its right and bottom
    ' edges inside the client area.
    tempInt = CheckBox.Height \ 2
    tempRect = New Rectangle(0, tempInt, Width - 2, Height - tempInt - 2)
    tempRect.Offset(1, 1)
    e.Graphics.DrawRectangle(BorderEngravePen, tempRect)
    tempRect.Offset(-1, -1)
    e.Graphics.DrawRectangle(BorderPen, tempRect)
  End Sub
  Private Sub CheckBox_ChekedChanged(ByVal sender As Object, ByVal e As EventArgs)
    ' Me is passed as sender, so handlers see the group box and not the inner check box.
    RaiseEvent CheckedChanged(Me, e)
  End Sub

End Class
End Namespace
