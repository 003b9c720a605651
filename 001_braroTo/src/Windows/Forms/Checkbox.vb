' Implements a painted check box whose box, mark and text are all drawn in OnPaint. A mouse press
' flips the shown state and fills the box with the push colour; the release restores the default
' fill and raises CheckedChanged. The Checked property reads the shown state _CheckTrigger, writes
' both _Checked and _CheckTrigger, and raises CheckedChanged only when the value differs. Load
' turns on user painting with double buffering, copies _Checked into _CheckTrigger, and creates
' the font and brush the mark is drawn with, so painting the mark relies on Load having run first.
Option Explicit On
Option Strict On
Imports braroTo.Windows.Forms
Imports System.ComponentModel
Namespace Windows.Forms

    <DefaultEvent("CheckedChanged")> Public Class CheckBox : Inherits BaseControl
        Public Event CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' _Checked holds the value last given through the Checked setter; _CheckTrigger holds the
        ''' shown state, which mouse presses also flip.
        ''' </summary>
        Private _Checked As Boolean
        Private _DisabledTextColor As Color
        Private _FillCheckBoxDefaultColor As Color
        Private _FillCheckBoxPushColor As Color
        ''' <summary>
        ''' tempColor, TempBrush and tempInt are scratch values reused by OnPaint.
        ''' </summary>
        Private tempColor As Color
        Private _TextAlign As ContentAlignment
        Private _TextFormat As New System.Drawing.StringFormat
        Private _CheckTrigger As Boolean
        ''' <summary>
        ''' False between MouseDown and MouseUp; during that time OnPaint fills the box with
        ''' FillCheckBoxPushColor instead of the default colour.
        ''' </summary>
        Private IsMouseUp As Boolean
        Private CheckedCharFont As Font
        Private CheckedCharBrush As SolidBrush
        Private TempBrush As SolidBrush
        Private tempInt As Integer
        Private _CheckBoxLineAlignment As StringAlignment

        Public Sub New()
            MyBase.New()
            Me.Width = 104 : Me.Height = 20
            _DisabledTextColor = Color.Gray
            ' The alignment is parsed at once so that _TextFormat is valid before the first paint.
            _TextAlign = ContentAlignment.MiddleLeft : Call AnaliseContentAligment()
            _FillCheckBoxDefaultColor = Color.White
            _FillCheckBoxPushColor = SystemColors.ControlLight
            _CheckBoxLineAlignment = StringAlignment.Center
            IsMouseUp = True
        End Sub

        Private Sub CheckBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
            Invalidate()
        End Sub

        <DefaultValue(False)> Public Shadows Property Checked() As Boolean
            Get
                Return _CheckTrigger
            End Get
            Set(ByVal Value As Boolean)
                ' The change test compares against the shown state, so setting the value already
                ' shown raises nothing.
                Dim Changed As Boolean = Value <> _CheckTrigger
                _Checked = Value
                _CheckTrigger = Value
                Invalidate()
                If Changed Then RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        <DefaultValue(GetType([Color]), "Gray")> Public Property DisabledTextColor() As Color
            Get
                Return Me._DisabledTextColor
            End Get
            Set(ByVal Value As Color)
                _DisabledTextColor = Value
                Invalidate()
            End Set
        End Property

        Private Sub CheckBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            SetStyle(ControlStyles.UserPaint, True)
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
            ' Copies the value stored through Checked into the shown state.
            _CheckTrigger = _Checked
            CheckedCharFont = New Font("Webdings", 12)
            CheckedCharBrush = New SolidBrush(Color.Black)
        End Sub

        Private Sub CheckBox_MouseUp(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

            ' Raised on every release, with the mouse arguments passed as the EventArgs.
            IsMouseUp = True
            Invalidate()
            RaiseEvent CheckedChanged(Me, e)
        End Sub

        Private Sub CheckBox_MouseDown(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

            IsMouseUp = False
            Invalidate()
            ' The state flips on press, not on release, so the mark changes as soon as the button
            ' goes down and Checked returns the new value immediately.
            _CheckTrigger = Not _CheckTrigger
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

        <DefaultValue(GetType(System.Drawing.Color), "White")> Public Property FillCheckBoxDefaultColor() As Color
            Get
                Return _FillCheckBoxDefaultColor
            End Get
            Set(ByVal Value As Color)
                _FillCheckBoxDefaultColor = Value
                Invalidate() : Invalidate()
            End Set
        End Property

        <DefaultValue(GetType(System.Drawing.Color), "ControlLight")> Public Property FillCheckBoxPushColor() As Color
            Get
                Return _FillCheckBoxPushColor
            End Get
            Set(ByVal Value As Color)
                _FillCheckBoxPushColor = Value
                Invalidate()
            End Set
        End Property

        <DefaultValue(GetType(ContentAlignment), "MiddleLeft")> Public Shadows _
        Property TextAlign() As ContentAlignment
            Get
                Return _TextAlign
            End Get
            Set(ByVal Value As ContentAlignment)
                _TextAlign = Value
                Call AnaliseContentAligment()
                Invalidate()
            End Set
        End Property

        <DefaultValue(GetType(StringAlignment), "Center")> Public Property CheckBoxLineAlignment() As StringAlignment
            Get
                Return _CheckBoxLineAlignment
            End Get
            Set(ByVal Value As StringAlignment)
                _CheckBoxLineAlignment = Value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' ContentAlignment values are powers of two whose hex form encodes the grid: the first
        ''' digit 1, 2 or 4 gives the column, and the digit count gives the row. Example: MiddleLeft
        ''' is 16, hex 10, so 1\2 = 0 gives Near and length 2 - 1 = 1 gives Center. BottomRight is
        ''' 1024, hex 400, so 4\2 = 2 gives Far and 3 - 1 = 2 gives Far.
        ''' </summary>
        Private Sub AnaliseContentAligment()
            Dim temp As String = Hex(CInt(_TextAlign))
            _TextFormat.Alignment = CType(CInt(Strings.Left(temp, 1)) \ 2, StringAlignment)
            _TextFormat.LineAlignment = CType(Len(temp) - 1, StringAlignment)
        End Sub

        Private Sub CheckBox_EnabledChanged(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) Handles MyBase.EnabledChanged

            Invalidate()
        End Sub

        ''' <summary>
        ''' These Shadows properties hide the inherited scrolling, dock padding and IME settings;
        ''' getters return the type's default value and setters discard the value.
        ''' </summary>
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property AutoScroll() As Boolean
            Get
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property AutoScrollMargin() As System.Drawing.Size
            Get
            End Get
            Set(ByVal Value As System.Drawing.Size)
            End Set
        End Property

        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Property AutoScrollMinSize() As System.Drawing.Size
            Get
            End Get
            Set(ByVal Value As System.Drawing.Size)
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

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            ' Enabled text uses the base ForeColor, and disabled text uses DisabledTextColor.
            If Enabled Then TempBrush = New SolidBrush(MyBase.ForeColor) _
            Else : TempBrush = New SolidBrush(_DisabledTextColor)
            ' Left-aligned text starts 20 pixels in to clear the box drawn at x 5 to 16; other
            ' alignments use the full width starting at 0.
            If _TextFormat.Alignment = StringAlignment.Near Then tempInt = 20 Else tempInt = 0
            e.Graphics.DrawString(Text, Font, TempBrush, _
            New RectangleF(tempInt, 2, Width, Height - 3), _TextFormat)
            TempBrush.Dispose()
            ' When the control is disabled, the box is filled with the background colour whatever
            ' the press state.
            If IsMouseUp Then tempColor = _FillCheckBoxDefaultColor Else tempColor = _FillCheckBoxPushColor
            If Enabled Then TempBrush = New SolidBrush(tempColor) _
            Else : TempBrush = New SolidBrush(MyBase.BackColor)

            ' As for the text, Near puts the box at the top and Far at the bottom. Example for
            ' Height 20: Near 3, Center 20\2-5 = 5, Far 20-13 = 7.
            Select Case _CheckBoxLineAlignment
                Case StringAlignment.Near : tempInt = 3
                Case StringAlignment.Center : tempInt = Height \ 2 - 5
                Case StringAlignment.Far : tempInt = Height - 13
            End Select
            ' The outline spans x 5 to 16 and the fill x 6 to 15, so the frame sits one pixel
            ' outside the fill on every side.
            e.Graphics.DrawRectangle(Pens.Black, 5, tempInt - 1, 11, 11)
            e.Graphics.FillRectangle(TempBrush, 6, tempInt, 10, 10)
            TempBrush.Dispose()
            ' The mark is the character a in the Webdings font created at Load, drawn 5 pixels
            ' above the box top whenever the shown state is checked.
            If _CheckTrigger Then e.Graphics.DrawString("a", CheckedCharFont, CheckedCharBrush, 1, tempInt - 5)
            ' The border is drawn last, over the box and the text.
            MyBase.BaseControl_DrawBorder(Nothing, e.Graphics)
        End Sub
    End Class
End Namespace
