' Shows a splash form on a background thread while the main thread loads the program, then either
' opens it or reports the load error. DoWork runs the splash's message loop, so messages from Main
' reach the form through its own thread marshalling, and CloseSplash runs on every path.
Partial Module SASID_A_p
    Private WithEvents BkWk As System.ComponentModel.BackgroundWorker
    Private WithEvents splash As sp_SASID
    'aparecer la pantalla de carga...

    <STAThread()> _
    Sub Main()
        splash = New sp_SASID
        BkWk = New System.ComponentModel.BackgroundWorker
        BkWk.RunWorkerAsync()

        'esperar...
        Dim Cargado As New LoadAssemblies

        If Cargado.Load("SASID") Then
            OpenLoaded()
        Else
            ' The unblock advice appears only when LoadedError contains this numeric code; any
            ' other failure gets the generic message.
            If InStr(Cargado.LoadedError, "-2146233067") > 0 Then
                splash.ShowMessage("Error al tratar de abrir el programa." & vbLf & vbLf & _
                         "Si usted descargo el archivo comprimido, favor de desbloquarlo antes de descomprimirlo." & vbLf & vbLf & _
                         "En caso contrario, intente abrir el programa dentro de la carpeta SASID.")
            Else
                splash.ShowMessage("Error al cargar programa")
            End If
        End If

        CloseSplash()
    End Sub

    Private Sub BkWk_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BkWk.DoWork
        splashStart()
    End Sub

    Private Sub splashStart()
        If splash Is Nothing Then
            splash = New sp_SASID
        End If

        System.Windows.Forms.Application.Run(splash)
    End Sub

End Module
