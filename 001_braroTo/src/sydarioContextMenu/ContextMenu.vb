' Defines a pop-up context menu and two settings holders that it owns. ContextMenu keeps the item
' list, title, separator, flag and image/check-box column settings. Show raises Popup, measures
' the visible items, lays out the title, image column and item rectangles, fits the result on the
' screen and opens a PopupWindow. Close tears down that window and its children. A menu whose host
' control is a PopupWindow acts as a child and forwards its OwnerDraw events to the parent menu.
' Several fields are Shared, so the child delay, child offset, popup width and parent handle are
' common to every menu in the process.
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace sydarioContextMenu
''' <summary>
''' Colour and owner-draw settings reached through ContextMenu.Flag; both colours start as black and
''' OwnerDraw starts as False.
''' </summary>
Public Class Flag
    Friend _Color As Color
    Friend _DefaultSelectedColor As Color
    Friend _OwnerDraw As Boolean
    Sub New()
        _Color = Color.Black
        _DefaultSelectedColor = Color.Black
    End Sub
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
    Public Property DefaultSelectedColor() As Color
        Get
            Return _DefaultSelectedColor
        End Get
        Set(ByVal Value As Color)
            _DefaultSelectedColor = Value
        End Set
    End Property
End Class
''' <summary>
''' Settings for the column between the title strip and the item text, where images and check boxes
''' go; Show reads _Width to place that column and to offset the text after it.
''' </summary>
Public Class MenuImagesAndCheckBoxsPlace
    Friend _BackColor As Color
    Friend _DefaultFillColorRectangleUnderImage As Color
    Friend _DefaultFillColorRectangleUnderCheckBox As Color
    Friend _OwnerDraw As Boolean
    Friend _Transparent As Boolean
    Friend _Enabled As Boolean
    Friend _SprainImage As Boolean
    Friend _DrawRectangleUnderImages As Boolean
    Friend _Width As Integer
    Friend _DrawType As DrawTypeEnum
    ''' <summary>
    ''' The owning menu, used to reach its items when colours are pushed to all of them.
    ''' </summary>
    Friend refCM As ContextMenu
    Friend Sub New(ByVal CM As ContextMenu)
        refCM = CM
        _BackColor = Color.FromArgb(255, 236, 233, 216)
        _DefaultFillColorRectangleUnderImage = Color.Blue
        _DefaultFillColorRectangleUnderCheckBox = Color.Red
        ' Assigned straight to the field, so the 24 minimum in the Width setter is not applied
        ' here; 28 already exceeds it.
        _Width = 28
        _DrawType = DrawTypeEnum.AtPresenceImageAndWhithOutChildren
        _DrawRectangleUnderImages = True
        ' Default alpha for the rectangle under images and check boxes; its field is declared
        ' further down.
        _AlphaRectangleUnderImageAndCheckBox = 25
    End Sub
    Public Enum DrawTypeEnum As Integer
        All
        AtPresenceImage
        WhithOutChildren
        AtPresenceImageAndWhithOutChildren
    End Enum
    Public Property BackColor() As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Value As Color)
            _BackColor = Value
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
    Public Property Transparent() As Boolean
        Get
            Return _Transparent
        End Get
        Set(ByVal Value As Boolean)
            _Transparent = Value
        End Set
    End Property
    Public Property DefaultFillColorRectangleUnderImage() As Color
        Get
            Return _DefaultFillColorRectangleUnderImage
        End Get
        Set(ByVal Value As Color)
            _DefaultFillColorRectangleUnderImage = Value
        End Set
    End Property
    Public Property DefaultFillColorRectangleUnderCheckBox() As Color
        Get
            Return _DefaultFillColorRectangleUnderCheckBox
        End Get
        Set(ByVal Value As Color)
            _DefaultFillColorRectangleUnderCheckBox = Value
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
    Public Property Width() As Integer
        Get
            Return _Width
        End Get
        Set(ByVal Value As Integer)
            ' Narrower values are raised to 24, so setting 10 stores 24; larger values are kept as
            ' given.
            If Value < 24 Then Value = 24
            _Width = Value
        End Set
    End Property
    Public Property SprainImage() As Boolean
        Get
            Return _SprainImage
        End Get
        Set(ByVal Value As Boolean)
            _SprainImage = Value
        End Set
    End Property
    Public Property DrawType() As DrawTypeEnum
        Get
            Return _DrawType
        End Get
        Set(ByVal Value As DrawTypeEnum)
            _DrawType = Value
        End Set
    End Property
    Public Property DrawRectangleUnderImages() As Boolean
        Get
            Return _DrawRectangleUnderImages
        End Get
        Set(ByVal Value As Boolean)
            _DrawRectangleUnderImages = Value
        End Set
    End Property
    ''' <summary>
    ''' Reapplies the stored default colours, overwriting any per-item colours set earlier.
    ''' </summary>
    Public Sub SetAllDefaultFillColorRectangleUnderImageAndCheckBox()
        SetAllDefaultFillColorRectangleUnderImageAndCheckBox(_DefaultFillColorRectangleUnderImage, _DefaultFillColorRectangleUnderCheckBox)
    End Sub
    Public Sub SetAllDefaultFillColorRectangleUnderImageAndCheckBox(ByVal ImageRectangleColor As Color, ByVal CheckBoxRectangleColor As Color)
        Dim _MenuItem As MenuItem
        ' Each item gets one of the two colours by its _Checkable flag alone, whether or not it
        ' has an image; an item built with New(Text, Checked) gets CheckBoxRectangleColor.
        For Each _MenuItem In refCM._MIs._Items
            If _MenuItem._Checkable Then
                _MenuItem._FillColorRectangleUnderImageOrCheckBox = CheckBoxRectangleColor
            Else
                _MenuItem._FillColorRectangleUnderImageOrCheckBox = ImageRectangleColor
            End If
        Next
    End Sub
    Friend _AlphaRectangleUnderImageAndCheckBox As Byte
    Public Property AlphaRectangleUnderImageAndCheckBox() As Byte
        Get
            Return _AlphaRectangleUnderImageAndCheckBox
        End Get
        Set(ByVal Value As Byte)
            _AlphaRectangleUnderImageAndCheckBox = Value
        End Set
    End Property
End Class
''' <summary>
''' A menu that owns its items and styling; its window exists only between Show and Close and is
''' held in PW.
''' </summary>
Public Class ContextMenu
    Public Event OwnerDraw(ByVal sender As Object, ByVal e As OwnerDraw)
    Public Event Popup(ByVal sender As Object, ByVal e As EventArgs)
    Public Event FocusableItem(ByVal sender As Object, ByVal e As MenuItem)
    Public Event PopupClose(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SelectedItem(ByVal sender As Object, ByVal e As MenuItem)
    ''' <summary>
    ''' Shared, so raising it from any instance reaches every ContextMenu that has been constructed.
    ''' </summary>
    Friend Shared Event ResetFirstShowWindow()
    Friend _DisableColor As Color
    Friend _BorderColor As Color
    Friend _GlobalBackColor As Color
    Friend _ColorMarkInCheckBox As Color
    Friend _ColorBorderSelectedItem As Color
    Friend _LongCursor As Boolean
    Friend _SeparateEnabled As Boolean
    Friend _DrawRectangleInSelectedItem As Boolean
    ''' <summary>
    ''' Set by Show when the host control is a PopupWindow, that is, when this menu opens from
    ''' another menu.
    ''' </summary>
    Friend IsChild As Boolean
    Friend _IsShow As Boolean
    Friend _DefaultCursorAlphaFillColor As Byte
    Friend _Title As New Title
    Friend refControl As Control
    Friend _MIaCBP As New MenuImagesAndCheckBoxsPlace(Me)
    Friend _Flag As New Flag
    Friend _MIs As New MenuItems(Me)
    Friend _Separate As New Separator
    ''' <summary>
    ''' The open popup window, or Nothing when the menu is closed; Show replaces it and Close
    ''' disposes it.
    ''' </summary>
    Friend PW As PopupWindow
    Friend Shared saveParentCM As ContextMenu
    Friend Shared saveParentHandle As IntPtr
    ''' <summary>
    ''' Layout rectangles in window coordinates, recomputed on every Show call.
    ''' </summary>
    Friend _MenuRectangle, _TitleRectangle, _ImagesAndCheckBoxsPlaceRectangle, _MenuItemsRectangle As Rectangle
    Friend Width, Height As Integer
    ''' <summary>
    ''' Inset between the window edge and the content, applied on all four sides.
    ''' </summary>
    Friend _StepOnBorder As Integer
    Friend _SeparatesWidth As Integer
    Friend OffsetText, WidthText As Integer
    ''' <summary>
    ''' Shared across all menus; Close sets it back to 0, and Show uses it to move a child that has
    ''' no room on the right.
    ''' </summary>
    Friend Shared PWWidth As Integer
    Friend Shared _OffsetPositionChildrenMenu As Integer
    Friend Shared _DelayShowHideChildrenMenu As Integer
    Friend _Cursor As System.Windows.Forms.Cursor
    Friend _SelectedItem As MenuItem
    Friend Shared BlockedHideMenu As Boolean
    Public Sub New()
        _BorderColor = Color.Black
        _StepOnBorder = 2
        _GlobalBackColor = Color.White
        _SeparatesWidth = 1
        _SeparateEnabled = True
        _DisableColor = Color.Gray
        _DefaultCursorAlphaFillColor = 40
        ' This field and _OffsetPositionChildrenMenu are Shared, so constructing any ContextMenu
        ' resets the delay and the child offset for every menu already created.
        _DelayShowHideChildrenMenu = 500
        _DrawRectangleInSelectedItem = True
        _ColorMarkInCheckBox = Color.Black
        _LongCursor = True
        _ColorBorderSelectedItem = Color.Black
        _MIs._AllItemsBackColor = Color.White
        _MIs._DefaultBackColor = Color.Transparent
        _OffsetPositionChildrenMenu = 1
        ' A click that ends in any menu of a tree closes them all.
        AddHandler ResetFirstShowWindow, AddressOf Close
    End Sub

    ''' <summary>
    ''' Opens the menu at Position, in screen coordinates, for Control: raises Popup, lays out the
    ''' visible items, keeps the menu on the screen and shows it without taking the focus.
    ''' </summary>
    Public Sub Show(ByVal Control As Control, ByVal Position As Point)
        ' Showing again while open discards the previous window rather than stacking a second one.
        If Not PW Is Nothing Then PW.Dispose()
        refControl = Control
        IsChild = TypeOf Control Is PopupWindow
        ' Raised before measuring, so handlers can still add, hide or change items and have the
        ' layout reflect those changes.
        RaiseEvent Popup(Me, EventArgs.Empty)

        Dim ItemsHeight, Widest As Integer
        ' A 1x1 bitmap supplies a Graphics for measuring text without a visible window.
        Using G As Graphics = Graphics.FromImage(New Bitmap(1, 1))
            For Each Item As MenuItem In _MIs._Items
                ' Hidden items add neither height nor width.
                If Not Item._Visible Then Continue For
                ItemsHeight += RowHeight(Item)
                ' Separators add height through RowHeight but never widen the menu; each measured
                ' width is rounded up to whole pixels.
                If Item._Text <> "-" Then Widest = Math.Max(Widest, CInt(Math.Ceiling(G.MeasureString(Item._Text, Item._Font).Width)))
            Next
        End Using
        Dim TitleWidth As Integer
        If _Title._Enabled Then TitleWidth = _Title._Width
        ' Columns run left to right as title strip, image/check-box column, then text; each starts
        ' StepOnBorder from the top and spans the total height of the items.
        _TitleRectangle = New Rectangle(_StepOnBorder, _StepOnBorder, TitleWidth, ItemsHeight)
        _ImagesAndCheckBoxsPlaceRectangle = New Rectangle(_TitleRectangle.Right, _StepOnBorder, _MIaCBP._Width, ItemsHeight)
        ' Example with StepOnBorder 2, the title disabled, a column width of 28, _TextOffsetX and
        ' _AddedWidth both 0 and a widest text of 60: the column spans x 2 to 30, OffsetText is
        ' 34, WidthText is 64 and Width is 34+64+16+0+2 = 116.
        OffsetText = _ImagesAndCheckBoxsPlaceRectangle.Right + 4 + _MIs._TextOffsetX
        WidthText = Widest + 4
        ' The text, then room for the submenu arrow.
        Width = OffsetText + WidthText + 16 + _MIs._AddedWidth + _StepOnBorder
        ' A positive fixed width replaces the computed one outright, even when it is smaller than
        ' the measured content.
        If _MIs._FixedWidth > 0 Then Width = _MIs._FixedWidth
        Height = ItemsHeight + _StepOnBorder * 2
        _MenuRectangle = New Rectangle(0, 0, Width, Height)
        ' The item area starts after the image column and stops StepOnBorder short of the right
        ' edge; in the example above it begins at x 30 with width 116-30-2 = 84.
        _MenuItemsRectangle = New Rectangle(_ImagesAndCheckBoxsPlaceRectangle.Right, _StepOnBorder, Width - _ImagesAndCheckBoxsPlaceRectangle.Right - _StepOnBorder, ItemsHeight)

        ' Placement uses the working area of the screen that contains Position, which excludes
        ' taskbars.
        Dim Area As Rectangle = Screen.FromPoint(Position).WorkingArea
        If Position.X + Width > Area.Right Then
            ' A child without room opens to the left of its parent.
            If IsChild Then Position.X -= PWWidth + Width Else Position.X = Area.Right - Width
        End If
        ' The right and bottom edges are fitted first, and the left and top clamps come after, so
        ' a menu larger than the area keeps its top-left corner visible.
        If Position.Y + Height > Area.Bottom Then Position.Y = Area.Bottom - Height
        If Position.X < Area.Left Then Position.X = Area.Left
        If Position.Y < Area.Top Then Position.Y = Area.Top

        If IsChild Then
            ' The hosting PopupWindow carries the parent menu through refCM.
            Dim ParentCM As ContextMenu = CType(Control, PopupWindow).refCM
            ' Removing before adding keeps a single subscription when the same child is shown
            ' repeatedly, so the parent raises OwnerDraw once per draw; a nested child forwards up
            ' the chain the same way.
            RemoveHandler OwnerDraw, AddressOf ParentCM.RaiseBaseEventOwnerDraw
            AddHandler OwnerDraw, AddressOf ParentCM.RaiseBaseEventOwnerDraw
        End If
        PW = New PopupWindow(Me)
        ' A custom cursor set before Show is applied to the new window; the Cursor setter handles
        ' changes made while it is open.
        If Not _Cursor Is Nothing Then PW.Cursor = _Cursor
        PW.SetBounds(Position.X, Position.Y, Width, Height)
        ' _IsShow is set before ShowPopup and cleared only by Close.
        _IsShow = True
        PW.ShowPopup()
    End Sub

    Public Property DisableColor() As Color
        Get
            Return _DisableColor
        End Get
        Set(ByVal Value As Color)
            _DisableColor = Value
        End Set
    End Property
    Public Property LongCursor() As Boolean
        Get
            Return _LongCursor
        End Get
        Set(ByVal Value As Boolean)
            _LongCursor = Value
        End Set
    End Property
    Public Property DefaultCursorAlphFillColor() As Byte
        Get
            Return _DefaultCursorAlphaFillColor
        End Get
        Set(ByVal Value As Byte)
            _DefaultCursorAlphaFillColor = Value
        End Set
    End Property
    Public Property DelayShowHideChildrenMenu() As Integer
        Get
            Return _DelayShowHideChildrenMenu
        End Get
        Set(ByVal Value As Integer)
            ' Clamped to 1 to 3000, so 0 becomes 1 and 5000 becomes 3000; the field is Shared, so
            ' the value applies to every menu.
            If Value < 1 Then Value = 1
            If Value > 3000 Then Value = 3000
            _DelayShowHideChildrenMenu = Value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal value As Color)
            _BorderColor = value
        End Set
    End Property
    Public Property StepOnBorder() As Integer
        Get
            Return _StepOnBorder
        End Get
        Set(ByVal value As Integer)
            _StepOnBorder = value
        End Set
    End Property
    Public ReadOnly Property Title() As Title
        Get
            Return _Title
        End Get
    End Property
    Public ReadOnly Property MenuImagesAndCheckBoxs() As MenuImagesAndCheckBoxsPlace
        Get
            Return _MIaCBP
        End Get
    End Property
    Public ReadOnly Property Flag() As Flag
        Get
            Return _Flag
        End Get
    End Property
    Public ReadOnly Property MenuItems() As MenuItems
        Get
            Return _MIs
        End Get
    End Property
    Public ReadOnly Property Separator() As Separator
        Get
            Return _Separate
        End Get
    End Property
    Public ReadOnly Property MenuRectangle() As Rectangle
        Get
            Return _MenuRectangle
        End Get
    End Property
    Public ReadOnly Property TitleRectangle() As Rectangle
        Get
            Return _TitleRectangle
        End Get
    End Property
    Public ReadOnly Property ImagesAndCheckBoxsPlaceRectangle() As Rectangle
        Get
            Return _ImagesAndCheckBoxsPlaceRectangle
        End Get
    End Property
    Public ReadOnly Property MenuItemsRectangle() As Rectangle
        Get
            Return _MenuItemsRectangle
        End Get
    End Property
    Public Property OffsetPositionChildrenMenu() As Integer
        Get
            Return _OffsetPositionChildrenMenu
        End Get
        Set(ByVal value As Integer)
            ' Clamped to -10 to 10 and stored in a Shared field, so it changes the child offset
            ' for every menu.
            If value > 10 Then value = 10
            If value < -10 Then value = -10
            _OffsetPositionChildrenMenu = value
        End Set
    End Property
    ''' <summary>
    ''' Target for a child's OwnerDraw event, so handlers attached to the parent also receive the
    ''' children's draw requests, with the child's original sender.
    ''' </summary>
    Private Sub RaiseBaseEventOwnerDraw(ByVal sender As Object, ByVal e As OwnerDraw)
        RaiseEvent OwnerDraw(sender, e)
    End Sub
    Public Property SeparateEnabled() As Boolean
        Get
            Return _SeparateEnabled
        End Get
        Set(ByVal value As Boolean)
            _SeparateEnabled = value
        End Set
    End Property
    Public Property SeparatesWidth() As Integer
        Get
            Return _SeparatesWidth
        End Get
        Set(ByVal value As Integer)
            _SeparatesWidth = value
        End Set
    End Property
    Public Property DrawRectangleInSelectedItem() As Boolean
        Get
            Return _DrawRectangleInSelectedItem
        End Get
        Set(ByVal Value As Boolean)
            _DrawRectangleInSelectedItem = Value
        End Set
    End Property
    Public Property ColorMarkInCheckBox() As Color
        Get
            Return _ColorMarkInCheckBox
        End Get
        Set(ByVal Value As Color)
            _ColorMarkInCheckBox = Value
        End Set
    End Property
    Public Property ColorBorderSelectedItem() As Color
        Get
            Return _ColorBorderSelectedItem
        End Get
        Set(ByVal Value As Color)
            _ColorBorderSelectedItem = Value
        End Set
    End Property
    Public Property Cursor() As System.Windows.Forms.Cursor
        Get
            Return _Cursor
        End Get
        Set(ByVal Value As System.Windows.Forms.Cursor)
            _Cursor = Value
            ' Also updates an open window immediately.
            If Not PW Is Nothing Then
                PW.Cursor = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The height of an item's row: a separator takes its line and the space around it.
    ''' </summary>
    Friend Function RowHeight(ByVal Item As MenuItem) As Integer
        ' Any item whose text is exactly "-" is a separator and ignores its own _Height; a
        ' separator height of 3 with a space of 2 gives 3 + 2*2 = 7.
        If Item._Text = "-" Then Return _Separate._Height + _Separate._SpaceHeight * 2
        ' A negative height, which MenuItem starts at as -1, falls back to the collection default;
        ' a height of 0 is returned as is.
        If Item._Height < 0 Then Return _MIs._DefaultHeight
        Return Item._Height
    End Function

    ''' <summary>
    ''' Records the focused item here and in MenuItem's Shared fields, which MenuItem.IsFocused
    ''' compares against; only one index and one menu are held at a time across all menus.
    ''' </summary>
    Friend Sub OnFocused(ByVal e As MenuItem)
        _SelectedItem = e
        MenuItem.CM = Me
        MenuItem.IsFocusedIndex = e._Index
        RaiseEvent FocusableItem(Me, e)
    End Sub
    ''' <summary>
    ''' The same bookkeeping for selection, read back by MenuItem.IsSelected.
    ''' </summary>
    Friend Sub OnSelect(ByVal e As MenuItem)
        _SelectedItem = e
        MenuItem.CM = Me
        MenuItem.IsSelectedIndex = e._Index
        RaiseEvent SelectedItem(Me, e)
    End Sub
    Friend Sub OnOwnerDraw(ByVal e As OwnerDraw)
        RaiseEvent OwnerDraw(Me, e)
    End Sub
    Friend Sub OnPopupClose()
        RaiseEvent PopupClose(Me, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Raises the Shared event, so every constructed ContextMenu runs Close, not only this one.
    ''' </summary>
    Friend Sub OnResetFirstShowWindow()
        RaiseEvent ResetFirstShowWindow()
    End Sub
    ''' <summary>
    ''' Resets the menu and then each item to a fixed flat look, overwriting any earlier per-item
    ''' colours, fonts and heights.
    ''' </summary>
    Public Sub SetVisualStudioMenuStyle()
        _Title._Enabled = False
        _DrawRectangleInSelectedItem = False
        _MIaCBP._BackColor = SystemColors.Control
        _MIaCBP._Enabled = True
        _MIaCBP._DrawRectangleUnderImages = False
        _MIaCBP._DrawType = MenuImagesAndCheckBoxsPlace.DrawTypeEnum.AtPresenceImageAndWhithOutChildren
        _MIaCBP._Width = 28
        _GlobalBackColor = Color.White
        _MIaCBP._OwnerDraw = False
        _MIs._OwnerDraw = False
        _Separate._Color = Color.DarkGray
        _Separate._OwnerDraw = False
        _Separate._Height = 3
        _Flag._OwnerDraw = False
        _BorderColor = Color.Black
        _MIs._AllItemsBackColor = Color.Transparent
        _SeparateEnabled = False
        _StepOnBorder = 2
        _OffsetPositionChildrenMenu = -2
        _DelayShowHideChildrenMenu = 500
        _MIaCBP._DefaultFillColorRectangleUnderCheckBox = Color.Blue
        Dim _MenuItem As MenuItem
        ' Holds each item's own Cursor object, so the writes below change the item itself; setting
        ' it to Nothing afterwards only drops the local reference. It shadows this class's _Cursor
        ' field.
        Dim _Cursor As sydarioContextMenu.Cursor
        For Each _MenuItem In _MIs.Items
            With _MenuItem
                ._TextAlignment = ContentAlignment.MiddleLeft
                ._TextColor = Color.Black
                ._FillColorRectangleUnderImageOrCheckBox = Color.FromArgb(50, Color.Blue)
                ' Each item gets its own new Font instance.
                ._Font = New Font("Arial", 8.0F)
                ._Height = 23
                _Cursor = ._Cursor
                _Cursor._BorderColor = Color.Transparent
                _Cursor._AlphaFillColor = _DefaultCursorAlphaFillColor
                _Cursor._BorderColor = Color.Blue
                _Cursor._Color = Color.Blue
                _Cursor._FlagColor = Color.Black
                _Cursor._OwnerDraw = False
                _Cursor._ShotcutColor = Color.Black
                _Cursor._TextColor = Color.Black : _Cursor = Nothing
            End With
        Next
    End Sub
    ''' <summary>
    ''' Pushes the menu's default alpha into every item's cursor, overwriting any per-item values.
    ''' </summary>
    Public Sub SetAllDefaultCursorAlphaFillColor()
        SetAllDefaultCursorAlphaFillColor(_DefaultCursorAlphaFillColor)
    End Sub
    Public Sub SetAllDefaultCursorAlphaFillColor(ByVal Alpha As Byte)
        Dim _MenuItem As MenuItem
        For Each _MenuItem In _MIs._Items
            _MenuItem._Cursor._AlphaFillColor = Alpha
        Next
    End Sub
    Public Property GlobalBackColor() As Color
        Get
            Return _GlobalBackColor
        End Get
        Set(ByVal value As Color)
            _GlobalBackColor = value
        End Set
    End Property
    Public ReadOnly Property IsShow() As Boolean
        Get
            Return _IsShow
        End Get
    End Property
    ''' <summary>
    ''' Does nothing when no window is open, so a second call has no effect.
    ''' </summary>
    Public Sub Close()
        If Not PW Is Nothing Then
            ' Child popups are destroyed first, while this window still exists.
            PW.DestroyAllChildPopup(True)
            PW.Dispose()
            PW = Nothing
            ' Assigning Nothing to an Integer stores 0.
            PWWidth = Nothing
            _IsShow = False
            saveParentHandle = IntPtr.Zero
        End If
    End Sub
End Class
End Namespace
