' Reads zone polygons from a binary file beside the assembly and chooses the spectrum zone for a
' latitude/longitude point. The folder setter resolves the directory, and CreatePolygons fills
' vd_polyZona from the file's records. The coordinate FabricEsp tests the point against each
' polygon and passes the first matching zone to the zone-based FabricEsp, falling back to zone I.
' The parameterless constructor loads nothing, so coordinate lookups then always give zone I.
#Region "Imports"

Imports OPL

#End Region

Partial Public Class NTC04

    ''' <summary>
    ''' Once set, this ends in "\" or is Nothing when the directory does not exist.
    ''' </summary>
    Private v_folder As String
    Private Structure polygZona
        Dim poly As OPL.OPL
        Dim zona As Esp.eZona
    End Structure
    ''' <summary>
    ''' Keys run 1, 2, … over stored polygons only, so skipped records leave no gaps.
    ''' </summary>
    Private vd_polyZona As Dictionary(Of Integer, polygZona)

    Public Sub New(folderName As String)
        ' folder must be assigned before CreatePolygons, which builds the file path from it.
        folder = folderName
        CreatePolygons()
    End Sub

    Public Sub New()
        v_folder = Nothing
    End Sub

#Region "FileReader"

    ''' <summary>
    ''' An exception while reading Position or Length counts as not at end.
    ''' </summary>
    Private Function bstreamEOF(ByRef ofStream As System.IO.Stream) As Boolean
        Try
            With ofStream
                Return (.Position >= .Length)
            End With
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Polygons"

    ''' <summary>
    ''' Each record is an Int32 zone, an Int32 vertex count, then that many pairs of Doubles;
    ''' vrtxFromPoint switches the loop between reading a header and reading one vertex per pass.
    ''' </summary>
    Private Sub CreatePolygons()
        Dim MyZona As Esp.eZona
        Dim nVrtx As Integer
        Dim Nzona As Boolean = False

        ' With no folder or no file, vd_polyZona stays Nothing, which FabricEsp checks for.
        If folder <> Nothing AndAlso IO.File.Exists(file) Then
            'Read'
            Using fs As New System.IO.FileStream(file, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Using br As New System.IO.BinaryReader(fs)
                    Dim vrtxFromPoint = False
                    Dim AllOK = True
                    Dim i As Integer
                    Dim contZ As Integer = 0
                    Dim myFab As Fabrica = New Fabrica
                    Dim mVerti() As Verti = Nothing
                    vd_polyZona = New Dictionary(Of Integer, polygZona)
                    With br
                        Do Until bstreamEOF(br.BaseStream)
                            If Not vrtxFromPoint Then
                                Try
                                    ' The Int32 is mapped by ordinal onto eZona.
                                    MyZona = CType(.ReadInt32, Esp.eZona)
                                    AllOK = True
                                Catch ex As Exception
                                    AllOK = False
                                End Try
                                nVrtx = .ReadInt32
                                ' Nzona is always False, so a record with two or fewer vertices is
                                ' read but never stored.
                                If nVrtx <= 2 Then AllOK = AllOK And Nzona
                                i = 0
                                ReDim mVerti(nVrtx - 1)
                                vrtxFromPoint = True
                            Else
                                i += 1
                                Dim abs As Double = .ReadDouble
                                Dim ord As Double = .ReadDouble
                                ' The second Double read is passed first to Verti, the position
                                ' where FabricEsp passes longitude.
                                mVerti(i - 1) = New Verti(ord, abs)
                                ' A record is stored only after its last vertex is read, and only
                                ' if its header was read without error.
                                If i >= nVrtx Then
                                    vrtxFromPoint = False
                                    If AllOK Then
                                        contZ += 1
                                        vd_polyZona.Add(contZ, newPolyZona(MyZona, myFab, mVerti))
                                    End If
                                End If
                            End If
                        Loop
                    End With
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The first polygon in dictionary order that contains the point decides the zone; no match, or
    ''' no loaded polygons, gives zone I.
    ''' </summary>
    Public Function FabricEsp(latitud As Double, longitud As Double, Vector As EJE, Optional EsGrupo As Esp.Grupo = Esp.Grupo.B, Optional Q As Single = 1, Optional LaRegularidad As Esp.Regularidad = Esp.Regularidad.Regular, Optional ForzarTC As Boolean = False) As Esp
        Dim myZona As Esp.eZona
        Dim myPoint As New Verti(longitud, latitud)
        Dim found As Boolean = False
        If vd_polyZona IsNot Nothing Then
            For Each kvp As KeyValuePair(Of Integer, polygZona) In vd_polyZona
                With kvp.Value
                    If .poly IsNot Nothing Then
                        If .poly.PointIsInside(myPoint) Then
                            myZona = .zona
                            found = True
                            Exit For
                        End If
                    End If
                End With
            Next
        End If
        If found Then
            Return FabricEsp(myZona, Vector, EsGrupo, Q, LaRegularidad, ForzarTC)
        Else
            Return FabricEsp(Esp.eZona.I, Vector, EsGrupo, Q, LaRegularidad, ForzarTC)
        End If
    End Function

#End Region

End Class

Partial Public Class NTC04

#Region "Fabricantes"

    Public Function FabricEsp(EnLaZona As Esp.eZona, Vector As EJE, Optional EsGrupo As Esp.Grupo = Esp.Grupo.B, Optional Q As Single = 1, Optional LaRegularidad As Esp.Regularidad = Esp.Regularidad.Regular, Optional ForzarTC As Boolean = False) As Esp
        Return New Esp(EnLaZona, Vector, EsGrupo, Q, LaRegularidad, ForzarTC)
    End Function

#End Region

#Region "Propiedades"

    Private ReadOnly Property file As String
        Get
            ' folder already ends in "\", so plain concatenation forms the path; the file is read
            ' as binary despite its extension.
            Return folder & "NTC04-Zonas.txt"
        End Get
    End Property

    Private Property folder As String
        Get
            Return v_folder
        End Get

        Set(value As String)
            ' The value is joined to the assembly's directory, with "\" ensured on both sides;
            ' e.g. Datos gives "<assembly directory>\Datos\". A missing directory sets the folder
            ' to Nothing, so no polygons are loaded.
            Dim myFolder As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetAssembly(GetType(NTC04)).Location)
            'Fix wrong appending of "\" from previous er relese before.
            If myFolder.Substring(myFolder.Length - 1, 1) <> "\" Then
                myFolder &= "\"
            End If
            myFolder &= value
            If myFolder.Substring(myFolder.Length - 1, 1) <> "\" Then
                myFolder &= "\"
            End If
            If IO.Directory.Exists(myFolder) Then
                v_folder = myFolder
            Else
                v_folder = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The result is built through the function name; with no factory, poly stays Nothing, and
    ''' FabricEsp skips such entries.
    ''' </summary>
    Private Function newPolyZona(zona As Esp.eZona, ByRef polyFab As Fabrica, ByRef mVerti() As Verti) As polygZona
        newPolyZona.zona = zona
        If polyFab IsNot Nothing Then
            newPolyZona.poly = polyFab.GetPoligono(mVerti)
        Else
            newPolyZona.poly = Nothing
        End If
    End Function

#End Region

End Class
