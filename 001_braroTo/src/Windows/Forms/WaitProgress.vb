' Draws a horizontal row of dots spaced Step pixels apart and centred vertically. While the timer
' runs, one dot at NextIndex is drawn in ActiveDotColor and the rest in EmptyDotColor. Each timer
' tick moves NextIndex one place to the right, wraps it to 0 past the last dot, and repaints.
' Start and Stop only switch the timer on and off. Stop also repaints so that no dot stays lit.
Namespace Windows.Forms
    Public Class WaitProgress

        Private NextIndex As Integer
        Private _Step As Integer

        Private tempSB As System.Drawing.SolidBrush
        Private tempInt As Integer
        Private tempRect As System.Drawing.Rectangle


        ''' <summary>
        ''' Sets the values that the DefaultValue attributes name.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
            ' These values match the DefaultValue attributes on the properties below.
            _Step = 10
            _DotSize = New System.Drawing.Size(5, 5)
            _EmptyDotColor = System.Drawing.Color.White
            _ActiveDotColor = System.Drawing.Color.Blue
            ' Double-buffered user painting avoids flicker on every tick.
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
        End Sub

        ''' <summary>
        ''' A row of dots every Step pixels; while it runs, the one at NextIndex is lit.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            ' Centres the dots vertically. For example, a height of 15 with a 5-pixel dot gives a
            ' top of 5.
            tempInt = (Me.Height - _DotSize.Height) \ 2
            ' With a width of 100, a 5-pixel dot and a step of 10, the last index is 95 \ 10 = 9,
            ' so ten dots are drawn at x = 0 to 90. A Step of 0 makes this integer division throw
            ' DivideByZeroException.
            For i As Integer = 0 To (Me.Width - _DotSize.Width) \ _Step
                ' Checking Timer1.Enabled keeps every dot empty once the timer has stopped.
                If Timer1.Enabled AndAlso i = NextIndex Then
                    tempSB = New System.Drawing.SolidBrush(_ActiveDotColor)
                Else
                    tempSB = New System.Drawing.SolidBrush(_EmptyDotColor)
                End If
                tempRect = New System.Drawing.Rectangle(i * _Step, tempInt, _DotSize.Width, _DotSize.Height)
                e.Graphics.FillEllipse(tempSB, tempRect)
            Next
        End Sub

        Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
            NextIndex += 1
            ' Uses the same last-index formula as OnPaint, so the example above goes 9, then 10,
            ' which is past 9, so NextIndex resets to 0. If the control shrinks, an index past the
            ' new end lights no dot until this reset happens.
            If NextIndex > (Me.Width - _DotSize.Width) \ _Step Then
                NextIndex = 0
            End If
            Me.Invalidate()
        End Sub

        Public Sub [Start]()
            Timer1.Start()
        End Sub

        Public Overloads Sub [Stop]()
            Timer1.Stop()
            Me.Invalidate()
        End Sub

#Region "Design time properties"
        Private _DotSize As System.Drawing.Size
        Private _EmptyDotColor, _ActiveDotColor As System.Drawing.Color

        <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(10)> Public Property [Step]() As Integer
            Get
                Return _Step
            End Get
            Set(ByVal Value As Integer)
                _Step = Value
                Me.Invalidate()
            End Set
        End Property

        <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(GetType(System.Drawing.Size), "5,5")> Public Property DotSize() As System.Drawing.Size
            Get
                Return _DotSize
            End Get
            Set(ByVal Value As System.Drawing.Size)
                _DotSize = Value
                Me.Invalidate()
            End Set
        End Property

        Private Sub WaitProgress_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
            Me.Invalidate()
        End Sub

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "White"), System.ComponentModel.Browsable(True)> Public Property EmptyDotColor() As System.Drawing.Color
            Get
                Return _EmptyDotColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _EmptyDotColor = Value
                Me.Invalidate()
            End Set
        End Property

        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Blue"), System.ComponentModel.Browsable(True)> Public Property ActiveDotColor() As System.Drawing.Color
            Get
                Return _ActiveDotColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _ActiveDotColor = Value
                Me.Invalidate()
            End Set
        End Property

#End Region

    End Class
End Namespace
