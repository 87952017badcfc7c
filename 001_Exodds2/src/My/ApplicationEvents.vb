Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Loads settings after Main has filled frmMain; an unset odds or Excel folder opens the
        ''' settings dialog here.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            オープン.Main()
            Confing_Open()
        End Sub

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            Confing_Close()
        End Sub

    End Class

End Namespace
