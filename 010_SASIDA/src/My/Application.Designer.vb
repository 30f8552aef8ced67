Namespace My
    ' Marco de aplicación de Windows Forms: ventana principal SASID_A y pantalla de bienvenida sp_SASID_A.
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SASID_A.SASID_A
        End Sub

        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Global.SASID_A.sp_SASID_A
        End Sub
    End Class
End Namespace
