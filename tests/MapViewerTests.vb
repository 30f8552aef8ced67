Imports Xunit
Imports MapViewerLibrary

' The map control built as the main window builds it. The control joins its folders with
' backslashes, so these run with MONO_IOMAP=all (and under Xvfb); the map data is copied to
' Mapa\ beside the tests.
Public Class MapViewerTests
    Private Shared Function NewMap(f As Form) As MapViewer
        Dim m As New MapViewer
        m.Estado.DataFileName = "DF_Nodo.txt"
        m.MapaPosition = New Point(57, 16)
        m.MapaSize = New Size(583, 499)
        m.ResourceFolderName = "Mapa"
        m.SeleccionHabilitada = True
        m.Size = New Size(660, 547)
        f.Controls.Add(m)
        f.Show()
        Return m
    End Function

    <Fact>
    Public Sub SelectsOnlyPointsInsideTheCity()
        Using f As New Form
            Dim m = NewMap(f)
            Dim selected = 0
            AddHandler m.CoordinateSelected, Sub() selected += 1
            Assert.True(m.SetSelectedCoordinate(19.4326, -99.1332))
            Assert.False(m.SetSelectedCoordinate(19.9, -99.9))
            Assert.Equal(1, selected)
            Assert.Equal(New Coordenada(19.4326, -99.1332), m.SelectedCoordinate)
        End Using
    End Sub

    ' Header "name, id, point count", one skipped line, then longitude and latitude per line.
    <Fact>
    Public Sub AreaLoadsAPolygonAndRefusesFewerThanThreePoints()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "sasid-area-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, "tri.txt"), "Tri" & vbTab & "7" & vbTab & "3" & vbLf & "Longitud" & vbTab & "Latitud" & vbLf &
                             "-99.2" & vbTab & "19.3" & vbLf & "-99.0" & vbTab & "19.3" & vbLf & "-99.1" & vbTab & "19.5" & vbLf)
        IO.File.WriteAllText(IO.Path.Combine(dir, "two.txt"), "Two" & vbTab & "8" & vbTab & "2" & vbLf & "Longitud" & vbTab & "Latitud" & vbLf &
                             "-99.2" & vbTab & "19.3" & vbLf & "-99.0" & vbTab & "19.3" & vbLf)
        Dim a As New Area("tri.txt")
        Dim loaded = 0
        AddHandler a.AreaLoaded, Sub() loaded += 1
        a.ResourceFolder = dir
        Assert.True(a.AllGood)
        Assert.Equal(New Coordenada(19.5, -99.2), a.SupIzq)
        Assert.Equal(New Coordenada(19.3, -99.0), a.InfDer)
        Assert.True(a.AreaPol.PointIsInside(New OPL.Verti(-99.1, 19.4)))
        a.DataFileName = "two.txt"
        Assert.False(a.AllGood)
        Assert.Null(a.AreaPol)
        Assert.Equal(1, loaded)
        IO.Directory.Delete(dir, True)
    End Sub

    ' Points south of the equator and east of Greenwich: the corners come from the points, not from zero.
    <Fact>
    Public Sub AreaCornersComeFromThePointsAnywhere()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "sasid-area-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, "sur.txt"), "Sur" & vbTab & "9" & vbTab & "3" & vbLf & "Longitud" & vbTab & "Latitud" & vbLf &
                             "151.2" & vbTab & "-33.9" & vbLf & "151.4" & vbTab & "-33.9" & vbLf & "151.3" & vbTab & "-33.7" & vbLf)
        Dim a As New Area("sur.txt")
        a.ResourceFolder = dir
        Assert.True(a.AllGood)
        Assert.Equal(New Coordenada(-33.7, 151.2), a.SupIzq)
        Assert.Equal(New Coordenada(-33.9, 151.4), a.InfDer)
        IO.Directory.Delete(dir, True)
    End Sub

    ' The lower-right corner takes the latitude given, the longitude follows the pixel aspect
    ' (800x400: a latitude span of 10 gives 20), and the change is raised.
    <Fact>
    Public Sub MapBoxStoresTheLowerRightCorner()
        Dim r As New MapRecuadro
        r.Tamaño = New Size(800, 400)
        r.SuperiorIzquierda = New Coordenada(10, 0)
        Dim changed = 0
        AddHandler r.RecuadroSizeChanged, Sub() changed += 1
        r.InferiorDerecha = New Coordenada(0, 5)
        Assert.Equal(New Coordenada(0, 20), r.InferiorDerecha)
        Assert.Equal(New Coordenada(10, 0), r.SuperiorIzquierda)
        Assert.Equal(1, changed)
    End Sub

    ' With no map data there is no picture yet: a drag must not throw.
    <Fact>
    Public Sub DragBeforeAnyMapIsDrawn()
        Using f As New Form
            Dim m As New MapViewer
            f.Controls.Add(m)
            f.Show()
            Dim pic = m.Controls.OfType(Of SelectablePictureBox).Single
            Assert.Null(pic.Image)
            Dim raise = Sub(name As String, b As MouseButtons, x As Integer) GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pic, {New MouseEventArgs(b, 1, x, 20, 0)})
            raise("OnMouseDown", MouseButtons.Left, 20)
            raise("OnMouseMove", MouseButtons.Left, 40)
            raise("OnMouseUp", MouseButtons.Left, 40)
        End Using
    End Sub

    <Fact>
    Public Sub SetIsoLineasTakesTheRangeOfTheMatrix()
        Using f As New Form
            Dim m = NewMap(f)
            Dim setted = 0
            AddHandler m.IsolineaSetted, Sub() setted += 1
            Dim z(,) As Double = {{0.5, 1.0}, {2.5, -0.25}}
            m.SetIsoLineas("Ts", New Coordenada(19.3, -99.2), New Coordenada(19.5, -99.0), 0.2, 0.2, z, Nothing, New DrawerLibrary.Drawer.HSV(0, 90, 100))
            Assert.Equal(1, setted)
            Assert.Equal(-0.25, m.IsoLinea.MinVal)
            Assert.Equal(2.5, m.IsoLinea.MaxVal)
            Assert.Equal(New Coordenada(19.5, -99.2), m.IsoLinea.SupIzq)
            m.ShowIsoLineas = True
            Assert.True(m.ShowIsoLineas)
        End Using
    End Sub

    ' After a resize (as the comparison mode makes), the point under the mouse is the axes' value
    ' at that pixel of the picture.
    <Fact>
    Public Sub AxesFollowThePictureAfterAResize()
        Using f As New Form
            Dim m = NewMap(f)
            m.Size = New Size(504, 333)
            Application.DoEvents()
            Dim pic = m.Controls.OfType(Of SelectablePictureBox).Single
            Dim area = m.Controls.OfType(Of System.Windows.Forms.DataVisualization.Charting.Chart).Single.ChartAreas(0)
            Dim p As New Point(pic.Width \ 3, pic.Height \ 3)
            GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pic, {New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, 0)})
            Assert.Equal(area.AxisX.Minimum + p.X / pic.Width * (area.AxisX.Maximum - area.AxisX.Minimum), m.HooverCoord.Longitud, 6)
            Assert.Equal(area.AxisY.Maximum - p.Y / pic.Height * (area.AxisY.Maximum - area.AxisY.Minimum), m.HooverCoord.Latitud, 6)
        End Using
    End Sub
End Class
