' Loads the SASID_A assemblies from a subfolder beside this library and reports whether that
' worked. Load resolves the folder, registers an AssemblyResolve handler that serves requests from
' that folder, then constructs a SASID_A.SASID_A to force the load. The outcome is cached in
' LoadState, and any error codes build up in LoadedError. Terminate removes the handler and, only
' after a success, clears the cache so a later Load runs again.
Imports SASID_A

Public Class LoadAssemblies

    Private v_Loaded As Boolean = False
    Private v_loadedState As Boolean = False
    Private v_loadedError As String = Nothing
    Private v_folder As String = Nothing

    Public Sub New()
    End Sub

    '-----------------------------------------------------------------------------------------------------------
    Private Property folder() As String
        Get
            ' Holds Nothing until a successful set, and also when the requested folder does not
            ' exist.
            Return v_folder
        End Get
        Set(ByVal value As String)

            Dim res_path As String
            ' Only the first assignment that finds an existing folder takes effect; later
            ' assignments are ignored until Terminate clears v_folder.
            If v_folder = Nothing Then
                res_path = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetAssembly(GetType(LoadAssemblies)).Location)

                If res_path.Substring(res_path.Length - 1, 1) <> "\" Then
                    res_path = res_path & "\"
                End If

                ' Example: with this assembly in C:\app and value "lib", the result is
                ' "C:\app\lib\".
                res_path = res_path & value


                If res_path.Substring(res_path.Length - 1, 1) <> "\" Then
                    res_path = res_path & "\"
                End If


                ' Under Mono a "\" path loads "SASID A.exe" but not the libraries beside it.
                res_path = res_path.Replace("\", System.IO.Path.DirectorySeparatorChar)
                ' The stored path always ends in a separator, because the resolve handler appends
                ' the file name directly to it.
                If System.IO.Directory.Exists(res_path) Then
                    v_folder = res_path
                Else
                    v_folder = Nothing
                End If

            End If

        End Set
    End Property
    '-----------------------------------------------------------------------------------------------------------
    Private Sub Load_Assemblies(ByVal assembleFolder As String)
        ' The folder must be set before the handler is registered, because the handler builds its
        ' load paths from it.
        folder = assembleFolder

        Dim onLoading As Boolean = (Not (folder = Nothing))
        If onLoading Then
            Try
                ' The handler has to be in place before TryAssemblies, since constructing the form
                ' is what raises the resolve requests.
                AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf MyResolveEventHandler
            Catch ex As Exception
                LoadedError = ex.HResult
                onLoading = False
            End Try
        End If

        If onLoading Then
            Try
                onLoading = TryAssemblies()
            Catch ex As Exception
                LoadedError = ex.HResult
                onLoading = False
            End Try
        End If


        ' Setting LoadState also marks the instance as loaded, whether this attempt succeeded or
        ' failed.
        LoadState = onLoading
    End Sub
    '-----------------------------------------------------------------------------------------------------------
    Public Function Load(ByVal assemblyFolder As String) As Boolean
        ' Only the first call does any work; later calls return the cached result and ignore their
        ' argument.
        If Not v_Loaded Then
            Load_Assemblies(assemblyFolder)
        End If

        Return LoadState
    End Function
    '-----------------------------------------------------------------------------------------------------------
    Public Property LoadState() As Boolean
        Get
            Return v_loadedState
        End Get
        Private Set(ByVal value As Boolean)
            ' Any assignment, including False, blocks further attempts through Load.
            v_Loaded = True
            v_loadedState = value
        End Set
    End Property
    '-----------------------------------------------------------------------------------------------------------
    Public Property LoadedError() As String
        Get
            Return v_loadedError
        End Get
        Private Set(ByVal value As String)
            ' Messages are appended rather than replaced. Setting "a" and then "b" gives "a" and
            ' "b" separated by a line feed, and Nothing values are skipped.
            If value <> Nothing Then
                If v_loadedError <> Nothing Then v_loadedError = v_loadedError & vbLf
                v_loadedError = v_loadedError & value
            End If
        End Set
    End Property
    '-----------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------
    Private Function MyResolveEventHandler(ByVal sender As Object, ByVal args As ResolveEventArgs) As System.Reflection.Assembly
        Dim myAssembly As System.Reflection.Assembly = Nothing

        ' Only assemblies that the executing assembly references are served; for any other request
        ' Nothing is returned and the runtime carries on with its usual failure.
        Dim asseblies = System.Reflection.Assembly.GetExecutingAssembly.GetReferencedAssemblies()
        Dim neededName As String = RetriveAssembleName(args.Name)

        For Each asmbName In asseblies
            If RetriveAssembleName(asmbName.FullName) = neededName Then
                Try
                    ' Each reference is expected as an .exe file in the resolved folder.
                    myAssembly = System.Reflection.Assembly.LoadFrom(folder & neededName & ".exe")
                Catch ex As Exception
                    LoadedError = ex.HResult.ToString
                    myAssembly = Nothing
                End Try
            End If
        Next

        Return myAssembly
    End Function
    '-----------------------------------------------------------------------------------------------------------
    Private Function RetriveAssembleName(ByVal assmbName As String) As String
        Dim commaIndex As Integer = assmbName.IndexOf(",")
        ' Example: "SASID A, Version=…" gives "SASID A"; a name with no comma is returned
        ' unchanged.
        If commaIndex < 0 Then Return assmbName
        Return assmbName.Substring(0, commaIndex)
    End Function
    '-----------------------------------------------------------------------------------------------------------
    Public Sub Terminate()
        ' After a failed load only the resolve handler is removed, so Load keeps returning False.
        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf MyResolveEventHandler
        ' After a success, clearing v_folder lets the next Load recompute the folder and register
        ' the handler again.
        If LoadState Then
            v_Loaded = False
            v_loadedState = False
            v_folder = Nothing
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------------

    Private Function TryAssemblies() As Boolean
        Dim Res As Boolean = True

        If Res Then
            Try
                ' The instance is never used; creating it forces the runtime to load SASID_A and
                ' its dependencies, and any failure makes the method return False.
                Dim mainForm As New SASID_A.SASID_A
                Res = True
            Catch ex As Exception
                Res = False
            End Try
        End If

        Return Res
    End Function
    '-----------------------------------------------------------------------------------------------------------
End Class
