Partial Module SASID_A_p
    ''' <summary>
    ''' Cierra la pantalla de carga desde el otro hilo, a través de su KillMe; no hace nada si ya se cerró.
    ''' </summary>
    Public Sub CloseSplash()
        If splash IsNot Nothing AndAlso splash.IsHandleCreated Then
            splash.BeginInvoke(New EventHandler(AddressOf splash.KillMe), New Object() {Nothing, EventArgs.Empty})
        End If
    End Sub

    ' Main must not name Opener: Mono loads "SASID A" (Opener's field type) when it compiles the caller,
    ' before LoadAssemblies can resolve it.
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub OpenLoaded()
        splash.SetVersion(GetOpenerVersion())
        Open()
    End Sub
End Module
