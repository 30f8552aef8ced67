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

        ''' <summary>
        ''' Shift alone held now, asked of the X server: under Mono, ModifierKeys knows only the key
        ''' events that reached its own windows, so a Shift held before the splash opens is not seen.
        ''' False where there is no X server (Windows: ModifierKeys serves).
        ''' </summary>
        Friend ReadOnly Property ShiftHeld As Boolean
            Get
                Try
                    Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
                    If d = IntPtr.Zero Then Return False
                    Dim w As IntPtr, x As Integer, mask As UInteger
                    XQueryPointer(d, XDefaultRootWindow(d), w, w, x, x, x, x, mask)
                    XCloseDisplay(d)
                    Return (mask And 13UI) = 1UI ' ShiftMask, without ControlMask (4) or Mod1Mask/Alt (8)
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        Private Declare Function XOpenDisplay Lib "libX11" (name As IntPtr) As IntPtr
        Private Declare Function XDefaultRootWindow Lib "libX11" (display As IntPtr) As IntPtr
        Private Declare Function XCloseDisplay Lib "libX11" (display As IntPtr) As Integer
        Private Declare Function XQueryPointer Lib "libX11" (display As IntPtr, w As IntPtr, ByRef root As IntPtr, ByRef child As IntPtr,
            ByRef rootX As Integer, ByRef rootY As Integer, ByRef winX As Integer, ByRef winY As Integer, ByRef mask As UInteger) As Boolean
    End Class
End Namespace
