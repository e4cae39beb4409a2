Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' The session runs its own message loop; cancelling ends the start-up once it returns.
            Session.GetSession.Run()
            e.Cancel = True
        End Sub

    End Class

End Namespace
