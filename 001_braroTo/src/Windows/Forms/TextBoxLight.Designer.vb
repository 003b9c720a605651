Namespace Windows.Forms
Partial Class TextBoxLight
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Name = "TextBox"
        Me.Size = New System.Drawing.Size(150, 28)
    End Sub

End Class
End Namespace
