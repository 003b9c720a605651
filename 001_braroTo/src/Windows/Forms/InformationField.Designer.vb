Namespace Windows.Forms
    Partial Class InformationField

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            '
            'InformationField
            '
            Me.Name = "InformationField"
            Me.Size = New System.Drawing.Size(140, 58)

        End Sub

    End Class
End Namespace
