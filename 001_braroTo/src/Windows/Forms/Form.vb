' Adds mouse-driven moving and resizing to a borderless form. While no drag is active, MouseMove
' sets the cursor and CursorIndex for the edge or corner under the pointer. MouseDown stores the
' pointer and the current bounds in tempInt to tempInt4 and sets FormMove to 1 for a move or 2 for
' a resize. Later MouseMove events erase and redraw a dashed frame at the pending bounds, and
' MouseUp erases it, applies those bounds and resets the state. Nothing on screen moves until the
' button is released, and forms with any border style skip all of this.
Namespace Windows.Forms

    Public Class Form

        Public Sub New()
            MyBase.New()

            'Chiamata richiesta da Progettazione Windows Form.
            InitializeComponent()

            _MinimumWindowWidth = 20
            _MinimumWindowHeight = 20
            _ResizeBorderWidth = 2
            _AllowResizeWindow = True
            _AllowMoveWindow = True

            'set style bits
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)

            AddHandler MyBase.MouseDown, AddressOf Form_MouseDown
            AddHandler MyBase.Resize, AddressOf Form_Resize
        End Sub

        Private SaveCursorOnMove As System.Drawing.Point
        ''' <summary>
        ''' FormMove is 0 when idle, 1 while moving and 2 while resizing. CursorIndex is 0 for no
        ''' grip and 1 to 8 for the grip under the pointer: the top-left, bottom-right, bottom-left
        ''' and top-right corners, then the left, right, top and bottom edges. RRSChanges is 1 when
        ''' sensor rectangles restrict moves.
        ''' </summary>
        Private FormMove, CursorIndex, RRSChanges As Byte 'RRSChanges Index = 0 non use RRS
        ''' <summary>
        ''' Pending Left, Top, Width and Height in screen pixels, shared by the frame drawing and by
        ''' MouseUp, which applies them.
        ''' </summary>
        Private tempInt, tempInt2, tempInt3, tempInt4 As Integer
        Private _MinimumWindowWidth, _MinimumWindowHeight, _ResizeBorderWidth As Integer
        Private tempRect As Drawing.Rectangle
        Private _AllowResizeWindow, _AllowMoveWindow As Boolean
        ''' <summary>
        ''' Built when the instance is created, from the size at that moment; it restricts moves
        ''' only once RelocatableRectanglesSensors is read or set, because only those accessors set
        ''' RRSChanges.
        ''' </summary>
        Private _RelocatableRectanglesSensors() As Rectangle = {New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)}

        ''' <summary>
        ''' On a borderless form a left press keeps the press point and the form's bounds and
        ''' starts a resize on an edge, or a move from a sensor rectangle (anywhere when none is
        ''' set); the pending frame is drawn once.
        ''' </summary>
        Private Sub Form_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            If Me.FormBorderStyle <> System.Windows.Forms.FormBorderStyle.None OrElse e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
            SaveCursorOnMove = e.Location
            tempInt = Me.Left
            tempInt2 = Me.Top
            tempInt3 = Me.Width
            tempInt4 = Me.Height
            ' CursorIndex was set by the preceding idle MouseMove, so the hit test is not repeated
            ' here.
            If CursorIndex > 0 Then
                If Not _AllowResizeWindow Then Exit Sub
                FormMove = 2
            Else
                If Not _AllowMoveWindow Then Exit Sub
                ' Sensor rectangles are compared with e.Location, so they are in client
                ' coordinates.
                If RRSChanges = 1 AndAlso Not Array.Exists(_RelocatableRectanglesSensors, Function(r) r.Contains(e.Location)) Then Exit Sub
                FormMove = 1
            End If
            ' This first draw shows the frame; every later draw is paired, so each draw erases the
            ' one before it.
            Me.DrawMovedBorder()
        End Sub

        ''' <summary>
        ''' The dashed reversible frame at the pending Left, Top, Width and Height.
        ''' </summary>
        Private Sub DrawMovedBorder()
            ' DrawReversibleFrame works in screen coordinates and inverts pixels, so drawing the
            ' same rectangle twice removes it. The frame sits one pixel outside the bounds: a form
            ' at 100,50 sized 300x200 gives a frame at 99,49 sized 303x203.
            ControlPaint.DrawReversibleFrame(New Rectangle(tempInt - 1, tempInt2 - 1, tempInt3 + 3, tempInt4 + 3), Color.Black, FrameStyle.Dashed)
        End Sub

        Private Sub Form_Resize(ByVal sender As Object, ByVal e As EventArgs)
            Me.Invalidate()
        End Sub

        Private Sub Form_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
            If Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None Then
                If tempInt2 <> -1 Then
                    ' Applies the pending bounds when FormMove shows a drag, or when a grip is
                    ' active and moving is allowed; the frame is erased first, then the size is
                    ' set before the position.
                    If FormMove > 0 OrElse (CursorIndex > 0 AndAlso _AllowMoveWindow) Then
                        Me.DrawMovedBorder()
                        Me.Width = tempInt3
                        Me.Height = tempInt4
                        Me.Left = tempInt
                        Me.Top = tempInt2
                    End If
                End If
            End If
            ' This reset runs on every release and for any border style, leaving the idle state
            ' that the next MouseMove expects.
            Me.Cursor = Cursors.Default
            CursorIndex = 0
            FormMove = 0
            tempInt2 = 0
        End Sub

        Private Sub Form_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
            If Me.FormBorderStyle <> System.Windows.Forms.FormBorderStyle.None Then Exit Sub
            If FormMove = 1 Then
                If Not _AllowMoveWindow Then Exit Sub
                Me.DrawMovedBorder()
                ' MousePosition is in screen coordinates, and SaveCursorOnMove is the press point
                ' inside the form, which on a borderless form is also its offset from the form's
                ' corner. Subtracting keeps that point under the pointer: a press at 10,5 with the
                ' cursor now at 400,300 gives Left 390 and Top 295.
                tempInt = MousePosition.X - SaveCursorOnMove.X
                tempInt2 = MousePosition.Y - SaveCursorOnMove.Y
                Me.DrawMovedBorder()
            Else
                If Not _AllowResizeWindow Then Exit Sub
                If FormMove = 0 Then
                    ' Corners are tested before edges, so a point inside both bands gets the
                    ' diagonal cursor. The bands are ResizeBorderWindth pixels thick: with 2 and a
                    ' width of 300, X 0 to 1 is the left band and X 298 to 299 is the right band.
                    If e.X < _ResizeBorderWidth AndAlso e.Y < _ResizeBorderWidth Then
                        Me.Cursor = Cursors.SizeNWSE
                        CursorIndex = 1
                    ElseIf e.X > Me.Width - _ResizeBorderWidth - 1 AndAlso e.Y > Me.Height - _ResizeBorderWidth - 1 Then
                        Me.Cursor = Cursors.SizeNWSE
                        CursorIndex = 2
                    ElseIf e.X < _ResizeBorderWidth AndAlso e.Y > Me.Height - _ResizeBorderWidth - 1 Then
                        Me.Cursor = Cursors.SizeNESW
                        CursorIndex = 3
                    ElseIf e.X > Me.Width - _ResizeBorderWidth - 1 AndAlso e.Y < _ResizeBorderWidth Then
                        Me.Cursor = Cursors.SizeNESW
                        CursorIndex = 4
                    ElseIf e.X < _ResizeBorderWidth Then
                        Me.Cursor = Cursors.SizeWE
                        CursorIndex = 5
                    ElseIf e.X > Me.Width - _ResizeBorderWidth - 1 Then
                        Me.Cursor = Cursors.SizeWE
                        CursorIndex = 6
                    ElseIf e.Y < _ResizeBorderWidth Then
                        Me.Cursor = Cursors.SizeNS
                        CursorIndex = 7
                    ElseIf e.Y > Me.Height - _ResizeBorderWidth - 1 Then
                        Me.Cursor = Cursors.SizeNS
                        CursorIndex = 8
                    Else
                        If Not Me.Cursor Is Cursors.Default Then
                            Me.Cursor = Cursors.Default
                            CursorIndex = 0
                        End If
                    End If
                ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
                    Me.DrawMovedBorder()
                    ' Each case recomputes only the sides its grip moves, between the erase above
                    ' and the redraw below; left and top grips move Left or Top and change the
                    ' size by the opposite amount, so the far edge stays put.
                    Select Case CursorIndex
                        Case 1
                            tempInt = MousePosition.X
                            tempInt2 = MousePosition.Y
                            ' Width is the old right edge minus the pointer: Left 100 and Width
                            ' 300 with the pointer at X 80 give Left 80 and Width 320.
                            tempInt3 = Me.Left - MousePosition.X + Me.Width
                            tempInt4 = Me.Top - MousePosition.Y + Me.Height
                            If tempInt3 < _MinimumWindowWidth Then
                                tempInt3 = _MinimumWindowWidth
                                ' When the width is clamped, Left is pulled back so the right edge
                                ' stays where it was: the pointer at X 390 would give width 10, so
                                ' with the default minimum the width becomes 20 and Left becomes
                                ' 100 + 300 - 20 = 380.
                                tempInt = Me.Left + Me.Width - _MinimumWindowWidth
                            End If
                            If tempInt4 < _MinimumWindowHeight Then
                                tempInt4 = _MinimumWindowHeight
                                tempInt2 = Me.Top + Me.Height - _MinimumWindowHeight
                            End If
                        Case 2
                            ' Right and bottom grips change only the size, measured from the
                            ' unchanged Left and Top.
                            tempInt3 = MousePosition.X - Me.Left
                            tempInt4 = MousePosition.Y - Me.Top
                            If tempInt3 < _MinimumWindowWidth Then tempInt3 = _MinimumWindowWidth
                            If tempInt4 < _MinimumWindowHeight Then tempInt4 = _MinimumWindowHeight
                        Case 3
                            tempInt = MousePosition.X
                            tempInt3 = Me.Left - MousePosition.X + Me.Width
                            tempInt4 = MousePosition.Y - Me.Top
                            If tempInt3 < _MinimumWindowWidth Then
                                tempInt3 = _MinimumWindowWidth
                                tempInt = Me.Left + Me.Width - _MinimumWindowWidth
                            End If
                            If tempInt4 < _MinimumWindowHeight Then tempInt4 = _MinimumWindowHeight
                        Case 4
                            tempInt2 = MousePosition.Y
                            tempInt3 = MousePosition.X - Me.Left
                            tempInt4 = Me.Top - MousePosition.Y + Me.Height
                            If tempInt3 < _MinimumWindowWidth Then tempInt3 = _MinimumWindowWidth
                            If tempInt4 < _MinimumWindowHeight Then
                                tempInt4 = _MinimumWindowHeight
                                tempInt2 = Me.Top + Me.Height - _MinimumWindowHeight
                            End If
                        Case 5
                            tempInt = MousePosition.X
                            tempInt3 = Me.Left - MousePosition.X + Me.Width
                            If tempInt3 < _MinimumWindowWidth Then
                                tempInt3 = _MinimumWindowWidth
                                tempInt = Me.Left + Me.Width - _MinimumWindowWidth
                            End If
                        Case 6
                            tempInt3 = MousePosition.X - Me.Left
                            If tempInt3 < _MinimumWindowWidth Then
                                tempInt3 = _MinimumWindowWidth
                            End If
                        Case 7
                            tempInt2 = MousePosition.Y
                            tempInt4 = Me.Top - MousePosition.Y + Me.Height
                            If tempInt4 < _MinimumWindowHeight Then
                                tempInt4 = _MinimumWindowHeight
                                tempInt2 = Me.Top + Me.Height - _MinimumWindowHeight
                            End If
                        Case 8
                            tempInt4 = MousePosition.Y - Me.Top
                            If tempInt4 < _MinimumWindowHeight Then
                                tempInt4 = _MinimumWindowHeight
                            End If
                    End Select
                    Me.DrawMovedBorder()
                End If
            End If
        End Sub


        ''' <summary>
        ''' Lower limit applied to the pending width while a left or right grip is dragged; setting
        ''' it does not resize the form.
        ''' </summary>
        <System.ComponentModel.DefaultValue(20), System.ComponentModel.Browsable(True)> Public Property MinimumWindowWidth() As Integer
            Get
                Return _MinimumWindowWidth
            End Get
            Set(ByVal Value As Integer)
                _MinimumWindowWidth = Value
            End Set
        End Property

        <ComponentModel.DefaultValue(20), ComponentModel.Browsable(True)> Public Property MinimumWindowHeight() As Integer
            Get
                Return _MinimumWindowHeight
            End Get
            Set(ByVal Value As Integer)
                _MinimumWindowHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' Thickness in pixels of the grip bands that MouseMove tests.
        ''' </summary>
        <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(2)> Public Property ResizeBorderWindth() As Integer
            Get
                Return _ResizeBorderWidth
            End Get
            Set(ByVal Value As Integer)
                _ResizeBorderWidth = Value
            End Set
        End Property

        ''' <summary>
        ''' Turning this off stops grips from being detected and resizes from starting, though a
        ''' resize already under way still ends through MouseUp.
        ''' </summary>
        <ComponentModel.DefaultValue(True)> Public Property AllowResizeWindow() As Boolean
            Get
                Return _AllowResizeWindow
            End Get
            Set(ByVal value As Boolean)
                _AllowResizeWindow = value
            End Set
        End Property

        ''' <summary>
        ''' Turning this off stops new moves and freezes a move in progress at its last frame, which
        ''' MouseUp still applies.
        ''' </summary>
        <ComponentModel.DefaultValue(True)> Public Property AllowMoveWindow() As Boolean
            Get
                Return _AllowMoveWindow
            End Get
            Set(ByVal value As Boolean)
                _AllowMoveWindow = value
            End Set
        End Property

        ''' <summary>
        ''' Reading or setting recomputes RRSChanges: a null or empty array lets a move start
        ''' anywhere, and any other array requires the press to fall inside one of its rectangles.
        ''' </summary>
        Public Property RelocatableRectanglesSensors() As Rectangle()
            Get
                If _RelocatableRectanglesSensors Is Nothing OrElse _RelocatableRectanglesSensors.Length = 0 Then
                    RRSChanges = 0
                Else
                    RRSChanges = 1
                End If
                Return _RelocatableRectanglesSensors
            End Get
            Set(ByVal value As Rectangle())
                _RelocatableRectanglesSensors = value
                If value Is Nothing OrElse value.Length = 0 Then
                    RRSChanges = 0
                Else
                    RRSChanges = 1
                End If
            End Set
        End Property

    End Class

End Namespace
