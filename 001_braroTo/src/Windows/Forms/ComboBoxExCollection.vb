' Wraps the item list of the combo box given to the constructor, so every entry lives in that
' control's own list and each call here forwards to it. The Add overloads build a ComboBoxExItem
' for that control, set its value and text, and return the index the base list assigns. The
' indexer casts a stored entry back to ComboBoxExItem.
Option Explicit On
Option Strict On
Imports System.IO

Namespace Windows.Forms

    Public Class ComboBoxExCollection : Implements System.Collections.IEnumerable

        ''' <summary>
        ''' CI is a scratch reference reused by the Add overloads and the indexer.
        ''' </summary>
        Private CI As ComboBoxExItem
        Private refCBC As System.Windows.Forms.ComboBox

        Sub New(ByVal CBC As System.Windows.Forms.ComboBox)
            refCBC = CBC
        End Sub
        Public Function GetEnumerator() As System.Collections.IEnumerator _
        Implements System.Collections.IEnumerable.GetEnumerator
            Return refCBC.Items.GetEnumerator
        End Function
        Overloads Function Add(ByVal Text As String, ByVal Color As Color) As Integer
            CI = New ComboBoxExItem(refCBC)
            CI._Value = Color : CI._Text = Text
            Return refCBC.Items.Add(CI)
        End Function
        Overloads Function Add(ByVal Text As String, ByVal Image As Image) As Integer
            CI = New ComboBoxExItem(refCBC)
            CI._Value = Image : CI._Text = Text
            Return refCBC.Items.Add(CI)
        End Function
        Overloads Function Add(ByVal Text As String, ByVal ImageFilePath As String) As Integer
            CI = New ComboBoxExItem(refCBC)
            ' A missing file gives a blank 32 by 32 bitmap, so the entry still has an image to
            ' draw.
            If File.Exists(ImageFilePath) Then _
            CI._Value = System.Drawing.Image.FromFile(ImageFilePath) _
            Else : CI._Value = New Bitmap(32, 32)
            CI._Text = Text
            Return refCBC.Items.Add(CI)
        End Function
        Overloads Function Add(ByVal Item As ComboBoxExItem) As Integer
            Return refCBC.Items.Add(Item)
        End Function
        Sub AddRange(ByVal Items As ComboBoxExItem())
            refCBC.Items.AddRange(Items)
        End Sub
        Default ReadOnly Property Item(ByVal Index As Integer) As ComboBoxExItem
            Get
                ' Returning Nothing for -1 lets the no-selection index be passed straight in; any
                ' other index is left to the base list.
                If Index = -1 Then Return Nothing
                ' Stored entries must be ComboBoxExItem objects for this cast to succeed.
                CI = CType(refCBC.Items(Index), ComboBoxExItem)
                Return CI
            End Get
        End Property
        ReadOnly Property Count() As Integer
            Get
                Return refCBC.Items.Count
            End Get
        End Property
        Sub RemoveAt(ByVal Index As Integer)
            refCBC.Items.RemoveAt(Index)
        End Sub
        Sub Insert(ByVal Index As Integer, ByVal Item As ComboBoxExItem)
            refCBC.Items.Insert(Index, Item)
        End Sub
        ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Sub CopyTo(ByVal Item As ComboBoxExItem(), ByVal Index As Integer)
            refCBC.Items.CopyTo(Item, Index)
        End Sub
        Function Contains(ByVal Item As ComboBoxExItem) As Boolean
            Return refCBC.Items.Contains(Item)
        End Function
        Sub Clear()
            refCBC.Items.Clear()
        End Sub

    End Class

End Namespace
