''' <summary>
''' The suggestion list beside ComboBox4: a borderless window owned by main, placed by Location
''' before it is shown, that offers the names starting with the typed text.
''' </summary>
Public Class Popup
    Inherits Form

    Private refMain As main
    Private WithEvents List As ListBox

    Public Sub New(ByVal Owner As main)
        refMain = Owner
        Me.Owner = Owner
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Size = New Size(200, 160)
        List = New ListBox
        List.Dock = DockStyle.Fill
        List.IntegralHeight = False
        Controls.Add(List)
    End Sub

    ''' <summary>
    ''' The list opens beside the text box without taking the focus from it.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Refills the list and selects the first entry that starts with Text.
    ''' </summary>
    Public Sub UpdateList(ByVal Items() As String, ByVal Text As String)
        List.BeginUpdate()
        List.Items.Clear()
        List.Items.AddRange(Items)
        List.SelectedIndex = List.FindString(Text)
        List.EndUpdate()
    End Sub

    Private Sub List_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles List.MouseDown
        refMain.AllowClosePopup = False
    End Sub

    ''' <summary>
    ''' A click on an entry puts it into ComboBox4; a click on no entry only gives ComboBox4 back
    ''' its focus and selection.
    ''' </summary>
    Private Sub List_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles List.MouseUp
        Dim i As Integer = List.IndexFromPoint(e.Location)
        If i <> ListBox.NoMatches Then
            Hide()
            refMain.ComboBox4.Text = Convert.ToString(List.Items(i))
            refMain.ComboBox4.Focus()
            refMain.ComboBox4.Select(refMain.ComboBox4.Text.Length, 0)
        Else
            refMain.ComboBox4.Focus()
            refMain.ComboBox4.Select(refMain.selStart, refMain.selCount)
        End If
        refMain.AllowClosePopup = True
    End Sub

End Class
