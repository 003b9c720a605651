Namespace Windows.Forms
	Partial Class ImageButton
		Inherits BaseControl

#Region "Designer Code 1"
		Private _omponents As System.ComponentModel.IContainer
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If _omponents IsNot Nothing Then
					_omponents.Dispose()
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
