' Holds one display text and one value, a Color or Image from the public constructors or any
' object through Value; changing either asks the owning ComboBox, when one was given, to repaint.
Namespace Windows.Forms

    Public Class ComboBoxExItem
        Private refCBC As ComboBox
        Friend _Text As String
        Friend _Value As Object

        ''' <summary>
        ''' Only this constructor links an owner, so items built with the public constructors never
        ''' trigger a repaint when changed.
        ''' </summary>
        Friend Sub New(ByVal CBC As ComboBox)
            refCBC = CBC
        End Sub

        Public Sub New(ByVal Text As String, ByVal Color As Color)
            _Text = Text
            _Value = Color
        End Sub

        Public Sub New(ByVal Text As String, ByVal Image As Image)
            _Text = Text
            _Value = Image
        End Sub

        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
                If refCBC IsNot Nothing Then refCBC.Invalidate()
            End Set
        End Property

        Public Property Value() As Object
            Get
                Return _Value
            End Get
            Set(ByVal value As Object)
                _Value = value
                If refCBC IsNot Nothing Then refCBC.Invalidate()
            End Set
        End Property
    End Class

End Namespace
