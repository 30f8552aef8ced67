Imports System.Reflection
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Xunit
Imports SASID_A

' The program "SASID A" (010): its window created as the program creates it, and the rules under it.
Public Class SASIDATests
    Private Const NI As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Private Shared Function Abre() As SASID_A.SASID_A
        Dim f As New SASID_A.SASID_A
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ' Runs act; the text of the message box it opens (Mono's MessageBoxForm keeps it in msgbox_text) is returned and the box closed.
    Private Shared Function Mensaje(act As Action) As String
        Dim texto As String = Nothing
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each m As Form In Application.OpenForms
                                       If m.GetType().Name = "MessageBoxForm" Then texto = CStr(m.GetType().GetField("msgbox_text", NI).GetValue(m)) : m.Close() : Exit For
                                   Next
                               End Sub
            t.Start()
            act()
        End Using
        Return texto
    End Function

    ' A user's pick in a combo: the index and its SelectionChangeCommitted.
    Private Shared Sub Elige(cb As ComboBox, i As Integer)
        cb.SelectedIndex = i
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", NI).Invoke(cb, {EventArgs.Empty})
    End Sub

    Private Shared Function Valor(f As SASID_A.SASID_A, fila As Integer) As String
        Return CStr(f.DataView_2.Item(1, fila).Value)
    End Function

    Private Shared Function MaxY(s As Series) As Double
        Return s.Points.FindMaxByValue().YValues(0)
    End Function

    Private Shared Function Sitio(f As SASID_A.SASID_A, lat As String, lng As String) As String
        f.Txt_Latitud.Text = lat : f.Txt_Longitud.Text = lng
        Return Mensaje(Sub() f.CB_Modificar.PerformClick())
    End Function

    ' Start: the boxes' site is loaded (also into the one-box CoordTextBox), the nine-row table shows
    ' whole, design and elastic are drawn, uniform hazard hidden, the Lomas division on.
    <Fact>
    Public Sub StartLoadsInitialSite()
        Using f = Abre()
            Assert.Equal("19.43434, -99.13283", f.Controls.Find("CoordTxt_01", True)(0).Text)
            Assert.Equal({"Latitud", "Longitud", "Ts", "a0", "c", "Ta", "Tb", "k", "amax"}, f.DataView_2.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
            Assert.Equal("19.434340", Valor(f, 0))
            Assert.True(f.DataView_2.Height >= f.DataView_2.Rows.GetRowsHeight(DataGridViewElementStates.Visible) + f.DataView_2.ColumnHeadersHeight)
            Assert.True(f.Graf_1.Series(0).Points.Count > 40 AndAlso f.Graf_1.Series(1).Points.Count > 40)
            Assert.False(f.Graf_1.Series(2).Enabled)
            Assert.Equal(CDbl(Valor(f, 8)), MaxY(f.Graf_1.Series(0)), 3)
            Assert.Equal(StyleMng.CDMX.LomasNombre, f.CDMX_MapV.IsoLinea.Name)
            Assert.Equal("Lomas (Ts <= 0.5s)", f.TSS_Lb_menor.Text)
            f.Close()
        End Using
    End Sub

    ' Typed site: centre, then east (softer ground, longer Ts) move table and chart; bad text and a
    ' point outside the city give their messages and keep the site.
    <Fact>
    Public Sub TypedCoordinatesAndTheirMessages()
        Using f = Abre()
            Assert.Null(Sitio(f, "19.4326", "-99.1332"))
            Assert.Equal("-99.133200", Valor(f, 1))
            Dim tsCentro = CDbl(Valor(f, 2)), ampCentro = MaxY(f.Graf_1.Series(1))
            Assert.Null(Sitio(f, "19.30", "-99.05"))
            Assert.Equal("19.300000", Valor(f, 0))
            Assert.True(CDbl(Valor(f, 2)) > tsCentro)
            Assert.NotEqual(ampCentro, MaxY(f.Graf_1.Series(1)))
            Assert.Equal("Error en los valores inicados", Sitio(f, "abc", "-99.05"))
            Assert.Equal("La coordenada indicada no se encuentra dentro de la CDMX", Sitio(f, "19.70", "-98.70"))
            Assert.Equal("19.300000", Valor(f, 0))
            f.Close()
        End Using
    End Sub

    ' Punto mode ("Activar"): a click on the map picks that site; in Coordenada mode a click does not.
    ' "Usar actual" then writes the current site into the coordinate boxes.
    <Fact>
    Public Sub MapClickInPuntoModeAndUseCurrent()
        Using f = Abre()
            Dim pic = f.CDMX_MapV.Controls.OfType(Of PictureBox)().First()
            Dim clic = Sub() GetType(Control).GetMethod("OnMouseClick", NI).Invoke(pic, {New MouseEventArgs(MouseButtons.Left, 1, pic.Width \ 3, pic.Height \ 2, 0)})
            clic()
            Assert.Equal("19.434340", Valor(f, 0))
            f.CBox_SelOp.SelectedIndex = 0
            Assert.True(f.ChBox_SelDot.Checked AndAlso f.CDMX_MapV.SeleccionHabilitada)
            clic()
            Dim sel = f.CDMX_MapV.SelectedCoordinate
            Assert.Equal(String.Format(StyleMng.Number.CoordFormat, sel.Latitud), Valor(f, 0))
            Assert.NotEqual("19.434340", Valor(f, 0))
            f.CBox_SelOp.SelectedIndex = 1
            f.CB_Current.PerformClick()
            Assert.Equal(sel.Latitud, CDbl(f.Txt_Latitud.Text), 5)
            Assert.Equal(sel.Longitud, CDbl(f.Txt_Longitud.Text), 5)
            f.Close()
        End Using
    End Sub

    ' Grupo, Regularidad, Q and k1 scale the design spectrum (its plateau, amax) and leave the elastic.
    <Fact>
    Public Sub StructureFactorsRecomputeDesignSpectrum()
        Using f = Abre()
            Dim a = CDbl(Valor(f, 8)), el = MaxY(f.Graf_1.Series(1))
            Elige(f.CBox_Grupo_4, 2) : Assert.Equal(a * 1.3, CDbl(Valor(f, 8)), 2)
            Elige(f.CBox_Irreg_4, 2) : Assert.Equal(a * 1.3 / 0.7, CDbl(Valor(f, 8)), 2)
            Elige(f.CBox_k1_4, 2) : Assert.Equal(a * 1.3 / 0.7 / 1.25, CDbl(Valor(f, 8)), 2)
            Elige(f.CBox_Q_4, 2)
            Assert.True(CDbl(Valor(f, 8)) < a * 1.3 / 0.7 / 1.25 / 1.5)
            Assert.Equal(CDbl(Valor(f, 8)), MaxY(f.Graf_1.Series(0)), 3)
            Assert.Equal(el, MaxY(f.Graf_1.Series(1)))
            f.Close()
        End Using
    End Sub

    ' "Mostrar datos": the table holds the chosen spectrum's points; EPU adds series 2 to the chart
    ' and the chooser; "Copiar" puts the selected rows on the clipboard.
    <Fact>
    Public Sub ShowDataEachSpectrumEpuAndCopy()
        Using f = Abre()
            f.CB_ViewData.PerformClick()
            Assert.True(f.Panel_Space.Visible)
            Assert.Equal(2, f.CBox_EligeEsp.Items.Count)
            f.ChBox_EPUShow.Checked = True
            Assert.True(f.Graf_1.Series(2).Enabled AndAlso f.Graf_1.Series(2).Points.Count > 0)
            Assert.Equal(3, f.CBox_EligeEsp.Items.Count)
            For i = 0 To 2
                Elige(f.CBox_EligeEsp, i)
                Dim s = f.Graf_1.Series.First(Function(x) x.LegendText = f.CBox_EligeEsp.Text)
                Assert.Equal(s.Points.Count, f.DataView_3.Rows.Count)
                Assert.Equal(String.Format(StyleMng.Number.DataFormat, Math.Round(s.Points(3).YValues(0), StyleMng.Number.DataRound)), f.DataView_3.Item(1, 3).Value)
            Next
            ' "Copiar" after a right press on row 3 (the grid's own mouse path) copies the rows selected before it, or nothing.
            Dim rect = f.DataView_3.GetCellDisplayRectangle(0, 3, False)
            For Each filas In {New Integer() {2, 3, 4}, New Integer() {}}
                f.DataView_3.ClearSelection()
                For Each r In filas : f.DataView_3.Rows(r).Selected = True : Next
                GetType(DataGridView).GetMethod("OnMouseDown", NI).Invoke(f.DataView_3, {New MouseEventArgs(MouseButtons.Right, 1, rect.X + 5, rect.Y + 5, 0)})
                Application.DoEvents()
                Clipboard.Clear()
                f.GetType().GetMethod("DataGView_MenuChoice", NI).Invoke(f, {New ToolStripMenuItem With {.Tag = f.DataView_3}, EventArgs.Empty})
                Assert.Equal(filas.Select(Function(r) f.DataView_3.Item(0, r).Value & vbTab & f.DataView_3.Item(1, r).Value), Clipboard.GetText().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries))
            Next
            f.Close()
        End Using
    End Sub

    ' Isolines Ts, a0, c, k: checked item, scale labels, the site's value marked on the scale (Ts at
    ' its place between min and max); Lomas division; municipalities; centre and initial position.
    <Fact>
    Public Sub MapIsolinesScaleAndView()
        Using f = Abre()
            For Each it In {(f.Tsm_02_vara0, "a0 = "), (f.Tsm_02_varc, "c = "), (f.Tsm_02_vark, "k = "), (f.Tsm_02_varTs, "Ts = ")}
                it.Item1.PerformClick()
                Assert.True(it.Item1.Checked)
                Assert.StartsWith(it.Item2, f.TSS_Lb_menor.Text)
                Assert.NotNull(f.TSS_Lb_Img.Image)
            Next
            Dim iso = f.CDMX_MapV.IsoLinea, img = CType(f.TSS_Lb_Img.Image, Drawing.Bitmap)
            Assert.Equal(StyleMng.CDMX.IsoLine_Name_Ts, iso.Name)
            Dim x = Enumerable.Range(0, img.Width).First(Function(i) img.GetPixel(i, 0).A = 255)
            Assert.InRange(x, (CDbl(Valor(f, 2)) - iso.MinVal) / (iso.MaxVal - iso.MinVal) * (img.Width - 1) - 1, (CDbl(Valor(f, 2)) - iso.MinVal) / (iso.MaxVal - iso.MinVal) * (img.Width - 1) + 1)
            f.Tsm_03_DivLomas.PerformClick()
            Assert.Equal(StyleMng.CDMX.LomasNombre, f.CDMX_MapV.IsoLinea.Name)
            Assert.Equal("(Ts > 0.5s) Transicion y Lago", f.TSS_Lb_mayor.Text)
            f.Tsm_03_MostrarMuni.PerformClick()
            Assert.False(f.CDMX_MapV.ShowAllMunicipios)
            Dim ejes = f.CDMX_MapV.Controls.OfType(Of Chart)().First().ChartAreas(0)
            Dim vista = Function() {ejes.AxisX.Minimum, ejes.AxisX.Maximum, ejes.AxisY.Minimum, ejes.AxisY.Maximum}
            f.Tsm_03_PosIni.PerformClick()
            Dim ini = vista()
            f.Tsm_03_CentrarMapa.PerformClick()
            Assert.NotEqual(ini, vista())
            f.Tsm_03_PosIni.PerformClick()
            Assert.Equal(ini, vista())
            f.Close()
        End Using
    End Sub

    ' About shows the icon and the program's version; "Salir" closes the window.
    <Fact>
    Public Sub AboutAndClose()
        Using a As New About
            a.Show()
            Application.DoEvents()
            Assert.NotNull(a.PBox_Icon.BackgroundImage)
            Assert.Equal("1.0.0.0", a.Lb_Version.Text)
        End Using
        Dim f = Abre()
        f.Tsm_01_Cerrar.PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

    ' Mallas: the code of each selected grid in order; an end before the start runs to the last slot.
    <Fact>
    Public Sub MallasCodes()
        Assert.Equal("7C17DA7EE802834ZZZ", New Mallas(Mallas.Malla.m_1985, Mallas.Malla._Infinito).SelectedMallasCode)
        Assert.Equal("7DA7EE", New Mallas(Mallas.Malla.m_2010, Mallas.Malla.m_2030).SelectedMallasCode)
        Assert.Equal("802834ZZZ", New Mallas(Mallas.Malla.m_2050, Mallas.Malla.m_1985).SelectedMallasCode)
        Assert.Equal({False, True, False, False, False, False}, New Mallas(Mallas.Malla.m_2010, Mallas.Malla.m_2010).MatrizSelectedMallas)
    End Sub

    ' EJE keeps Min below Max: a crossing value is replaced by the other limit less/plus one unit.
    <Fact>
    Public Sub EjeLimits()
        Dim e As New EJE With {.Max = 10, .UnidadMayor = -2}
        Assert.Equal(2, e.UnidadMayor)
        e.Min = 12 : Assert.Equal(8, e.Min)
        e.Max = 5 : Assert.Equal(10, e.Max)
    End Sub

    Private Shared Function Vector() As EJE
        Return New EJE With {.Max = 5, .UnidadMayor = 0.1, .Min = 0}
    End Function

    ' CalculaLomas: the Ts map clamped to 0.5 .. 0.7 (hills below, lake bed above both reached).
    <Fact>
    Public Sub CalculaLomasClamps()
        Dim esp = EngineTests.Motor(), c As New Calcula_Espectros, todas = {True, True, True, True, True, True}
        Dim ts = c.CalculaVariacion(esp, todas, NTC16_MO_v1_Esp.Parametro.Ts)
        Dim l = c.CalculaLomas(esp, todas)
        Assert.True(ts.Cast(Of Double).Min() < 0.5 AndAlso ts.Cast(Of Double).Max() > 0.7)
        For i = 0 To UBound(ts, 1)
            For j = 0 To UBound(ts, 2)
                Assert.Equal(Math.Min(0.7, Math.Max(0.5, ts(i, j))), l(i, j))
            Next
        Next
    End Sub

    ' The 2016 spectrum at an east-centre site and a western one (engine and 010 together).
    <Fact>
    Public Sub Ntc16SpectrumAtTwoSites()
        Dim esp = EngineTests.Motor(), todas = {True, True, True, True, True, True}
        Dim e As New NTC16_MO_v1_Esp(esp, todas, -99.05, 19.38, Vector(), k1_of_R:=1)
        Assert.True(e.Ts > 0.5 AndAlso e.a0 > 0 AndAlso e.c > e.a0 AndAlso e.Ta < e.Tb AndAlso e.k > 0)
        For Each elastico In {True, False}
            Dim s = e.Get_Esp(elastico)
            For j = 0 To UBound(s, 2)
                Assert.True(s(1, j) > 0 AndAlso Not Double.IsInfinity(s(1, j)), j & " " & s(1, j))
            Next
        Next
        Assert.True(New NTC16_MO_v1_Esp(esp, todas, -99.33, 19.38, Vector()).Ts < e.Ts)
    End Sub

    ' Calcular fills the three series and the nine-row table of the site.
    <Fact>
    Public Sub CalcularFillsChartAndTable()
        Dim ch As New Chart : ch.ChartAreas.Add(New ChartArea)
        For i = 0 To 2 : ch.Series.Add(New Series) : Next
        Dim dv As New DataGridView With {.AllowUserToAddRows = False} : dv.Columns.Add("p", "p") : dv.Columns.Add("v", "v")
        Dim p As New Calcula_Espectros.NTC16v1_Prop With {.Q = 2, .k1 = 1, .PLongitud = -99.05, .PLatitud = 19.38, .IncluirMalla = {True, True, True, True, True, True}}
        Dim ed As New Calcula_Espectros.ED_Prop With {.ForzarTs = True, .Vector = Vector()}
        Dim ey As New Calcula_Espectros.Eje_Prop With {.X_MaxIsAuto = True, .Y_MaxIsAuto = True, .Y_StepIsFijo = True}
        Dim esp = EngineTests.Motor()
        Call New Calcula_Espectros().Calcular(esp, ed, p, ey, New GrafControl(ch), dv)
        Assert.Equal(9, dv.Rows.Count)
        Assert.Equal({"Latitud", "19.380000"}, {dv.Item(0, 0).Value, dv.Item(1, 0).Value})
        Dim e As New NTC16_MO_v1_Esp(esp, p.IncluirMalla, -99.05, 19.38, Vector(), Q:=2, k1_of_R:=1, ForzarTC:=True)
        Assert.Equal({"Ts", e.Ts.ToString("0.000")}, {dv.Item(0, 2).Value, dv.Item(1, 2).Value})
        Assert.Equal(e.Get_Esp(False).GetLength(1), ch.Series(0).Points.Count)
        Assert.True(ch.Series(2).Points.Count > 0)
        Assert.Equal(MaxY(ch.Series(0)), CDbl(dv.Item(1, 8).Value), 3)
    End Sub

    ' EDIS: rise to c below Ta, plateau, decay past Tb; Rm 1.75 below Q 3 and 2 from Q 3; below Ta
    ' R grows by 0.5(1 - sqrt(T/Ta)) and the reduction by Q grows with T/Ta.
    <Fact>
    Public Sub EdisBranches()
        Dim m As New NorvaDex.Esp
        Dim E = Function(T As Double, Q As Double, fg As Double, fi As Double, el As Boolean) m.EDIS(T, 0.1, 0.5, 0.5, 1.5, 1.2, Q, 1, fg, fi, el)
        Assert.Equal(0.3, E(0.25, 1, 1, 1, True), 9)
        Assert.Equal(0.5 * 1.3, E(1, 1, 1.3, 1, True), 9)
        Assert.Equal(0.5 * 1.15 * 0.25, E(3, 1, 1, 1, True), 9)
        Assert.Equal(0.5 / ((1 + Math.Sqrt(1 / 1.2)) * 1.75), E(1, 2, 1, 1, False), 9)
        Assert.Equal(0.5 / ((1 + 2 * Math.Sqrt(1 / 1.2)) * 2), E(1, 3, 1, 1, False), 9)
        Assert.Equal(0.5 * 1.15 * 0.25 / ((1 + 3 * Math.Sqrt(1.15 / 1.2)) * 2), E(3, 4, 1, 1, False), 9)
        Assert.Equal(0.2 / ((1 + Math.Sqrt(1 / 1.2) * 0.25) * 0.8 * (1.75 + 0.25)), E(0.125, 2, 1, 0.8, False), 9)
    End Sub

    ' Op_File: folder/file split at the last separator (a folder path has no file); names checked against invalid characters.
    <Fact>
    Public Sub OpFileNameChecks()
        Dim d As String = Nothing, n As String = Nothing
        Assert.True(Op_File.SplitFolderAndFile("C:\a\b.txt", d, n))
        Assert.Equal({"C:\a\", "b.txt"}, {d, n})
        Assert.True(Op_File.SplitFolderAndFile("/tmp/x/e.csv", d, n))
        Assert.Equal({"/tmp/x/", "e.csv"}, {d, n})
        Assert.True(Op_File.SplitFolderAndFile("/tmp/x/", d, n))
        Assert.Equal({"/tmp/x/", ""}, {d, n})
        Assert.False(Op_File.SplitFolderAndFile("solo.txt", d, n))
        Assert.Null(d)
        Assert.Equal(-1, Op_File.ValidFileName("espectro.txt"))
        Assert.Equal(0, Op_File.ValidFileName(""))
        Assert.Equal(2, Op_File.ValidFileName("a/b"))
        Dim c = "C:\datos"
        Assert.Equal(-1, Op_File.ValidFolderName(c, True))
        Assert.Equal("C:\datos\", c)
        c = "x" & ChrW(0)
        Assert.Equal(2, Op_File.ValidFolderName(c, True))
        Assert.Equal("x" & ChrW(0), c)
    End Sub

    ' FillChartInvoke: fixed Y step rounded up to a tenth and halved when under 5.5 intervals show,
    ' Y max one step over the peak; X max the largest X of every series.
    <Fact>
    Public Sub FillChartAxisMaximumAndInterval()
        Dim ch As New Chart : ch.ChartAreas.Add(New ChartArea)
        ch.Series.Add(New Series) : ch.Series.Add(New Series)
        Dim g As New GrafControl(ch)
        g.FillChartInvoke(New Double(,) {{0, 1, 2, 6}, {0.1, 1.2, 0.6, 0.3}}, 1, YStepFijo:=True)
        g.FillChartInvoke(New Double(,) {{0, 2, 4}, {0.05, 0.25, 0.1}}, 0, YStepFijo:=True)
        Dim ax = ch.ChartAreas(0)
        Assert.Equal(0.2, ax.AxisY.Interval, 9)
        Assert.Equal(1.4, ax.AxisY.Maximum, 9)
        Assert.Equal(6, ax.AxisX.Maximum)
        Assert.Equal(OperacionLibrary.Operacion.FindStep(6, 11), ax.AxisX.Interval)
        ch.Series(1).Points.Clear()
        g.FillChartInvoke(New Double(,) {{0, 2, 4}, {0.05, 0.25, 0.1}}, 0, YStepFijo:=True)
        Assert.Equal(0.05, ax.AxisY.Interval, 9)
        Assert.Equal(0.3, ax.AxisY.Maximum, 9)
        Assert.Equal(4, ax.AxisX.Maximum)
        g.FillChartInvoke(New Double(,) {{0, 2, 4}, {0.05, 0.25, 0.1}}, 0, False, 3, False, 0.8, True)
        Assert.Equal({3.0, 0.8, 0.1}, {ax.AxisX.Maximum, ax.AxisY.Maximum, ax.AxisY.Interval})
    End Sub
End Class
