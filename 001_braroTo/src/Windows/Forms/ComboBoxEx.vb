' Extends the combo box so each entry pairs a text with a colour swatch or a picture, both drawn
' by OnDrawItem. Entries are ComboBoxExItem objects kept in the base control's own item list. They
' are reached through the ComboBoxExCollection wrapper that Items returns, which casts them back.
' SelectedItem, Text, SelectedColor and SelectedImage read and write the selected entry's fields
' directly, and FindString searches entries by their text.
Option Explicit On
Option Strict On
Imports System.ComponentModel

Namespace Windows.Forms

    Public Class ComboBoxEx : Inherits System.Windows.Forms.ComboBox

        Private _PlaceRectangle As Rectangle
        Private _BorderColor As Color
        Private _CursorColor As Color
        Private _FocusableBorderColor As Color
        Private _FocusableTextColor As Color
        Private BorderPen As Pen
        Private Collection As ComboBoxExCollection
        Private tempSb As SolidBrush
        Private SBText As SolidBrush
        Private SF As StringFormat
        Private tempRectF As RectangleF
        Private SaveCursorIndex As Integer

        ''' <summary>
        ''' A drop-down list of owner-drawn items of one height, with the values the DefaultValue
        ''' attributes name.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' The wrapper holds this control, so every collection call works on the base item
            ' list.
            Collection = New ComboBoxExCollection(Me)
            ' Owner-drawn fixed mode sends every row to OnDrawItem at one height. DropDownList
            ' stops typing, so the edit area only ever shows an entry.
            DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            DropDownStyle = ComboBoxStyle.DropDownList
            _PlaceRectangle = New Rectangle(5, 2, 25, 10)
            ' Set through the property so that BorderPen is created along with the colour.
            BorderColor = Color.Black
            _CursorColor = Color.FromArgb(235, 235, 235)
            _FocusableBorderColor = Color.White
            _FocusableTextColor = Color.White
            SF = New StringFormat
            SF.LineAlignment = StringAlignment.Center
        End Sub

        ''' <summary>
        ''' Draws an item: its background (CursorColor under the selection), the colour swatch or
        ''' picture in PlaceRectangle and the text beside it; the closed box with the focus takes
        ''' the highlight and the focus colours.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            ' Index is -1 when the closed box is drawn with nothing selected; such calls draw
            ' nothing.
            If e.Index < 0 OrElse e.Index >= Items.Count Then Exit Sub
            Dim Item As ComboBoxExItem = Items(e.Index)
            ' True only for the closed box's edit area while the control has focus, not for rows
            ' in the open list.
            Dim Focused As Boolean = (e.State And DrawItemState.Focus) = DrawItemState.Focus AndAlso (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit
            If Focused Then
                tempSb = New SolidBrush(SystemColors.Highlight)
            ElseIf (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                tempSb = New SolidBrush(_CursorColor)
            Else
                tempSb = New SolidBrush(BackColor)
            End If
            e.Graphics.FillRectangle(tempSb, e.Bounds)
            ' PlaceRectangle is relative to the item's bounds. Example: bounds at 0,40 with the
            ' default 5,2,25,10 give a swatch at x 5, y 42, 25 by 10.
            Dim Place As New Rectangle(e.Bounds.X + _PlaceRectangle.X, e.Bounds.Y + _PlaceRectangle.Y, _PlaceRectangle.Width, _PlaceRectangle.Height)
            ' A value that is neither a Color nor an Image gets no fill, but its frame and text
            ' are still drawn.
            If TypeOf Item._Value Is Color Then
                tempSb = New SolidBrush(CType(Item._Value, Color))
                e.Graphics.FillRectangle(tempSb, Place)
            ElseIf TypeOf Item._Value Is Image Then
                e.Graphics.DrawImage(CType(Item._Value, Image), Place)
            End If
            If Focused Then
                e.Graphics.DrawRectangle(New Pen(_FocusableBorderColor), Place)
                SBText = New SolidBrush(_FocusableTextColor)
            Else
                e.Graphics.DrawRectangle(BorderPen, Place)
                SBText = New SolidBrush(ForeColor)
            End If
            ' The text starts 5 pixels right of the swatch and takes the rest of the row; with the
            ' default rectangle that is x 35.
            tempRectF = New RectangleF(Place.Right + 5, e.Bounds.Y, e.Bounds.Right - Place.Right - 5, e.Bounds.Height)
            e.Graphics.DrawString(Item._Text, Font, SBText, tempRectF, SF)
        End Sub

        ''' <summary>
        ''' Changing PlaceRectangle or the colours below does not repaint; the next item draw uses
        ''' the new values.
        ''' </summary>
        <DefaultValue(GetType(Rectangle), "5,2,25,10")> _
        Property PlaceRectangle() As Rectangle
            Get
                Return _PlaceRectangle
            End Get
            Set(ByVal Value As Rectangle)
                _PlaceRectangle = Value
            End Set
        End Property
        <DefaultValue(GetType(Color), "Black")> Property BorderColor() As Color
            Get
                Return _BorderColor
            End Get
            Set(ByVal Value As Color)
                _BorderColor = Value
                BorderPen = New Pen(Value)
            End Set
        End Property
        <Browsable(False)> Public ReadOnly Property Items() As ComboBoxExCollection
            Get
                Return Collection
            End Get
        End Property
        <Browsable(False)> Public ReadOnly Property SelectedItem() As ComboBoxExItem
            Get
                ' With entries but no selection, SelectedIndex is -1, and the collection indexer
                ' returns Nothing for -1.
                If Items.Count = 0 Then Return Nothing Else Return Items(MyBase.SelectedIndex)
            End Get
        End Property
        <DefaultValue(GetType(Color), "235,235,235")> _
        Property CursorColor() As Color
            Get
                Return _CursorColor
            End Get
            Set(ByVal Value As Color)
                _CursorColor = Value
            End Set
        End Property
        <DefaultValue(GetType(Color), "White")> Property FocusableBorderColor() As Color
            Get
                Return _FocusableBorderColor
            End Get
            Set(ByVal Value As Color)
                _FocusableBorderColor = Value
            End Set
        End Property
        <DefaultValue(GetType(Color), "White")> Property FocusableTextColor() As Color
            Get
                Return _FocusableTextColor
            End Get
            Set(ByVal Value As Color)
                _FocusableTextColor = Value
            End Set
        End Property
        ''' <summary>
        ''' Hidden from the designer and the editor; it always reads Nothing and ignores writes.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Overloads _
        Property SelectedValue() As Object
            Get
                Return Nothing
            End Get
            Set(ByVal Value As Object)
                ' Do nothing.
            End Set
        End Property
        <Browsable(False)> Property SelectedColor() As Color
            Get
                ' The type is matched by its name; any other value, or no selection, returns the
                ' default Color, which is Color.Empty.
                If Not SelectedItem Is Nothing AndAlso SelectedItem._Value.GetType.Name = "Color" Then _
                Return CType(SelectedItem._Value, Color) Else Return Nothing
            End Get
            Set(ByVal Value As Color)
                ' Assigning replaces the entry's value, so an entry can change from picture to
                ' colour; the control is then repainted to show it.
                If SelectedItem Is Nothing Then Exit Property
                SelectedItem._Value = Value
                Invalidate()
            End Set
        End Property
        <Browsable(False)> Property SelectedImage() As Image
            Get
                ' Unlike SelectedColor, this test checks the type itself, so any Image subclass
                ' such as a Bitmap matches.
                If Not SelectedItem Is Nothing AndAlso TypeOf SelectedItem._Value Is Image Then _
                Return CType(SelectedItem._Value, Image) Else Return Nothing
            End Get
            Set(ByVal Value As Image)
                If SelectedItem Is Nothing Then Exit Property
                SelectedItem._Value = Value
                Invalidate()
            End Set
        End Property
        ''' <summary>
        ''' Reads and writes the selected entry's text, not the base control's edit text. With no
        ''' entry selected it reads Nothing and ignores writes.
        ''' </summary>
        Shadows Property Text() As String
            Get
                If SelectedItem Is Nothing Then Return Nothing
                Return SelectedItem._Text
            End Get
            Set(ByVal Value As String)
                If SelectedItem Is Nothing Then Exit Property
                ' No repaint is requested here, so the new text appears at the next redraw.
                SelectedItem._Text = Value
            End Set
        End Property
        ''' <summary>
        ''' Linear search by exact, case-sensitive text; returns the first matching index, or -1 if
        ''' none matches.
        ''' </summary>
        Function FindString(ByVal Name As String) As Integer
            For X As Integer = 0 To Items.Count - 1
                If Items(X)._Text = Name Then Return X
            Next
            Return -1
        End Function
    End Class

End Namespace
