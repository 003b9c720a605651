' Defines the data behind a property-list control: one item per row, the collection that holds the
' rows, and two argument objects passed to event handlers. PropertiesItem stores a label, an
' editor kind from Properties.TypeEnum, a value and its default, plus a numeric range or a list of
' choices. Items live in an ArrayList inside PropertiesItemsCollection, and every add, insert,
' remove or clear calls back into the owning Properties control through refProperties to move the
' selection, adjust the scroll bar and repaint. The indexer is what gives an item its link to that
' control and its current position, so EnsureVisible and Selected depend on it.
Namespace Windows.Forms


''' <summary>
''' Holds one row's data. Every typed constructor and the shared helper store their arguments
''' without checking them; Value stays Object, so the caller must keep it consistent with Type.
''' </summary>
Public Class PropertiesItem
    Private _Text As String
    Private _Type As Properties.TypeEnum
    Private _MaxValue As Integer
    Private _MinValue As Integer
    Private _Value As Object
    Private _DefaultValue As Object
    Private _Tag As Object
    Private _ListItems() As String
    Private _FileName As String
    ''' <summary>
    ''' Set by PropertiesItemsCollection.Item each time the item is fetched through the indexer. An
    ''' item that is built directly or reached only through For Each leaves these fields unset or
    ''' holding old values.
    ''' </summary>
    Friend refProperties As Properties
    Friend _Index As Integer

    ''' <summary>
    ''' Used by PropertiesItemsCollection, which fills the new item through its properties rather
    ''' than through a typed constructor.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' A Boolean value selects the ComboBox kind.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal Value As Boolean, Optional ByVal DefaultValue As Boolean = False)
        PropertiesNewItem(Text, Properties.TypeEnum.ComboBox, Value, Nothing, 0, 0, DefaultValue)
    End Sub

    ''' <summary>
    ''' SelectedIndex is stored as the value and is a position in ListItems, under the ComboBoxList
    ''' kind.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal SelectedIndex As Integer, ByVal ListItems() As String, Optional ByVal DefaultValue As Integer = 0)
        PropertiesNewItem(Text, Properties.TypeEnum.ComboBoxList, SelectedIndex, ListItems, 0, 0, DefaultValue)
    End Sub

    Public Sub New(ByVal Text As String, ByVal Value As String, Optional ByVal DefaultValue As String = Nothing)
        PropertiesNewItem(Text, Properties.TypeEnum.TextBox, Value, Nothing, 0, 0, DefaultValue)

    End Sub

    ''' <summary>
    ''' Minimum and Maximum are kept only for the NumericUpDown kind; every other typed constructor
    ''' passes 0 and 0.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal Value As Integer, ByVal Minimum As Integer, ByVal Maximum As Integer, Optional ByVal DefaultValue As Integer = 0)
        PropertiesNewItem(Text, Properties.TypeEnum.NumericUpDown, Value, Nothing, Minimum, Maximum, DefaultValue)
    End Sub

    Public Sub New(ByVal Text As String, ByVal Image As Drawing.Image, Optional ByVal DefaultValue As Drawing.Image = Nothing)
        PropertiesNewItem(Text, Properties.TypeEnum.Image, Image, Nothing, 0, 0, DefaultValue)

    End Sub

    ''' <summary>
    ''' DefaultValue is required here because Visual Basic needs a constant for an optional
    ''' parameter's default, and a Color structure cannot be one.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal Color As Drawing.Color, ByVal DefaultValue As Drawing.Color)
        PropertiesNewItem(Text, Properties.TypeEnum.ColorSelect, Color, Nothing, 0, 0, DefaultValue)
    End Sub

    Public Sub New(ByVal Text As String, ByVal Font As Drawing.Font, Optional ByVal DefaultValue As Drawing.Font = Nothing)
        PropertiesNewItem(Text, Properties.TypeEnum.Font, Font, Nothing, 0, 0, DefaultValue)
    End Sub

    ''' <summary>
    ''' Lets the caller pick the kind directly. ListItems, Minimum and Maximum are stored exactly as
    ''' given, whatever the kind.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal Value As Object, ByVal TypeValue As Properties.TypeEnum, Optional ByVal ListItems() As String = Nothing, _
                   Optional ByVal Minimum As Integer = 0, Optional ByVal Maximum As Integer = 0, Optional ByVal DefaultValue As Object = Nothing)
        PropertiesNewItem(Text, TypeValue, Value, ListItems, Minimum, Maximum, DefaultValue)
    End Sub
    ''' <summary>
    ''' Shared by all typed constructors. FileName and Tag are left unset here.
    ''' </summary>
    Private Sub PropertiesNewItem(ByVal [Text] As String, ByVal Type As Properties.TypeEnum, ByVal Value As Object, Optional ByVal ListItems() As String = Nothing, _
                                  Optional ByVal MinValue As Integer = 0, Optional ByVal MaxValue As Integer = 0, Optional ByVal DefaultValue As Object = Nothing)
        _Text = Text
        _Type = Type
        _ListItems = ListItems
        _Value = Value
        _MaxValue = MaxValue
        _MinValue = MinValue
        _DefaultValue = DefaultValue
    End Sub

    ''' <summary>
    ''' Needs refProperties and _Index, so it works only after the item has been fetched through the
    ''' collection's indexer.
    ''' </summary>
    Public Sub EnsureVisible()
        refProperties.EnsureVisible(_Index)
    End Sub
    Public Property [Text]() As String
        Get
            Return _Text
        End Get
        Set(ByVal Value As String)
            _Text = Value
        End Set
    End Property
    Public Property Type() As Properties.TypeEnum
        Get
            Return _Type
        End Get
        Set(ByVal Value As Properties.TypeEnum)
            _Type = Value
        End Set
    End Property
    Public Property MaxValue() As Integer
        Get
            Return _MaxValue
        End Get
        Set(ByVal Value As Integer)
            _MaxValue = Value
        End Set
    End Property
    Public Property MinValue() As Integer
        Get
            Return _MinValue
        End Get
        Set(ByVal Value As Integer)
            _MinValue = Value
        End Set
    End Property
    Public Property Value() As Object
        Get
            Return _Value
        End Get
        Set(ByVal Value As Object)
            _Value = Value
        End Set
    End Property
    Public Property ListItems() As String()
        Get
            Return _ListItems
        End Get
        Set(ByVal value() As String)
            _ListItems = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property

    Public Property DefaultValue() As Object
        Get
            Return _DefaultValue
        End Get
        Set(ByVal Value As Object)
            _DefaultValue = Value
        End Set
    End Property
    ''' <summary>
    ''' This is the position recorded at the last indexer fetch. After an Insert or RemoveAt shifts
    ''' the list, it stays stale until the item is fetched again.
    ''' </summary>
    Public ReadOnly Property Index() As Integer
        Get
            Return _Index
        End Get
    End Property
    ''' <summary>
    ''' The getter returns True when the control's cursor is on this item's index and the Boolean
    ''' default False otherwise. Setting False does nothing; it does not clear the selection.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            If refProperties._CursorIndex = _Index Then
                Return True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                refProperties.SelectItem(_Index)
            End If
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return _Tag
        End Get
        Set(ByVal value As Object)
            _Tag = value
        End Set
    End Property
End Class

''' <summary>
''' Stores the rows in an ArrayList and keeps the owning control in step with every change.
''' Additions repaint it, and removals also fix its selection and scrolling.
''' </summary>
Public Class PropertiesItemsCollection
    Implements IEnumerable

    ''' <summary>
    ''' Must be set before any Add, Insert, RemoveAt, Clear or indexer call, because the refresh
    ''' helpers use it without a Nothing check.
    ''' </summary>
    Friend refProperties As Properties
    Private Col As New ArrayList

    Public Sub New()
    End Sub

    ''' <summary>
    ''' These Add overloads match PropertiesItem's constructors one for one and pick the same
    ''' TypeEnum kinds.
    ''' </summary>
    Public Sub Add(ByVal Text As String, ByVal Value As Boolean, Optional ByVal DefaultValue As Boolean = False)
        PropertiesAdd(Text, Properties.TypeEnum.ComboBox, Value, Nothing, 0, 0, DefaultValue)
    End Sub

    Public Sub Add(ByVal Text As String, ByVal SelectedIndex As Integer, ByVal ListItems() As String, Optional ByVal DefaultValue As Integer = 0)
        PropertiesAdd(Text, Properties.TypeEnum.ComboBoxList, SelectedIndex, ListItems, 0, 0, DefaultValue)
    End Sub

    Public Sub Add(ByVal Text As String, ByVal Value As String, Optional ByVal DefaultValue As String = Nothing)
        PropertiesAdd(Text, Properties.TypeEnum.TextBox, Value, Nothing, 0, 0, DefaultValue)
    End Sub

    Public Sub Add(ByVal Text As String, ByVal Value As Integer, ByVal Minimum As Integer, ByVal Maximum As Integer, Optional ByVal DefaultValue As Integer = 0)
        PropertiesAdd(Text, Properties.TypeEnum.NumericUpDown, Value, Nothing, Minimum, Maximum, DefaultValue)
    End Sub

    Public Sub Add(ByVal Text As String, ByVal Image As Drawing.Image, Optional ByVal DefaultValue As Drawing.Image = Nothing)
        PropertiesAdd(Text, Properties.TypeEnum.Image, Image, Nothing, 0, 0, DefaultValue)
    End Sub

    Public Sub Add(ByVal Text As String, ByVal Color As Drawing.Color, ByVal DefaultValue As Drawing.Color)
        PropertiesAdd(Text, Properties.TypeEnum.ColorSelect, Color, Nothing, 0, 0, DefaultValue)
    End Sub

    Public Sub Add(ByVal Text As String, ByVal Font As Drawing.Font, Optional ByVal DefaultValue As Drawing.Font = Nothing)
        PropertiesAdd(Text, Properties.TypeEnum.Font, Font, Nothing, 0, 0, DefaultValue)
    End Sub

    Public Sub Add(ByVal Text As String, ByVal Value As Object, ByVal TypeValue As Properties.TypeEnum, Optional ByVal ListItems() As String = Nothing, _
                   Optional ByVal Minimum As Integer = 0, Optional ByVal Maximum As Integer = 0, Optional ByVal DefaultValue As Object = Nothing)

        PropertiesAdd(Text, TypeValue, Value, ListItems, Minimum, Maximum, DefaultValue)
    End Sub

    ''' <summary>
    ''' Stores the given instance itself, so later changes to that object show up in the control.
    ''' </summary>
    Public Sub Add(ByVal PropertiesItem As PropertiesItem)

        Col.Add(PropertiesItem)
        RefreshAfterAdded()
    End Sub

    ''' <summary>
    ''' Builds the item through property setters, then appends it and refreshes.
    ''' </summary>
    Private Sub PropertiesAdd(ByVal [Text] As String, ByVal Type As Properties.TypeEnum, ByVal Value As Object, Optional ByVal ListItems() As String = Nothing, _
                                  Optional ByVal MinValue As Integer = 0, Optional ByVal MaxValue As Integer = 0, Optional ByVal DefaultValue As Object = Nothing)
        Dim PropItem As New PropertiesItem

        PropItem.Text = Text
        PropItem.Type = Type
        PropItem.ListItems = ListItems
        PropItem.Value = Value
        PropItem.MaxValue = MaxValue
        PropItem.MinValue = MinValue
        PropItem.DefaultValue = DefaultValue
        Col.Add(PropItem)


        RefreshAfterAdded()


    End Sub

    Public Sub RemoveAt(ByVal Index As Integer)
        ' An index below 0 or past the last item is ignored, with no exception raised and no
        ' refresh.
        If Not Col Is Nothing Then If Index < 0 Then Exit Sub
        If Index > Col.Count - 1 Then Exit Sub
        Col.RemoveAt(Index)

        RefreshAfterRemoved()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Col.Count
        End Get
    End Property

    ''' <summary>
    ''' An index above the last item is clamped to the last one; for example, with Count 3, Index 7
    ''' returns item 2. Each fetch also stamps the item's position and control link.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As PropertiesItem
        Get

            If Index > Col.Count - 1 Then Index = Col.Count - 1

            Dim PropertiesItem As PropertiesItem
            PropertiesItem = Col.Item(Index)
            PropertiesItem._Index = Index
            PropertiesItem.refProperties = refProperties
            Return PropertiesItem
        End Get
    End Property

    Public Sub Clear()

        Col.Clear()
        ' Resets the cursor before the refresh so that the selection step starts from row 0. With
        ' no items left, RefreshAfterRemoved then hides the editors through AllVisibleFalse.
        refProperties._CursorIndex = 0
        RefreshAfterRemoved()

    End Sub

    ''' <summary>
    ''' These Insert overloads pass Index straight to ArrayList.Insert, which throws for an index
    ''' below 0 or above Count. An index equal to Count appends the item.
    ''' </summary>
    Public Sub Insert(ByVal Index As Integer, ByVal Text As String, ByVal Value As Boolean, Optional ByVal DefaultValue As Boolean = False)
        PropertiesInsert(Index, Text, Properties.TypeEnum.ComboBox, Value, Nothing, 0, 0, DefaultValue)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal Text As String, ByVal SelectedIndex As Integer, ByVal ListItems() As String, Optional ByVal DefaultValue As Integer = 0)
        PropertiesInsert(Index, Text, Properties.TypeEnum.ComboBoxList, SelectedIndex, ListItems, 0, 0, DefaultValue)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal Text As String, ByVal Value As String, Optional ByVal DefaultValue As String = Nothing)
        PropertiesInsert(Index, Text, Properties.TypeEnum.TextBox, Value, Nothing, 0, 0, DefaultValue)

    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal Text As String, ByVal Value As Integer, ByVal Minimum As Integer, ByVal Maximum As Integer, Optional ByVal DefaultValue As Integer = 0)
        PropertiesInsert(Index, Text, Properties.TypeEnum.NumericUpDown, Value, Nothing, Minimum, Maximum, DefaultValue)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal Text As String, ByVal Image As Drawing.Image, Optional ByVal DefaultValue As Drawing.Image = Nothing)
        PropertiesInsert(Index, Text, Properties.TypeEnum.Image, Image, Nothing, 0, 0, DefaultValue)

    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal Text As String, ByVal Color As Drawing.Color, ByVal DefaultValue As Drawing.Color)
        PropertiesInsert(Index, Text, Properties.TypeEnum.ColorSelect, Color, Nothing, 0, 0, DefaultValue)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal Text As String, ByVal Font As Drawing.Font, Optional ByVal DefaultValue As Drawing.Font = Nothing)
        PropertiesInsert(Index, Text, Properties.TypeEnum.Font, Font, Nothing, 0, 0, DefaultValue)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal Text As String, ByVal Value As Object, ByVal TypeValue As Properties.TypeEnum, Optional ByVal ListItems() As String = Nothing, _
                   Optional ByVal Minimum As Integer = 0, Optional ByVal Maximum As Integer = 0, Optional ByVal DefaultValue As Object = Nothing)
        PropertiesInsert(Index, Text, TypeValue, Value, ListItems, Minimum, Maximum, DefaultValue)
    End Sub

    ''' <summary>
    ''' Inserts the given instance itself, not a copy.
    ''' </summary>
    Public Sub Insert(ByVal Index As Integer, ByVal PropertiesItem As PropertiesItem)
        Col.Insert(Index, PropertiesItem)
        RefreshAfterAdded()
    End Sub

    Private Sub PropertiesInsert(ByVal Index As Integer, ByVal [Text] As String, ByVal Type As Properties.TypeEnum, ByVal Value As Object, Optional ByVal ListItems() As String = Nothing, _
                                  Optional ByVal MinValue As Integer = 0, Optional ByVal MaxValue As Integer = 0, Optional ByVal DefaultValue As Object = Nothing)
        Dim PropItem As New PropertiesItem

        PropItem.Text = Text
        PropItem.Type = Type
        PropItem.ListItems = ListItems
        PropItem.Value = Value
        PropItem.MaxValue = MaxValue
        PropItem.MinValue = MinValue
        PropItem.DefaultValue = DefaultValue
        Col.Insert(Index, PropItem)

        RefreshAfterAdded()
    End Sub

    ''' <summary>
    ''' PropertiesItem does not override Equals, so the search matches by reference and returns -1
    ''' when the item is absent.
    ''' </summary>
    Function IndexOf(ByVal Value As PropertiesItem) As Integer
        Return Col.IndexOf(Value)

    End Function

    Function IndexOf(ByVal Value As PropertiesItem, ByVal StartIndex As Integer) As Integer
        Return Col.IndexOf(Value, StartIndex)
    End Function

    Function IndexOf(ByVal Value As PropertiesItem, ByVal StartIndex As Integer, ByVal Count As Integer) As Integer
        Return Col.IndexOf(Value, StartIndex, Count)
    End Function

    ''' <summary>
    ''' Yields the raw items without stamping _Index or refProperties, unlike the indexer.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Col.GetEnumerator
    End Function

    ''' <summary>
    ''' While the control's UpdateItems is True, the repaint is skipped, so a batch of additions can
    ''' be drawn once.
    ''' </summary>
    Private Sub RefreshAfterAdded()
        If Not refProperties.UpdateItems Then refProperties.Refresh()
    End Sub

    ''' <summary>
    ''' Hides TextBox2 first, then keeps the selection and scroll bar in range for the smaller list.
    ''' </summary>
    Private Sub RefreshAfterRemoved()
        refProperties.TextBox2.Visible = False
        Dim ItemCountFitOnScreen As Integer
        ' Rows are treated as 18 pixels tall, using integer division; a Height of 100 gives 5
        ' rows.
        ItemCountFitOnScreen = refProperties.Height \ 18

        ' A cursor past the new end moves to the last item. For example, removing the last of 5
        ' items with the cursor on 4 selects item 3.
        If refProperties._CursorIndex > Col.Count - 1 Then
            refProperties.SelectItem(Col.Count - 1)
        Else
            refProperties.SelectItem(refProperties._CursorIndex)
        End If

        ' Pulls the scroll position back so that the list end fills the view. For example, with
        ' Count 10, 5 rows fitting, scroll 4 and cursor 9: 9 >= 10 - (4 + 5) = 1, so the scroll
        ' becomes 5.
        If refProperties._CursorIndex >= Col.Count - (refProperties.VScrollBar1.Value + ItemCountFitOnScreen) AndAlso Col.Count >= ItemCountFitOnScreen Then
            refProperties.VScrollBar1.Value = Col.Count - ItemCountFitOnScreen
        End If

        ' Once every remaining row fits in the view, the scroll bar is hidden.
        If refProperties.VScrollBar1.Visible AndAlso Col.Count <= ItemCountFitOnScreen Then refProperties.VScrollBar1.Visible = False

        refProperties.PanelsResize()

        If Col.Count = 0 Then refProperties.AllVisibleFalse()

        ' With UpdateItems False, both panels repaint in full; otherwise only DrawText runs.
        If Not refProperties.UpdateItems Then
            refProperties.Panel1.Refresh()
            refProperties.Panel2.Refresh()
        Else
            refProperties.DrawText()
        End If

    End Sub

End Class

''' <summary>
''' Carries a button press from an item row to an event handler. Properties fills the Friend fields,
''' and the handler may replace a dialog or set CancelUsingDialogValue.
''' </summary>
Public Class PropertiesButtonEvent
    Friend _Index As Integer
    Friend _RefPropertiesItem As PropertiesItem
    Friend _RefColorDialog As ColorDialog
    Friend _RefFontDialog As FontDialog
    Friend _RefImageDialog As OpenFileDialog
    Friend _ReceivedFromEvent As Properties.ReceivedFromEventEnum
    Friend _CancelUsingDialogValue As Boolean

    Public ReadOnly Property Index() As Integer
        Get
            Return _Index
        End Get
    End Property
    Public ReadOnly Property SelectedItem() As PropertiesItem
        Get
            Return _RefPropertiesItem
        End Get
    End Property
    Public Property ColorDialog() As ColorDialog
        Get
            Return _RefColorDialog
        End Get
        Set(ByVal Value As ColorDialog)
            _RefColorDialog = Value
        End Set
    End Property
    Public Property FontDialog() As FontDialog
        Get
            Return _RefFontDialog
        End Get
        Set(ByVal Value As FontDialog)
            _RefFontDialog = Value
        End Set
    End Property
    Public Property ImageDialog() As OpenFileDialog
        Get
            Return _RefImageDialog
        End Get
        Set(ByVal Value As OpenFileDialog)
            _RefImageDialog = Value
        End Set
    End Property
    Public ReadOnly Property ReceivedFromEvent() As Properties.ReceivedFromEventEnum
        Get
            Return _ReceivedFromEvent
        End Get
    End Property
    Public Property CancelUsingDialogValue() As Boolean
        Get
            Return _CancelUsingDialogValue
        End Get
        Set(ByVal Value As Boolean)
            _CancelUsingDialogValue = Value
        End Set
    End Property
End Class

''' <summary>
''' Carries a label rename to an event handler. Cancel is write-only, so only code in the same
''' assembly reads the handler's choice, through _Cancel.
''' </summary>
Public Class PropertiesLabelEditEvent
    Friend _LabelOldName As String
    Friend _LabelNewName As String
    Friend _Index As Integer
    Friend _Cancel As Boolean

    Public ReadOnly Property LabelOldName() As String
        Get
            Return _LabelOldName
        End Get
    End Property
    Public ReadOnly Property LabelNewName() As String
        Get
            Return _LabelNewName
        End Get
    End Property
    Public ReadOnly Property Index() As Integer
        Get
            Return _Index
        End Get
    End Property
    Public WriteOnly Property Cancel() As Boolean
        Set(ByVal Value As Boolean)
            _Cancel = Value
        End Set
    End Property
End Class

End Namespace
