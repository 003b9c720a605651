' Implements a two-column property grid as a user control. Panel1 paints item names and Panel2
' paints their values in fixed 18-pixel rows taken from a PropertiesItemsCollection, and a
' vertical scroll bar moves both panels together. One row is the cursor: SelectItem and
' ProcessDialogKey move it, ShowControl places the matching editor over that row, and DrawText
' repaints. Edits write straight into the item's Value and raise ChangeValue with args built by
' GetButtonEvent, which copies refReceivedFromEvent, so each path sets that tag first. A floating
' tooltip shows names or values too wide for their column and forwards its mouse events to the
' panel handlers, and the splitter between the columns can be dragged.
Namespace Windows.Forms
<System.ComponentModel.DefaultEvent("ChangeValue")> _
Partial Public Class Properties
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Creates the tooltip and wires its mouse events, then sets default colours and captions and
    ''' configures the image and colour dialogs.
    ''' </summary>
    Sub New()
        'вначале InitializeComponent(), ексли что?
        InitializeComponent()

        ' TT is drawn over a row, so its MouseDown and MouseUp go to the same handlers as Panel1,
        ' which tell the two senders apart with 'sender Is TT'; its MouseMove repeats the splitter
        ' logic in TT_MouseMove.
        TT = New ToolTip(Me)
        AddHandler TT.MouseLeave, AddressOf TT_MouseLeave
        AddHandler TT.MouseDown, AddressOf Panel1_TT_MouseDown
        AddHandler TT.MouseUp, AddressOf Panel1_TT_MouseUp
        AddHandler TT.MouseMove, AddressOf TT_MouseMove

        ' These colours match the DefaultValue attributes on CursorColor, CursorTextColor,
        ' SelectedValueColor and SeparateLinesColor, so the designer treats them as unchanged.
        _Col = New PropertiesItemsCollection
        _CursorTextColor = Color.White
        _CursorColor = Color.DodgerBlue
        _SelectedValueColor = Color.Blue
        _SeparateLinesColor = Color.LightGray

        'ПОЧЕМУ 80????????????
        SplitterPos = 80

        ' Assigning these runs the Resize handler, which enforces its 180 by 80 minimum.
        Me.Width = 100          'там всяко скрывается кнопка и раскладушка
        Me.Height = 100         'после лоада должны по-любому стать нормаль-
        'ными и тогда будет установлена нужная высота

        _LanguageStrings(0) = "ДА"
        ' Caption slots: 0 and 1 name true and false for ComboBox items (GetValueName), 2 marks an
        ' empty Image, Font or colour value, 3 is the image dialog title, and 4 to 7 are the
        ' context-menu captions built in Properties_Load.
        _LanguageStrings(1) = "НЕТ"
        _LanguageStrings(2) = "(нет)"
        _LanguageStrings(3) = "Открыть графический файл"
        _LanguageStrings(4) = "По умолчанию"
        _LanguageStrings(5) = "Выйти"
        _LanguageStrings(6) = "Обновить"
        _LanguageStrings(7) = "Переименовать"

        ' The image picker accepts only existing files with the listed extensions; its FileName
        ' later feeds Image.FromFile and the item's FileName.
        With _ImageDialog
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = "ico"
            .Filter = "Bitmap files(*.bmp,*.gif,*.jpg,*.png,*.ico)|*.bmp;*.gif;*.jpg;*.png;*.ico"
        End With
        ' FullOpen shows the custom-colour section as soon as the dialog opens.
        With _ColorDialog
            .AnyColor = True
            .FullOpen = True
        End With
    End Sub
#Region "Variables"
    ''' <summary>
    ''' Set by BeginUpdate and cleared by EndUpdate, which then refreshes once.
    ''' </summary>
    Friend UpdateItems As Boolean
    ''' <summary>
    ''' Row index of the highlighted item in collection terms; its on-screen position is
    ''' _CursorIndex * 18 plus Panel2.Top, which is negative when scrolled.
    ''' </summary>
    Friend _CursorIndex As Integer

#Region "Overloads(EventHandler)..."
    ''' <summary>
    ''' Each read links the collection back to this control. When the collection is empty, the read
    ''' also clears the first-draw flag and the scroll position, so the next paint after items are
    ''' added selects row 0 again (see Panel1_Paint).
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property Items() As PropertiesItemsCollection
        Get
            _Col.refProperties = Me
            If _Col Is Nothing OrElse _Col.Count = 0 Then
                _OnlyFirstDrawControl = 0 'для обновления естесственно
                VScrollBar1.Value = 0
            End If
            Return _Col
        End Get
    End Property
    Private _Col As PropertiesItemsCollection
    ''' <summary>
    ''' 1 when TextBox1 must reject typing (ComboBox, ComboBoxList and dialog types); checked in
    ''' TextBox1_KeyPress.
    ''' </summary>
    Private _ReadOnly As Byte
    ''' <summary>
    ''' 1 when the cursor was last set from the name panel (Panel1), 2 when set from the value panel
    ''' (Panel2); a click on the current row in the same panel is ignored.
    ''' </summary>
    Private _SelectPanel As Byte
    ''' <summary>
    ''' 0 until Panel1_Paint has done its one-time selection of row 0; reset by Items when empty and
    ''' by the LanguageStrings setter.
    ''' </summary>
    Private _OnlyFirstDrawControl As Byte
#End Region

#Region "Events Raised"
    ''' <summary>
    ''' These Shadows events are raised by the panel handlers with Me as sender, so subscribers see
    ''' the whole control rather than its inner panels.
    ''' </summary>
    Public Shadows Event Click As EventHandler
    Public Shadows Event MouseDown As MouseEventHandler
    Public Shadows Event MouseUp As MouseEventHandler
    Public Shadows Event DoubleClick As EventHandler
    ''' <summary>
    ''' ButtonUp, ButtonDown, ChangeValue and DefaultSet carry a snapshot from GetButtonEvent;
    ''' ChangeValue is raised for many reasons, told apart by the args' ReceivedFrom value.
    ''' </summary>
    Public Event ButtonUp(ByVal sender As Object, ByVal e As PropertiesButtonEvent)
    Public Event ButtonDown(ByVal sender As Object, ByVal e As PropertiesButtonEvent)
    Public Event ChangeValue(ByVal sender As Object, ByVal e As PropertiesButtonEvent)
    Public Event DefaultSet(ByVal sender As Object, ByVal e As PropertiesButtonEvent)
    ''' <summary>
    ''' Label edit events come from LabelEditBegin (Before) and from Enter in TextBox2_KeyDown
    ''' (After); setting Cancel on either stops the rename.
    ''' </summary>
    Public Event AfterLabelEdit(ByVal sender As Object, ByVal e As PropertiesLabelEditEvent)
    Public Event BeforeLabelEdit(ByVal sender As Object, ByVal e As PropertiesLabelEditEvent)

#End Region

#Region "ReceivedFromEvemts"
    ''' <summary>
    ''' Tags the reason for a ChangeValue or button event; it is stored in refReceivedFromEvent and
    ''' copied into the event args.
    ''' </summary>
    Public Enum ReceivedFromEventEnum
        Other
        DefaultSetValue
        InitializeValue
        MouseDown
        MouseUp
        ChangeValue
        DblClickForChengeValue
        DialogClose
        DialogShow
    End Enum
    ''' <summary>
    ''' Must be set before GetButtonEvent runs, because the args copy its value at that moment.
    ''' </summary>
    Private refReceivedFromEvent As ReceivedFromEventEnum
#End Region

    ''' <summary>
    ''' The item under the cursor. Panel1_Paint, Resize, SelectItem and ProcessDialogKey keep it in
    ''' step with _CursorIndex, and the editor handlers read it as the item being edited.
    ''' </summary>
    Private refItem As PropertiesItem
    ''' <summary>
    ''' Growth factor for the auto-repeat step of the spin buttons: reset to 1 on Load and on button
    ''' release, and multiplied by 1.04 on each Timer1 tick after the tenth.
    ''' </summary>
    Private _StepMultiplier As Double
#Region "Accessing"
    ''' <summary>
    ''' Editor kind of each item; it decides how DrawText formats the value and which editor
    ''' ShowControl places over the row.
    ''' </summary>
    Public Enum TypeEnum
        ColorSelect
        ComboBox
        ComboBoxList
        FileDialog
        Image
        NumericUpDown
        TextBox
        Font
    End Enum
#End Region

#Region "Focus"
    ''' <summary>
    ''' _Focus is 1 between Enter and Leave and chooses the bright or slightly darkened cursor fill.
    ''' _TextBoxIsFocused routes the mouse wheel to the value instead of the scroll bar.
    ''' _GeneratedValue counts Timer1 ticks while a spin button is held.
    ''' </summary>
    Private _Focus As Byte
    Private _TextBoxIsFocused As Byte
    Private _GeneratedValue As Byte
#End Region

#Region "refBound"
    ''' <summary>
    ''' Right-click menu; its items are added in Properties_Load, and item 2 (rename) is hidden
    ''' unless LabelEdit is True.
    ''' </summary>
    Private DefMenu As New sydarioContextMenu.ContextMenu
    Private _LabelEdit As Boolean
    ''' <summary>
    ''' Enables rename by holding a click on a name (Timer2) and shows the rename menu item;
    ''' LabelEditBegin itself does not check this flag.
    ''' </summary>
    <ComponentModel.DefaultValue(False)> _
    Public Property LabelEdit() As Boolean
        Get
            Return _LabelEdit
        End Get
        Set(ByVal Value As Boolean)
            _LabelEdit = Value
        End Set
    End Property
#End Region

#Region "Dialoges"
    Private _ImageDialog As New OpenFileDialog
    Private _FontDialog As New FontDialog
    ''' <summary>
    ''' Holds the formatted value text between the Select Case and the DrawString in DrawText and
    ''' Panel2_MouseMove.
    ''' </summary>
    Private _TempString As String
#End Region

#Region "LanguageStrings"
    ''' <summary>
    ''' Eight slots, indexes 0 to 7.
    ''' </summary>
    Private _LanguageStrings(7) As String
    'обновляем свойство
    Public Property LanguageStrings() As String()

        Get
            Return _LanguageStrings
        End Get

        Set(ByVal Value As String())
            ' Accepts only an array of exactly eight non-empty strings; anything else throws
            ' ArgumentOutOfRangeException and keeps the old captions. The array is stored by
            ' reference, so later changes to it by the caller appear at the next paint. Menu
            ' captions were copied in Properties_Load and do not follow.
            If Value Is Nothing OrElse Not Value.Length = 8 OrElse _
                    Len(Value(0)) = 0 OrElse _
                    Len(Value(1)) = 0 OrElse _
                    Len(Value(2)) = 0 OrElse _
                    Len(Value(3)) = 0 OrElse _
                    Len(Value(4)) = 0 OrElse _
                    Len(Value(5)) = 0 OrElse _
                    Len(Value(6)) = 0 OrElse _
                    Len(Value(7)) = 0 Then
                Throw New ArgumentOutOfRangeException()
            Else
                _LanguageStrings = Value
                ' Clearing the first-draw flag makes the next Panel1 paint reselect row 0 and
                ' rebuild its editor text with the new captions.
                _OnlyFirstDrawControl = 0

                Refresh()
            End If
        End Set
    End Property
#End Region

#Region "Graphics"
    ''' <summary>
    ''' All three dialogs are passed to event handlers through GetButtonEvent, so a handler can read
    ''' the dialog the user just closed.
    ''' </summary>
    Private _ColorDialog As New ColorDialog
    Private _CursorColor As Color
    Private _SelectedValueColor As Color
    Private _CursorTextColor As Color
    Private _SeparateLinesColor As Color
#End Region

#Region "indexies"
    Private _SelectedIndex As Integer
    ''' <summary>
    ''' p1SaveIndex and p2SaveIndex remember the last row a tooltip was considered for in each panel
    ''' (-1 for none), so moving within one row does not reopen it; p1Index and p2Index are the rows
    ''' under the mouse.
    ''' </summary>
    Private p1SaveIndex As Integer
    Private p2SaveIndex As Integer
    Private p1Index As Integer
    Private p2Index As Integer
#End Region

#Region "MouseMove"
    ''' <summary>
    ''' 1 while the splitter between the panels is being dragged; set by a press within 3 pixels of
    ''' Panel2's left edge (or just right of it on the tooltip) and cleared on mouse up.
    ''' </summary>
    Private _MouseMoveAllow As Integer
    ''' <summary>
    ''' Column where Panel2 starts; updated by the SplitterPos setter, by recentring in Resize and
    ''' at the end of a drag in Panel2_MouseUp.
    ''' </summary>
    Private _SplitterPos As Integer
#End Region

    ''' <summary>
    ''' +1 or -1, the direction of the last spin step; Timer1_Tick and Compare use it to keep
    ''' stepping and to test the limit.
    ''' </summary>
    Private _MemoryDirectionValue As Integer

    'For Panel1_MouseDown (in position "+1" and "+2")
    Private tempInt As Integer
    ''' <summary>
    ''' Scratch X coordinates shared by several mouse handlers; each event overwrites them, so they
    ''' carry nothing between events.
    ''' </summary>
    Private tempInt2 As Integer

    'ToolTip для loadata
    Private TT As ToolTip
#End Region

    ''' <summary>
    ''' Enforces a 180 by 80 minimum, recentres the splitter when it would fall within 20 pixels of
    ''' the right edge, decides whether the scroll bar shows, returns to the top and rebuilds the
    ''' cursor row's editor. Visible rows are Height \ 18: at height 100 that is 5, so a sixth item
    ''' shows the scroll bar.
    ''' </summary>
    Private Sub Properties_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.Resize, MyBase.Resize
        If Me.Width < 1 Then Exit Sub

        If Me.Width <= 180 Then Me.Width = 180
        If Me.Height <= 80 Then Me.Height = 80

        ' E.g. width 180 with Panel2.Left 170: 170 > 160, so the splitter moves to 90 and the
        ' drop-down list follows it.
        If Panel2.Left > Me.Width - 20 Then
            Panel2.Left = Me.Width \ 2
            _SplitterPos = Me.Width \ 2
            ListBox1.Width = Panel2.Width + 9
            ListBox1.Left = Panel2.Left - 10

            If VScrollBar1.Visible Then
                Panel2.Width = Me.Width - VScrollBar1.Width - Panel2.Left
            Else
                Panel2.Width = Me.Width - Panel2.Left
            End If
        End If

        If _Col IsNot Nothing AndAlso _Col.Count > Me.Height \ 18 Then
            VScrollBar1.Visible = True
        Else
            VScrollBar1.Visible = False
        End If

        Panel3.Size = Me.Size
        Panel1.Width = Panel2.Left + 1
        ' The layout below assumes no scroll offset, so the view returns to the first row.
        VScrollBar1.Value = 0
        PanelsResize()

        If _Col IsNot Nothing AndAlso _Col.Count > 0 Then
            ' Editors are hidden and rebuilt for the cursor row because their positions depend on
            ' the new sizes.
            AllVisibleFalse()
            refItem = _Col(_CursorIndex)
            ShowControl()
        End If
    End Sub

    Public Sub BeginUpdate()
        UpdateItems = True
    End Sub

    ''' <summary>
    ''' Repaints once after a batch of item changes.
    ''' </summary>
    Public Sub EndUpdate()
        UpdateItems = False
        Refresh()
    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        ' Runs once per reset of _OnlyFirstDrawControl. The first paint with items selects row 0,
        ' shows its editor and focuses Panel1; design mode skips it.
        If _OnlyFirstDrawControl = 0 AndAlso Not Me.DesignMode AndAlso _Col IsNot Nothing AndAlso _Col.Count > 0 Then
            _OnlyFirstDrawControl = 1
            _CursorIndex = 0
            refItem = _Col(0)
            ShowControl()
            _SelectPanel = 1
            PanelsResize()
            Panel1.Focus()
        End If
        ' DrawText paints both panels, so a Paint of either panel redraws every visible row.
        DrawText()
    End Sub

    ''' <summary>
    ''' Also draws the vertical separator at Panel2's left edge, which is the 3-pixel grab zone for
    ''' the splitter.
    ''' </summary>
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        DrawText()
        e.Graphics.DrawLine(New Pen(_SeparateLinesColor), 0, 0, 0, Panel2.Height)
    End Sub

    ''' <summary>
    ''' Cancels a pending hold-to-rename when the pointer leaves the cursor row, and shows the
    ''' tooltip with the full name when it is wider than the name column. The row is e.Y \ 18 in
    ''' Panel1 coordinates, which already include the scroll offset: y 40 is row 2.
    ''' </summary>
    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseMove
        If _Col.Count = 0 Then Exit Sub

        Dim g As Graphics
        Dim Item As PropertiesItem

        If Timer2.Enabled Then
            Dim CursorRect As New Rectangle(0, _CursorIndex * 18, Panel1.Width, 18)
            If Not CursorRect.Contains(e.X, e.Y) Then
                Timer2.Enabled = False
            End If
        End If

        p1Index = e.Y \ 18

        If p1Index <> p1SaveIndex Then
            ' No tooltip appears over the row whose name is being edited in TextBox2.
            If Not TextBox2.Visible OrElse p1Index <> _CursorIndex Then
                g = Panel1.CreateGraphics
                Item = _Col(p1Index)

                ' A layout width of 10000 makes MeasureString return the unwrapped width, which is
                ' compared with Panel2.Left, the width of the name column.
                If g.MeasureString(Item.Text, Font, 10000).ToSize().Width > Panel2.Left Then
                    TT.Text = Item.Text
                    TT.AddSize = New Size(0, -1)
                    ' The tooltip is placed over the row itself, 2 pixels in, so it covers the
                    ' truncated text.
                    TT.ShowWindow(Me.PointToScreen(New Point(Me.ClientRectangle.Left + 2, Panel1.Top + p1Index * 18 + 1)))
                End If

                p1SaveIndex = p1Index
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forgetting the row lets the tooltip reappear when the pointer comes back to the same row.
    ''' </summary>
    Private Sub Panel1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseLeave
        Timer2.Enabled = False
        p1SaveIndex = -1
    End Sub

    ''' <summary>
    ''' Paints both columns directly through CreateGraphics. For each row from the first visible one
    ''' to one past the last, it draws the separator lines, the name in Panel1 (highlighted on the
    ''' cursor row) and the formatted value in Panel2. The loop works in panel coordinates, so row i
    ''' is always at y = i * 18 whatever the scroll position.
    ''' </summary>
    Friend Sub DrawText()
        If _Col Is Nothing Then Exit Sub

        Dim CursorTextBrush As SolidBrush
        Dim g1, g2 As Graphics
        Dim LinePen As Pen
        Dim i, Count As Integer
        Dim ImageRect, CursorRect As Rectangle
        Dim Item As PropertiesItem
        Dim TextBrush, SelectedBrush As SolidBrush
        Dim sf As StringFormat
        Dim ValueBrush As SolidBrush
        Dim TextRect As RectangleF
        Dim ItemFont As Font
        Dim ItemColor As Color
        Dim colorKnown As KnownColor
        Dim c As Integer

        SyncLock Me
            sf = New StringFormat
            LinePen = New Pen(_SeparateLinesColor)
            TextBrush = New SolidBrush(Me.ForeColor)
            CursorTextBrush = New SolidBrush(_CursorTextColor)
            SelectedBrush = New SolidBrush(_SelectedValueColor)
            g1 = Panel1.CreateGraphics
            g2 = Panel2.CreateGraphics
            ' Count is the number of whole rows that fit; the loop runs Count + 1 times to cover a
            ' partly visible last row.
            Count = Me.Height \ 18
            CursorRect = New Rectangle(0, _CursorIndex * 18, Panel1.Width, 18)
            sf.FormatFlags = StringFormatFlags.NoWrap

            For i = VScrollBar1.Value To VScrollBar1.Value + Count
                g1.DrawLine(LinePen, 0, i * 18, Panel1.Width, i * 18)
                g2.DrawLine(LinePen, 0, i * 18, Panel2.Width, i * 18)

                ' In design mode only the grid lines are drawn.
                If Not Me.DesignMode AndAlso i < _Col.Count Then
                    Item = _Col(i)
                    TextRect = New RectangleF(2, i * 18 + 3, Me.Width, 18)
                    ImageRect = New Rectangle(3, i * 18 + 2, 20, 14)

                    If i = _CursorIndex Then
                        ' The unfocused cursor is drawn 2% darker.
                        If _Focus = 1 Then
                            g1.FillRectangle(New SolidBrush(_CursorColor), CursorRect)
                        Else
                            g1.FillRectangle(New SolidBrush(ControlPaint.Dark(_CursorColor, 0.02!)), CursorRect)
                        End If
                        g1.DrawString(Item.Text, Font, CursorTextBrush, TextRect.Left, TextRect.Top)
                        ' The cursor row's value uses SelectedValueColor; other rows use
                        ' ForeColor.
                        ValueBrush = SelectedBrush
                    Else
                        g1.DrawString(Item.Text, Font, TextBrush, TextRect.Left, TextRect.Top)
                        ValueBrush = TextBrush
                    End If

                    Select Case Item.Type
                        Case TypeEnum.ComboBox
                            _TempString = GetValueName(Item.Value)
                        Case TypeEnum.ComboBoxList
                            ' ComboBoxList values are indexes into ListItems.
                            _TempString = Item.ListItems(CInt(Item.Value))
                        Case TypeEnum.Image
                            ' Image values are recognised by their runtime type name. The text is
                            ' the stored file name, or the type name when none was kept, and a 20
                            ' by 14 thumbnail is drawn at the start of the row.
                            If Item.Value IsNot Nothing AndAlso Item.Value.GetType().Name = "Bitmap" Then
                                If Item.FileName = Nothing Then
                                    _TempString = Item.Value.GetType().Name
                                Else
                                    _TempString = Item.FileName
                                End If
                                g2.DrawImage(CType(Item.Value, Image), ImageRect)
                            Else
                                _TempString = _LanguageStrings(2)
                            End If
                            g2.DrawRectangle(New Pen(Color.Black), ImageRect)
                        Case TypeEnum.Font
                            If Item.Value IsNot Nothing AndAlso Item.Value.GetType().Name = "Font" Then
                                ItemFont = CType(Item.Value, Font)
                                ' Font text takes the form Name;Sizept, with ;Style=... added for
                                ' non-regular styles.
                                _TempString = ItemFont.Name & ";" & ItemFont.Size & "pt"
                                If Not ItemFont.Style = FontStyle.Regular Then
                                    _TempString &= ";Style=" & ItemFont.Style.ToString
                                End If
                            Else
                                _TempString = _LanguageStrings(2)
                            End If
                        Case TypeEnum.ColorSelect
                            If Item.Value IsNot Nothing AndAlso Item.Value.GetType Is GetType(Color) Then
                                ItemColor = CType(Item.Value, Color)
                                ' The OLE round trip followed by ToKnownColor gives 0 when the
                                ' colour matches no known colour; then numbers computed from the
                                ' Win32 value are shown, otherwise the known-colour name.
                                colorKnown = ColorTranslator.FromOle(ColorTranslator.ToOle(ItemColor)).ToKnownColor()
                                If colorKnown = 0 Then
                                    c = ColorTranslator.ToWin32(ItemColor)
                                    _TempString = CStr(c Mod 256) & ";" & CStr((c And &HFF00FF00) / 256) & ";" & CStr((c And &HFF0000) / 65536)
                                Else
                                    _TempString = colorKnown.ToString
                                End If
                                g2.FillRectangle(New SolidBrush(ItemColor), ImageRect)
                            Else
                                _TempString = _LanguageStrings(2)
                            End If
                            g2.DrawRectangle(New Pen(Color.Black), ImageRect)
                        Case Else
                            _TempString = CStr(Item.Value)
                    End Select

                    ' Colour and image values start at x = 30 to leave room for the swatch or
                    ' thumbnail.
                    If Item.Type = TypeEnum.ColorSelect OrElse Item.Type = TypeEnum.Image Then
                        g2.DrawString(_TempString, Font, ValueBrush, New RectangleF(30, TextRect.Y, TextRect.Width, TextRect.Height), sf)
                    Else
                        g2.DrawString(_TempString, Font, ValueBrush, TextRect, sf)
                    End If
                End If
            Next i
        End SyncLock
    End Sub

    ''' <summary>
    ''' Recomputes whether the scroll bar shows (when the item count exceeds Height \ 18), resizes
    ''' the panels and invalidates them; the drawing itself happens in their Paint handlers through
    ''' DrawText. It shadows Control.Refresh, so a call made through a Control reference runs the
    ''' base method instead.
    ''' </summary>
    Public Shadows Sub Refresh()
        If _Col Is Nothing OrElse _Col.Count = 0 Then
            VScrollBar1.Visible = False
        ElseIf _Col.Count > Me.Height \ 18 Then
            VScrollBar1.Visible = True
        Else
            VScrollBar1.Visible = False
        End If

        PanelsResize()
        Panel1.Invalidate()
        Panel2.Invalidate()
    End Sub

    ''' <summary>
    ''' Maps the value through CBool onto caption 0 (true) or caption 1 (false); CBool throws for
    ''' values it cannot convert.
    ''' </summary>
    Private Function GetValueName(ByVal Value As Object) As String
        If CBool(Value) Then
            Return _LanguageStrings(0)
        End If
        Return _LanguageStrings(1)
    End Function

    ''' <summary>
    ''' Sizes both panels to their content. With fewer items than visible rows they fill the
    ''' control; otherwise they are Count * 18 + 18 high, so 12 items give 234 pixels. It also sets
    ''' up the scroll bar (Maximum = Count, LargeChange = visible rows) and moves the editor buttons
    ''' 18 pixels left while the bar shows.
    ''' </summary>
    Friend Sub PanelsResize()
        If _Col Is Nothing Then Exit Sub

        If _Col.Count < Me.Height \ 18 Then
            Panel1.Height = Me.Height
        Else
            Panel1.Height = _Col.Count * 18 + 18
        End If
        Panel2.Height = Panel1.Height

        If VScrollBar1.Visible Then
            Panel2.Width = Me.Width - Panel2.Left - VScrollBar1.Width
            With VScrollBar1
                .Height = Me.Height - 4
                .Left = Me.Width - 20
                .Maximum = _Col.Count
                .LargeChange = Me.Height \ 18
            End With
            Button1.Left = Panel3.Width - 42
            Button2.Left = Button1.Left
        Else
            Button1.Left = Panel3.Width - 24
            Button2.Left = Button1.Left
            ' Without a scroll bar the panels must not stay offset from an earlier scroll.
            Panel1.Top = 0
            Panel2.Width = Me.Width - Panel2.Left
        End If

        Button3.Left = Button1.Left
        Button4.Left = Button1.Left
        Panel1.Width = Panel2.Left
        Panel2.Top = Panel1.Top
        TextBox1.Width = Panel2.Width
    End Sub

    ''' <summary>
    ''' Scrolls by moving both panels up 18 pixels per step and moving the editor buttons with the
    ''' cursor row. A button that would sit above Panel3 or within 10 pixels of the bottom is
    ''' hidden; otherwise the one that matches the item type is shown again. E.g. value 3 with the
    ''' cursor on row 1 gives Button1.Top = -54 + 18 = -36, so it is hidden.
    ''' </summary>
    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        If _Col Is Nothing OrElse _Col.Count = 0 Then Exit Sub
        ' Resize can scroll before the first paint has chosen the current item.
        If refItem Is Nothing Then refItem = _Col(_CursorIndex)

        ' If TextBox1 had focus, moving focus here runs its Leave handler, which clamps and stores
        ' a typed numeric value.
        Panel1.Focus()
        TT.Close()

        Panel1.Top = -VScrollBar1.Value * 18
        Panel2.Top = Panel1.Top
        Button1.Top = Panel2.Top + _CursorIndex * 18
        Button2.Top = Button1.Top
        Button3.Top = Button1.Top
        Button4.Top = Button3.Top + 9

        If Button1.Top < Panel3.Top OrElse Button2.Top < Panel3.Top OrElse _
            Button1.Top + 10 >= Me.Height OrElse Button2.Top + 10 >= Me.Height Then

            Select Case refItem.Type
                Case TypeEnum.ComboBox, TypeEnum.ComboBoxList
                    Button1.Visible = False
                Case TypeEnum.NumericUpDown
                    Button3.Visible = False
                    Button4.Visible = False
                Case Else
                    Button2.Visible = False
            End Select
        Else
            Select Case refItem.Type
                Case TypeEnum.ComboBox, TypeEnum.ComboBoxList
                    Button1.Visible = True
                Case TypeEnum.NumericUpDown
                    Button3.Visible = True
                    Button4.Visible = True
                ' TextBox items have no button, so only the dialog button is hidden.
                Case TypeEnum.TextBox
                    Button2.Visible = False
                Case Else
                    Button2.Visible = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A press within 3 pixels of Panel2's left edge starts a splitter drag. Any other press
    ''' commits a pending rename, closes the drop-down and selects the row under the pointer, unless
    ''' that row is already the cursor row selected from this panel.
    ''' </summary>
    Private Sub Panel2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseDown
        If e.X < 3 Then
            _MouseMoveAllow = 1
            Me.Cursor = Cursors.VSplit
        Else
            _MouseMoveAllow = 0
            Me.Cursor = Cursors.Hand

            If TextBox2.Visible Then
                TextBox2.Visible = False
                refItem.Text = TextBox2.Text
            End If

            ' Clicks below the last item do nothing.
            If e.Y \ 18 > _Col.Count - 1 Then Exit Sub

            Panel2.Focus()
            ListBox1.Visible = False

            If e.Y \ 18 = _CursorIndex AndAlso _SelectPanel = 2 Then Exit Sub

            p1Index = e.Y \ 18
            _SelectPanel = 2
            SelectItem(e.Y \ 18)

            RaiseEvent MouseDown(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Places the editor for refItem on the cursor row. Button1 opens a list for ComboBox and
    ''' ComboBoxList, Buttons 3 and 4 are the upper and lower halves of a spinner (Button4 sits 9
    ''' pixels lower), and Button2 opens a dialog for colour, file, image and font items. TextBox1
    ''' shows the value text for the non-dialog types, and _ReadOnly decides whether it accepts
    ''' typing. Most callers hide the editors first with AllVisibleFalse.
    ''' </summary>
    Private Sub ShowControl()
        If _Col Is Nothing OrElse _Col.Count = 0 Then Exit Sub

        Dim ControlTop As Integer = Panel2.Top + _CursorIndex * 18

        Select Case refItem.Type
            Case TypeEnum.ComboBox
                With Button1
                    .Top = ControlTop
                    .Visible = True
                End With
                TextBox1.Text = GetValueName(refItem.Value)
                _ReadOnly = 1
                TextBox1.Visible = True
            Case TypeEnum.ComboBoxList
                With Button1
                    .Top = ControlTop
                    .Visible = True
                End With
                TextBox1.Text = refItem.ListItems(CInt(refItem.Value))
                _ReadOnly = 1
                TextBox1.Visible = True
            Case TypeEnum.TextBox
                TextBox1.Text = CStr(refItem.Value)
                _ReadOnly = 0
                TextBox1.Visible = True
            Case TypeEnum.NumericUpDown
                With Button3
                    .Top = ControlTop
                    .Visible = True
                End With
                With Button4
                    .Top = Button3.Top + 9
                    .Visible = True
                End With
                TextBox1.Text = CStr(refItem.Value)
                TextBox1.Visible = True
                _ReadOnly = 0
                Button1.Visible = False
            Case TypeEnum.ColorSelect, TypeEnum.FileDialog, TypeEnum.Image, TypeEnum.Font
                With Button2
                    .Top = ControlTop
                    .Visible = True
                End With
                _ReadOnly = 1
                TextBox1.Visible = False
        End Select

        With TextBox1
            .Top = _CursorIndex * 18 + 3
            ' The buttons add Panel2.Top, which is negative when scrolled, but TextBox1's position
            ' does not; the caret goes to the end of the text.
            .SelectionStart = Len(TextBox1.Text)
        End With
    End Sub

    ''' <summary>
    ''' Handles presses on Panel1 and on the tooltip floating above it. For the tooltip, the row
    ''' comes from the pointer position in Panel1 coordinates, and a press within 4 pixels right of
    ''' the splitter starts a drag. A left press with LabelEdit on starts Timer2 for hold-to-rename.
    ''' The row is then selected unless it is already the cursor row from this panel, lies below the
    ''' last item, or is only partly visible.
    ''' </summary>
    Private Sub Panel1_TT_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        If _Col Is Nothing OrElse _Col.Count = 0 Then Exit Sub

        ListBox1.Visible = False

        Dim Y As Integer

        If sender Is TT Then
            Y = Panel1.PointToClient(MousePosition).Y

            tempInt = TT.GetMousePosition.X
            tempInt2 = Me.PointToScreen(New Point(Panel2.Left, 0)).X

            If tempInt > tempInt2 AndAlso tempInt < tempInt2 + 4 Then
                _MouseMoveAllow = 1
                TT.Cursor = Cursors.VSplit
            Else
                TT.Cursor = Cursors.Hand
            End If
        Else
            Y = e.Y
            Panel1.Focus()
        End If

        If _LabelEdit AndAlso e.Button = System.Windows.Forms.MouseButtons.Left AndAlso Not Timer2.Enabled AndAlso _MouseMoveAllow = 0 Then
            Timer2.Enabled = True
        End If

        If Y \ 18 = _CursorIndex AndAlso _SelectPanel = 1 Then Exit Sub
        If Y \ 18 > _Col.Count - 1 Then Exit Sub
        ' Y is in scrolled panel coordinates, so the scroll offset is removed first. With height
        ' 100 and no scroll, (100 - 18) \ 18 = 4, so a click at y 92 (row 5, cut off at the
        ' bottom) is ignored.
        If (Y - VScrollBar1.Value * 18) \ 18 > (Me.Height - 18) \ 18 Then Exit Sub

        ' A rename in progress is written to the item before the cursor moves.
        If TextBox2.Visible Then
            TextBox2.Visible = False
            refItem.Text = TextBox2.Text
        End If

        _SelectPanel = 1
        SelectItem(Y \ 18)

        RaiseEvent MouseDown(Me, e)
    End Sub

    ''' <summary>
    ''' Hides every editor so that none stays behind on the old row when the cursor moves.
    ''' </summary>
    Friend Sub AllVisibleFalse()
        ListBox1.Visible = False
        TextBox1.Visible = False
        Button1.Visible = False
        Button2.Visible = False
        Button3.Visible = False
        Button4.Visible = False
    End Sub

    Private Sub Properties_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.BackColorChanged
        TextBox1.BackColor = BackColor
        ListBox1.BackColor = BackColor
    End Sub

    ''' <summary>
    ''' Toggles the drop-down under Button1. ComboBox lists the true and false captions,
    ''' ComboBoxList lists the non-null ListItems, and the current value is preselected by its text.
    ''' ButtonUp is raised whether the list opened or closed.
    ''' </summary>
    Private Sub Buttons1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseUp
        Select Case refItem.Type
            Case TypeEnum.ComboBox
                If ListBox1.Visible Then
                    ListBox1.Visible = False
                Else
                    ListBox1.Items.Clear()
                    ListBox1.Items.Add(GetValueName(True))
                    ListBox1.Items.Add(GetValueName(False))
                    CalculateTopAndHeightForListBox()
                    With ListBox1
                        .Left = Panel2.Left - 10
                        .Width = Button1.Left - Panel2.Left + 31
                        ' FindString returns the first entry that starts with the given caption.
                        .SelectedIndex = ListBox1.FindString(GetValueName(refItem.Value))
                        .Visible = True
                        .Focus()
                    End With
                End If
            Case TypeEnum.ComboBoxList
                If ListBox1.Visible Then
                    ListBox1.Visible = False
                Else
                    ListBox1.Items.Clear()
                    ' Null entries are skipped here; ListBox1_MouseUp stores the selected list
                    ' position as the item's value.
                    For Each ListItem As String In refItem.ListItems
                        If ListItem IsNot Nothing Then
                            ListBox1.Items.Add(ListItem)
                        End If
                    Next
                    TextBox1.Text = refItem.ListItems(CInt(refItem.Value))
                    CalculateTopAndHeightForListBox()
                    With ListBox1
                        .Left = Panel2.Left - 10
                        .Width = Button1.Left - Panel2.Left + 31
                        .SelectedIndex = ListBox1.FindString(TextBox1.Text)
                        .Visible = True
                        .Focus()
                    End With
                End If
        End Select

        Button1.Focus()
        refReceivedFromEvent = ReceivedFromEventEnum.MouseUp
        RaiseEvent ButtonUp(Me, GetButtonEvent())
    End Sub

    ''' <summary>
    ''' Puts the list 21 pixels below the top of the cursor row. If it would pass the bottom, it
    ''' opens above the row; if that would pass the top, it starts at 0 and shrinks to end at the
    ''' row. E.g. two items at font height 13 give 28 pixels; on row 4 with no scroll and height
    ''' 100, top 93 overflows, so the top becomes 72 - 28 + 2 = 46.
    ''' </summary>
    Private Sub CalculateTopAndHeightForListBox()
        Dim ListHeight As Integer
        Dim ListTop As Integer = Panel2.Top + _CursorIndex * 18 + 21

        ListHeight = ListBox1.Items.Count * ListBox1.Font.Height + 2

        If ListTop + ListHeight > Me.Height Then
            ListTop = Panel2.Top + _CursorIndex * 18 - ListHeight + 2
        End If

        If ListTop < Me.ClientRectangle.Top Then
            ListTop = 0
            ListHeight = Panel2.Top + _CursorIndex * 18 + 2
        End If

        With ListBox1
            .Top = ListTop
            .Height = ListHeight
        End With
    End Sub

#Region "Loading and http://www.sql.ru/forum/actualthread.aspx?tid=267403"
    ''' <summary>
    ''' Builds the context menu from captions 4, 6 and 7, a separator and caption 5; captions set
    ''' later through LanguageStrings do not reach these items. Also hides the editor buttons,
    ''' clears the tooltip row memory and gives the tooltip the control's font.
    ''' </summary>
    Private Sub Properties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _SelectPanel = 1
        _StepMultiplier = 1

        With DefMenu
            .MenuItems.DefaultHeight = 19

            .MenuItems.Items.Add(LanguageStrings(4), AddressOf DefaultValue)
            .MenuItems.Items.Add(LanguageStrings(6), AddressOf RefreshUnderMenu)
            .MenuItems.Items.Add(LanguageStrings(7), AddressOf LabelEditByPopupMenu)
            .MenuItems.Items.Add("-")
            .MenuItems.Items.Add(LanguageStrings(5))

            .Cursor = Cursors.Hand
        End With
        Button1.Visible = False
        Button2.Visible = False
        Button3.Visible = False
        Button4.Visible = False
        p1SaveIndex = -1
        p2SaveIndex = -1
        With TT
            .Font = Me.Font
            .AddHeight = 5
            .OffsetText = New Point(2, 0)
            .AddWidth = 2
            .Cursor = Cursors.Hand
        End With

        'проверка меню
        AddHandler DefMenu.Popup, AddressOf CheckMenuItemLabelEdit
    End Sub

    Private Sub LabelEditByPopupMenu(ByVal sender As Object, ByVal e As EventArgs)
        LabelEditBegin()
    End Sub

    Private Sub RefreshUnderMenu(ByVal sender As Object, ByVal e As EventArgs)
        Refresh()
    End Sub
#End Region

#Region "MouseDown/Up"
    ''' <summary>
    ''' A double-click steps the value the same way as Enter and cancels the hold-to-rename started
    ''' by its first click.
    ''' </summary>
    Private Sub Panel1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles Panel1.DoubleClick

        ChangeValueOneMoving()
        Timer2.Enabled = False

        'Эвент
        RaiseEvent DoubleClick(Me, e)
    End Sub

    ''' <summary>
    ''' Steps the cursor item's value once. ComboBox flips between true and false, ComboBoxList
    ''' moves to the next entry and wraps to 0 at the end or at a null entry, and TextBox gets focus
    ''' with its text selected. Only these three types reach the ChangeValue tagged
    ''' DblClickForChengeValue; other types return silently. E.g. with three entries and value 2,
    ''' the step gives 3, which is out of range, so the value becomes 0.
    ''' </summary>
    Private Sub ChangeValueOneMoving()
        If _CursorIndex > _Col.Count - 1 Then Return
        ' No value change while a splitter drag is active.
        If _MouseMoveAllow = 1 Then Return

        Select Case refItem.Type
            Case TypeEnum.ComboBox
                refItem.Value = Not CType(refItem.Value, Boolean)
                TextBox1.Text = GetValueName(refItem.Value)
                TextBox1.SelectionStart = Len(TextBox1.Text)

            Case TypeEnum.TextBox
                TextBox1.Focus()
                TextBox1.Select(0, Len(TextBox1.Text))

            Case TypeEnum.ComboBoxList
                refItem.Value = CType(refItem.Value, Integer) + 1

                If CType(refItem.Value, Integer) >= refItem.ListItems.Length OrElse _
                    refItem.ListItems(CType(refItem.Value, Integer)) Is Nothing Then

                    refItem.Value = 0
                End If

                TextBox1.Text = refItem.ListItems(CInt(refItem.Value))
            Case Else
                Return
        End Select

        refReceivedFromEvent = ReceivedFromEventEnum.DblClickForChengeValue
        RaiseChangeEvent()
    End Sub


    ''' <summary>
    ''' Runs the dialog for Image, Font or ColorSelect items. After OK it raises ChangeValue tagged
    ''' DialogShow, and a handler may set CancelUsingDialogValue to keep the old value. Otherwise
    ''' the value is taken from the dialog, the grid repaints and ChangeValue is raised tagged
    ''' ChangeValue. DialogClose follows in both cases, and ButtonUp tagged MouseUp ends every path,
    ''' including Cancel and other item types.
    ''' </summary>
    Private Sub Button2_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button2.MouseUp
        Select Case refItem.Type
            Case TypeEnum.Image
                _ImageDialog.Title = _LanguageStrings(3)
                If _ImageDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    refReceivedFromEvent = ReceivedFromEventEnum.DialogShow

                    Dim DialogEventArgs As PropertiesButtonEvent = GetButtonEvent()

                    RaiseEvent ChangeValue(Me, DialogEventArgs)

                    If Not DialogEventArgs.CancelUsingDialogValue Then
                        refItem.Value = Image.FromFile(_ImageDialog.FileName)
                        ' Only the name part of the path is kept; DrawText shows it in place of
                        ' the type name.
                        refItem.FileName = IO.Path.GetFileName(_ImageDialog.FileName)
                        Refresh()
                        DrawText()

                        refReceivedFromEvent = ReceivedFromEventEnum.ChangeValue
                        RaiseChangeEvent() 'вызываем событие сюда
                    End If

                    refReceivedFromEvent = ReceivedFromEventEnum.DialogClose
                    RaiseChangeEvent() 'вызываем событие сюда
                End If
            Case TypeEnum.Font
                If _FontDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    refReceivedFromEvent = ReceivedFromEventEnum.DialogShow

                    Dim DialogEventArgs As PropertiesButtonEvent = GetButtonEvent()

                    RaiseEvent ChangeValue(Me, DialogEventArgs)

                    If Not DialogEventArgs.CancelUsingDialogValue Then
                        refItem.Value = _FontDialog.Font
                        Refresh()
                        DrawText()

                        refReceivedFromEvent = ReceivedFromEventEnum.ChangeValue
                        RaiseChangeEvent() 'вызываем событие сюда
                    End If

                    refReceivedFromEvent = ReceivedFromEventEnum.DialogClose
                    RaiseChangeEvent() 'вызываем событие сюда
                End If
            Case TypeEnum.ColorSelect
                If _ColorDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    refReceivedFromEvent = ReceivedFromEventEnum.DialogShow

                    Dim DialogEventArgs As PropertiesButtonEvent = GetButtonEvent()

                    RaiseEvent ChangeValue(Me, DialogEventArgs)

                    If Not DialogEventArgs.CancelUsingDialogValue Then
                        refItem.Value = _ColorDialog.Color
                        Refresh()
                        DrawText()

                        refReceivedFromEvent = ReceivedFromEventEnum.ChangeValue
                        RaiseChangeEvent() 'вызываем событие сюда
                    End If

                    refReceivedFromEvent = ReceivedFromEventEnum.DialogClose
                    RaiseChangeEvent() 'вызываем событие сюда
                End If
        End Select

        refReceivedFromEvent = ReceivedFromEventEnum.MouseUp
        RaiseEvent ButtonUp(Me, GetButtonEvent())
    End Sub

    ''' <summary>
    ''' Ends any splitter drag and opens the context menu on a right click. The position comes from
    ''' the screen mouse position for Panel1, or from the tooltip's own reading when the press was
    ''' on the tooltip.
    ''' </summary>
    Private Sub Panel1_TT_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Panel1.MouseUp
        _MouseMoveAllow = 0

        If e.Button = System.Windows.Forms.MouseButtons.Right Then

            If sender Is Panel1 Then
                DefMenu.Show(Panel1, MousePosition)
            Else
                DefMenu.Show(Panel1, TT.GetMousePosition)
            End If

        End If

        RaiseEvent MouseUp(Me, e)
    End Sub

    Private Sub Panel1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel1.Click, Panel2.Click
        RaiseEvent Click(Me, e)
    End Sub
    ''' <summary>
    ''' Ends a splitter drag and records where Panel2 now starts as SplitterPos.
    ''' </summary>
    Private Sub Panel2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseUp
        _MouseMoveAllow = 0
        _SplitterPos = Panel2.Left

        RaiseEvent MouseUp(Me, e)
    End Sub

#End Region

#Region "Setupage"

    Public Overloads Overrides Property BackColor() As Color
        'BackColor=White + ReadOnly = поиск мерзавца, который меняет свойство
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As Color)
            MyBase.BackColor = Value
        End Set
    End Property

#Region "ReadOnly property"
    'проверка меню -> отсутствие пункта меню
    Private Sub CheckMenuItemLabelEdit(ByVal sender As Object, ByVal e As EventArgs)
        ' Item 2 is the rename entry added in Properties_Load; it is checked each time the menu
        ' pops up and shown only when LabelEdit is True.
        DefMenu.MenuItems.Items(2).Visible = _LabelEdit
    End Sub
#End Region


#Region "Some Properities that don't browsable"

    ''' <summary>
    ''' Setting it repaints at once through DrawText, as CursorTextColor also does.
    ''' </summary>
    <ComponentModel.DefaultValue(GetType(Color), "DodgerBlue")> _
    Public Property CursorColor() As Color
        Get
            Return _CursorColor
        End Get
        Set(ByVal Value As Color)
            _CursorColor = Value
            DrawText()
        End Set
    End Property
    <ComponentModel.DefaultValue(GetType(Color), "White")> _
    Public Property CursorTextColor() As Color
        Get
            Return _CursorTextColor
        End Get
        Set(ByVal Value As Color)
            _CursorTextColor = Value
            DrawText()
        End Set
    End Property
    ''' <summary>
    ''' Not repainted on set; the new colour shows at the next paint.
    ''' </summary>
    <ComponentModel.DefaultValue(GetType(Color), "LightGray")> _
    Public Property SeparateLinesColor() As Color
        Get
            Return _SeparateLinesColor
        End Get
        Set(ByVal Value As Color)
            _SeparateLinesColor = Value
        End Set
    End Property
    <ComponentModel.DefaultValue(GetType(Color), "Blue")> _
    Public Property SelectedValueColor() As Color
        Get
            Return _SelectedValueColor
        End Get
        Set(ByVal Value As Color)
            ' Also colours TextBox1's text so the editor matches the cursor row's value colour.
            _SelectedValueColor = Value
            TextBox1.ForeColor = Value
            DrawText()
        End Set
    End Property
#End Region

#Region "SplitterPos"
    ''' <summary>
    ''' Values of 20 or less, or within 22 pixels of the right edge, are ignored without error; e.g.
    ''' at width 180 the accepted range is 21 to 157.
    ''' </summary>
    <ComponentModel.DefaultValue(80)> _
    Public Property SplitterPos() As Integer
        Get
            Return _SplitterPos
        End Get
        Set(ByVal Value As Integer)
            If Value <= 20 OrElse Value >= Me.Width - 22 Then
                Exit Property
            Else
                _SplitterPos = Value
                Panel2.Left = Value
                PanelsResize()
            End If
        End Set
    End Property
#End Region
#End Region

#Region "Focus"
    ''' <summary>
    ''' Hides the list and the rename box and repaints the cursor in its unfocused shade; an
    ''' unfinished rename is dropped, not written to the item.
    ''' </summary>
    Private Sub Properties_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ListBox1.Visible = False
        _Focus = 0
        TextBox2.Visible = False
        DrawText()
    End Sub

    ''' <summary>
    ''' Raises ChangeValue for the cursor item with the current refReceivedFromEvent, so callers set
    ''' the tag first.
    ''' </summary>
    Private Sub RaiseChangeEvent()
        RaiseEvent ChangeValue(Me, GetButtonEvent())
    End Sub
#End Region

#Region "SetValue and Numeric"
    ''' <summary>
    ''' Auto-repeat while a spin button is held. Each tick first checks the limit on the shown
    ''' value. The first nine ticks then only count, tick 10 steps by one, and from tick 11 the step
    ''' is the direction times a multiplier that grows 4% per tick. 1.04^10 is about 1.48, which
    ''' rounds to 1, and 1.04^11 is about 1.54, so the step first becomes 2 at tick 21.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim t As Integer = CType(TextBox1.Text, Integer)

        If Compare(t) Then Exit Sub

        _GeneratedValue += 1

        If _GeneratedValue < 10 Then
            Exit Sub
        ElseIf _GeneratedValue > 10 Then
            _StepMultiplier *= 1.04
        End If

        ' CType rounds the product to the nearest Integer, with halves going to the even number.
        t += CType(_MemoryDirectionValue * _StepMultiplier, Integer)

        ' The stepped value is checked again: with MaxValue 10, text 9 and a step of 2, t is 11,
        ' so Compare sets 10 and stops the timer.
        If Compare(t) Then Exit Sub
        SetValue(t)
    End Sub

#Region "Compare"
    'при помощи приватной функции compare отслеживаем, 
    'есть ли вариант прервать движение в виду прихода
    'значения в предел (макс/мин), также подаем значение 
    'сюда, и метод обрабатывает значение и возвращает True/False
    'если ложь то значение в конце движения уже не изменится кодом
    'в timer1.Tick, если True - в предел достигнут, и значение изменятся в этом методе
    'этому методу надо подавать то значение, которое желательно к принятию

    Private Function Compare(ByVal Value As Integer) As Boolean
        ' Returns True, after pinning the value to MaxValue or MinValue and stopping Timer1, when
        ' Value is at or beyond the limit in the current direction: with MaxValue 10, 10 < 10 + 1
        ' pins at 10. Either way it raises ChangeValue tagged ChangeValue, so every call reports
        ' once.
        Compare = False

        'Проверки 
        'при минусе, который вдвое опережает скорость
        'при плюсе перебор при нажатии -1
        If _MemoryDirectionValue = 1 And refItem.MaxValue < Value + 1 Then

            SetValue(refItem.MaxValue)
            Timer1.Enabled = False
            Compare = True
        ElseIf _MemoryDirectionValue = -1 And refItem.MinValue > Value - 1 Then

            SetValue(refItem.MinValue)
            Timer1.Enabled = False
            Compare = True
        End If

        'на выходе, из проверки, собираем и отправляем в эвент
        refReceivedFromEvent = ReceivedFromEventEnum.ChangeValue
        RaiseEvent ChangeValue(Me, GetButtonEvent())
    End Function



#End Region

    ''' <summary>
    ''' Writes both the box text and the item's Value; callers do the range checks.
    ''' </summary>
    Private Sub SetValue(ByVal Value As Integer)
        'задание только значения из доступной области
        TextBox1.Text = CStr(Value)
        refItem.Value = Value
    End Sub


    Private Sub ChangeValueForNumericUpDown(ByVal Up As Integer, ByVal Trigger As Boolean)
        ' The text is parsed as Integer, and KeyPress limits it to digits, minus and backspace; an
        ' empty box or a lone minus steps from the stored value. At a limit nothing happens and no
        ' ChangeValue is raised: with MaxValue 10 and text 10, Up = 1 returns early.
        Dim Value As Integer = If(IsNumeric(TextBox1.Text), CType(TextBox1.Text, Integer), CType(refItem.Value, Integer))

        'проверка макс/мин
        If Up = 1 And refItem.MaxValue < Value + 1 Or Up = -1 And refItem.MinValue > Value - 1 Then Exit Sub

        Value += Up
        ' The direction is remembered so Timer1_Tick keeps stepping the same way.
        _MemoryDirectionValue = Up

        'включаем таймер, если вызвали метод через кнопку
        'иначе скорее всего прокручиваем через Mouse_Wheel
        If Trigger Then Timer1.Enabled = True

        SetValue(Value)

        refReceivedFromEvent = ReceivedFromEventEnum.ChangeValue
        RaiseEvent ChangeValue(Me, GetButtonEvent())

    End Sub

    ''' <summary>
    ''' Pressing makes one step up and starts Timer1's repeat; Button3_4_MouseUp stops it.
    ''' </summary>
    Private Sub Button3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button3.MouseDown
        'увеличиваем на 1
        ChangeValueForNumericUpDown(1, True)
    End Sub

    ''' <summary>
    ''' The same for one step down.
    ''' </summary>
    Private Sub Button4_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseDown
        'уменьшаем
        ChangeValueForNumericUpDown(-1, True)
    End Sub

    ''' <summary>
    ''' While TextBox1 has focus and the cursor item is a ComboBox, ComboBoxList or NumericUpDown,
    ''' the wheel changes the value; otherwise it scrolls the grid one row per notch. Only deltas of
    ''' exactly 120 or -120 act, so a larger delta in one event is ignored. Wheel up selects true,
    ''' the previous list entry or a higher number.
    ''' </summary>
    Private Sub Properties_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

        Dim Value As Integer


        If Not refItem Is Nothing AndAlso (refItem.Type = TypeEnum.NumericUpDown OrElse _
            refItem.Type = TypeEnum.ComboBox OrElse _
            refItem.Type = TypeEnum.ComboBoxList) AndAlso _TextBoxIsFocused = 1 Then

            Select Case refItem.Type
                Case TypeEnum.ComboBox

                    If e.Delta = 120 Then
                        refItem.Value = True
                    ElseIf e.Delta = -120 Then
                        refItem.Value = False
                    End If

                    TextBox1.Text = GetValueName(refItem.Value)
                    TextBox1.SelectionStart = Len(TextBox1.Text)

                Case TypeEnum.ComboBoxList
                    Value = CType(refItem.Value, Integer)

                    If e.Delta = 120 Then

                        ' List steps are clamped at the ends rather than wrapping as in
                        ' ChangeValueOneMoving.
                        If Value > 0 Then Value -= 1

                    ElseIf e.Delta = -120 Then

                        If Value < refItem.ListItems.Length - 1 Then Value += 1

                    End If

                    TextBox1.Text = refItem.ListItems(Value)
                    refItem.Value = Value
                Case TypeEnum.NumericUpDown

                    If e.Delta = 120 Then

                        ChangeValueForNumericUpDown(1, False) 'увеличиваем

                    ElseIf e.Delta = -120 Then

                        ChangeValueForNumericUpDown(-1, False) 'уменьшаем

                    End If
            End Select
            ' For NumericUpDown this follows the ChangeValue already raised inside
            ' ChangeValueForNumericUpDown.
            refReceivedFromEvent = ReceivedFromEventEnum.ChangeValue
            RaiseChangeEvent()
        Else 'если фокус направлен не на текстбоксы То прокручиваем скролбар
            If VScrollBar1.Visible Then
                If e.Delta = 120 Then

                    If VScrollBar1.Value > 0 Then VScrollBar1.Value -= 1

                ElseIf e.Delta = -120 Then

                    ' Scrolls down only while the last item is not yet in view: with Maximum 12
                    ' and 5 visible rows, scroll values up to 7 are reachable.
                    If VScrollBar1.Value + Me.Height \ 18 < VScrollBar1.Maximum Then VScrollBar1.Value += 1

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repaints the cursor in its focused colour.
    ''' </summary>
    Private Sub Properties_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        _Focus = 1
        DrawText()
    End Sub


#End Region

#Region "Textbox1_Alls"

    ''' <summary>
    ''' Records focus for the wheel and closes the list and the rename box when the value editor is
    ''' entered.
    ''' </summary>
    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Enter
        _TextBoxIsFocused = 1
        ListBox1.Visible = False
        TextBox2.Visible = False
    End Sub


    ''' <summary>
    ''' Leaving the editor commits a typed number through SetValueForNumericUpDown.
    ''' </summary>
    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        _TextBoxIsFocused = 0
        SetValueForNumericUpDown()
    End Sub

    ''' <summary>
    ''' For NumericUpDown items only, parses the text, clamps it to MinValue..MaxValue and stores
    ''' it, and replaces unparsable text with the stored value; e.g. with MaxValue 100 a typed 250
    ''' stores 100.
    ''' </summary>
    Private Sub SetValueForNumericUpDown()
        If refItem.Type = TypeEnum.NumericUpDown Then
            TextBox2.Visible = False
            Try
                Dim Value As Integer = CType(TextBox1.Text, Integer)

                If Value > refItem.MaxValue Then Value = refItem.MaxValue
                If Value < refItem.MinValue Then Value = refItem.MinValue

                SetValue(Value)
            Catch
                TextBox1.Text = CStr(CType(refItem.Value, Integer))
            End Try
            TextBox1.SelectionStart = Len(TextBox1.Text)
        End If
    End Sub

    ''' <summary>
    ''' Blocks all typing while _ReadOnly is 1 and swallows Enter and Tab in every mode. For
    ''' NumericUpDown it allows only digits, backspace and the minus sign, in any position.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress

        If _ReadOnly = 1 OrElse e.KeyChar = ControlChars.Cr OrElse e.KeyChar = ControlChars.Tab OrElse _
           (refItem.Type = TypeEnum.NumericUpDown AndAlso Not (e.KeyChar = ControlChars.Back Or Char.IsDigit(e.KeyChar) Or e.KeyChar = "-")) Then
            e.Handled = True
        End If

    End Sub

#End Region

#Region "TextBox1/Buttons1234/ListBox1 MouseUp"


    ''' <summary>
    ''' Commits the clicked list entry. For ComboBox, index 0 (the true caption) gives True and any
    ''' other index gives False; for ComboBoxList, the list position becomes the value. ChangeValue
    ''' is raised before the list closes.
    ''' </summary>
    Private Sub ListBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseUp

        Select Case refItem.Type
            Case TypeEnum.ComboBox
                refItem.Value = CBool(Not (ListBox1.SelectedIndex <> 0))
                TextBox1.Text = GetValueName(refItem.Value)
            Case TypeEnum.ComboBoxList
                TextBox1.Text = refItem.ListItems(ListBox1.SelectedIndex)
                refItem.Value = ListBox1.SelectedIndex
            Case Else
                TextBox1.Text = CStr(refItem.Value)
        End Select

        refReceivedFromEvent = ReceivedFromEventEnum.ChangeValue
        RaiseChangeEvent()

        ListBox1.Visible = False
    End Sub

#End Region


#Region "Numeric и LangStrings"

    ''' <summary>
    ''' Releasing either spin button stops the auto-repeat and resets the tick count and step growth
    ''' for the next press.
    ''' </summary>
    Private Sub Button3_4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button3.MouseUp, Button4.MouseUp
        Timer1.Enabled = False
        _GeneratedValue = 0
        _StepMultiplier = 1
    End Sub

    ''' <summary>
    ''' Keeps the editors in the control's font so their text lines up with the painted rows.
    ''' </summary>
    Private Sub Properties_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        TextBox1.Font = Me.Font
        ListBox1.Font = Me.Font
    End Sub

    Public Overloads Overrides Property Font() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            ' Fonts above size 10 are ignored without error; rows stay 18 pixels high regardless
            ' of font.
            If Value.Size <= 10 Then
                MyBase.Font = Value
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Reports a press on the drop-down button; Button1_MouseUp then opens or closes the list.
    ''' </summary>
    Private Sub Button1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseDown
        refReceivedFromEvent = ReceivedFromEventEnum.MouseDown

        RaiseEvent ButtonDown(Me, GetButtonEvent())
    End Sub


    ''' <summary>
    ''' Raises ChangeValue once per item so handlers can set up every value; a single args object is
    ''' reused, with its index and item changed before each raise.
    ''' </summary>
    Public Sub InitializeAllItems()
        Dim PBE As PropertiesButtonEvent = GetButtonEvent()
        Dim i As Integer

        refReceivedFromEvent = ReceivedFromEventEnum.InitializeValue
        For i = 0 To _Col.Count - 1
            PBE._Index = i
            PBE._RefPropertiesItem = _Col.Item(i)
            RaiseEvent ChangeValue(Me, PBE)
        Next i
    End Sub


    ''' <summary>
    ''' A repaint of the control itself reruns Refresh, which invalidates both panels so they redraw
    ''' through DrawText.
    ''' </summary>
    Private Sub Properties_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Refresh()
    End Sub

    ''' <summary>
    ''' Up and Down move the cursor one row, erasing the old highlight and scrolling when the cursor
    ''' leaves the view. Enter steps the value as a double-click does, Left and Right are swallowed,
    ''' and other keys go to the base class. A move ends by rebuilding the editor and repainting.
    ''' </summary>
    Protected Overloads Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Dim g As Graphics = Panel1.CreateGraphics

        Select Case keyData
            Case Keys.Up

                If _Col.Count = 0 OrElse _CursorIndex <= 0 Then Exit Function

                g.FillRectangle(New SolidBrush(Me.BackColor), New Rectangle(0, _CursorIndex * 18, Panel2.Left, 18))

                ' Scrolls up when the cursor is on the first visible row.
                If _CursorIndex - VScrollBar1.Value = 0 And VScrollBar1.Value > 0 Then VScrollBar1.Value -= 1

                AllVisibleFalse()
                _CursorIndex -= 1

            Case Keys.Down

                If _CursorIndex + 1 > _Col.Count - 1 Then
                    Exit Function
                End If

                g.FillRectangle(New SolidBrush(Me.BackColor), New Rectangle(0, _CursorIndex * 18, Panel2.Left, 18))

                ' Scrolls when the new row would be at or past the visible row count: height 100
                ' gives 5 rows, so moving from row 4 to row 5 with no scroll sets the scroll to 1.
                If (_CursorIndex + 1 - VScrollBar1.Value) * 18 >= (Me.Height \ 18) * 18 And VScrollBar1.Value <= VScrollBar1.Maximum - Me.Height \ 18 Then VScrollBar1.Value += 1

                AllVisibleFalse()
                _CursorIndex += 1

            Case Keys.Enter 'KeyPress не отлавливался

                ' Enter on a NumericUpDown item is left to TextBox1_KeyUp, which commits the typed
                ' number.
                If _Col.Count = 0 OrElse refItem.Type = TypeEnum.NumericUpDown Then Exit Function
                ChangeValueOneMoving()

            Case Keys.Left, Keys.Right 'Чтобы не проходили по обработке, как Tab
                Exit Function

            Case Else
                MyBase.ProcessDialogKey(keyData)
                Exit Function
        End Select

        refItem = _Col(_CursorIndex)
        ShowControl()
        DrawText()
    End Function

#Region "BackGround Hide"
    ''' <summary>
    ''' Background images are not supported: the getter always returns Nothing and the setter
    ''' discards the value.
    ''' </summary>
    Public Overloads Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
        End Set
    End Property
#End Region

#Region "Design Sub(AutoScroll = False)"
    ''' <summary>
    ''' These scroll and input properties are hidden from the designer and from editor member lists,
    ''' and assignments to them have no effect.
    ''' </summary>
    <ComponentModel.Browsable(False), _
    ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Shadows Property AutoScroll() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    <ComponentModel.Browsable(False), _
        ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Shadows Property AutoScrollMargin() As System.Drawing.Size
        Get

        End Get
        Set(ByVal Value As System.Drawing.Size)

        End Set
    End Property
    <ComponentModel.Browsable(False), _
        ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Shadows Property AutoScrollMinSize() As System.Drawing.Size
        Get

        End Get
        Set(ByVal Value As System.Drawing.Size)

        End Set
    End Property
    <ComponentModel.Browsable(False), _
        ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Shadows Property DockPadding() As DockStyle
        Get
            Return DockStyle.None
        End Get
        Set(ByVal Value As DockStyle)

        End Set
    End Property

    <ComponentModel.Browsable(False), _
        ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Shadows Property ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return System.Windows.Forms.ImeMode.NoControl
        End Get
        Set(ByVal Value As System.Windows.Forms.ImeMode)

        End Set
    End Property
#End Region


    ''' <summary>
    ''' Copies the cursor index, the cursor item, the three dialogs and the current
    ''' refReceivedFromEvent into a new args object; later changes to the tag do not alter args
    ''' already built.
    ''' </summary>
    Private Function GetButtonEvent() As PropertiesButtonEvent
        Dim PBE As New PropertiesButtonEvent

        PBE._Index = _CursorIndex
        PBE._RefPropertiesItem = refItem
        PBE._RefColorDialog = _ColorDialog
        PBE._RefFontDialog = _FontDialog
        PBE._RefImageDialog = _ImageDialog
        PBE._ReceivedFromEvent = refReceivedFromEvent

        Return PBE
    End Function

    ''' <summary>
    ''' Context-menu handler: restores the item's DefaultValue, updates the editor text, then raises
    ''' ChangeValue tagged DefaultSetValue followed by DefaultSet. For ComboBoxList, a default index
    ''' past the last entry returns after the value is assigned but before either event.
    ''' </summary>
    Private Sub DefaultValue(ByVal sender As Object, ByVal e As EventArgs)
        refItem.Value = refItem.DefaultValue

        Select Case refItem.Type
            Case TypeEnum.ComboBox
                If CBool(refItem.Value) Then
                    TextBox1.Text = LanguageStrings(0)
                Else
                    TextBox1.Text = LanguageStrings(1)
                End If
            Case TypeEnum.ComboBoxList
                If CType(refItem.DefaultValue, Integer) > refItem.ListItems.Length - 1 Then Exit Sub
                TextBox1.Text = refItem.ListItems(CInt(refItem.DefaultValue))
            Case TypeEnum.ColorSelect, TypeEnum.Image, TypeEnum.Font
                Refresh()
            Case TypeEnum.NumericUpDown, TypeEnum.TextBox
                TextBox1.Text = CStr(refItem.Value)
        End Select
        refReceivedFromEvent = ReceivedFromEventEnum.DefaultSetValue
        RaiseChangeEvent()

        RaiseEvent DefaultSet(Me, GetButtonEvent)
    End Sub

    ''' <summary>
    ''' TextBox items are updated on every key release, so Value follows typing; Enter also commits
    ''' NumericUpDown text.
    ''' </summary>
    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        If refItem.Type = TypeEnum.TextBox AndAlso TextBox1.Text IsNot Nothing Then
            refItem.Value = TextBox1.Text
        End If

        If e.KeyCode = Keys.Enter AndAlso TextBox1.Text IsNot Nothing Then
            SetValueForNumericUpDown()
        End If
    End Sub

    ''' <summary>
    ''' Fires when a left press on a name was not cancelled by a double-click, by leaving the cursor
    ''' row or by leaving Panel1.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        'выключение таймера и вызов редактирования лейбла
        Timer2.Enabled = False
        LabelEditBegin()
    End Sub

    ''' <summary>
    ''' Raises BeforeLabelEdit with the old name and, unless it is cancelled, lays TextBox2 over the
    ''' name cell of the cursor row in cursor colours and focuses it. The new name is taken on Enter
    ''' in TextBox2_KeyDown, or when another row is selected.
    ''' </summary>
    Public Sub LabelEditBegin()
        If _Col Is Nothing OrElse _Col.Count = 0 Then Exit Sub

        TT.Close()

        Dim LabelEventArgs As New PropertiesLabelEditEvent
        LabelEventArgs._Index = _CursorIndex
        LabelEventArgs._LabelOldName = refItem.Text
        RaiseEvent BeforeLabelEdit(Me, LabelEventArgs)

        If LabelEventArgs._Cancel Then Exit Sub

        With TextBox2
            .ForeColor = _CursorTextColor
            .Top = _CursorIndex * 18 + 3
            .Width = Panel1.Width
            .BackColor = _CursorColor
            .Font = Me.Font
            .Text = refItem.Text
            .Visible = True
            .SelectionStart = 0
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' Enter raises AfterLabelEdit with the old and new names. A cancel hides the box and keeps the
    ''' old name; otherwise the item is renamed and focus returns to the grid.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        'При переименовании лейбла
        If e.KeyCode = Keys.Enter Then
            Dim LabelEventArgs As New PropertiesLabelEditEvent
            LabelEventArgs._Index = _CursorIndex
            LabelEventArgs._LabelOldName = refItem.Text
            LabelEventArgs._LabelNewName = TextBox2.Text
            RaiseEvent AfterLabelEdit(Me, LabelEventArgs)

            If LabelEventArgs._Cancel Then
                TextBox2.Visible = False
                Exit Sub
            End If

            refItem.Text = TextBox2.Text
            Panel1.Focus()
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        'убираем надоедающий бип
        If e.KeyChar = ControlChars.Cr Then e.Handled = True
    End Sub
#Region "SelectedIndex and Select"
    ''' <summary>
    ''' Reads the index stored on the cursor item itself; setting it goes through SelectItem.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Public Property SelectedIndex() As Integer
        Get
            Return refItem.Index
        End Get
        Set(ByVal Value As Integer)
            SelectItem(Value)
        End Set
    End Property

    Public Event SelectedIndexChanged As EventHandler

    ''' <summary>
    ''' Moves the cursor to Index: commits a pending rename, hides the editors, erases the old
    ''' highlight with BackColor, reads _Col(Index), then rebuilds the editor and repaints. Index is
    ''' used directly, so it must lie within the collection. SelectedIndexChanged is raised only
    ''' when the index actually changed.
    ''' </summary>
    Friend Sub SelectItem(ByVal Index As Integer)
        If _Col Is Nothing OrElse _Col.Count = 0 Then Exit Sub
        Dim g As Graphics
        Dim PreSelectedIndex As Integer = _CursorIndex

        If TextBox2.Visible Then
            TextBox2.Visible = False
            refItem.Text = TextBox2.Text
        End If
        AllVisibleFalse()

        g = Panel1.CreateGraphics
        g.FillRectangle(New SolidBrush(Me.BackColor), New Rectangle(0, _CursorIndex * 18, Panel2.Left, 18))

        _CursorIndex = Index

        refItem = _Col(_CursorIndex)

        ShowControl()
        Me.DrawText()

        If Index <> PreSelectedIndex Then RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Scrolls so that the given row becomes the last visible one when it lies beyond the first
    ''' screenful; rows within it leave the scroll unchanged. Height 180 fits 10 rows, so index 12
    ''' sets the scroll value to 3.
    ''' </summary>
    Public Sub EnsureVisible(ByVal p1Index As Integer)
        If _Col Is Nothing OrElse _Col.Count = 0 Then Exit Sub

        Dim Размер As Integer = Me.Height \ 18

        If p1Index >= Размер Then VScrollBar1.Value = p1Index - Размер + 1
    End Sub

    ''' <summary>
    ''' Setting selects by the item's Index property; Nothing is ignored.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Public Property SelectedItem() As PropertiesItem
        Get
            Return refItem
        End Get
        Set(ByVal Value As PropertiesItem)
            If Not Value Is Nothing Then SelectItem(Value.Index)
        End Set
    End Property
#End Region
    ''' <summary>
    ''' During a left-button splitter drag, moves Panel2 and resizes Panel1 and the list to follow.
    ''' The name column keeps at least 15 pixels, and 42 pixels are left on the right with the
    ''' scroll bar or 26 without. Otherwise it sets the split or hand cursor and, once per row,
    ''' shows a tooltip with the full value when it does not fit.
    ''' </summary>
    Private Sub Panel2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseMove
        Dim Offset As Integer

        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso _MouseMoveAllow = 1 Then

            TT.Close()

            tempInt = Me.PointToClient(MousePosition).X

            ' E.g. at width 200 with no scroll bar, the splitter stops at 174.
            If VScrollBar1.Visible Then
                If tempInt >= Me.Width - 42 Then
                    tempInt = Me.Width - 42
                End If
            Else
                If tempInt >= Me.Width - 26 Then
                    tempInt = Me.Width - 26
                End If
            End If

            If tempInt < Panel1.Left + 15 Then tempInt = Panel1.Left + 15

            Panel2.Left = tempInt
            ListBox1.Width = Panel2.Width + 9
            ListBox1.Left = Panel2.Left - 10
            Panel1.Width = Panel2.Left + 1

            If VScrollBar1.Visible Then
                Panel2.Width = Me.Width - VScrollBar1.Width - Panel2.Left
            Else
                Panel2.Width = Me.Width - Panel2.Left
            End If
        Else
            p2Index = e.Y \ 18

            If e.X < 3 Then
                Me.Cursor = Cursors.VSplit
            Else
                Me.Cursor = Cursors.Hand

                If _Col.Count = 0 Then Exit Sub

                If p2Index <> p2SaveIndex Then

                    ' tempInt is reused as the left edge of the value text, moved 30 pixels right
                    ' for image and colour rows to match DrawText.
                    tempInt = Panel2.Left

                    Select Case _Col.Item(p2Index).Type
                        Case TypeEnum.ComboBox
                            _TempString = GetValueName(CType(_Col(p2Index).Value, Boolean))
                        Case TypeEnum.ComboBoxList
                            _TempString = _Col(p2Index).ListItems(CType(_Col(p2Index).Value, Integer))
                        Case TypeEnum.Image
                            If _Col.Item(p2Index).Value IsNot Nothing AndAlso _
                                _Col.Item(p2Index).Value.GetType().Name = "Bitmap" Then

                                If _Col.Item(p2Index).FileName = Nothing Then
                                    _TempString = _Col.Item(p2Index).Value.GetType().Name
                                Else
                                    _TempString = _Col.Item(p2Index).FileName
                                End If
                            Else
                                _TempString = _LanguageStrings(2)
                            End If
                            tempInt += 30

                        Case TypeEnum.Font
                            If _Col.Item(p2Index).Value IsNot Nothing AndAlso _
                               _Col.Item(p2Index).Value.GetType().Name = "Font" Then

                                With CType(_Col.Item(p2Index).Value, Font)
                                    _TempString = .Name & ";" & .Size & "pt"
                                    If Not .Style = FontStyle.Regular Then
                                        _TempString &= ";Style=" & .Style.ToString
                                    End If
                                End With
                            Else
                                _TempString = _LanguageStrings(2)
                            End If
                        Case TypeEnum.ColorSelect
                            If _Col.Item(p2Index).Value IsNot Nothing AndAlso (_Col.Item(p2Index).Value.GetType Is GetType(Color)) Then
                                Dim RGB As Color = CType(_Col.Item(p2Index).Value, Color)
                                Dim color1 As Color = System.Drawing.ColorTranslator.FromOle(ColorTranslator.ToOle(RGB))
                                Dim colorKnown As KnownColor = color1.ToKnownColor()
                                If colorKnown = 0 Then
                                    Dim c As Integer = ColorTranslator.ToWin32(RGB)
                                    _TempString = (CStr(c Mod 256) + ";" + CStr((c And &HFF00FF00) / 256) + ";" + CStr((c And 16711680) / 65536))
                                Else
                                    _TempString = colorKnown.ToString
                                End If
                            Else
                                _TempString = _LanguageStrings(2)
                            End If
                            tempInt += 30
                        Case Else
                            _TempString = CStr(_Col.Item(p2Index).Value)
                    End Select
                    ' Offset reserves room for the scroll bar (17) and, on the cursor row, for the
                    ' editor button (22).
                    If VScrollBar1.Visible Then
                        Offset = 17
                    End If

                    If Button1.Visible OrElse Button2.Visible OrElse Button3.Visible Then
                        If _CursorIndex = p2Index Then
                            Offset += 22
                        End If
                    End If
                    'предполагаем, что будет
                    p2SaveIndex = p2Index

                    TT.Close()

                    With Me.Panel2.CreateGraphics.MeasureString(_TempString, Font, 10000).ToSize()
                        ' E.g. width 200, Panel2.Left 100, no scroll bar and a button on the
                        ' cursor row: 200 - 22 - 100 - 4 leaves 74 pixels, so an 80-pixel value
                        ' gets a tooltip.
                        If .Width >= Me.Width - Offset - tempInt - 4 Then
                            TT.Text = _TempString
                            TT.AddSize = New Size(0, -1)
                            TT.ShowWindow(Me.PointToScreen(New Point(tempInt - 1, Panel2.Top + p2Index * 18 + 1)))
                        End If
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the value tooltip reappear when the pointer re-enters the same row.
    ''' </summary>
    Private Sub Panel2_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Panel2.MouseLeave
        p2SaveIndex = -1
    End Sub

    ''' <summary>
    ''' The tooltip covers the row under it, so it repeats Panel2's splitter logic in screen
    ''' coordinates. While not dragging, it shows the split cursor within 4 pixels right of the
    ''' splitter. While dragging with the left button, it moves the splitter, stopping 22 pixels
    ''' from the right edge without a scroll bar, 39 with one, and 15 pixels from the left.
    ''' </summary>
    Private Sub TT_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        tempInt = TT.GetMousePosition.X

        If _MouseMoveAllow = 0 Then
            tempInt2 = Me.PointToScreen(New Point(Panel2.Left, 0)).X

            If tempInt > tempInt2 AndAlso tempInt < tempInt2 + 4 Then
                TT.Cursor = Cursors.VSplit
            Else
                TT.Cursor = Cursors.Hand
            End If
        Else
            tempInt2 = Me.PointToScreen(New Point(Me.Width + Panel1.Left, 0)).X

            If (tempInt >= tempInt2 - 22 And VScrollBar1.Visible = False) Then
                Exit Sub
            ElseIf (tempInt >= tempInt2 - 39 And VScrollBar1.Visible) Then
                Exit Sub
            ElseIf tempInt < Me.PointToScreen(New Point(Panel1.Left, 0)).X + 15 Then
                Exit Sub
            End If

            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                Panel2.Left = Me.PointToClient(New Point(tempInt, 0)).X - 1
                ListBox1.Width = Panel2.Width + 9
                ListBox1.Left = Panel2.Left - 10
                Panel1.Width = Panel2.Left + 1

                If VScrollBar1.Visible Then
                    Panel2.Width = Me.Width - VScrollBar1.Width - Panel2.Left
                Else
                    Panel2.Width = Me.Width - Panel2.Left
                End If
            End If
        End If
    End Sub

    Private Sub Button1_2_3_4_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.MouseEnter, Button1.MouseEnter, Button3.MouseEnter, Button4.MouseEnter
        TT.Close()
    End Sub

    Private Sub TT_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        TT.Close()
    End Sub

    ''' <summary>
    ''' Entering Panel1 closes a tooltip left open from the value column.
    ''' </summary>
    Private Sub Panel1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseEnter
        TT.Close()
    End Sub

End Class
End Namespace
