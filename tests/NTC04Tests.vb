Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Xunit
Imports SASID_A

Public Class NTC04Tests
    Private Shared Function Eje() As SASID_A.EJE
        Dim e As New SASID_A.EJE
        e.Max = 6 : e.UnidadMayor = 0.5 : e.Min = 0
        Return e
    End Function

    ' Ordinate of the column whose period is T.
    Private Shared Function A(esp(,) As Double, T As Double) As Double
        For i = 0 To UBound(esp, 2)
            If Math.Abs(esp(0, i) - T) < 0.000001 Then Return esp(1, i)
        Next
        Throw New ArgumentException("T " & T)
    End Function

    ' The shipped Mapa\NTC04-Zonas.txt: western hills are zone I, the old lake bed a zone III, a
    ' point on the cut between a ring's two halves (lat 19.38) still finds its zone (II); without
    ' polygons every site falls back to zone I.
    <Fact>
    Public Sub FabricEspFindsZoneByCoordinates()
        Dim z As New NTC04("Mapa")
        Assert.Equal(NTC04.Esp.eZona.I, z.FabricEsp(19.36, -99.26, Eje()).Zona)
        Assert.InRange(z.FabricEsp(19.4, -99.08, Eje()).Zona, NTC04.Esp.eZona.IIIa, NTC04.Esp.eZona.IIId)
        Assert.Equal(NTC04.Esp.eZona.II, z.FabricEsp(19.38, -99.05 - 0.08 * 2, Eje()).Zona)
        Assert.Equal(NTC04.Esp.eZona.I, New NTC04().FabricEsp(19.4, -99.08, Eje()).Zona)
    End Sub

    ' Zone IIIb: a0 0.11, c 0.45, Ta 0.85, Tb 3, r 2; Q reduces from 1 at T = 0 to Q at Ta.
    <Fact>
    Public Sub ZoneSpectrumBranchesAndQ()
        Dim q1 = New NTC04.Esp(NTC04.Esp.eZona.IIIb, Eje()).Get_Esp()
        Assert.Equal(0.11, A(q1, 0), 6)
        Assert.Equal(0.45, A(q1, 2), 6)
        Assert.Equal(0.45 * (3 / 6) ^ 2, A(q1, 6), 6)
        Dim q2 = New NTC04.Esp(NTC04.Esp.eZona.IIIb, Eje(), NTC04.Esp.Grupo.B, 2).Get_Esp()
        Assert.Equal(0.11, A(q2, 0), 6)
        Assert.Equal(0.225, A(q2, 2), 6)
        Assert.Equal(0.45 * 0.25 / 2, A(q2, 6), 6)
        ' Forced corner periods: Ta 0.85 is inserted (Tb 3 is already a grid period).
        Dim f = New NTC04.Esp(NTC04.Esp.eZona.IIIb, Eje(), NTC04.Esp.Grupo.B, 1, NTC04.Esp.Regularidad.Regular, True).Get_Esp()
        Assert.Equal(0.45, A(f, 0.85), 6)
        Assert.Equal(UBound(q1, 2) + 1, UBound(f, 2))
    End Sub

    ' Appendix A, Ts 2: a0 0.25, c 1.2, Ta 1.175, Tb 2.4, k 0.35, amin 0.05;
    ' beyond Tb a = c p (Tb/T)^2 with p = k + (1 - k)(Tb/T)^2, Q' = 1 + (Q - 1) sqrt(p/k) there.
    <Fact>
    Public Sub AppendixASpectrumBranchesAndQ()
        Dim s As New NTC04ApA_Esp(2, Eje())
        Assert.Equal(1.175, s.Ta, 6) : Assert.Equal(2.4, s.Tb, 6)
        Dim q1 = s.Get_Esp()
        Dim p = 0.35 + 0.65 * 0.64
        Assert.Equal(0.25, A(q1, 0), 6)
        Assert.Equal(1.2, A(q1, 2), 6)
        Assert.Equal(1.2 * 0.64 * p, A(q1, 3), 6)
        Dim q2 = New NTC04ApA_Esp(2, Eje(), NTC04ApA_Esp.Grupo.B, 2).Get_Esp()
        Assert.Equal(0.25, A(q2, 0), 6)
        Assert.Equal(1.2 / (1 + Math.Sqrt(1 / 0.35)), A(q2, 2), 6)
        Assert.Equal(1.2 * 0.64 * p / (1 + Math.Sqrt(p / 0.35)), A(q2, 3), 6)
        ' The floor amin holds far out with a large Q.
        Assert.Equal(0.05, A(New NTC04ApA_Esp(2, Eje(), NTC04ApA_Esp.Grupo.B, 4).Get_Esp(), 6), 6)
        ' Forced corners up to T 2.5: Ta 1.175 is inserted, then Tb 2.4 between the last two periods.
        Dim e = Eje() : e.Max = 2.5
        Dim f = New NTC04ApA_Esp(2, e, ForzarTC:=True).Get_Esp()
        Assert.Equal(1.2, A(f, 1.175), 6)
        Assert.Equal(1.2, A(f, 2.4), 6)
    End Sub

    Private Shared Function Grafica(series As Integer) As Chart
        Dim c As New Chart
        c.ChartAreas.Add(New ChartArea)
        For i = 1 To series : c.Series.Add(New Series) : Next
        Return c
    End Function

    ' Both comparisons on a lake site: series 3 (Ap. A) and 4 (zone) on the main chart, the
    ' Q = 1.5 … 4 charts get the 2016 design (0), Ap. A (1) and zone (2) spectra, and row "Zona".
    <Fact>
    Public Sub CalcularComparisonFillsFourCharts()
        Dim nv As New NorvaDex.Esp
        Dim mallas = New Boolean() {True, True, True, True, True, True}
        Assert.True(nv.CargaForma(mallas))
        Dim ed As New Calcula_Espectros.ED_Prop With {.ForzarTs = True, .Vector = Eje()}
        Dim p As New Calcula_Espectros.NTC16v1_Prop With {.Grupo = NTC16_MO_v1_Esp.Grupo.B, .Q = 1, .FRegular = NTC16_MO_v1_Esp.Regularidad.Regular,
            .R = True, .k1 = 1, .PLatitud = 19.4, .PLongitud = -99.08, .IncluirMalla = mallas}
        Dim ey As New Calcula_Espectros.Eje_Prop With {.X_MaxIsAuto = True, .Y_MaxIsAuto = True, .Y_StepIsFijo = True}
        Dim main = Grafica(5)
        Dim q(3) As GrafControl, charts(3) As Chart
        For i = 0 To 3 : charts(i) = Grafica(3) : q(i) = New GrafControl(charts(i)) : Next
        Dim dv As New DataGridView
        dv.Columns.Add("a", "a") : dv.Columns.Add("b", "b")
        Dim z As NTC04 = Nothing
        Call New Calcula_Espectros().Calcular(nv, ed, p, ey, New GrafControl(main), q, Espectro.tipoEspectro.DeDiseño, dv, z)
        Assert.NotNull(z)
        Assert.True(main.Series(3).Points.Count > 0 AndAlso main.Series(4).Points.Count > 0)
        For i = 0 To 3
            For s = 0 To 2 : Assert.True(charts(i).Series(s).Points.Count > 0) : Next
        Next
        ' Q = 4 lowers the 2016 design plateau below the Q = 1.5 one.
        Assert.True(charts(3).Series(0).Points.FindMaxByValue.YValues(0) < charts(0).Series(0).Points.FindMaxByValue.YValues(0))
        Assert.Equal("Zona", dv.Rows(9).Cells(0).Value)
        Assert.StartsWith("III", CStr(dv.Rows(9).Cells(1).Value))
    End Sub
End Class
