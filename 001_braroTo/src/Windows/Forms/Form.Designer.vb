Namespace Windows.Forms

    Partial Class Form
        Inherits System.Windows.Forms.Form

#Region " Codice generato da Progettazione Windows Form "

        'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Richiesto da Progettazione Windows Form
        Private components As System.ComponentModel.IContainer

        'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
        'Può essere modificata in Progettazione Windows Form.  
        'Non modificarla mediante l'editor del codice.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            '
            'Form
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
            Me.ClientSize = New System.Drawing.Size(322, 210)
            Me.Name = "Form"
            Me.Text = "Form"

        End Sub

#End Region

    End Class

End Namespace
