Namespace Windows.Forms

   Partial Class ProgressBar
      Inherits BaseControl

      Private components As System.ComponentModel.IContainer

      Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
         If disposing Then
            If Not (components Is Nothing) Then
               components.Dispose()
            End If
         End If
         MyBase.Dispose(disposing)
      End Sub

      ' NOTE: The following procedure is required by the Windows Form Designer
      ' It can be modified using the Windows Form Designer.  
      ' Do not modify it using the code editor.
      <System.Diagnostics.DebuggerStepThrough()> _
      Private Sub InitializeComponent()
         '
         'ProgressBar
         '
         Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
         Me.Name = "ProgressBar"
         Me.Size = New System.Drawing.Size(154, 22)

      End Sub

   End Class

End Namespace
