' Hooks the application's lifecycle events, and only the unhandled-exception handler does any
' work: it logs the exception and shows a fatal error dialog, then ends the process in every case.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ' An exception whose message is exactly "Handled" skips logging and the dialog but
            ' still terminates the application.
            If e.Exception.Message <> "Handled" Then
                ' The marker line is written first so the exception details that follow in the
                ' trace log can be found under it.
                modMain.AddLog(modMain.LOG_FILE.Trace, "Unhandled Exception")
                modMain.AddExceptionLog(modMain.LOG_FILE.Trace, e.Exception)
                ' The message box is modal, so the End below runs only after the user closes it.
                MessageBox.Show("An unhandled exception has occured : " & vbCrLf & e.Exception.Message & vbCrLf & vbCrLf & "Consult trace.log for more details. Don't hesitate to inform Jordan Avery about the issue.", "Fatal error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                End
            Else
                End
            End If
        End Sub
    End Class
End Namespace
