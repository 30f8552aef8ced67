' Runs the SASID_A form as the application's main window and closes the splash screen when the
' form raises Load. GetOpenerVersion reports the version of the loaded "SASID A" assembly, or
' Nothing if it is not loaded.
Imports System.Reflection

Module Opener

    Private WithEvents SASID As SASID_A.SASID_A

    Sub Open()
        SASID = New SASID_A.SASID_A
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.Run(SASID)
    End Sub

    Public Function GetOpenerVersion() As String
        Dim ver As String = Nothing
        Dim found As Assembly = Nothing
        Dim loaded() As Assembly = System.Threading.Thread.GetDomain().GetAssemblies()
        Dim i As Integer

        ' If several loaded assemblies match, the last one found is used.
        For i = 0 To loaded.Length - 1
            If String.Compare(loaded(i).GetName().Name, "SASID A") = 0 Then
                found = loaded(i)
            End If
        Next

        If Not found Is Nothing Then
            ver = found.GetName.Version.ToString
        End If

        Return ver
    End Function

    Private Sub SASID_Load(sender As Object, e As EventArgs) Handles SASID.Load
        SASID_A_p.CloseSplash()
    End Sub
End Module
