''' <summary>
''' Sizes the window from the saved MainFormSize setting when it is built, and writes its client
''' size back when it closes.
''' </summary>
Public Class MainForm
    Inherits Form

    Public Sub New()
        Text = My.Application.Info.Title
        ClientSize = My.Settings.MainFormSize
    End Sub

    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        My.Settings.MainFormSize = ClientSize
    End Sub

End Class
