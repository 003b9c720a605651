''' <summary>
''' The library's example: one form that creates braroTo's parts and sets them going.
''' </summary>
Public Class ExampleForm
    Inherits Form

    Private WithEvents AboutButton As New Button

    Public Sub New()
        Text = "braroTo example"
        ClientSize = New Size(640, 480)
        AboutButton.Text = "About..."
        AboutButton.SetBounds(10, 10, 100, 25)
        Controls.Add(AboutButton)
    End Sub

    Private Sub AboutButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AboutButton.Click
        Dim Box As New braroTo.Dialogs.About("Code and design: ", "Version: ", "Build date: ", "E-mail: ", "Site: ", _
            "The braroTo authors", "1.0", "2005", _
            "braroTo is a library of controls and dialogs for Windows Forms." & vbNewLine & vbNewLine & "This example shows its parts at work. Scroll this text with the bar on the right or the mouse wheel; drag the box by any free spot; OK closes it.", _
            "author@mail.example", "software.example")
        Box.Show()
    End Sub

    <STAThread>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New ExampleForm)
    End Sub

End Class
