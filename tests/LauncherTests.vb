Imports Xunit
Imports SASID_A_p_

' The launcher's load of "SASID A" and its splash. LoadAssemblies looks for its folder beside its
' own assembly, wherever the runner put SASIDAp.exe, so the built layout (out\SASID) is named
' from there by climbing to the root.
Public Class LauncherTests
    Private Shared Function BuiltLayout() As String
        Dim here = IO.Path.GetDirectoryName(GetType(LoadAssemblies).Assembly.Location)
        Dim target = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../out/SASID"))
        Return String.Concat(Enumerable.Repeat("..\", here.Split("/"c).Length - 1)) & target.TrimStart("/"c)
    End Function

    <Fact>
    Public Sub LoadsTheBuiltLayoutAndTerminateAllowsANewLoad()
        Dim la As New LoadAssemblies
        Assert.True(la.Load(BuiltLayout()))
        la.Terminate()
        Assert.False(la.LoadState)
        Assert.True(la.Load(BuiltLayout()))
        la.Terminate()
    End Sub

    <Fact>
    Public Sub AMissingFolderFailsAndTheFirstResultStays()
        Dim la As New LoadAssemblies
        Assert.False(la.Load("NoSuchFolder"))
        la.Terminate()
        Assert.False(la.Load(BuiltLayout()))
    End Sub

    <Fact>
    Public Sub SplashShowsOnlyAGivenVersion()
        Using s As New sp_SASID
            s.Show()
            Application.DoEvents()
            Dim label = s.Controls.Find("Lb_Version", True)(0)
            s.SetVersion(Nothing)
            Assert.False(label.Visible)
            s.SetVersion("1.2.0.0")
            Assert.True(label.Visible)
            Assert.Equal("Version: 1.2.0.0", label.Text)
        End Using
    End Sub
End Class
