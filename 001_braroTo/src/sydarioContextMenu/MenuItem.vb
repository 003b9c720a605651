' Describes one menu entry and the per-item colours used while the highlight cursor is on it.
' Every MenuItem constructor builds its own Cursor object before filling in defaults, then sets
' whichever of text, image, check state and click handler it was given. Focus and selection are
' not stored per item: ContextMenu.OnFocused and OnSelect write an index and a menu into
' MenuItem's Shared fields, and IsFocused and IsSelected compare against them. OnClickNow invokes
' the stored handler with the menu as the sender.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

Namespace sydarioContextMenu
''' <summary>
''' Colours for an item while it is highlighted; every MenuItem owns one, reached through its Cursor
''' property, and ContextMenu's style methods write its fields directly.
''' </summary>
Public Class Cursor
    Sub New()
    End Sub
    Friend _Color As Color
    Friend _TextColor As Color
    Friend _BorderColor As Color
    Friend _FlagColor As Color
    Friend _ShotcutColor As Color
    Friend _OwnerDraw As Boolean
    ''' <summary>
    ''' Alpha of the highlight fill; MenuItem defaults it to 0, and
    ''' ContextMenu.SetAllDefaultCursorAlphaFillColor overwrites it on every item.
    ''' </summary>
    Friend _AlphaFillColor As Byte
    Public Property Color() As Color
        Get
            Return _Color
        End Get
        Set(ByVal Value As Color)
            _Color = Value
        End Set
    End Property
    Public Property OwnerDraw() As Boolean
        Get
            Return _OwnerDraw
        End Get
        Set(ByVal Value As Boolean)
            _OwnerDraw = Value
        End Set
    End Property
    Public Property TextColor() As Color
        Get
            Return _TextColor
        End Get
        Set(ByVal Value As Color)
            _TextColor = Value
        End Set
    End Property
    Public Property AlphaFillColor() As Byte
        Get
            Return _AlphaFillColor
        End Get
        Set(ByVal Value As Byte)
            _AlphaFillColor = Value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal Value As Color)
            _BorderColor = Value
        End Set
    End Property
    Public Property FlagColor() As Color
        Get
            Return _FlagColor
        End Get
        Set(ByVal Value As Color)
            _FlagColor = Value
        End Set
    End Property
    Public Property ShotcutColor() As Color
        Get
            Return _ShotcutColor
        End Get
        Set(ByVal Value As Color)
            _ShotcutColor = Value
        End Set
    End Property
End Class
Public Class MenuItem
    Private _Tag As Object
    Friend _Text As String
    ''' <summary>
    ''' Starts at -1; ContextMenu.RowHeight treats any negative value as a request for the
    ''' collection's default height.
    ''' </summary>
    Friend _Height As Integer
    ''' <summary>
    ''' The position compared with the shared focus and selection indexes; it is read-only from
    ''' outside this class.
    ''' </summary>
    Friend _Index As Integer
    Friend _Image As Image
    Friend _TextAlignment As ContentAlignment
    Friend _Enabled As Boolean
    Friend _Visible As Boolean
    Friend _Checked As Boolean
    Friend _Checkable As Boolean
    Friend _IsSelected As Boolean
    Friend _IsFocused As Boolean
    Friend _ParentMenu As ContextMenu
    Friend _TextColor As Color
    Friend _FillColorRectangleUnderImageOrCheckBox As Color
    Friend _BackColor As Color
    Friend _Cursor As Cursor
    Friend _Font As Font
    ''' <summary>
    ''' The click handler given to a constructor; it may be Nothing.
    ''' </summary>
    Friend OnClick As EventHandler
    ''' <summary>
    ''' These fields are shared by all items, so only one focused index and one selected index exist
    ''' at a time, and CM records which menu they belong to.
    ''' </summary>
    Friend Shared IsSelectedIndex As Integer
    Friend Shared IsFocusedIndex As Integer
    Friend Shared CM As ContextMenu
    Friend Shared compCM As ContextMenu
    Sub New()
        ' _Cursor must exist before SetDefaultMenuItem runs, because that method writes through
        ' its properties; every constructor keeps this order.
        _Cursor = New Cursor
        SetDefaultMenuItem()
    End Sub
    Sub New(ByVal Text As String)
        _Cursor = New Cursor
        SetDefaultMenuItem()
        _Text = Text
    End Sub
    Sub New(ByVal Text As String, ByVal OnClick As EventHandler)
        _Cursor = New Cursor
        SetDefaultMenuItem()
        _Text = Text
        Me.OnClick = OnClick
    End Sub
    Sub New(ByVal Text As String, ByVal Image As Image)
        _Cursor = New Cursor
        SetDefaultMenuItem()
        _Text = Text
        _Image = Image
    End Sub
    Sub New(ByVal Text As String, ByVal Image As Image, ByVal OnClick As EventHandler)
        _Cursor = New Cursor
        SetDefaultMenuItem()
        _Text = Text
        _Image = Image
        Me.OnClick = OnClick
    End Sub
    ''' <summary>
    ''' The check-box constructors also mark the item as checkable, so
    ''' SetAllDefaultFillColorRectangleUnderImageAndCheckBox gives it the check-box colour.
    ''' </summary>
    Sub New(ByVal Text As String, ByVal Checked As Boolean)
        _Cursor = New Cursor
        SetDefaultMenuItem()
        _Text = Text
        _Checked = Checked
        _Checkable = True
    End Sub
    Sub New(ByVal Text As String, ByVal Checked As Boolean, ByVal OnClick As EventHandler)
        _Cursor = New Cursor
        SetDefaultMenuItem()
        _Text = Text
        _Checked = Checked
        _Checkable = True
        Me.OnClick = OnClick
    End Sub
    Private Sub SetDefaultMenuItem()
        ' The colours left Transparent here are the per-item defaults; ContextMenu's styling and
        ' colour-push methods overwrite them.
        _Height = -1
        _TextAlignment = ContentAlignment.MiddleLeft
        _Enabled = True
        _Visible = True
        _TextColor = Color.Transparent
        _TextAlignment = ContentAlignment.MiddleLeft
        _Cursor.Color = Color.Transparent
        _FillColorRectangleUnderImageOrCheckBox = Color.Transparent
        _Cursor.AlphaFillColor = 0
        _Cursor.TextColor = Color.Transparent
        _Cursor.BorderColor = Color.Transparent
        _BackColor = Color.Transparent
    End Sub
    ' Membri riguardo all'oggetto singolo del menù
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal Value As String)
            _Text = Value
        End Set
    End Property
    Public ReadOnly Property Index() As Integer
        Get
            Return _Index
        End Get
    End Property
    Public Property Height() As Integer
        Get
            Return _Height
        End Get
        Set(ByVal Value As Integer)
            _Height = Value
        End Set
    End Property
    Public Property TextAlignment() As ContentAlignment
        Get
            Return _TextAlignment
        End Get
        Set(ByVal Value As ContentAlignment)
            _TextAlignment = Value
        End Set
    End Property
    Public Property Image() As Image
        Get
            Return _Image
        End Get
        Set(ByVal Value As Image)
            _Image = Value
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal Value As Boolean)
            _Enabled = Value
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Return _Visible
        End Get
        Set(ByVal Value As Boolean)
            _Visible = Value
        End Set
    End Property
    Public Property ParentMenu() As ContextMenu
        Get
            Return _ParentMenu
        End Get
        Set(ByVal Value As ContextMenu)
            _ParentMenu = Value
        End Set
    End Property
    Public Property TextColor() As Color
        Get
            Return _TextColor
        End Get
        Set(ByVal Value As Color)
            _TextColor = Value
        End Set
    End Property
    Public Property Cursor() As Cursor
        Get
            Return _Cursor
        End Get
        Set(ByVal Value As Cursor)
            _Cursor = Value
        End Set
    End Property
    Public Property Checkable() As Boolean
        Get
            Return _Checkable
        End Get
        Set(ByVal Value As Boolean)
            _Checkable = Value
        End Set
    End Property
    Public Property Checked() As Boolean
        Get
            Return _Checked
        End Get
        Set(ByVal Value As Boolean)
            _Checked = Value
        End Set
    End Property
    Public Property Font() As Font
        Get
            Return _Font
        End Get
        Set(ByVal Value As Font)
            _Font = Value
        End Set
    End Property
    Public Property FillColorRectangleUnderImageOrCheckBox() As Color
        Get
            Return _FillColorRectangleUnderImageOrCheckBox
        End Get
        Set(ByVal Value As Color)
            _FillColorRectangleUnderImageOrCheckBox = Value
        End Set
    End Property
    Public Property Tag() As Object
        Get
            Return _Tag
        End Get
        Set(ByVal Value As Object)
            _Tag = Value
        End Set
    End Property
    Public ReadOnly Property IsSelected() As Boolean
        Get
            ' Both the shared index and the shared menu must match; otherwise the getter ends
            ' without a Return and VB yields the default False. An item with index 2 reports True
            ' only while IsSelectedIndex is 2 and CM equals compCM.
            If IsSelectedIndex = _Index Then
                If CM.Equals(compCM) Then
                    Return True
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property IsFocused() As Boolean
        Get
            ' The same test, against the focus index set by ContextMenu.OnFocused.
            If IsFocusedIndex = _Index Then
                If CM.Equals(compCM) Then
                    Return True
                End If
            End If
        End Get
    End Property
    'Lancio l'evento Click sull'item
    Friend Sub OnClickNow(ByVal CM As ContextMenu)
        ' An item without a handler ignores the click.
        If OnClick Is Nothing Then Exit Sub
        ' The sender is the menu passed in, not this item, so a handler shared by several items
        ' cannot tell them apart by sender.
        Me.OnClick(CM, EventArgs.Empty)
    End Sub
    ' Fine membri riguardanti l'oggetto singolo del menù
    Public Property BackColor() As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Value As Color)
            _BackColor = Value
        End Set
    End Property
End Class
End Namespace
