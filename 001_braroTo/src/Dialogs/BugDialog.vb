' Shows a modal bug-report popup for an exception through a shared ShowDialog, which builds a new
' BugDialogPopup, returns its result and disposes it.
Namespace Dialogs
#Region " Main BugDialog Dialog Class "
  Public Class BugDialog
      Private Shared BDP As BugDialogPopup

      Private Sub New()
          MyBase.New()
      End Sub
      Public Shared Function ShowDialog(ByVal Message As Exception, ByVal eMailSubject As String) As DialogResult
          BDP = New BugDialogPopup
          ShowDialog = BDP.ShowDialog(Message, eMailSubject)
          BDP.Dispose()
          BDP = Nothing
      End Function
  End Class
#End Region

End Namespace
