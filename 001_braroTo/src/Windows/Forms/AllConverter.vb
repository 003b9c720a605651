' Lets a property expand into its sub-properties in a designer grid, while the collapsed value
' converts to Nothing.
Imports System.ComponentModel
Imports System.Globalization


Namespace Windows.Forms
#Region "CLASS AllConverter"

  Public Class AllConverter
    Inherits ExpandableObjectConverter
#Region "CONSTRUCTOR"

    Public Sub New()

    End Sub
#End Region
#Region "PROPERTIES OVERRIDES"

    ''' <summary>
    ''' Every target type yields Nothing, so no summary text is shown.
    ''' </summary>
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
      Return Nothing
    End Function
#End Region

  End Class
#End Region
End Namespace
