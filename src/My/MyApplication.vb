' Reloads user settings at startup before the main form is set. When the settings file is corrupt,
' it asks whether to delete the file and restart, and then kills the process.
Imports System.Configuration

Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Try
                ' Reload reads the settings file, so a corrupt file throws here, before MainForm
                ' is assigned.
                My.Settings.Reload()
                Me.MainForm = My.Forms.MainForm
            Catch ex As InvalidOperationException When TypeOf ex.InnerException Is ConfigurationErrorsException
                ' Takes the settings error carrying the corrupt file's path: two levels down on .NET Framework, one on Mono.
                Dim settingsFile As String = CType(If(TryCast(ex.InnerException.InnerException, ConfigurationErrorsException), ex.InnerException), ConfigurationErrorsException).Filename
                If MessageBox.Show(My.Application.Info.Title & " has detected that your user settings file has become corrupted. This may be due to a crash or improper exiting of the program. " & My.Application.Info.Title & " must reset your user settings in order to continue." & vbLf & vbLf & "Click Yes to reset your user settings and continue." & vbLf & vbLf & "Click No if you wish to attempt manual repair or to rescue information before proceeding.", "Corrupt user settings", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                    ' Deleting the file lets the restarted instance fall back to default settings.
                    System.IO.File.Delete(settingsFile)
                    System.Windows.Forms.Application.Restart()
                End If
                ' Kill runs after Restart too, ending this instance immediately, since MainForm
                ' was never assigned.
                Process.GetCurrentProcess().Kill()
            End Try
        End Sub

    End Class

End Namespace
