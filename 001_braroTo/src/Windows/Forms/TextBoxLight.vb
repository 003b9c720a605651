' Implements a single-line text box that draws its own text and caret instead of using a native
' edit control. SetTextRegions measures a box for each character with GDI+, plus one extra slot
' past the end, into TextRegions. SetCursorPosition turns CursorCharIndex into the pixel column
' CursorPos from the left edge of that box. Key handling in ProcessDialogKey and ProcessDialogChar
' edits Text and moves the caret, and a timer flips the blink state so DrawCursor can draw or
' erase the line. The regions must be rebuilt before the caret position is read, and tempG must
' exist first.
Imports System.Text.StringBuilder

Namespace Windows.Forms
Public Class TextBoxLight

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _BorderStyleEnum = BorderStyleEnumStandartEnum.Fixed3D
        ' Assigned to the field rather than the property, so SF keeps a new StringFormat's default
        ' Near alignment, which matches Left.
        _TextAlign = HorizontalAlignment.Left
        _CursorColor = System.Drawing.Color.Black
        CursorPen = New Pen(System.Drawing.Color.Black)
        AddHandler Me.Paint, AddressOf TextBox_Paint
    End Sub

#Region " Properties Declarations "

#Region " Custom Properties "
    Public Enum BorderStyleEnumStandartEnum As Integer
        None = 0
        FixedSingle = 1
        Fixed3D = 2
    End Enum
    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.BorderStyle), "Fixed3D")> _
    Public Property BorderStyleEnum() As BorderStyleEnumStandartEnum
        Get
            Return _BorderStyleEnum
        End Get
        Set(ByVal Value As BorderStyleEnumStandartEnum)
            _BorderStyleEnum = Value
            Me.Invalidate()
        End Set
    End Property
    Private _BorderStyleEnum As BorderStyleEnumStandartEnum


    Private tempStr As String
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Black")> _
    Public Property CursorColor() As Color
        Get
            Return _CursorColor
        End Get
        Set(ByVal Value As Color)

            _CursorColor = Value
            ' Creates a new pen each time the colour changes; DrawCursor uses it to draw the
            ' visible caret.
            CursorPen = New Pen(Value)
            Me.Invalidate()
        End Set
    End Property
    Private _CursorColor As System.Drawing.Color

    ''' <summary>
    ''' When True, the caret is in its off phase and DrawCursor erases it.
    ''' </summary>
    Private cBlinkingCursor As Boolean

    Private IsFocused As Boolean

    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.HorizontalAlignment), "Left")> _
    Public Property TextAlign() As HorizontalAlignment
        Get
            Return _TextAlign
        End Get
        Set(ByVal Value As HorizontalAlignment)
            _TextAlign = Value
            ' Painting and measuring share SF, so a change of alignment moves both the text and
            ' the caret boxes.
            Select Case Value
                Case HorizontalAlignment.Left : SF.Alignment = StringAlignment.Near
                Case HorizontalAlignment.Center : SF.Alignment = StringAlignment.Center
                Case HorizontalAlignment.Right : SF.Alignment = StringAlignment.Far
            End Select
            Me.Invalidate()
        End Set
    End Property
    Private _TextAlign As HorizontalAlignment

#End Region

#Region " Hidden Inherited Properties "
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
    Public Shadows Property AutoScroll() As Boolean
        Get
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
    Public Shadows Property AutoScrollMargin() As Size
        Get
        End Get
        Set(ByVal Value As Size)
        End Set
    End Property

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
    Public Shadows Property AutoScrollMinSize() As System.Drawing.Size
        Get
        End Get
        Set(ByVal Value As Size)
        End Set
    End Property

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
    Public Shadows Property DockPadding() As DockStyle
        Get
        End Get
        Set(ByVal Value As DockStyle)
        End Set
    End Property

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
    Public Shadows Property ImeMode() As System.Windows.Forms.ImeMode
        Get
        End Get
        Set(ByVal Value As System.Windows.Forms.ImeMode)
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility( _
       System.ComponentModel.DesignerSerializationVisibility.Visible), _
       System.ComponentModel.Browsable(True)> Public Shadows Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            SetTextRegions()
            ' SetCursorPosition reads TextRegions(CursorCharIndex), so a caret past the end of a
            ' shorter text moves back to its end.
            If CursorCharIndex > Len(Value) Then CursorCharIndex = Len(Value)
            SetCursorPosition()
            Invalidate()
        End Set
    End Property

    Public Overridable Shadows Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.BackColor = Value
            ' DrawCursor uses this pen to erase the caret in the background colour.
            BackGroundPen = New Pen(Value)
            Me.Invalidate()
        End Set
    End Property

#End Region

    <System.ComponentModel.DefaultValue(0)> _
    Public Property AddHeight() As Integer
        Get
            Return _AddHeight
        End Get
        Set(ByVal Value As Integer)
            ' Negative values become 0. Setting Height here raises Resize, and the Resize handler
            ' then replaces the height with Font.Height + 7 + _AddHeight.
            If Value < 0 Then Value = 0
            _AddHeight = Value
            Me.Height = Value
        End Set
    End Property

#End Region

    Private SF As New StringFormat
    Private TextRegions() As Region
    Private tempG As Graphics

#Region " Member Variable Declarations "
    Private tempRect As Rectangle
    Private tempRectF As RectangleF
    Private _AddHeight As Integer
    Private CursorCharIndex As Integer
    Private CursorPos As Integer
    Private CursorTimer As Timer
    Private tempPen As Pen
    Private BackGroundPen As Pen
    Private CursorPen As Pen
    Private strBuilder As Text.StringBuilder
    Private tempSolidBrush As SolidBrush
#End Region

#Region " Event Methods "

#Region " Control Activity Events "
    Private Sub TextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The height is fixed by the font. For example, Font.Height 13 with AddHeight 0 gives 20,
        ' whatever height the caller set.
        Me.Height = Me.Font.Height + 7 + _AddHeight
        Me.Invalidate()
    End Sub

    Private Sub TextBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The control paints everything itself with double buffering, so Windows draws no
        ' background of its own.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        CursorTimer = New Timer
        ' Each tick flips the blink state, so one full on-off cycle takes 360 ms.
        CursorTimer.Interval = 180
        AddHandler CursorTimer.Tick, AddressOf CursorTimer_Tick
        SetTextRegions()
        CursorCharIndex = Len(Me.Text)
        SetCursorPosition()
    End Sub

    Private Sub TextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        IsFocused = True
        CursorTimer.Enabled = True
    End Sub

    Private Sub TextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        CursorTimer.Enabled = False
        cBlinkingCursor = False
        IsFocused = False
        ' With IsFocused now False, this call draws the caret in the background pen, which rubs it
        ' out.
        DrawCursor(tempG)
    End Sub

    Private Sub TextBox_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleDestroyed
        ' The caret stops blinking with the window that closes, which raises no Leave.
        If Not CursorTimer Is Nothing Then CursorTimer.Enabled = False
    End Sub

    Private Sub CursorTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        cBlinkingCursor = Not cBlinkingCursor
        ' Paints the caret straight onto the control between full repaints, and releases the
        ' Graphics on every tick.
        Using G As Graphics = Me.CreateGraphics
            DrawCursor(G)
        End Using
    End Sub

    Private Sub TextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' GetBounds below needs the cached Graphics that SetTextRegions creates.
        If tempG Is Nothing Then SetTextRegions()

        Dim myFound As Byte

        If Len(Me.Text) > 0 Then
            ' The loop includes the extra caret slot past the last character.
            For i As Integer = 0 To TextRegions.Length - 1

                tempRect = System.Drawing.Rectangle.Round(TextRegions(i).GetBounds(tempG))

                If tempRect.Contains(e.X, e.Y) Then
                    CursorCharIndex = i
                    myFound = 1
                    ' A click inside a character's box puts the caret before that character.
                    CursorPos = tempRect.Left
                    Exit For
                End If

            Next i

            'Check if out of bounds
            If myFound = 0 Then
                ' A click outside every box moves the caret to the end slot, which holds the index
                ' equal to the text length.
                CursorCharIndex = TextRegions.Length - 1
                SetCursorPosition()
            End If
            Invalidate()

        Else
            ' With empty text, the caret is reset to the start.
            If Not CursorCharIndex <= 0 Then
                CursorCharIndex = 0
                CursorPos = 0
                Invalidate()
            End If
        End If
    End Sub

#End Region

#Region " Key Input "

    Protected Overloads Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        'Special key input 

        strBuilder = New System.Text.StringBuilder(Me.Text)

        Select Case keyData

            Case Keys.Delete
                ' Delete removes the character after the caret and leaves the caret where it is;
                ' for example, "abc" with the caret at 1 becomes "ac" with the caret still at 1.
                If Not strBuilder.Length <= CursorCharIndex Then
                    If strBuilder.Length > 0 Then
                        strBuilder.Remove(CursorCharIndex, 1)
                        ' The Text setter already rebuilds the regions and clamps the caret.
                        Me.Text = strBuilder.ToString
                    Else : CursorCharIndex = 0
                    End If
                    SetTextRegions()
                End If

            Case Keys.Back
                If CursorCharIndex > 0 Then
                    ' The caret moves back first, so the character before it is removed; for
                    ' example, "abc" with the caret at 2 becomes "ac" with the caret at 1.
                    CursorCharIndex -= 1
                    strBuilder.Remove(CursorCharIndex, 1)
                    Me.Text = strBuilder.ToString
                    SetTextRegions()
                    SetCursorPosition()
                End If

            Case Keys.Left
                If CursorCharIndex > 0 Then
                    CursorCharIndex -= 1
                    SetCursorPosition()
                End If

            Case Keys.Right
                ' The caret may reach the text length, which is the end slot after the last
                ' character.
                If CursorCharIndex < strBuilder.Length Then
                    CursorCharIndex += 1
                    SetCursorPosition()
                End If

            ' Other keys go to the base handler, and Exit Function skips the repaint below.
            Case Else : MyBase.ProcessDialogKey(keyData) : Exit Function

        End Select

        Invalidate()
    End Function


    Protected Overloads Overrides Function ProcessDialogChar(ByVal charCode As Char) As Boolean
        ' Only letters, digits and space are inserted, and handled here; every other character is
        ' left to the base handler alone.
        If Char.IsLetter(charCode) OrElse Char.IsDigit(charCode) OrElse charCode = " " Then

            ' Inserts at the caret. The Text setter then rebuilds the regions, so the end slot
            ' exists before the caret moves forward.
            Me.Text = MyBase.Text.Insert(CursorCharIndex, charCode)
            SetTextRegions()

            CursorCharIndex += 1
            SetCursorPosition()

            Invalidate()
            Return True
        End If

        MyBase.ProcessDialogChar(charCode)
    End Function

#End Region

#Region " Text and Fonts Change Events "

    ''' <summary>
    ''' Measures the box of each character in the text area, spaces too, with one more slot after
    ''' the last character for the caret.
    ''' </summary>
    Private Sub SetTextRegions()
        If tempG Is Nothing Then tempG = Me.CreateGraphics
        ' Trailing spaces get measured boxes, so a space at the end still moves the caret, and
        ' NoWrap keeps the text on one line.
        SF.FormatFlags = SF.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap
        SF.LineAlignment = StringAlignment.Center
        ' Leaves a 3-pixel inset on each side; Paint draws the text into this same rectangle so
        ' the measured boxes line up.
        tempRectF = New RectangleF(3, 0, Me.Width - 6, Me.Height)
        Dim Count As Integer = Len(MyBase.Text)
        ' Gives Count + 1 elements, with the last one reserved for the caret slot.
        ReDim TextRegions(Count)
        ' At most 32 character ranges can be measured in one call.
        For First As Integer = 0 To Count - 1 Step 32
            ' For example, 70 characters are measured in batches starting at 0, 32 and 64, of
            ' sizes 32, 32 and 6.
            Dim Ranges(Math.Min(32, Count - First) - 1) As CharacterRange
            For i As Integer = 0 To Ranges.Length - 1
                Ranges(i) = New CharacterRange(First + i, 1)
            Next
            SF.SetMeasurableCharacterRanges(Ranges)
            ' Copying at offset First puts each region at the index of its character.
            tempG.MeasureCharacterRanges(MyBase.Text, Me.Font, tempRectF, SF).CopyTo(TextRegions, First)
        Next
        Dim X As Single
        If Count > 0 Then
            ' With text present, the end slot sits at the right edge of the last character. With
            ' empty text, its place follows the alignment.
            X = TextRegions(Count - 1).GetBounds(tempG).Right
        ElseIf SF.Alignment = StringAlignment.Near Then
            X = tempRectF.Left
        ElseIf SF.Alignment = StringAlignment.Center Then
            X = tempRectF.Left + tempRectF.Width / 2
        Else
            X = tempRectF.Right - 1
        End If
        ' Builds a 1-pixel-wide box centred vertically, whose left edge becomes the caret column.
        ' For example, Height 20 with Font.Height 13 puts its top at 3.5.
        TextRegions(Count) = New Region(New RectangleF(X, (Me.Height - Me.Font.Height) / 2.0F, 1, Me.Font.Height))
    End Sub

    ''' <summary>
    ''' Draws the background, the border as BorderStyleEnum says, the text and, with the focus,
    ''' the caret.
    ''' </summary>
    Private Sub TextBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        ' Re-measures on every paint, so the caret follows changes of size, font and alignment.
        SetTextRegions()
        SetCursorPosition()
        e.Graphics.Clear(Me.BackColor)
        Select Case _BorderStyleEnum
            Case BorderStyleEnumStandartEnum.FixedSingle
                e.Graphics.DrawRectangle(Pens.Black, 0, 0, Me.Width - 1, Me.Height - 1)
            Case BorderStyleEnumStandartEnum.Fixed3D
                ControlPaint.DrawBorder3D(e.Graphics, Me.ClientRectangle, Border3DStyle.Sunken)
        End Select
        tempSolidBrush = New SolidBrush(Me.ForeColor)
        e.Graphics.DrawString(MyBase.Text, Me.Font, tempSolidBrush, tempRectF, SF)
        DrawCursor(e.Graphics)
    End Sub

    ''' <summary>
    ''' Draws the caret line at CursorPos, or rubs it out in the back colour when the control has
    ''' no focus or the blink is in its off phase.
    ''' </summary>
    Private Sub DrawCursor(ByVal G As Graphics)
        If G Is Nothing Then Exit Sub
        If IsFocused AndAlso Not cBlinkingCursor Then tempPen = CursorPen Else tempPen = BackGroundPen
        ' The caret runs from y = 3 down to Height - 4, inside the border.
        G.DrawLine(tempPen, CursorPos, 3, CursorPos, Me.Height - 4)
    End Sub

    Private Sub SetCursorPosition()
        ' Requires TextRegions to be built for the current text and CursorCharIndex to be between
        ' 0 and the text length.
        CursorPos = TextRegions(CursorCharIndex).GetBounds(tempG).Left
    End Sub

    Private Sub TextBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        ' Uses the same height rule as Resize, then re-measures, because the character boxes
        ' depend on the font.
        Me.Height = Me.Font.Height + 7 + _AddHeight
        SetTextRegions()
        SetCursorPosition()
        Me.Invalidate()
    End Sub
#End Region

#End Region


End Class
End Namespace
