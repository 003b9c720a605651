Namespace Windows.Forms
	Partial Class ImageButton
		Inherits BaseControl

#Region "Designer Code 1"
		Private components As System.ComponentModel.IContainer
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If components IsNot Nothing Then
					components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub
		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
			' 
			' ImageButton
			' 
			Me.Name = "ImageButton"
			Me.Size = New System.Drawing.Size(140, 32)

		End Sub
#End Region

	End Class
End Namespace
