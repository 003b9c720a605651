Namespace Dialogs
  Partial Friend Class BugDialogPopup
      Inherits System.Windows.Forms.Form

      Private components As System.ComponentModel.IContainer
      Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
      Friend WithEvents Button1 As System.Windows.Forms.Button
      Friend WithEvents Button2 As System.Windows.Forms.Button

      Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
          If disposing Then
              If Not (components Is Nothing) Then
                  components.Dispose()
              End If
          End If
          MyBase.Dispose(disposing)
      End Sub

      <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
          Me.TextBox1 = New System.Windows.Forms.TextBox()
          Me.Button1 = New System.Windows.Forms.Button()
          Me.Button2 = New System.Windows.Forms.Button()
          Me.SuspendLayout()
          '
          'TextBox1
          '
          Me.TextBox1.Location = New System.Drawing.Point(8, 8)
          Me.TextBox1.Multiline = True
          Me.TextBox1.Name = "TextBox1"
          Me.TextBox1.ReadOnly = True
          Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
          Me.TextBox1.Size = New System.Drawing.Size(454, 250)
          Me.TextBox1.TabIndex = 0
          Me.TextBox1.WordWrap = False
          '
          'Button1
          '
          Me.Button1.Location = New System.Drawing.Point(246, 266)
          Me.Button1.Name = "Button1"
          Me.Button1.Size = New System.Drawing.Size(104, 24)
          Me.Button1.TabIndex = 1
          Me.Button1.Text = "Send"
          '
          'Button2
          '
          Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
          Me.Button2.Location = New System.Drawing.Point(358, 266)
          Me.Button2.Name = "Button2"
          Me.Button2.Size = New System.Drawing.Size(104, 24)
          Me.Button2.TabIndex = 2
          Me.Button2.Text = "Close"
          '
          'BugDialogPopup
          '
          Me.AcceptButton = Me.Button1
          Me.CancelButton = Me.Button2
          Me.ClientSize = New System.Drawing.Size(470, 298)
          Me.Controls.Add(Me.Button2)
          Me.Controls.Add(Me.Button1)
          Me.Controls.Add(Me.TextBox1)
          Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
          Me.MaximizeBox = False
          Me.MinimizeBox = False
          Me.Name = "BugDialogPopup"
          Me.ShowInTaskbar = False
          Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
          Me.Text = "Error report"
          Me.ResumeLayout(False)
          Me.PerformLayout()
      End Sub

  End Class
End Namespace
