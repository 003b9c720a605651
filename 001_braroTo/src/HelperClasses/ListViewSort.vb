' Orders ListView items as an IComparer, the type ListView.ListViewItemSorter takes. A constructor
' probes one cell of the first item, either a whole column or a fixed slice of its text, and fixes
' the comparison as date, size with a unit label, whole number or plain text; a third constructor
' sorts by check state instead. Compare then reads the same cell or slice from the two items and
' compares them in that mode. All instances share the sort direction: each construction flips it,
' and a change of column resets it to ascending, so repeated sorts on one column alternate.
Imports System.Collections, System.Windows.Forms, System.Text.RegularExpressions

Namespace HelperClasses
Public Class ListViewSort
    Implements IComparer

    Private Enum TypeValueEnum As Byte
        [Date]
        ByteSize
        Digit
        [String]
        ItemCheckable
    End Enum

    ''' <summary>
    ''' Shared, so it carries over from one comparer to the next: False compares the first item
    ''' against the second (ascending), and True swaps them (descending).
    ''' </summary>
    Private Shared Direction As Boolean
    ''' <summary>
    ''' Column of the previous sort, used to tell a repeated sort on one column from a change of
    ''' column; it starts at 0.
    ''' </summary>
    Private Shared SaveLastIndexColumn As Integer
    Private TypeValue As TypeValueEnum
    ''' <summary>
    ''' Value1/Value2 and tempValue1/tempValue2 are working values for Compare, kept as fields, so
    ''' each call overwrites those of the call before.
    ''' </summary>
    Private Value1, Value2 As Single
    Private IndexColumn As Integer
    Private tempValue1, tempValue2, DS As String
    ''' <summary>
    ''' Splitting on a single space separates the number from the unit label in size cells.
    ''' </summary>
    Private splChar() As Char = {" "c}
    Private retValues() As String
    ''' <summary>
    ''' Unit labels as they appear in the list, used both in the detection pattern and to choose the
    ''' multiplier in Compare.
    ''' </summary>
    Private [Byte], Gbyte, Kbyte, Mbyte As String
    ''' <summary>
    ''' -1 means the whole cell is compared; otherwise Compare uses _SearchStringLength characters
    ''' starting at this index.
    ''' </summary>
    Private _StartIndexInSearchString As Integer
    Private _SearchStringLength As Integer

    ''' <summary>
    ''' Only item 0 is probed, so every row must hold the same kind of value as the first; a date
    ''' column with a non-empty, non-date cell makes DateTime.Parse throw in Compare. An empty list
    ''' returns before any state changes, so the shared direction is not flipped.
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal refLV As ListView, ByVal refByte As String, ByVal refKbyte As String, ByVal refMbyte As String, ByVal refGbyte As String)
        '----------------------------------------------------------------------------------------------------------------------------------------------------------------
        If refLV.Items.Count = 0 Then Exit Sub
        _StartIndexInSearchString = -1

        ' Flipped before the column check below, which may override it: sorting the same column
        ' twice gives False and then True, while a new column always starts at False.
        Direction = Not Direction

        Kbyte = refKbyte
        Mbyte = refMbyte
        Gbyte = refGbyte
        [Byte] = refByte

        IndexColumn = Index

        '--Detect Value-------------------------------------------------------------------------------------------------------------------------------------------------
        '--Detect Date
        Try
            ' Parsed with the current culture; success fixes the mode as Date, and any failure
            ' goes on to the size test.
            DateTime.Parse(refLV.Items(0).SubItems(IndexColumn).Text)
            TypeValue = TypeValueEnum.Date
        Catch Ex As Exception
            '--Detect Field Size
            Dim Separator As String = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
            ' Matches digits and decimal separators, one space, then exactly one of the unit
            ' labels, for example "1,5 MB" where the separator is a comma. The separator is
            ' escaped with a backslash, and the labels go into the pattern as given.
            If (Regex.IsMatch(refLV.Items(0).SubItems(IndexColumn).Text, "^(\d|\" + Separator + ")+\ (" + [Byte] + "|" + Kbyte + "|" + Mbyte + "|" + Gbyte + ")$") = True) Then
                TypeValue = TypeValueEnum.ByteSize
            Else
                '--Detect Digit
                Dim Val As String = refLV.Items(0).SubItems(IndexColumn).Text
                ' Starts as Digit and drops to String at the first non-digit, so an empty cell,
                ' which has also failed the date and size tests, counts as Digit, while a sign or
                ' separator, as in "-5" or "2.5", makes the column String.
                TypeValue = TypeValueEnum.Digit
                For I As Integer = 0 To Len(Val) - 1
                    If Char.IsDigit(Val.Chars(I)) = False Then
                        TypeValue = TypeValueEnum.String
                        Exit For
                    End If
                Next I
            End If
        End Try
        '--------------------------------------------------------------------------------------------------------------------------------------------------------------

        If SaveLastIndexColumn <> Index Then Direction = False
        ' Stored after the reset above, so the next construction can tell whether the column has
        ' changed.
        SaveLastIndexColumn = Index

        '--Save--------------------------------------------------------------------------------------------------------------------------------------------------------
        DS = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        '--------------------------------------------------------------------------------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Probes the same way as the first constructor, but on the slice of SearghStringLength
    ''' characters starting at StartIndexInSearchString; every compared cell must be at least that
    ''' long, or Substring throws here and in Compare.
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal StartIndexInSearchString As Integer, ByVal SearghStringLength As Integer, ByVal refLV As ListView, ByVal refByte As String, ByVal refKbyte As String, ByVal refMbyte As String, ByVal refGbyte As String)
        '----------------------------------------------------------------------------------------------------------------------------------------------------------------
        If refLV.Items.Count = 0 Then Exit Sub
        _StartIndexInSearchString = StartIndexInSearchString
        _SearchStringLength = SearghStringLength
        Direction = Not Direction

        Kbyte = refKbyte
        Mbyte = refMbyte
        Gbyte = refGbyte
        [Byte] = refByte

        IndexColumn = Index

        '--Detect Value-------------------------------------------------------------------------------------------------------------------------------------------------
        '--Detect Date
        Try
            DateTime.Parse(refLV.Items(0).SubItems(IndexColumn).Text.Substring(_StartIndexInSearchString, _SearchStringLength))
            TypeValue = TypeValueEnum.Date
        Catch Ex As Exception
            '--Detect Field Size
            Dim Separator As String = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
            If (Regex.IsMatch(refLV.Items(0).SubItems(IndexColumn).Text.Substring(_StartIndexInSearchString, _SearchStringLength), "^(\d|\" + Separator + ")+\ (" + [Byte] + "|" + Kbyte + "|" + Mbyte + "|" + Gbyte + ")$") = True) Then
                TypeValue = TypeValueEnum.ByteSize
            Else
                '--Detect Digit
                Dim Val As String = refLV.Items(0).SubItems(IndexColumn).Text.Substring(_StartIndexInSearchString, _SearchStringLength)
                TypeValue = TypeValueEnum.Digit
                For I As Integer = 0 To Len(Val) - 1
                    If Char.IsDigit(Val.Chars(I)) = False Then TypeValue = TypeValueEnum.String : Exit For
                Next I
            End If
        End Try
        '--------------------------------------------------------------------------------------------------------------------------------------------------------------

        If SaveLastIndexColumn <> Index Then Direction = False
        SaveLastIndexColumn = Index

        '--Save--------------------------------------------------------------------------------------------------------------------------------------------------------
        DS = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        '--------------------------------------------------------------------------------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Check-state sort: toggles the shared direction but leaves the remembered column alone, so a
    ''' later sort on that column flips from the state left here.
    ''' </summary>
    Public Sub New(ByVal refLV As ListView)
        '----------------------------------------------------------------------------------------------------------------------------------------------------------------
        If refLV.Items.Count = 0 Then Exit Sub
        Direction = Not Direction
        TypeValue = TypeValueEnum.ItemCheckable
        DS = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    End Sub

    ''' <summary>
    ''' Casts both arguments to ListViewItem, so only lists of ListView items can be sorted with it.
    ''' </summary>
    Public Function Compare(ByVal FirstItem As Object, ByVal SecondItem As Object) As Integer Implements IComparer.Compare
        '----------------------------------------------------------------------------------------------------------------------------------------------------------------
        If TypeValue = TypeValueEnum.ItemCheckable Then
            If Direction = True Then
                ' With Direction True, it returns 1 when only the first item is checked, which
                ' puts checked items last; with False, checked items come first. Equal states fall
                ' through to Nothing, which is 0 as an Integer.
                If CType(FirstItem, ListViewItem).Checked <> CType(SecondItem, ListViewItem).Checked Then Return If(CType(FirstItem, ListViewItem).Checked, 1, -1)
            Else
                If CType(FirstItem, ListViewItem).Checked <> CType(SecondItem, ListViewItem).Checked Then Return If(CType(SecondItem, ListViewItem).Checked, 1, -1)
            End If
            Return Nothing
        End If

        'Get text for compare by Index
        If IndexColumn = 0 Then
            ' Column 0 reads Item.Text, the same text the constructors probed through SubItems(0).
            If _StartIndexInSearchString = -1 Then
                tempValue1 = CType(FirstItem, ListViewItem).Text
                tempValue2 = CType(SecondItem, ListViewItem).Text
            Else
                tempValue1 = CType(FirstItem, ListViewItem).Text.Substring(_StartIndexInSearchString, _SearchStringLength)
                tempValue2 = CType(SecondItem, ListViewItem).Text.Substring(_StartIndexInSearchString, _SearchStringLength)
            End If
        Else
            If _StartIndexInSearchString = -1 Then
                tempValue1 = CType(FirstItem, ListViewItem).SubItems(IndexColumn).Text
                tempValue2 = CType(SecondItem, ListViewItem).SubItems(IndexColumn).Text
            Else
                tempValue1 = CType(FirstItem, ListViewItem).SubItems(IndexColumn).Text.Substring(_StartIndexInSearchString, _SearchStringLength)
                tempValue2 = CType(SecondItem, ListViewItem).SubItems(IndexColumn).Text.Substring(_StartIndexInSearchString, _SearchStringLength)
            End If
        End If

        '--Detect Value and Compare
        Select Case TypeValue
            '--DateTime
            Case TypeValueEnum.Date
                ' Direction True swaps the operands, giving descending order. An empty cell is the
                ' earliest date.
                If Direction = True Then
                    Return System.DateTime.Compare(If(tempValue2 = "", Date.MinValue, System.DateTime.Parse(tempValue2)), If(tempValue1 = "", Date.MinValue, System.DateTime.Parse(tempValue1)))
                Else
                    Return System.DateTime.Compare(If(tempValue1 = "", Date.MinValue, System.DateTime.Parse(tempValue1)), If(tempValue2 = "", Date.MinValue, System.DateTime.Parse(tempValue2)))
                End If

            '--Field Size
            Case TypeValueEnum.ByteSize

                ' Splits on the space: "2 MB" gives 2 × 1024² = 2097152. Convert.ToSingle uses the
                ' current culture, so the separator accepted by the pattern parses here. A byte
                ' label, or no label, leaves the number as it is; an empty cell counts as 0.
                retValues = tempValue1.Split(splChar)
                Value1 = Convert.ToSingle("0" & retValues(0))
                If retValues.Length = 2 Then
                    Select Case retValues(1)
                        Case Kbyte : Value1 *= 1024
                        Case Mbyte : Value1 *= 1024 ^ 2
                        Case Gbyte : Value1 *= 1024 ^ 3
                    End Select
                End If

                retValues = tempValue2.Split(splChar)
                Value2 = Convert.ToSingle("0" & retValues(0))
                If retValues.Length = 2 Then
                    Select Case retValues(1)
                        Case Kbyte : Value2 *= 1024
                        Case Mbyte : Value2 *= 1024 ^ 2
                        Case Gbyte : Value2 *= 1024 ^ 3
                    End Select
                End If

                ' Math.Sign turns the Single difference into -1, 0 or 1: "1 KB" against "1000"
                ' gives 1024 - 1000, so 1 when ascending.
                If Direction = True Then
                    Return Math.Sign(Value2 - Value1)
                Else
                    Return Math.Sign(Value1 - Value2)
                End If

            Case TypeValueEnum.Digit
                If Direction = True Then
                    ' Values are read with Val, so an empty cell counts as 0, and kept as Single, so
                    ' numbers past about seven significant digits can compare equal: 16777217 and
                    ' 16777216 both become 16777216.
                    Return Math.Sign(CSng(Val(tempValue2)) - CSng(Val(tempValue1)))
                Else
                    Return Math.Sign(CSng(Val(tempValue1)) - CSng(Val(tempValue2)))
                End If

            '--Normal text
            Case TypeValueEnum.String
                ' The two-argument String.Compare is culture-aware and case-sensitive, and puts
                ' Nothing before any text.
                If Direction = True Then
                    Return String.Compare(tempValue2, tempValue1)
                Else
                    Return String.Compare(tempValue1, tempValue2)
                End If
        End Select
    End Function
End Class
End Namespace
