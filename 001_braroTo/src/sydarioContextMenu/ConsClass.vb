Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Namespace sydarioContextMenu

#Region "CLASS AllItems"

  ''' <summary>
  ''' Holds the menu-wide defaults for items and reaches back into the owning ContextMenu for the
  ''' selection and the flag colour. Defaults are copied into an item when it is created. Changing a
  ''' default later leaves existing items alone until one of the SetAllDefault methods runs.
  ''' </summary>
  Public Class MenuItems

#Region "FIELDS"

    '######################################
    '#                                    #
    '#            DECLARE FIELDS          #
    '#                                    #
    '######################################
    Friend _DefaultBackColor As Color
    Friend _AllItemsBackColor As Color
    Friend _DefaultCursorFillColor As Color
    Friend _DefaultTextColor As Color
    Friend _OwnerDraw As Boolean
    Friend refCM As ContextMenu
    Friend _Items As MenuItemsCollection
    Friend _DefaultFont As Font
    Friend _DefaultHeight As Integer
    Friend _FixedWidth As Integer
    Friend _AddedWidth As Integer
    Friend _TextOffsetX As Integer
    Friend _DefaultTextAlignment As Drawing.ContentAlignment
#End Region

#Region "CONSTRUCTOR"

    '######################################
    '#                                    #
    '#          PUBLIC CONSTRUCTOR        #
    '#                                    #
    '######################################
    Friend Sub New(ByVal CM As ContextMenu)
      ' The ContextMenu is needed first because the collection and the cursor colour below both
      ' read from it.
      refCM = CM
      _Items = New MenuItemsCollection(CM)
      _DefaultBackColor = Color.White
      _DefaultHeight = 20
      ' Every item built from the defaults receives this same Font instance, not a copy.
      _DefaultFont = New Font("Arial", 8)
      ' The alpha comes from the menu, so CM._DefaultCursorAlphaFillColor must already hold its
      ' value when this constructor runs. For example, an alpha of 80 gives blue at about 31%
      ' opacity (80 / 255).
      _DefaultCursorFillColor = Color.FromArgb(CM._DefaultCursorAlphaFillColor, Color.Blue)
      _DefaultTextColor = Color.Black
      _DefaultTextAlignment = Drawing.ContentAlignment.MiddleLeft
    End Sub

#End Region

#Region "PROPERTIES"

    '############################
    '#                          #
    '#    SHARED PROPERTIES     #
    '#                          #
    '############################
    Public Property DefaultBackColor() As Color
      Get
        Return _DefaultBackColor
      End Get
      Set(ByVal Value As Color)
        _DefaultBackColor = Value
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
    Public ReadOnly Property Items() As MenuItemsCollection
      Get
        Return _Items
      End Get
    End Property
    Public Property DefaultFont() As Font
      Get
        Return _DefaultFont
      End Get
      Set(ByVal Value As Font)
        _DefaultFont = Value
      End Set
    End Property
    Public Property DefaultHeight() As Integer
      Get
        Return _DefaultHeight
      End Get
      Set(ByVal Value As Integer)
        _DefaultHeight = Value
      End Set
    End Property
    Public Property DefaultCursorFillColor() As Color
      Get
        Return _DefaultCursorFillColor
      End Get
      Set(ByVal Value As Color)
        _DefaultCursorFillColor = Value
      End Set
    End Property
    Public Property DefaultTextColor() As Color
      Get
        Return _DefaultTextColor
      End Get
      Set(ByVal Value As Color)
        _DefaultTextColor = Value
      End Set
    End Property

#End Region

#Region "METHODS"

    '############################
    '#                          #
    '#    SHARED METHODS        #
    '#                          #
    '############################
    Public Sub SetAllDefaultFont()
      ' The parameterless SetAllDefault overloads push the current default onto every item already
      ' in the collection.
      SetAllDefaultFont(_DefaultFont)
    End Sub
    Public Sub SetAllDefaultFont(ByVal Font As Font)
      ' ### NOTE ###
      ' * Change All Default Font Items of MenuCollection*
      Dim MI As MenuItem
      ' Only items present now are changed, and an empty collection does nothing. The item field
      ' is written directly, not through the item's Font property.
      For Each MI In _Items
        MI._Font = Font
      Next
    End Sub
    Public Sub SetAllDefaultHeight()
      SetAllDefaultHeight(_DefaultHeight)
    End Sub
    Public Sub SetAllDefaultHeight(ByVal Height As Integer)
      ' ### NOTE ###
      ' * Change All Default Height Items of MenuCollection*
      Dim MI As MenuItem
      For Each MI In _Items
        MI._Height = Height
      Next
    End Sub
    Public Sub SetAllDefaultCursorFillColor()
      SetAllDefaultCursorFillColor(_DefaultCursorFillColor)
    End Sub
    Public Sub SetAllDefaultCursorFillColor(ByVal Color As Color)
      ' ### NOTE ###
      ' * Change All Default Color Items of MenuCollection*
      Dim MI As MenuItem
      For Each MI In _Items
        MI._Cursor._Color = Color
      Next
    End Sub
    Public Sub SetAllDefaultTextColor()
      SetAllDefaultTextColor(_DefaultTextColor)
    End Sub
    Public Sub SetAllDefaultTextColor(ByVal Color As Color)
      ' ### NOTE ###
      ' * Change All Default Color Items of MenuCollection*
      Dim MI As MenuItem
      For Each MI In _Items
        MI._TextColor = Color
      Next
    End Sub
    Public Sub SetAllDefaultFlagColor()
      ' The default flag colour lives on the menu's flag object, not in this class.
      SetAllDefaultFlagColor(refCM._Flag._Color)
    End Sub
    Public Sub SetAllDefaultFlagColor(ByVal Color As Color)
      ' ### NOTE ###
      ' * Change All Default Flag Color Items of MenuCollection*
      Dim MI As MenuItem
      For Each MI In _Items
        ' Only the cursor flag colour of each item is touched.
        MI._Cursor._FlagColor = Color
      Next
    End Sub
    Public Sub SetAllDefaultBackColor()
      SetAllDefaultBackColor(_DefaultBackColor)
    End Sub
    Public Sub SetAllDefaultBackColor(ByVal Color As Color)
      ' ### NOTE ###
      ' * Change All Default BackColor Items of MenuCollection*
      Dim MI As MenuItem
      For Each MI In _Items
        MI._BackColor = Color
      Next
    End Sub

#End Region

#Region "OTHER MEMBERS"

    ''' <summary>
    ''' Nothing is stored here; this reads and writes the owning menu's selection.
    ''' </summary>
    Public Property SelectedItem() As MenuItem
      Get
        Return refCM._SelectedItem
      End Get
      Set(ByVal Value As MenuItem)
        refCM._SelectedItem = Value
      End Set
    End Property
    Public Property AllItemsBackColor() As Color
      Get
        Return _AllItemsBackColor
      End Get
      Set(ByVal Value As Color)
        _AllItemsBackColor = Value
      End Set
    End Property

    Public Property DefaulTextAlignment() As Drawing.ContentAlignment
      Get
        Return _DefaultTextAlignment
      End Get
      Set(ByVal Value As Drawing.ContentAlignment)
        _DefaultTextAlignment = Value
      End Set
    End Property
    Public Sub SetAllDefaultTextAlignment()
      SetAllDefaultTextAlignment(_DefaultTextAlignment)
    End Sub
    Public Sub SetAllDefaultTextAlignment(ByVal TextAlignment As Drawing.ContentAlignment)
      ' ### NOTE ###
      ' * Change All Default TextAlignment Items of MenuCollection*
      Dim MI As MenuItem
      For Each MI In _Items
        MI._TextAlignment = TextAlignment
      Next
    End Sub

    Public Property AddedWidth() As Integer
      Get
        Return _AddedWidth
      End Get
      Set(ByVal Value As Integer)
        _AddedWidth = Value
      End Set
    End Property

    Public Property FixedWidth() As Integer
      Get
        Return _FixedWidth
      End Get
      Set(ByVal Value As Integer)
        _FixedWidth = Value
      End Set
    End Property
    Public Property TextOffsetX() As Integer
      Get
        Return _TextOffsetX
      End Get
      Set(ByVal Value As Integer)
        _TextOffsetX = Value
      End Set
    End Property
#End Region
  End Class

#End Region ' CLASS AllItems

#Region "CLASS AllItemsCollection"

  ''' <summary>
  ''' Ordered list of MenuItem objects for one ContextMenu. There is no duplicate check, so the same
  ''' instance can be added more than once.
  ''' </summary>
  Public Class MenuItemsCollection
    Implements IEnumerable
    ' ### NOTE ###
    ' * MenuItems Collection Class*
#Region "METHODS"

    '############################
    '#                          #
    '#    PRIVATE FIELDS        #
    '#                          #
    '############################
    Private ColMI As ArrayList
    Private refCM As ContextMenu
    '############################
    '#                          #
    '#    PUBLIC CONSTRUCTOR    #
    '#                          #
    '############################
    Friend Sub New(ByVal CM As ContextMenu)
      refCM = CM
      ColMI = New ArrayList
    End Sub
    '############################
    '#                          #
    '#    ADD METHODS           #
    '#                          #
    '############################
    Public Sub Add(ByVal Text As String)
      ' The text overloads start from GetItemDefault and go straight to AddNow, so they skip the
      ' Transparent-to-default substitution done by Add(MenuItem).
      Dim MI As MenuItem
      MI = GetItemDefault()
      MI._Text = Text
      AddNow(MI)
    End Sub
    Public Sub Add(ByVal Text As String, ByVal OnClick As EventHandler)
      Dim MI As MenuItem
      MI = GetItemDefault()
      MI._Text = Text
      MI.OnClick = OnClick
      AddNow(MI)
    End Sub
    Public Sub Add(ByVal Text As String, ByVal Image As Image)
      Dim MI As MenuItem
      MI = GetItemDefault()
      MI._Text = Text
      MI._Image = Image
      AddNow(MI)
    End Sub
    Public Sub Add(ByVal Text As String, ByVal Image As Image, ByVal OnClick As EventHandler)
      Dim MI As MenuItem
      MI = GetItemDefault()
      MI._Text = Text
      MI._Image = Image
      MI.OnClick = OnClick
      AddNow(MI)
    End Sub
    Public Sub Add(ByVal Text As String, ByVal Checked As Boolean)
      Dim MI As MenuItem
      MI = GetItemDefault()
      MI._Text = Text
      ' Any Boolean overload makes the item checkable, even when Checked is False.
      MI._Checkable = True
      MI._Checked = Checked
      AddNow(MI)
    End Sub
    Public Sub Add(ByVal Text As String, ByVal Checked As Boolean, ByVal OnClick As EventHandler)
      Dim MI As MenuItem
      MI = GetItemDefault()
      MI._Text = Text
      MI._Checkable = True
      MI._Checked = Checked
      MI.OnClick = OnClick
      AddNow(MI)
    End Sub
    ''' <summary>
    ''' Fills in unset values before adding. A negative height, a Transparent colour or a missing
    ''' font means the menu default is used. A height of 0 is kept as given.
    ''' </summary>
    Public Sub Add(ByVal MenuItem As MenuItem)
      ' ### NOTE ###
      ' * Add Item at the Collection*

      If MenuItem.Height < 0 Then
        MenuItem.Height = refCM.MenuItems.DefaultHeight
      End If

      ' *** Assign Color at MenuItem
      ' ### NOTE ###
      ' * If MenuItem.TextColor = Transparent So use the Default TextColor
      ' * else use Custom MenuItem.TextColor
      If MenuItem.TextColor.Equals(Color.Transparent) Then
        MenuItem.TextColor = refCM.MenuItems.DefaultTextColor
      End If
      ' *** Cursor Fill Color 
      ' ### NOTE ###
      ' * If MenuItem.Cursor.Color = Transparent So use the Default MenuItem CursorFillColor.
      If MenuItem.Cursor.Color.Equals(Color.Transparent) Then
        MenuItem.Cursor.Color = refCM.MenuItems.DefaultCursorFillColor
      End If
      If MenuItem.Font Is Nothing Then
        MenuItem.Font = refCM.MenuItems.DefaultFont
      End If
      ' ### NOTE ###
      ' * Set the flicekring factor it the hot Fill Color.
      If MenuItem.Cursor.AlphaFillColor = Nothing Then
        ' This is compared with Nothing, so the type's default value also counts as unset.
        MenuItem.Cursor.AlphaFillColor = refCM.DefaultCursorAlphFillColor
      End If
      ' *** Cursor Border Color 
      ' ### NOTE ###
      ' * If MenuItem.Cursor.BorderColor = Transparent So use the opaque Cursor.Color.
      If MenuItem.Cursor.BorderColor.Equals(Color.Transparent) Then
        ' This must follow the cursor colour substitution above, so the border derives from the
        ' final cursor colour. The alpha is forced to 255: a cursor colour of (60,0,0,255) gives a
        ' border of (255,0,0,255).
        MenuItem.Cursor.BorderColor = Color.FromArgb(255, MenuItem.Cursor.Color)
      End If

      AddNow(MenuItem)
    End Sub
    ''' <summary>
    ''' Common last step for every Add overload. Only a Transparent fill under the image or check
    ''' box is replaced: checkable items get the check box default, all others get the image
    ''' default.
    ''' </summary>
    Private Sub AddNow(ByVal MenuItem As MenuItem)

      ' ### NOTE ###
      ' * Set the ImageBack Color
      '   if is gived Transparent
      If MenuItem.FillColorRectangleUnderImageOrCheckBox.Equals(Color.Transparent) Then
        ' ### NOTE ###
        ' * Check if the type
        If MenuItem.Checkable Then
          ' ### NOTE ###
          ' * Set the ImageBack Color
          '   whit Default Color for CheckBox
          MenuItem.FillColorRectangleUnderImageOrCheckBox = refCM._MIaCBP.DefaultFillColorRectangleUnderCheckBox

        Else
          ' ### NOTE ###
          ' * Set the ImageBack Color
          '   whit Default Color for Image
          MenuItem.FillColorRectangleUnderImageOrCheckBox = refCM._MIaCBP.DefaultFillColorRectangleUnderImage

        End If
        ' The -1 indices are set only inside this branch. An item arriving with its own fill
        ' colour keeps the index values it already had.
        MenuItem.IsFocusedIndex = -1
        MenuItem.IsSelectedIndex = -1
      End If
      ' ### NOTE ###
      ' * Add new MenuItem to MenuItems Collection
      ColMI.Add(MenuItem)
    End Sub
    ''' <summary>
    ''' Snapshot of the current defaults. Colours are copied as values, while Font is a shared
    ''' reference. The cursor shortcut, text and border colours are fixed here rather than taken
    ''' from the defaults.
    ''' </summary>
    Private Function GetItemDefault() As MenuItem
      Dim MI As New MenuItem
      With MI
        ' ### NOTE ###
        ' * Defautl Value of MenuItem

        ' *** MAIN PROPERTIES
        ._Enabled = True
        ._Visible = True
        ._Font = refCM._MIs._DefaultFont
        ._Height = refCM._MIs._DefaultHeight
        ._BackColor = refCM._MIs._DefaultBackColor
        ._TextAlignment = refCM._MIs._DefaultTextAlignment
        ._TextColor = refCM._MIs._DefaultTextColor
        ' Transparent marks the fill as unset, so AddNow picks the image or check box default.
        ._FillColorRectangleUnderImageOrCheckBox = Color.Transparent
        '   *** CURSOR
        ._Cursor._AlphaFillColor = refCM._DefaultCursorAlphaFillColor
        ._Cursor._Color = refCM._MIs._DefaultCursorFillColor
        ._Cursor._FlagColor = refCM._Flag._DefaultSelectedColor
        ._Cursor._ShotcutColor = Color.Black
        ._Cursor._TextColor = Color.Black
        ._Cursor._BorderColor = Color.Blue

      End With
      Return MI
    End Function

#End Region

#Region "PROPERTIES"

    '############################
    '#                          #
    '#    PUBLIC DEFAULT PPTY   #
    '#                          #
    '############################
    Default Public ReadOnly Property Item(ByVal Index As Integer) As MenuItem
      Get
        ' Every indexed read stamps the item's position and owner. Items reached through For Each
        ' are not stamped, and Insert and RemoveAt do not renumber items, so _Index is current
        ' only after an indexed read. An out-of-range index throws ArgumentOutOfRangeException
        ' from ArrayList.
        Item = CType(ColMI(Index), MenuItem)
        Item._Index = Index
        Item.compCM = refCM
      End Get
    End Property

#End Region

#Region "IMPLEMENT INTERFACE"

    '#########################################
    '#                                       #
    '#     IMPLEMENT INTERFACE IENUMERABLE   #
    '#                                       #
    '#########################################
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      ' This enumerates the underlying ArrayList, so changing the collection during For Each
      ' throws InvalidOperationException.
      Return ColMI.GetEnumerator
    End Function
#End Region

#Region "PROPERTIES"

    Public ReadOnly Property Count() As Integer
      Get
        Return ColMI.Count
      End Get
    End Property

    ''' <summary>
    ''' Inserts the item as given, with none of the default filling or index reset that Add
    ''' performs.
    ''' </summary>
    Public Sub Insert(ByVal Index As Integer, ByVal MenuItem As MenuItem)
      ColMI.Insert(Index, MenuItem)
    End Sub


    Public Sub RemoveAt(ByVal Index As Integer)
      ColMI.RemoveAt(Index)
    End Sub

    Public Sub Clear()
      ColMI.Clear()
    End Sub
#End Region

  End Class

#End Region ' CLASS AllItemsCollection

#Region "CLASS OwnerDraw"

  ''' <summary>
  ''' Arguments handed to owner-draw code: the drawing surface, bounds and item for one pass, and
  ''' which part is being drawn. Only Brush and BaseDraw can be set from outside the assembly.
  ''' </summary>
  Public Class OwnerDraw
#Region "FIELDS"

    '######################################
    '#                                    #
    '#         DECLARE FIELDS             #
    '#                                    #
    '######################################
    Friend _Graphics As Graphics
    Friend _Rectangle As Rectangle
    Friend _SelectedItem As MenuItem
    Friend _Item As MenuItem
    Friend _OwnerDrawType As OwnerDrawTypeEnum
    Friend _Index As Integer
    Friend _CursorIndex As Integer
    Friend _Brush As Brush
    Friend _IsFirstDraw As Boolean
    Friend _BaseDraw As Boolean
#End Region

#Region "PROPERTIES"
    Public ReadOnly Property Graphics() As Graphics
      ' ### NOTE ###
      ' * Graphics Property Get

      Get
        ' ### NOTE ###
        ' * Get graphics Object
        Return _Graphics
      End Get
    End Property
    Public ReadOnly Property Rectangle() As Rectangle
      ' ### NOTE ###
      ' * Bounds Property Get

      Get
        ' ### NOTE ###
        ' * Get rectangle Object
        Return _Rectangle
      End Get
    End Property
    Public ReadOnly Property Item() As MenuItem
      ' ### NOTE ###
      ' * CurrentItem Property Get

      Get
        ' ### NOTE ###
        ' * Get CurrentItem Object
        Return _Item
      End Get
    End Property
    Public ReadOnly Property CursorIndex() As Integer
      ' ### NOTE ###
      ' * CursorIndex Property Get
      Get
        ' ### NOTE ###
        ' * Get Cursor.CursorIndex property is 
        '   Cursor.CursorIndex
        Return _CursorIndex
      End Get
    End Property
    Public ReadOnly Property IsFirstDraw() As Boolean
      ' ### NOTE ###
      ' * IsFirstDraw Property Get
      Get
        ' ### NOTE ###
        ' * Get IsFirstDraw
        Return _IsFirstDraw
      End Get
    End Property

    Public ReadOnly Property SelectedItem() As MenuItem
      ' ### NOTE ###
      ' * SelectedItem Property Get

      Get
        ' ### NOTE ###
        ' * Get SelectedItem Object
        Return _SelectedItem
      End Get
    End Property
    Public ReadOnly Property OwnerDrawType() As OwnerDrawTypeEnum
      ' ### NOTE ###
      ' * OwnerDrawType Property Get

      Get
        ' ### NOTE ###
        ' * Get OwnerDrawType Object
        Return _OwnerDrawType
      End Get
    End Property
    Public Property Brush() As Brush
      ' ### NOTE ###
      ' * Brush Property Set/Get
      Get
        ' ### NOTE ###
        ' * Get Brush
        Return _Brush
      End Get
      Set(ByVal Value As Brush)
        ' ### NOTE ###
        ' * Set Brush
        _Brush = Value
      End Set
    End Property

    Public ReadOnly Property Index() As Integer
      ' ### NOTE ###
      ' * Index Property Get
      Get
        ' ### NOTE ###
        ' * Get Index
        Return _Index
      End Get
    End Property
    Public Property BaseDraw() As Boolean
      ' ### NOTE ###
      ' * BaseDraw Property Set/Get
      Get
        ' ### NOTE ###
        ' * Get BaseDraw
        Return _BaseDraw
      End Get
      Set(ByVal Value As Boolean)
        ' ### NOTE ###
        ' * Set BaseDraw
        _BaseDraw = Value
      End Set
    End Property
#End Region

#Region "ENUM"

    '######################################
    '#                                    #
    '#             DECLARE ENUM           #
    '#                                    #
    '######################################
    Public Enum OwnerDrawTypeEnum
      ''' <summary>
      ''' Identifies the part of the menu that a single owner-draw pass is painting.
      ''' </summary>
      CursorBackground
      CursorForeground
      MenuImagesAndCheckBoxsBackground
      MenuImagesAndCheckBoxsForeground
      MenuItemsBackground
      MenuItemsForeground
      TitleBackground
      TitleForeground
      Separator
      Flag
    End Enum
#End Region
  End Class ' End CLASS OwnerDraw

#End Region

#Region "CLASS PopupWindow"

  '######################################################
  '#                                                    #
  '#               INTERNAL CLASS PopupMenu             #
  '#                                                    #
  '######################################################
  Partial Friend Class PopupWindow
    Inherits Control

#Region "EVENTS"

    '######################################
    '#                                    #
    '#             SHARED EVENTS          #
    '#                                    #
    '######################################
    '  *Raise Event for PopupWindow class*
    Friend Delegate Sub RefreshCursorPositionEventHandler(ByVal Handle As IntPtr)
    ''' <summary>
    ''' Shared: every PopupWindow subscribes in its constructor, so one raise reaches every popup.
    ''' Each receives the handle of the popup that raised it.
    ''' </summary>
    Friend Shared Event RefreshCursorPosition As RefreshCursorPositionEventHandler
#End Region

#Region "FIELDS"

    '######################################
    '#                                    #
    '#    PRIVATE FILDS AND CONSTANTS     #
    '#                                    #
    '######################################
    ' ### NOTE ###
    ' * RectagleItem is par of the popup
    '   Menu that the Cursor have to Covere
    Private ODT As OwnerDraw.OwnerDrawTypeEnum
    Private InCursorRectangle As Rectangle
    Private SaveCursorRectangle As Rectangle
    Private CursorRectangle As Rectangle
    Private FlagRectangle As Rectangle
    Private FirstDraw As Boolean
    Private tempBool As Boolean
    Private tempSF As New Drawing.StringFormat
    Private ScanTimer As Timer
    Private ShowHideTimer As Timer
    Private _SelectedItem As MenuItem
    Private CursorIndex As Integer
    Private Center As Integer
    Private tempInt As Integer
    Private NextTopPos As Integer
    Private tempBrush As Brush
    Private tempRectangle As Rectangle
    Private OD As New OwnerDraw
    Private matrix As New Drawing2D.Matrix()
    Private tempRectF As RectangleF
    Private tempRectF2 As RectangleF
    Private MI As MenuItem
    Private tempPen As Pen
    Private tempPen2 As Pen
    Private tempPoints(2) As Point
    Private tempBitmap As Bitmap
    Private tempRect As Rectangle
#End Region

#Region "FIELDS INTERNAL"

    '######################################
    '#                                    #
    '#    INTERNAL FIELDS                 #
    '#                                    #
    '######################################
    Friend tempCM As ContextMenu
    ''' <summary>
    ''' Child menu waiting to be opened by ShowChildPopup.
    ''' </summary>
    Friend ShowCM As ContextMenu
    ''' <summary>
    ''' Child menu currently open from this popup, or Nothing when there is none.
    ''' DestroyAllChildPopup starts its walk here.
    ''' </summary>
    Friend refCM As ContextMenu
    Friend ShowCMIndex As Integer
    ''' <summary>
    ''' Compared with ShowCMIndex to decide whether the timer reopens a child.
    ''' </summary>
    Friend tempShowCMIndex As Integer
    ''' <summary>
    ''' Cursor rectangle recorded when the current child was opened.
    ''' </summary>
    Friend saveShowCMRectangle As Rectangle
#End Region

#Region "METHODS"

    '######################################
    '#                                    #
    '#        PUBLIC CONSTRUCTOR          #
    '#                                    #
    '######################################
    Friend Sub New(ByVal CM As ContextMenu)

      '  Not allow the Erease Background
      Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
      ' With AllPaintingInWmPaint and UserPaint, the background erase is skipped and all drawing
      ' happens in the paint pass. Double buffering composes that drawing off screen, so repaints
      ' don't flicker.
      Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
      Me.SetStyle(ControlStyles.UserPaint, True)
      refCM = CM
      ShowHideTimer = New Timer
      AddHandler ShowHideTimer.Tick, AddressOf Me.ShowHideTimer_Elapsed
      ScanTimer = New Timer
      ScanTimer.Interval = 50
      AddHandler ScanTimer.Tick, AddressOf Me.ScanTimer_Elapsed
      AddHandler RefreshCursorPosition, AddressOf Me.RefreshCursorPosition_Event
    End Sub
#End Region

#Region "OVERRIDES"

    '######################################
    '#                                    #
    '#        OVERRIDED FUNTEIONS         #
    '#                                    #
    '######################################
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
      Get
        ' ### NOTE ### 
        ' - Reveal the CreateParams property in the constructor of a class
        '  derived from Form or Control.  As per documentation you should
        '  call MyBase.CreateParams and add your extended style to the return
        '  value
        Const WS_EX_TOPMOST As Integer = &H8
        ' The two extended bits don't overlap, so adding them equals a bitwise Or: &H8 + &H80 =
        ' &H88. Topmost keeps the popup above other windows, and tool window keeps it off the
        ' taskbar.
        Const WS_EX_TOOLWINDOW As Integer = &H80
        Dim cp As CreateParams
        cp = MyBase.CreateParams
        ' ### NOTE ###
        '  Assigne a Win32 style Caption for debug.
        cp.Caption = "sydarioContextMenu(PopupWindow)"
        ' ### NOTE ###  WS_POPUP (Window style) 
        cp.Style = Win32.WindowStyles.wsPopUp Or (cp.Style And Win32.WindowStyles.wsVisible)
        ' ### NOTE ###  (WS_EX_TOPMOST (Extendend style) - WS_EX_TOOLWINDOW (Extended style))
        '  Note that WS_CHILD if excluded by the popupstyle. 
        cp.ExStyle = WS_EX_TOPMOST + WS_EX_TOOLWINDOW
        ' Of the base style only WS_VISIBLE is kept next to WS_POPUP.
        Return cp
      End Get
    End Property

    ''' <summary>
    ''' Answering WM_MOUSEACTIVATE with MA_NOACTIVATE keeps the window under the menu active while
    ''' the popup is clicked. That message is not forwarded to the base handler.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
      'Constant valued derived from the Windows type library.
      'See the SDK documentation for more information.
      Const WM_MOUSEACTIVATE As Int32 = &H21
      Const MA_NOACTIVATE As Int32 = 3
      'Intercepts WM_MOUSEACTIVATE Message
      Select Case m.Msg

        Case WM_MOUSEACTIVATE
          ' ### NOTE ###
          '  The popup doesn't get activated
          '  When the mouse is clicked on it!
          m.Result = New IntPtr(MA_NOACTIVATE)

        Case Else
          ' ### NOTE ###
          '  Process all other messages. 
          MyBase.WndProc(m)
      End Select
    End Sub
#End Region

#Region "METHODS PRIVATE"

    '######################################
    '#                                    #
    '#         PRIVATE ONLY METHOD        #
    '#                                    #
    '######################################
    Private Sub ShowHideTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.EventArgs)
      ' One-shot: the timer is stopped before acting, so each arming yields a single show or hide.
      ShowHideTimer.Enabled = False
      If ShowCM Is Nothing Then
        ShowChildPopup()
      Else
        ' This hides, but does not dispose, the open child chain. If the pending index equals the
        ' one already shown, nothing is reopened and the child stays closed.
        DestroyAllChildPopup(False)
        If tempShowCMIndex <> ShowCMIndex Then
          ShowChildPopup()
        End If
      End If
    End Sub
    Private Sub ShowChildPopup()
      ' The timer can still fire after this popup was disposed.
      If Me.IsDisposed Then
        Exit Sub
      End If
      ' Records which child is open and the cursor row it was opened from.
      saveShowCMRectangle = CursorRectangle
      ShowCM = tempCM
      ' PWWidth becomes this popup's width plus the child offset on both sides, for example 150 +
      ' 2 * 4 = 158. The child opens offset pixels to the right of this popup's right edge. Its
      ' top is the screen Y of the cursor row minus the child's border step minus one, so a row at
      ' 300 with a step of 2 gives 297.
      ShowCMIndex = tempShowCMIndex
      ' *** Width
      braroTo.sydarioContextMenu.ContextMenu.PWWidth = (Me.Width + _
             braroTo.sydarioContextMenu.ContextMenu._OffsetPositionChildrenMenu * 2)
      ' *** Position
      tempCM.Show(Me, New Point(Me.Left + Me.Width + _
      braroTo.sydarioContextMenu.ContextMenu._OffsetPositionChildrenMenu, Me.PointToScreen(New Point(0, CursorRectangle.Top)).Y - tempCM._StepOnBorder - 1))
    End Sub
    ''' <summary>
    ''' Closes every menu in the chain that starts at ShowCM, following each popup's own ShowCM.
    ''' True disposes each popup window; False only hides it. Each closed menu raises OnPopupClose
    ''' and is marked not shown. The walk stops at the first menu that has no popup window.
    ''' </summary>
    Friend Sub DestroyAllChildPopup(ByVal DestroyWindow As Boolean)
      Dim ParentCM As ContextMenu
      ' ### NOTE ###
      '  Smart Procesing foreach Popup Window
      '  that could be hide or destroy( not if
      '  the PopupWindow is the CustomMenu.PopupWindow)
      Dim tempPos As ContextMenu
      tempPos = ShowCM
      ' ### NOTE
      '  While is possible Hide The Popup Menu
      Do While Not tempPos Is Nothing
        ' ### NOTE
        '  Verify if the popup window is shown
        If Not tempPos.PW Is Nothing Then
          ' ### NOTE
          '  Record the parent tempPos
          ParentCM = tempPos.PW.ShowCM
          If DestroyWindow Then
            ' This is cleared only after the next menu was read into ParentCM. Reading it
            ' afterwards would end the walk here.
            tempPos.PW.ShowCM = Nothing
            ' ### NOTE
            '  If is in HideMode and destroy the
            '  the Popup window, remove from
            '  childs succ
            tempPos.PW.Dispose()
          Else 'Else if is in HideMode hide
            tempPos.PW.Hide()

          End If
          ' ### NOTE
          '  The Popup is close so raise the OnPopupClose
          '  event
          tempPos.OnPopupClose()
          tempPos._IsShow = False
        Else
          ParentCM = Nothing
        End If
        ' ### NOTE
        '  Assign to the temp Popup menu, the current
        '  Popup menu's parent Popup menu
        tempPos = ParentCM
      Loop
      ' Applies to this popup itself, even when the chain was empty.
      ShowCM = Nothing
    End Sub
    ''' <summary>
    ''' Polls for a click outside the popups so the whole menu can be closed.
    ''' </summary>
    Private Sub ScanTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.EventArgs)

      ' ### NOTE
      '  Verify the value of the Popup Window 
      If Me.IsDisposed OrElse Not Me.IsHandleCreated Then
        ' ### NOTE
        '  the Popup menu is disposed so stop the timers 
        ScanTimer.Enabled = False
        Exit Sub
      End If
      ' ### NOTE
      '  If the Timer is disable tempraly
      '  return 
      If braroTo.sydarioContextMenu.ContextMenu.BlockedHideMenu Then Exit Sub
      ' ### NOTE
      '  If the cursor is inner the Popup Window
      '  Return
      If Me.ClientRectangle.Contains(Me.PointToClient(MousePosition)) Then Exit Sub
      ' Only exactly Left or exactly Right counts. Both buttons together, or the middle button,
      ' leave the menu open.
      If MouseButtons = MouseButtons.Left OrElse _
         MouseButtons = MouseButtons.Right Then
        ' ### NOTE
        '  Hide the Popup Menu because cursor
        '  if outside the popup menu
        ShowHideTimer.Enabled = False
        ' Teardown order: children are disposed and shared state is reset before the menu raises
        ' its events, and this popup is hidden and disposed last.
        braroTo.sydarioContextMenu.ContextMenu.saveParentHandle = IntPtr.Zero
        DestroyAllChildPopup(True)
        braroTo.sydarioContextMenu.ContextMenu.PWWidth = Nothing
        refCM.OnResetFirstShowWindow()
        refCM.OnPopupClose()
        Me.Hide()
        Me.Dispose()
        ' Set after Dispose, because the field belongs to the menu, not to this window.
        refCM._IsShow = False

      End If
    End Sub
    Private Sub PopupWindow_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
      ' ### NOTE ###
      ' *BlockedHideMenu should be true for assure
      ' *the visibility of Popup Menu
      ' *If this Control is MouseEnter
      RaiseEvent RefreshCursorPosition(Me.Handle)
      ' Set after the event is raised, so its handlers still see the previous value.
      braroTo.sydarioContextMenu.ContextMenu.BlockedHideMenu = True
    End Sub
    ''' <summary>
    ''' A release with any button only updates BlockedHideMenu. A left release on an enabled item
    ''' that is not "-" and has no _ParentMenu closes the menu tree, then runs the click.
    ''' </summary>
    Private Sub PopupWindow_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
      If Not Me.IsDisposed Then
        ' ### NOTE ###
        '  Verify the MouseDown Value 
        If _SelectedItem Is Nothing Then Exit Sub
        If Not _SelectedItem Is Nothing Then
          ' ### NOTE ###
          ' *BlockedHideMenu should be true for assure
          ' *If is Disabled
          ' *If is a MDI Child Document Icon
          If Not _SelectedItem._ParentMenu Is Nothing OrElse Not _SelectedItem._Enabled Then
            ' Items with a _ParentMenu, disabled items and "-" separators keep the menu open.
            braroTo.sydarioContextMenu.ContextMenu.BlockedHideMenu = True
          ElseIf _SelectedItem._Text = "-" Then
            braroTo.sydarioContextMenu.ContextMenu.BlockedHideMenu = True
          Else
            braroTo.sydarioContextMenu.ContextMenu.BlockedHideMenu = False
          End If
        End If
        ' ### NOTE
        '  Verify the mouse button
        If Not e.Button = MouseButtons.Left Then Exit Sub
        If Not _SelectedItem Is Nothing Then
          ' ### NOTE
          '  Verify if no enabled
          '  it's only one separator
          '  Mask -
          '  it's not a Document icon
          If _SelectedItem._Enabled AndAlso _SelectedItem._ParentMenu Is Nothing AndAlso Not _SelectedItem._Text = "-" Then
            ShowHideTimer.Enabled = False
            ' The click handler sees the toggled value.
            If _SelectedItem._Checkable Then _SelectedItem._Checked = Not _SelectedItem._Checked
            ' ### NOTE
            '  Control if is the subpopup from the MouseDown Item
            If Not braroTo.sydarioContextMenu.ContextMenu.saveParentHandle.Equals(Me.Handle) Then
              ' A press that began in another popup restarts the teardown from the menu saved at
              ' press time.
              ShowCM = braroTo.sydarioContextMenu.ContextMenu.saveParentCM
            End If
            braroTo.sydarioContextMenu.ContextMenu.saveParentHandle = IntPtr.Zero
            DestroyAllChildPopup(True)
            braroTo.sydarioContextMenu.ContextMenu.PWWidth = Nothing
            ' This popup is disposed before the click handler, OnSelect and OnPopupClose run, so
            ' those callbacks find it already gone.
            Me.Dispose()
            refCM.OnResetFirstShowWindow()
            ' The handler receives the owning menu, not this popup.
            _SelectedItem.OnClickNow(refCM)
            refCM.OnSelect(_SelectedItem)
            refCM.OnPopupClose()
            refCM._IsShow = False

          End If
        End If
      End If
    End Sub
#End Region

  End Class ' END CLASS POPUPWINDOW

#End Region

#Region "CLASS SEPARATOR"

  '######################################
  '#                                    #
  '#        CLASS Separator             #
  '#                                    #
  '######################################
  Public Class Separator
#Region "FIELDS"

    '######################################
    '#                                    #
    '#         DECLARE FIELDS             #
    '#                                    #
    '######################################
    Friend _Color As Color
    Friend _Height As Integer
    Friend _SpaceHeight As Integer
    Friend _CutWidth As Integer
    Friend _OwnerDraw As Boolean
#End Region

#Region "CONSTRUCTOR"

    '######################################
    '#                                    #
    '#        PUBLIC CONSTRUCTOR          #
    '#                                    #
    '######################################
    Public Sub New()
      ' Defaults: a 1 px DarkGray line, 3 px of spacing and a cut width of 1.
      _Color = Color.DarkGray
      _Height = 1
      _SpaceHeight = 3
      _CutWidth = 1
    End Sub
#End Region

#Region "PROPERTIES"

    Public Property Color() As Color
      ' ### NOTE ###
      ' * Color Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get Color property is Color
        Return _Color
      End Get
      Set(ByVal Value As Color)
        ' ### NOTE ###
        ' * Set Color property
        _Color = Value
      End Set
    End Property
    Public Property Height() As Integer
      ' ### NOTE ###
      ' * Height Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get Height property is Height
        Return _Height
      End Get
      Set(ByVal Value As Integer)
        ' ### NOTE ###
        ' * Set Height property
        _Height = Value
      End Set
    End Property
    Public Property SpaceHeight() As Integer
      ' ### NOTE ###
      ' * SpaceHeight Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get SpaceHeight property is SpaceHeight
        Return _SpaceHeight
      End Get
      Set(ByVal Value As Integer)
        ' ### NOTE ###
        ' * Set SpaceHeight property
        _SpaceHeight = Value
      End Set
    End Property
    Public Property CutWidth() As Integer
      ' ### NOTE ###
      ' * CutWidth Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get CutWidth property is CutWidth
        Return _CutWidth
      End Get
      Set(ByVal Value As Integer)
        ' ### NOTE ###
        ' * Set CutWidth property
        _CutWidth = Value
      End Set
    End Property
    Public Property OwnerDraw() As Boolean
      ' ### NOTE ###
      ' * OwnerDraw Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get OwnerDraw property is OwnerDraw
        Return _OwnerDraw
      End Get
      Set(ByVal Value As Boolean)
        ' ### NOTE ###
        ' * Set OwnerDraw property
        _OwnerDraw = Value
      End Set
    End Property
#End Region
  End Class

#End Region

#Region "CLASS TITLE"

  ''' <summary>
  ''' Created only inside the assembly. Defaults: 20 px wide, with centred black Arial 8 text on
  ''' LightSkyBlue and the image on. _Enabled is left False until it is set.
  ''' </summary>
  Public Class Title

#Region "FIELDS"

    '######################################
    '#                                    #
    '#    DECLARE FIELDS AND CONSTANT     #
    '#                                    #
    '######################################
    Friend _BackColor As Color
    Friend _TextColor As Color
    Friend _OwnerDraw As Boolean
    Friend _Enabled As Boolean
    Friend _ImageEnabled As Boolean
    Friend _Width As Integer
    Friend _OffsetImageX As Integer
    Friend _OffsetImageY As Integer
    Friend _OffsetTextX As Integer
    Friend _OffsetTextY As Integer
    Friend _Font As Font
    Friend _Text As String
    Friend _TextAlignment As ContentAlignment
    Friend _Image As Image
#End Region

#Region "CONSTRUCTOR"
    Friend Sub New()
      _BackColor = Color.LightSkyBlue
      _Width = 20
      _Font = New Font("Arial", 8)
      _TextAlignment = ContentAlignment.MiddleCenter
      _TextColor = Color.Black
      _ImageEnabled = True
    End Sub
#End Region

    Public Property BackColor() As Color
      Get
        Return _BackColor
      End Get
      Set(ByVal Value As Color)
        _BackColor = Value
      End Set
    End Property
    ' * OwnerDraw Property Set/Get
    Public Property OwnerDraw() As Boolean
      ' ### NOTE ###
      ' * OwnerDraw Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get OwnerDraw property is OwnerDraw
        Return _OwnerDraw
      End Get
      Set(ByVal Value As Boolean)
        ' ### NOTE ###
        ' * Set OwnerDraw property
        _OwnerDraw = Value
      End Set
    End Property
    Public Property Enabled() As Boolean
      ' ### NOTE ###
      ' *  Enabled Property Set/Get

      Get
        ' ### NOTE ###
        ' *  Get Enabled property
        Return _Enabled
      End Get
      Set(ByVal Value As Boolean)
        ' ### NOTE ###
        ' * Set Enabled property
        _Enabled = Value
      End Set
    End Property
    Public Property TextColor() As Color
      ' ### NOTE ###
      ' *  TextColor Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get TextColor property
        Return _TextColor
      End Get
      Set(ByVal Value As Color)
        ' ### NOTE ###
        ' * Set TextColor property
        _TextColor = Value
      End Set
    End Property

    Public Property Width() As Integer
      ' ### NOTE ###
      ' *  Width Property Set/Get

      Get
        ' ### NOTE ###
        ' *  Get Width property
        Return _Width
      End Get
      Set(ByVal Value As Integer)
        ' ### NOTE ###
        ' *  Set Width property
        _Width = Value
      End Set
    End Property
    Public Property TextAlignment() As ContentAlignment
      ' ### NOTE ###
      ' * TextAlignment Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get TextAlignment property is TextAlignment
        Return _TextAlignment
      End Get
      Set(ByVal Value As ContentAlignment)
        ' ### NOTE ###
        ' * Set TextAlignment property
        _TextAlignment = Value
      End Set
    End Property
    Public Property Image() As Image
      ' ### NOTE ###
      ' * Image Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get Image property is Image
        Return _Image
      End Get
      Set(ByVal Value As Image)
        ' ### NOTE ###
        ' * Set Image property
        _Image = Value
      End Set
    End Property
    Public Property ImageEnabled() As Boolean
      ' ### NOTE ###
      ' *  ImageEnabled property Set/Get

      Get
        ' ### NOTE ###
        ' * Get ImageEnabled property
        Return _ImageEnabled
      End Get
      Set(ByVal Value As Boolean)
        ' ### NOTE ###
        ' * Set ImageEnabled property
        _ImageEnabled = Value
      End Set
    End Property
    ' * Font Property Set/Get
    Public Property Font() As Font
      ' ### NOTE ###
      ' * Font Property Set/Get
      Get
        ' ### NOTE ###
        ' * Get Font property is Font
        Return _Font
      End Get
      Set(ByVal Value As Font)
        ' ### NOTE ###
        ' * Set Font property
        _Font = Value
      End Set
    End Property
    ' * Text Property Set/Get
    Public Property Text() As String
      ' ### NOTE ###
      ' * Text Property Set/Get
      Get
        ' ### NOTE ###
        ' * Get text property is text
        Return _Text
      End Get
      Set(ByVal Value As String)
        ' ### NOTE ###
        ' * Set text property
        _Text = Value
      End Set
    End Property
    Public Property OffsetImageX() As Integer
      ' ### NOTE ###
      ' *  OffsetImageX Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get OffsetImageX property
        Return _OffsetImageX
      End Get
      Set(ByVal Value As Integer)
        ' ### NOTE ###
        ' * Set OffsetImageX property
        _OffsetImageX = Value
      End Set
    End Property
    Public Property OffsetImageY() As Integer
      ' ### NOTE ###
      ' *  OffsetImageY Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get OffsetImageY property
        Return _OffsetImageY
      End Get
      Set(ByVal Value As Integer)
        ' ### NOTE ###
        ' * Set OffsetImageY property
        _OffsetImageY = Value
      End Set
    End Property
    '############################
    '#                          #
    '#  - OffsetTextX Prop.    #
    '#                          #
    '############################
    Public Property OffsetTextX() As Integer
      ' ### NOTE ###
      ' *  OffsetTextX Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get OffsetTextX property
        Return _OffsetTextX
      End Get
      Set(ByVal Value As Integer)
        ' ### NOTE ###
        ' * Set OffsetTextX property
        _OffsetTextX = Value
      End Set
    End Property
    Public Property OffsetTextY() As Integer
      ' ### NOTE ###
      ' *  OffsetTextY Property Set/Get

      Get
        ' ### NOTE ###
        ' * Get OffsetTextY property
        Return _OffsetTextY
      End Get
      Set(ByVal Value As Integer)
        ' ### NOTE ###
        ' * Set OffsetTextY property
        _OffsetTextY = Value
      End Set
    End Property
  End Class

#End Region ' CLASS Title

End Namespace
