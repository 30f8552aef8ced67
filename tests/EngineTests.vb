Imports System.IO
Imports Xunit
Imports Crisis.Geometry
Imports WELTEZO.FileTypes
Imports WELTEZO.SiteEffects

''' <summary>
''' Most tests read the shipped sample grids through Motor, and the others write small grids to the
''' temp folder with Temporal; an empty string returned by a reader means it succeeded.
''' </summary>
Public Class EngineTests
    ' The shipped sample grids (SASIDA/data/System, copied beside App.dll) with every epoch included.
    Friend Shared Function Motor() As NorvaDex.Esp
        Dim esp As New NorvaDex.Esp
        ' Asserting the load result makes a failed load fail here, not as a confusing error in a
        ' later call.
        Assert.True(esp.CargaForma(New Boolean() {True, True, True, True, True, True}))
        Return esp
    End Function

    Private Shared Function Temporal(ParamArray lineas() As String) As String
        ' The returned path has no extension, so callers can add ".grd", ".ft" or ".sig" to the
        ' same unique base name.
        Dim b As String = Path.Combine(Path.GetTempPath(), "sasid_" & Guid.NewGuid().ToString("N"))
        File.WriteAllLines(b & ".grd", lineas)
        Return b
    End Function

    <Fact>
    Public Sub CargaFormaLoadsShippedSquareGrids()
        Dim esp = Motor()
        Assert.Equal(21, esp.NumX)
        Assert.Equal(esp.NumX, esp.NumY)
        Assert.Equal(-99.37, esp.Xlo, 6)
        Assert.Equal(19.6, esp.Yhi, 6)
    End Sub

    ' East-centre (old lake bed): parameters of the envelope and a finite, positive design spectrum.
    <Fact>
    Public Sub SiteGivesParametersAndSpectrum()
        Dim esp = Motor()
        Dim ts As Double, epu(,) As Double = Nothing
        Dim p = esp.SeleccionParam_2016v1(-99.05, 19.38, 0, 1, 1, ts, epu, True)
        Assert.InRange(ts, 1.5, 4)
        Assert.True(p.A0 > 0 AndAlso p.C > p.A0 AndAlso p.R > 0)
        Assert.True(p.Ta > 0 AndAlso p.Ta < p.Tb)
        Assert.Equal(1, UBound(epu, 1))
        ' This covers 21 periods, each for both the elastic and the reduced spectrum; the message
        ' names the failing period and value.
        For T As Double = 0 To 5 Step 0.25
            For Each elastico In {True, False}
                Dim s = esp.EDIS(T, p.A0, p.C, p.Ta, p.Tb, p.R, 2, 1, 1, 1, elastico)
                Assert.True(s > 0 AndAlso Not Double.IsInfinity(s), T & " " & s)
            Next
        Next
    End Sub

    ' One line of sites from the western hills to the old lake bed: Ts rises eastward.
    <Fact>
    Public Sub MultiParamOverLineOfSites()
        Dim esp = Motor()
        Dim ts() As Double = Nothing
        ' Four longitudes and one latitude give four sites, so ts has one entry per site and must
        ' rise strictly from west to east.
        Dim p = esp.SeleccionMultiParam_2016v1({-99.33, -99.2, -99.12, -99.05}, {19.38}, 0, 1, 1, ts)
        Assert.Equal(4, p.Length)
        Assert.InRange(ts(0), 0.01, 0.5)
        For i = 1 To 3
            Assert.True(ts(i) > ts(i - 1))
            Assert.True(p(i).Ta < p(i).Tb AndAlso p(i).C > 0)
        Next
    End Sub

    <Fact>
    Public Sub ModGRNReadsAndInterpolatesDSAA()
        ' This is a Surfer ASCII grid: 3 columns by 2 rows over x 0..2 and y 0..1, with the row
        ' y=0 as 1 2 4 and the row y=1 as 10 20 40.
        Dim b = Temporal("DSAA", "3 2", "0 2", "0 1", "1 40", "1 2 4", "10 20 40")
        Dim g As New ModGRN(Enumeraciones.TipoVariable.FT)
        Assert.Equal("", g.ReadGRNFromFile(b & ".grd", VersionesGRNSoportadas.Auto))
        Assert.Equal(4.0, g.GetZ(3, 1))
        Assert.Equal(10.0, g.GetZ(1, 2))
        Dim P As New PointType(0.5, 0.5, 0)
        ' The point (0.5, 0.5) lies in the cell with corners 1, 2, 10 and 20. Linear interpolation
        ' gives their mean, 33/4 = 8.25, and log-Z interpolation gives their geometric mean,
        ' 400^0.25.
        Assert.Equal(8.25, g.GetZValue(P, TipoInterpolacion.Lineal), 9)
        Assert.Equal(400 ^ 0.25, g.GetZValue(P, TipoInterpolacion.Log10ZLinXY), 9)
        ' The nearest node to (1.6, 0.8) is x=2, y=1, which is column 3, row 2. Lineal gives the
        ' lower-left node of the cell instead.
        Assert.Equal(New Point(3, 2), g.SacaIndices(New PointType(1.6, 0.8, 0), TipoInterpolacion.ZOrderNeighbor))
        Assert.Equal(New Point(2, 1), g.SacaIndices(New PointType(1.6, 1.0, 0), TipoInterpolacion.Lineal))
        Assert.False(g.InsideGrid(New PointType(2.1, 0.5, 0)))
        ' A point outside the grid gives indices (0, 0).
        Assert.Equal(New Point(0, 0), g.SacaIndices(New PointType(2.1, 0.5, 0), TipoInterpolacion.ZOrderNeighbor))
        File.WriteAllText(b & ".grd", "DSBB 1 1")
        Assert.NotEqual("", g.ReadGRNFromFile(b & ".grd"))
    End Sub

    ' West of the lake bed (grid 2 Ts about 0.55, Tmin below 0.5): the blend toward 1 is clamped at 0,
    ' so the Tmin epoch keeps the input spectrum.
    <Fact>
    Public Sub EpochBelowHalfSecondKeepsInputSpectrum()
        Dim esp = Motor()
        Dim f = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' The members are private, so reflection reaches them, and renaming them fails this test
        ' only at run time.
        Dim curvas = CType(GetType(NorvaDex.Esp).GetMethod("CalculaEspectros", f).Invoke(esp, {New PointType(-99.23, 19.38, 0)}), WELTEZO.MiniGraph.Curva())
        Dim entrada = CType(GetType(NorvaDex.Esp).GetField("EspectroEntrada", f).GetValue(esp), WELTEZO.MiniGraph.Curva)
        For i = 1 To curvas(6).NumPuntos
            Assert.Equal(entrada.To_GetY(curvas(6).X(i)), curvas(6).Y(i), 9)
        Next
    End Sub

    ' Two levels: at or above the top level the top level's value is used.
    <Fact>
    Public Sub FTAtTopLevelUsesTopLevel()
        ' The arrays start with a 0 entry, so this gives 2 acceleration levels (0.1, 0.2) and 2
        ' periods (0.5, 1.0).
        Dim f As New FTSitioSismo(1, {0, 0.1, 0.2}, {0, 0.5, 1.0})
        For k = 1 To 2
            f.SetFTValue(1, 1, k, 1)
            f.SetFTValue(1, 2, k, 3)
        Next
        Assert.Equal(3.0!, f.GetFTInterLevelAndPeriod(1, 0.2, 0.5))
    End Sub

    ' A grid made with sigma writes one sigma record per cell, as many bytes as the .ft file.
    <Fact>
    Public Sub MallaWithSigmaWritesSigmaRecords()
        Dim b = Temporal("DSAA", "2 1", "0 1", "0 1", "0 1", "1 1")
        Dim w As New MallaEfectosSitioSismo
        ' The 2×1 grid has two cells, so two points are added, each using f as both its transfer
        ' function and its sigma.
        w.OpenCreateWithSigma(b, 1, {0, 0.1}, {0, 0.5})
        Dim f As New FTSitioSismo(1, {0, 0.1}, {0, 0.5})
        w.AddEfectosPunto(f, f)
        w.AddEfectosPunto(f, f)
        w.Close()
        Assert.Equal(New FileInfo(b & ".ft").Length, New FileInfo(b & ".sig").Length)
    End Sub

    ' 2 × 2 cells, 2 levels, 3 periods written cell by cell; the cell with Ts = 0 reads as unit FT.
    <Fact>
    Public Sub MallaWritesAndReadsTransferFunctions()
        Dim b = Temporal("DSAA", "2 2", "0 1", "0 1", "0 2", "1 2", "0 1.5")
        Dim per = {0, 0.5, 1.0, 2.0}, acel = {0, 0.1, 0.2}
        Dim w As New MallaEfectosSitioSismo
        w.OpenCreate(b, 1, acel, per)
        For cell = 1 To 4
            Dim f As New FTSitioSismo(1, acel, per)
            For lv = 1 To 2
                For k = 1 To 3
                    ' Each value encodes cell, level and period, so 223 means cell 2, level 2,
                    ' period 3.
                    f.SetFTValue(1, lv, k, 100 * cell + 10 * lv + k)
                Next
            Next
            w.AddEfectosPunto(f)
        Next
        w.Close()

        Dim r As New MallaEfectosSitioSismo
        Assert.Empty(r.OpenRead(b))
        Assert.Equal(3, r.NumPeriodos)
        Assert.Equal(0.2, r.NivelAcel(2))
        ' Cells are written row by row, so column 2, row 1 is cell 2, and column 2, row 2 is cell
        ' 4.
        Assert.Equal(223.0!, r.GetFT(2, 1, 1, 2, 3))
        Assert.Equal(412.0!, r.GetFT(2, 2, 1, 1, 2))
        ' Column 1, row 2 is the grid node whose value is 0, and it reads as 1.
        Assert.Equal(1.0!, r.GetFT(1, 2, 1, 2, 3))
        ' The point (0.9, 0.2) snaps to column 2, row 1, and the spectrum keeps a leading 0 at
        ' index 0.
        Assert.Equal({0.0, 221, 222, 223}, r.GetSpectrum(New PointType(0.9, 0.2, 0), 1, 2))
        Assert.Equal({0.0, 1, 1, 1}, r.GetSpectrum(New PointType(0.1, 0.9, 0), 1, 1))
        r.Close()
    End Sub
End Class
