' Ties the shared database connection to the application's lifetime. Startup points it at
' DB\DataBase.mdb under the executable's folder and opens it, and Shutdown closes it only if it is
' still open. Any unhandled exception is reported in a message box.
Imports Microsoft.VisualBasic.ApplicationServices
Namespace My
Partial Class MyApplication

    Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
        If MDB.Server.Connection.State = ConnectionState.Open Then
            MDB.Server.Close()
        End If
    End Sub

    Private Sub MyApplication_Startup(
            ByVal sender As Object, ByVal e As StartupEventArgs) Handles Me.Startup
        MDB.Server.Connection.ConnectionString = "Provider = Microsoft.Jet.OLEDB.4.0;Data Source = " & _
                                                 My.Application.Info.DirectoryPath & "\DB\DataBase.mdb;"
        MDB.Server.Open()
    End Sub

    Private Sub MyApplication_UnhandledException( _
            ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        ' ExitApplication is left at its default, so the application still ends after the message
        ' is shown.
        MessageBox.Show(e.Exception.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Class
End Namespace
