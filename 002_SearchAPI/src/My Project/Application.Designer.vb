Namespace My

    ''' <summary>
    ''' Starts the program with main as its main form, behind a splash window that main closes on
    ''' its first activation.
    ''' </summary>
    Partial Friend Class MyApplication

        Friend SS As Form

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.EnableVisualStyles = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Search_API.main
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            SS = New Form
            SS.FormBorderStyle = FormBorderStyle.None
            SS.StartPosition = FormStartPosition.CenterScreen
            SS.ShowInTaskbar = False
            SS.Size = New Size(300, 80)
            SS.Text = "Search API"
            Dim Title As New Label
            Title.Dock = DockStyle.Fill
            Title.TextAlign = ContentAlignment.MiddleCenter
            Title.Font = New Font("Arial", 14.0!, FontStyle.Bold)
            Title.Text = SS.Text
            SS.Controls.Add(Title)
            SS.Show()
            SS.Refresh()
        End Sub

    End Class

End Namespace
