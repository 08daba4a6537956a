' Handles the Startup, Shutdown and UnhandledException events that the Visual Basic application
' framework raises on the partial MyApplication class, each body wrapped in its own Try block.
Namespace My
    
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup 'Me is MyApplication
            Try
              
            Catch ex As Exception
                ' Shows the message and the stack trace joined with no separator, in a
                ' critical-style message box.
                MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Critical)
            End Try
        End Sub

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown 'Me is MyApplication
            Try
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' e.ExitApplication is not changed, so the framework's default of ending the application
        ''' after an unhandled exception still applies.
        ''' </summary>
        Private Sub MyApplication_Unhandled(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException 'Me is MyApplication
            Try
            Catch ex As Exception

            End Try
        End Sub
    End Class

End Namespace
