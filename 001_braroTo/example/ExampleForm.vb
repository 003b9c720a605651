''' <summary>
''' The library's example: one form that creates braroTo's parts and sets them going.
''' </summary>
Public Class ExampleForm
    Inherits Form

    Private WithEvents AboutButton As New Button
    Private WithEvents PlainButton As New braroTo.Windows.Forms.Button
    Private TriggerButton As New braroTo.Windows.Forms.Button
    Private Numeric As New braroTo.Windows.Forms.NumericUpDown
    Private Progress As New braroTo.Windows.Forms.ProgressBar

    Public Sub New()
        Text = "braroTo example"
        ClientSize = New Size(640, 480)
        AboutButton.Text = "About..."
        AboutButton.SetBounds(10, 10, 100, 25)
        Controls.Add(AboutButton)

        PlainButton.Text = "Advance"
        PlainButton.SetBounds(10, 45, 100, 25)
        TriggerButton.Text = "Trigger"
        TriggerButton.Trigger = True
        TriggerButton.SetBounds(120, 45, 100, 25)
        Numeric.SetBounds(230, 45, 60, 20)
        Progress.SetBounds(300, 45, 200, 20)
        Progress.RefreshInterval = 3
        Controls.AddRange(New Control() {PlainButton, TriggerButton, Numeric, Progress})
    End Sub

    Private Sub AboutButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AboutButton.Click
        Dim Box As New braroTo.Dialogs.About("Code and design: ", "Version: ", "Build date: ", "E-mail: ", "Site: ", _
            "The braroTo authors", "1.0", "2005", _
            "braroTo is a library of controls and dialogs for Windows Forms." & vbNewLine & vbNewLine & "This example shows its parts at work. Scroll this text with the bar on the right or the mouse wheel; drag the box by any free spot; OK closes it.", _
            "author@mail.example", "software.example")
        Box.Show()
    End Sub

    Private Sub PlainButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlainButton.Click
        Progress.Value = (Progress.Value + 10) Mod (Progress.Maximum + 10)
        Progress.Refresh()
    End Sub

    <STAThread>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New ExampleForm)
    End Sub

End Class
