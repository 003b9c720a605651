' Implements a spin-box control that shows a whole number in a text box beside an up button
' (Button1) and a down button (Button2), keeping the value between Min and Max and raising
' ChangeValue after each step. Pressing a button steps once and starts Timer1. Timer1_Tick repeats
' the step with a growing step size until the mouse is released or a limit is reached. Memo,
' Generate and StepMultiplier carry the press state from MouseDown through Tick to MouseUp. A
' blocked mode shows dashes on a tomato background and keeps the number in _SaveValue so it can be
' restored. Callers run CheckTextNothing before any step because the steps convert the text
' straight to a number.
Namespace Windows.Forms


<System.ComponentModel.DefaultEvent("ChangeValue")> Partial Public Class NumericUpDown

    Public Event ChangeValue(ByVal sender As Object, ByVal Value As Integer)
    Public Event ChangeBloced(ByVal sender As Object, ByVal Bloced As Boolean)
    Private _Max As Long
    Private _Min As Long
    ''' <summary>
    ''' Direction of the last step, 1 for up or -1 for down; Timer1_Tick and Compare read it to keep
    ''' repeating that way.
    ''' </summary>
    Private Memo As Integer
    ''' <summary>
    ''' Number of timer ticks since the current button press; MouseUp sets it back to zero.
    ''' </summary>
    Private Generate As Integer
    Private _TopUp As Integer
    Private _TopDown As Integer

    Public Sub New()
        InitializeComponent()
        Me.TextBox1.Left = 3
        Me.TextBox1.Top = 2
        Me.Button1.Top = 0
        Me.Button1.Width = 16
        Me.Button2.Width = 16
        Me.TextBox1.Text = "00"
        StepMultiplier = 0.5
        ' An empty ContextMenu replaces the text box's built-in edit menu, so a right-click opens
        ' nothing and is left free for the block toggle in TextBox1_MouseUp.
        TextBox1.ContextMenu = New ContextMenu
        ' The height follows the font; the Resize handler then raises it to at least 20 and to an
        ' even number.
        Me.Height = TextBox1.Font.Height + 4
        _BackColor = SystemColors.Control
        _TopUp = -1
        _TopDown = -4
        _ButtonsBackColor = SystemColors.Control
        _Max = 10
    End Sub

    Private Sub NumericUpDown_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Width < 16 Then Me.Width = 16
        If Me.Height < 20 Then Me.Height = 20
        ' An odd height is rounded up, and setting Height raises Resize again, so the layout below
        ' runs only on an even height; for example, 21 becomes 22, and each button then gets 11.
        If Me.Height \ 2 <> Me.Height / 2 Then
            Me.Height += 1
            Exit Sub
        End If
        Me.TextBox1.Width = Me.Width - 18
        Me.Button1.Left = Me.Width - 16
        Me.Button2.Left = Me.Width - 16
        Me.Button1.Height = Me.Height \ 2
        Me.Button2.Height = Me.Height \ 2
        Me.Button2.Top = Me.Button1.Height
        Me.Invalidate()
    End Sub

    Private Sub NumericUpDown_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        Me.TextBox1.Font = Me.Font
        ' Setting Height here raises Resize, which applies the same minimum and evenness rules.
        Me.Height = TextBox1.Font.Height + 4
        Me.Refresh()
    End Sub

    <System.ComponentModel.DefaultValue(32767)> Public Property MaxLength() As Integer
        Get
            Return Me.TextBox1.MaxLength
        End Get
        Set(ByVal Value As Integer)
            ' MaxLength also sets how many dashes TextBlocedNow writes while the control is
            ' blocked.
            Me.TextBox1.MaxLength = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(10)> Public Property Max() As Long
        Get
            Return Me._Max
        End Get
        Set(ByVal Value As Long)
            Me._Max = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(0)> Public Property Min() As Long
        Get
            Return Me._Min
        End Get
        Set(ByVal value As Long)
            Me._Min = value
            ' Setting Min resets the shown value to Min, padded to at least two digits, so Min = 5
            ' shows "05" and 123 shows "123".
            Me.TextBox1.Text = Format(value, "00")
        End Set
    End Property

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Return Then
            ' Enter first corrects an empty or out-of-range entry, then moves focus to the up
            ' button.
            Me.CheckTextNothing()
            Me.Button1.Select()
        End If
    End Sub

    ''' <summary>
    ''' Moves the value one step in direction UP if the step stays inside Min..Max. Loop is True
    ''' only for button presses, and it starts the timer for auto-repeat.
    ''' </summary>
    Private Sub Change(ByVal UP As Integer, ByVal [Loop] As Boolean)
        Dim Pos As Integer
        ' The text is converted to Integer here, so it must already be numeric, which is why every
        ' caller runs CheckTextNothing first.
        Pos = TextBox1.Text
        ' And binds tighter than Or, so each direction is tested only against its own limit; with
        ' Max = 10 and the text at 10, pressing up gives 10 < 11, and the step is skipped without
        ' starting the timer.
        If UP = 1 And _Max < Pos + 1 Or _
                UP = -1 And _Min > Pos - 1 Then Exit Sub
        Pos += UP
        Memo = UP
        If [Loop] Then Timer1.Enabled = True
        Me.TextBox1.Text = Format(Pos, "00")
        RaiseEvent ChangeValue(Me, TextBox1.Text)
    End Sub
    Private Sub Button1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseDown
        ' While blocked, the buttons neither step nor pass the press on to the base handler.
        If _TextBloced Then Exit Sub
        CheckTextNothing()
        Change(1, True)
        BaseControl_MouseDown(sender, e)
    End Sub

    Private Sub Button2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button2.MouseDown
        If _TextBloced Then Exit Sub
        CheckTextNothing()
        Change(-1, True)
        BaseControl_MouseDown(sender, e)
    End Sub

    Private Sub Button1_or_Button2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseUp, Button2.MouseUp
        BaseControl_MouseUp(sender, e)
        ' Releasing either button ends the auto-repeat and resets the delay count and the step
        ' factor for the next press.
        Generate = 0
        StepMultiplier = 0.5
        Timer1.Enabled = False
    End Sub
    ''' <summary>
    ''' Factor multiplied by Memo on each repeated step; it starts at 0.5 and grows 5% per tick
    ''' after the tenth.
    ''' </summary>
    Private StepMultiplier As Double
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim Pos As Integer
        Pos = TextBox1.Text
        ' A value already at the limit is clamped and the timer stopped before any counting.
        If Compare(Pos) Then Exit Sub
        Generate += 1
        ' The first nine ticks only count, which gives a pause before the auto-repeat begins.
        If Generate < 10 Then Exit Sub
        If Generate > 10 Then StepMultiplier *= 1.05
        ' CInt rounds halves to even, so at tick 10 the step is CInt(0.5) = 0; from tick 11
        ' (0.525) it is 1, and at tick 33 the factor is 0.5 × 1.05^23 ≈ 1.54, so the step becomes
        ' 2.
        Pos += CInt(Memo * StepMultiplier)
        ' A large step can pass a limit; with Max 10, a value of 9 and a step of 2, Compare(11)
        ' writes "10" and stops the timer, so the value never goes past Max.
        If Compare(Pos) Then Exit Sub
        Me.TextBox1.Text = Format(Pos, "00")
        RaiseEvent ChangeValue(Me, TextBox1.Text)
    End Sub

    ''' <summary>
    ''' Returns True when the next step in direction Memo would reach or pass Max or Min. In that
    ''' case it writes the limit into the text and stops the timer. ChangeValue is raised on every
    ''' call, even when the value did not change, so one tick can raise it twice before
    ''' its step, which Timer1_Tick then reports too.
    ''' </summary>
    Private Function Compare(ByVal Value As Integer) As Boolean
        If Memo = 1 And _Max < Value + 1 Then
            Me.TextBox1.Text = Format(_Max, "00")
            Timer1.Enabled = False
            Compare = True
        ElseIf Memo = -1 And _Min > Value - 1 Then
            Me.TextBox1.Text = Format(_Min, "00")
            Timer1.Enabled = False
            Compare = True
        Else
            Compare = False
        End If
        RaiseEvent ChangeValue(Me, TextBox1.Text)
    End Function

    Private _SaveValue As String

    <System.ComponentModel.DefaultValue(0)> Public Property Value() As String
        Get
            ' "99" is a signal value: reading Value while blocked gives "99" instead of the dashes
            ' on screen.
            If _TextBloced Then Return "99"
            Return Me.TextBox1.Text
        End Get
        Set(ByVal Value As String)
            If Value = "99" Then
                _TextBloced = True
                TextBlocedNow()
            Else
                ' Any other value is stored and then shown through CInt in TextBlocedNow, so it
                ' must be numeric.
                _SaveValue = Value
                _TextBloced = False
                TextBlocedNow()
            End If
        End Set
    End Property

    Private Sub CheckTextNothing()
        If _TextBloced Then Exit Sub
        ' Empty text becomes Min, and numbers outside the range are clamped; with Min 0 and Max
        ' 10, "25" becomes "10".
        If Me.TextBox1.Text = "" Then Me.TextBox1.Text = Format(Me._Min, "00")
        If CLng(Me.TextBox1.Text) > Me._Max Then Me.TextBox1.Text = Format(Me._Max, "00")
        If CLng(Me.TextBox1.Text) < Me._Min Then Me.TextBox1.Text = Format(Me._Min, "00")
    End Sub
    Private _BackColor As Color
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Control")> Public Overloads Property BackColor() As System.Drawing.Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _BackColor = Value
            ' While blocked, the new color is only stored so the tomato block color stays;
            ' TextBlocedNow applies it on unblock.
            If Not _TextBloced Then
                MyBase.BackColor = Value
                Me.TextBox1.BackColor = Value
            End If
        End Set
    End Property

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Only digits and control keys such as Backspace get through, so a minus sign cannot be
        ' typed.
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then e.Handled = True
    End Sub

    Private _TextBloced As Boolean
    <System.ComponentModel.DefaultValue(False)> Public Property TextBloced() As Boolean
        Get
            Return _TextBloced
        End Get
        Set(ByVal Value As Boolean)
            _TextBloced = Value
            TextBlocedNow()
        End Set
    End Property

    Private Sub TextBlocedNow()
        If _TextBloced Then
            ' Dashes are not numeric, so blocking an already blocked control leaves _SaveValue
            ' unchanged instead of overwriting it with dashes.
            If IsNumeric(Me.TextBox1.Text) Then
                _SaveValue = Me.TextBox1.Text
                Me.TextBox1.TextAlign = HorizontalAlignment.Center
                ' The text box is filled with as many dashes as MaxLength allows.
                Me.TextBox1.Text = StrDup(Me.TextBox1.MaxLength, "-")
                MyBase.BackColor = Color.Tomato
                Me.TextBox1.BackColor = Color.Tomato
                Me.Button1.BackColor = Color.Tomato
                Me.Button2.BackColor = Color.Tomato
            End If
        Else
            ' Unblocking rebuilds the text from _SaveValue, which must therefore hold a number.
            Me.TextBox1.Text = Format(CInt(_SaveValue), "00")
            Me.TextBox1.TextAlign = HorizontalAlignment.Left
            MyBase.BackColor = _BackColor
            Me.TextBox1.BackColor = _BackColor
            Me.Button1.BackColor = _ButtonsBackColor
            Me.Button2.BackColor = _ButtonsBackColor
        End If
        ' ReadOnly follows the block state whether or not the blocking branch above changed
        ' anything.
        Me.TextBox1.ReadOnly = _TextBloced
    End Sub
    Private _EnabledTextBloced As Boolean
    <System.ComponentModel.DefaultValue(False)> Public Property EnabledTextBloced() As Boolean
        Get
            Return _EnabledTextBloced
        End Get
        Set(ByVal Value As Boolean)
            ' When True, a right-click on the text box toggles the block state.
            _EnabledTextBloced = Value
        End Set
    End Property

    Private Sub TextBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseUp
        BaseControl_MouseUp(sender, e)
        SetButtonsBorderColor()
        ' The toggle runs only for a right-button release while EnabledTextBloced is True.
        If e.Button <> MouseButtons.Right Or Not _EnabledTextBloced Then Exit Sub
        _TextBloced = Not _TextBloced
        ' If no value was saved yet, Min is used so that TextBlocedNow has a number to show.
        If Not _TextBloced And _SaveValue = "" Then _SaveValue = _Min.ToString
        TextBlocedNow()
        ' ChangeBloced is raised only from this right-click path, not when TextBloced or Value is
        ' set in code.
        RaiseEvent ChangeBloced(Me, _TextBloced)
    End Sub

    Private Sub NumericUpDown_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        Me.TextBox1.ForeColor = Me.ForeColor
    End Sub

    <System.ComponentModel.DefaultValue(-1)> Public Property TopUp() As Integer
        Get
            Return _TopUp
        End Get
        Set(ByVal Value As Integer)
            _TopUp = Value
            ' Sets only the vertical offset of the button's text and keeps the horizontal one.
            Button1.TextOffset = New Point(Button1.TextOffset.X, Value)
        End Set
    End Property

    <System.ComponentModel.DefaultValue(-4)> Public Property TopDown() As Integer
        Get
            Return _TopDown
        End Get
        Set(ByVal Value As Integer)
            _TopDown = Value
            Button2.TextOffset = New Point(Button1.TextOffset.X, Value)
        End Set
    End Property

    ''' <summary>
    ''' These inherited properties are hidden from the designer and from code completion; their
    ''' getters return fixed values, and their setters ignore the value.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Overloads Property AutoScroll() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Overloads Property AutoScrollMargin() As System.Drawing.Size
        Get
        End Get
        Set(ByVal Value As System.Drawing.Size)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Overloads Property AutoScrollMinSize() As System.Drawing.Size
        Get
        End Get
        Set(ByVal Value As System.Drawing.Size)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Shadows Property DockPadding() As System.Windows.Forms.DockStyle
        Get
            Return System.Windows.Forms.DockStyle.None
        End Get
        Set(ByVal Value As System.Windows.Forms.DockStyle)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Overloads Property ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return System.Windows.Forms.ImeMode.NoControl
        End Get
        Set(ByVal Value As System.Windows.Forms.ImeMode)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Overloads Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
        End Set
    End Property
    Private _ButtonsBackColor As System.Drawing.Color

    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Control")> Public Property ButtonsBackColor() As System.Drawing.Color
        Get
            Return _ButtonsBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The stored color is also what TextBlocedNow puts back on both buttons when the
            ' control is unblocked.
            _ButtonsBackColor = Value
            Button1.BackColor = Value
            Button2.BackColor = Value
        End Set
    End Property

    Private Sub TextBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.MouseEnter, Button1.MouseEnter, Button2.MouseEnter, Me.MouseEnter
        BaseControl_MouseEnter(sender, e)
        ' After each mouse or focus change, the button borders are redrawn in the current border
        ' color so they match the control's frame.
        SetButtonsBorderColor()
    End Sub

    Private Sub TextBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.MouseLeave, Button1.MouseLeave, Button2.MouseLeave, Me.MouseLeave
        BaseControl_MouseLeave(sender, e)
        SetButtonsBorderColor()
    End Sub

    Private Sub TextBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TextBox1.MouseDown
        BaseControl_MouseDown(sender, e)
        SetButtonsBorderColor()
    End Sub

    Private Sub NumericUpDown_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave, Button1.Leave, Button2.Leave, TextBox1.Leave
        BaseControl_Leave(sender, e)
        SetButtonsBorderColor()
    End Sub

    Private Sub NumericUpDown_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        BaseControl_Enter(sender, e)
        SetButtonsBorderColor()
    End Sub

    Private Sub NumericUpDown_ChangeBorderColor(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ChangeBorderColor
        SetButtonsBorderColor()
    End Sub

    Private Sub SetButtonsBorderColor()
        Button1.ForceDrawBorder(GetBorderColor)
        Button2.ForceDrawBorder(GetBorderColor)
    End Sub

    Private Sub NumericUpDown_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If _TextBloced Then Exit Sub
        CheckTextNothing()
        ' Only a delta of exactly 120 or -120 steps the value; other deltas are ignored, and the
        ' wheel never starts the timer.
        If e.Delta = 120 Then Change(1, False) : Exit Sub
        If e.Delta = -120 Then Change(-1, False) : Exit Sub
    End Sub

End Class


End Namespace
