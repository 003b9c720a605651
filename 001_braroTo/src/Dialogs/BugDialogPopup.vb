Namespace Dialogs
  ''' <summary>
  ''' The error report window of BugDialog: the exception read-only, Send and Close.
  ''' </summary>
  Partial Friend Class BugDialogPopup

      Private Subject As String

      Public Sub New()
          InitializeComponent()
      End Sub

      ''' <summary>
      ''' Shows the exception's type, message, source and stack trace; Send returns OK, Close
      ''' returns Cancel.
      ''' </summary>
      Public Overloads Function ShowDialog(ByVal Message As Exception, ByVal eMailSubject As String) As DialogResult
          Subject = eMailSubject
          TextBox1.Text = Message.GetType().FullName & vbCrLf & Message.Message & vbCrLf & Message.Source & vbCrLf & vbCrLf & Message.StackTrace
          Return ShowDialog()
      End Function

      Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
          Try
              ' Any failure to start the mail handler is swallowed, as the About box's links do.
              Process.Start("mailto:?subject=" & Uri.EscapeDataString(Subject) & "&body=" & Uri.EscapeDataString(TextBox1.Text))
          Catch ex As Exception
          End Try
          DialogResult = DialogResult.OK
      End Sub

  End Class
End Namespace
