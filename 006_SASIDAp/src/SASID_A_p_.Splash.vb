Partial Module SASID_A_p
    ''' <summary>
    ''' Cierra la pantalla de carga desde el otro hilo, a través de su KillMe; no hace nada si ya se cerró.
    ''' </summary>
    Public Sub CloseSplash()
        If splash IsNot Nothing AndAlso splash.IsHandleCreated Then
            splash.BeginInvoke(New EventHandler(AddressOf splash.KillMe), New Object() {Nothing, EventArgs.Empty})
        End If
    End Sub
End Module
