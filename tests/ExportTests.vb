Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports SASID_A

''' <summary>
''' Each export test starts from a new extension-less base path from Base, writes through one Export
''' instance and reads the written files back. The delegates Datos and Sitio feed the Más opciones
''' dialog the same site the engine tests compute directly.
''' </summary>
Public Class ExportTests
    ''' <summary>
    ''' The "N" format gives 32 hex digits without hyphens, so each call yields a new name and tests
    ''' running in parallel or repeated runs never share a file.
    ''' </summary>
    Private Shared Function Base() As String
        Return Path.Combine(Path.GetTempPath(), "sasid_exp_" & Guid.NewGuid().ToString("N"))
    End Function

    ''' <summary>
    ''' Values go in as already formatted strings; the TXT check at Ts expects "1.500" exactly as
    ''' given.
    ''' </summary>
    Private Shared Function Params() As Export.ParamSismicos
        Dim p As New Export.ParamSismicos
        p.Add("Ts", "1.500", Nothing) : p.Add("a0", "0.102", Nothing)
        Return p
    End Function

    ''' <summary>
    ''' Only the spectrum type varies between calls; the four strings are written as given, so "2.0"
    ''' is what the TXT check finds after "Comportamiento sísmico".
    ''' </summary>
    Private Shared Function Factores(tipo As Espectro.tipoEspectro) As Export.FactoresSismicos
        Return New Export.FactoresSismicos(tipo, "B", "1.0", "2.0", "1.0")
    End Function

    ''' <summary>
    ''' Rows are points: column 0 is the period T, column 1 the ordinate. The last four TXT lines
    ''' are the header and these three rows joined by tabs, and the CSV ends with "1.000,0.309".
    ''' </summary>
    Private Shared Function Tabla() As String(,)
        Return {{"0.000", "0.050"}, {"0.500", "0.243"}, {"1.000", "0.309"}}
    End Function

    ' Metadata lines start with "$"; factors only for the design spectrum; the CSV quotes the site
    ' line. The stored name gets the format's extension unless it already ends in it (any case),
    ' and it stays for the next export: after "x.txt" a CSV export writes "x.txt.CSV".
    <Fact>
    Public Sub ToTxtAndCsvWriteSiteFactorsParametersAndTable()
        Dim b = Base(), ex As New Export, ps = Params(), t = Tabla()
        Assert.True(ex.SetFileToSave(b))
        Assert.True(ex.ToTXT("E", "m1", "19.40", "-99.08", Factores(Espectro.tipoEspectro.DeDiseño), ps, t, False))
        Dim txt = File.ReadAllLines(b & ".txt")
        ' Index 1 is the second line; the first line is not checked here.
        Assert.Equal("$" & vbTab & "Espectro de diseño para las coordenadas indicadas.", txt(1))
        Assert.Contains("$" & vbTab & "Latitud:" & vbTab & "19.40", txt)
        Assert.Contains("$" & vbTab & "Comportamiento sísmico" & vbTab & "2.0", txt)
        Assert.Contains("$" & vbTab & "Ts" & vbTab & "1.500" & vbTab & "[s]", txt)
        ' Skip(Length - 4) takes the header plus the three rows, so the table must be the last
        ' thing written and in row order.
        Assert.Equal({"$T [s]" & vbTab & "a", "0.000" & vbTab & "0.050", "0.500" & vbTab & "0.243", "1.000" & vbTab & "0.309"}, txt.Skip(txt.Length - 4).ToArray())

        Assert.True(ex.ToCSV("E", "m1", "Calle 1, Centro", "19.40", "-99.08", Factores(Espectro.tipoEspectro.Elastico), ps, t, False))
        Dim csv = File.ReadAllLines(b & ".txt.CSV")
        ' The address holds a comma, so the whole field is quoted (the doubled quotes are VB
        ' escapes) to keep it one CSV field.
        Assert.Equal("$,""Espectro elástico sin modificar para el sitio: Calle 1, Centro.""", csv(1))
        Assert.DoesNotContain(csv, Function(l) l.Contains("Factores"))
        Assert.Equal("1.000,0.309", csv.Last())

        ' The lowercase ".csv" counts as the CSV extension, so ToCSV must not append ".CSV"; this
        ' call's return value is not checked.
        ex.SetFileToSave(b & ".csv")
        ' This call has no site argument; only the resulting file name is checked.
        Assert.True(ex.ToCSV("E", "m1", "19.40", "-99.08", Factores(Espectro.tipoEspectro.DeDiseño), ps, t, False))
        Assert.True(File.Exists(b & ".csv") AndAlso Not File.Exists(b & ".csv.CSV"))
    End Sub

    ' Page 1: title, coordinates, factors, parameters and the chart+map image; page 2: the table.
    <Fact>
    Public Sub ToPdfWritesReportWithImageAndTablePage()
        Dim b = Base(), ex As New Export, ps = Params(), t = Tabla()
        ' A blank 400x200 bitmap is enough: the test only checks that an image object is embedded.
        Dim img As New Drawing.Bitmap(400, 200)
        img.SetResolution(96, 96)
        ex.SetFileToSave(b)
        Assert.True(ex.ToPDF("E", "m1", "19.40", "-99.08", Factores(Espectro.tipoEspectro.DeDiseño), ps, img, t, False))
        ' Code page 28591 (ISO-8859-1) maps each byte to one character, so the binary PDF can be
        ' searched as text; "ñ" then appears as the octal escape \361, its Latin-1 code 241.
        Dim pdf = Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(b & ".pdf"))
        Assert.StartsWith("%PDF", pdf)
        ' This counts page objects but not the "/Type /Pages" tree node, so exactly two pages: the
        ' report and the table.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(pdf, "/Type /Page\b(?!s)").Count)
        ' Each "(text) Tj" is a PDF text-showing operator, so every value must be drawn as its own
        ' string.
        For Each s In {"(Espectro de dise\361o) Tj", "(19.40) Tj", "(Hiperestaticidad) Tj", "(Ts) Tj", "(0.243) Tj", "/Subtype /Image"}
            Assert.Contains(s, pdf)
        Next
        ' A table too tall even for four blocks (T to 20 s by 0.05 s) still goes in, in four blocks.
        Dim largo(400, 1) As String
        ' i / 20 runs 0, 0.05 … 20 over 401 rows. The invariant culture keeps a dot decimal
        ' separator whatever the machine's culture.
        For i = 0 To 400 : largo(i, 0) = (i / 20).ToString("0.000", Globalization.CultureInfo.InvariantCulture) : largo(i, 1) = "0.100" : Next
        ex.SetFileToSave(b & "L")
        Assert.True(ex.ToPDF("E", "m1", "19.40", "-99.08", Factores(Espectro.tipoEspectro.DeDiseño), ps, img, largo, False))
        ' 20.000 is the last row, so finding it shows nothing was dropped at the end of the last
        ' block.
        Assert.Contains("(20.000) Tj", Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(b & "L.pdf")))
    End Sub

    <Fact>
    Public Sub CheckDataArrayMergesRepeatedPeriodsAndRefusesBadTables()
        Dim ex As New Export
        Dim d As String(,) = {{"0.0", "0.1"}, {"0.5", "0.3"}, {"0.5", "0.4"}, {"1.0", "0.2"}}
        ' Rows 1 and 2 share period 0.5. The merge keeps the later ordinate 0.4, so 4 rows become
        ' 3 (UBound 2), and the array is replaced in place.
        Assert.True(ex.CheckDataArray(d))
        Assert.Equal(2, UBound(d, 1))
        Assert.Equal({"0.5", "0.4"}, {d(1, 0), d(1, 1)})
        Dim one As String(,) = {{"0.0", "0.1"}}
        Dim texto As String(,) = {{"0.0", "0.1"}, {"x", "0.2"}}
        Dim tres As String(,) = {{"0.0", "0.1", "0"}, {"0.5", "0.2", "0"}}
        ' Refused: a single point, a non-numeric period ("x") and a table of three columns.
        Assert.False(ex.CheckDataArray(one))
        Assert.False(ex.CheckDataArray(texto))
        Assert.False(ex.CheckDataArray(tres))
    End Sub

    ''' <summary>
    ''' Fills p through ByRef: at its callers p is declared without New, so the values must be
    ''' written back. All six mesh flags are on.
    ''' </summary>
    Private Shared Function Sitio(ByRef p As Calcula_Espectros.NTC16v1_Prop, full As Boolean) As Boolean
        p.Grupo = NTC16_MO_v1_Esp.Grupo.B : p.Q = 2 : p.FRegular = NTC16_MO_v1_Esp.Regularidad.Regular
        p.R = True : p.k1 = 1 : p.PLatitud = 19.4 : p.PLongitud = -99.08
        p.IncluirMalla = New Boolean() {True, True, True, True, True, True}
        Return True
    End Function

    ''' <summary>
    ''' Period axis from 0 to tmax in steps of dt; ForzarTs asks for the site period to be added to
    ''' the grid.
    ''' </summary>
    Private Shared Function Eje(tmax As Double, dt As Double) As Calcula_Espectros.ED_Prop
        Dim v As New EJE With {.Min = 0, .Max = tmax, .UnidadMayor = dt}
        Return New Calcula_Espectros.ED_Prop With {.ForzarTs = True, .Vector = v}
    End Function

    ''' <summary>
    ''' The engine array is 2 x n (row 0 periods, row 1 ordinates). Rounding to 3 decimals and F3
    ''' formatting make both sides comparable as text.
    ''' </summary>
    Private Shared Function Filas(esp(,) As Double) As String()
        Return Enumerable.Range(0, UBound(esp, 2) + 1).Select(Function(i) String.Format("{0:F3} {1:F3}", Math.Round(esp(0, i), 3), Math.Round(esp(1, i), 3))).ToArray()
    End Function

    ''' <summary>
    ''' The string table is n x 2 (one row per point) and is joined as given, so CalculaToString
    ''' must already produce the F3 text of the engine's values.
    ''' </summary>
    Private Shared Function Filas(m(,) As String) As String()
        Return Enumerable.Range(0, UBound(m, 1) + 1).Select(Function(i) m(i, 0) & " " & m(i, 1)).ToArray()
    End Function

    ' Each type gives its own spectrum: design = Get_Esp(False), elastic = Get_Esp(True), uniform
    ' hazard = EPUItem (Q = 2, so design and elastic differ).
    <Fact>
    Public Sub CalculaToStringGivesThePointsOfTheChosenType()
        Dim nv = EngineTests.Motor(), p As Calcula_Espectros.NTC16v1_Prop, ed = Eje(4, 0.5)
        Sitio(p, True)
        ' The engine object built directly with the same site and axis gives the expected points
        ' for each type.
        Dim n As New NTC16_MO_v1_Esp(nv, p.IncluirMalla, p.PLongitud, p.PLatitud, ed.Vector, p.Grupo, p.Q, p.FRegular, p.R, p.k1, True)
        Dim c As New Calcula_Espectros
        Assert.Equal(Filas(n.Get_Esp(False)), Filas(c.CalculaToString(Espectro.tipoEspectro.DeDiseño, nv, ed, p)))
        Assert.Equal(Filas(n.Get_Esp(True)), Filas(c.CalculaToString(Espectro.tipoEspectro.ElasticoSinModificar, nv, ed, p)))
        Assert.Equal(Filas(n.EPUItem.Get_Esp()), Filas(c.CalculaToString(Espectro.tipoEspectro.PeligroUniforme, nv, ed, p)))
        Assert.NotEqual(Filas(n.Get_Esp(False)), Filas(n.Get_Esp(True)))
    End Sub

    Private Shared Function Datos(ByRef fs As Export.FactoresSismicos, ByRef lat As String, ByRef lon As String, ByRef ps As Export.ParamSismicos,
                                  ByRef img As Drawing.Bitmap, ByRef malla As String, ByRef dir As String) As Boolean
        ' The main window's own choice (design) differs from the one made in the dialog.
        fs = Factores(Espectro.tipoEspectro.DeDiseño) : lat = "19.400000" : lon = "-99.080000"
        ps = Params() : malla = "m1" : dir = Nothing
        Return True
    End Function

    ' Más opciones: the typed name is the file (no save dialog) and the chosen type, T max and ΔT
    ' give title and table; only the closing message box comes up.
    <Fact>
    Public Sub MasOpcionesWritesChosenSpectrumToTypedFile()
        Dim b = Base(), cerrados As New List(Of String)
        ' A WinForms Timer ticks on the UI thread, so it still fires while the click below blocks
        ' in the closing message, and it closes every open form except frm.
        Using frm As New Export_Esp(AddressOf Datos, EngineTests.Motor(), AddressOf Sitio), t As New Timer With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   ' ToList takes a snapshot because closing a form changes
                                   ' Application.OpenForms during the loop.
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot frm).ToList()
                                       cerrados.Add(f.GetType().Name) : f.Close()
                                   Next
                               End Sub
            ' Show plus DoEvents lets the form's load run before its controls are set.
            frm.Show() : Application.DoEvents()
            ' SelectedIndex is set from enum values, so the combo items must follow the enum
            ' order.
            frm.CBox_FileType.SelectedIndex = Export.exportFormat.TabTXT
            frm.CBox_TipoEspectro.SelectedIndex = Espectro.tipoEspectro.ElasticoSinModificar
            frm.Num_T.Value = 3 : frm.Num_deltaT.Value = 0.5D : frm.ChBox_FPC.Checked = False
            frm.Txt_FileName.Text = b
            ' Started just before the click, because PerformClick does not return until the
            ' message is closed.
            t.Start()
            frm.CB_Aceptar.PerformClick()
            t.Stop()
        End Using
        ' Exactly one other form was found and closed during the click.
        Assert.Equal(1, cerrados.Count)
        Dim txt = File.ReadAllLines(b & ".txt")
        Assert.Equal("$" & vbTab & "Espectro elástico sin modificar para las coordenadas indicadas.", txt(1))
        Dim p As Calcula_Espectros.NTC16v1_Prop : Sitio(p, True)
        ' The dialog does not force Ts, so T max 3 by 0.5 gives 0, 0.5 … 3, the 7 points checked
        ' below.
        Dim ed = Eje(3, 0.5) : ed.ForzarTs = False
        Dim esperado = Filas(New Calcula_Espectros().CalculaToString(Espectro.tipoEspectro.ElasticoSinModificar, EngineTests.Motor(), ed, p))
        ' Filas joins with a space and the TXT uses tabs, so the expected lines are converted
        ' before comparing with the file's tail.
        Assert.Equal(esperado.Select(Function(l) l.Replace(" ", vbTab)), txt.Skip(txt.Length - esperado.Length))
        Assert.Equal(7, esperado.Length)
        ' Site data that do not come: no file, and the dialog stays open.
        Using frm As New Export_Esp(Function(ByRef fs As Export.FactoresSismicos, ByRef lat As String, ByRef lon As String, ByRef ps As Export.ParamSismicos,
                                             ByRef img As Drawing.Bitmap, ByRef malla As String, ByRef dir As String) False, EngineTests.Motor(), AddressOf Sitio)
            frm.Show() : Application.DoEvents()
            frm.Txt_FileName.Text = b & "F"
            frm.CB_Aceptar.PerformClick()
            Assert.True(frm.Visible)
        End Using
        ' The "F*" pattern matches the base name with any extension, so no file at all was
        ' written.
        Assert.Empty(Directory.GetFiles(Path.GetTempPath(), Path.GetFileName(b) & "F*"))
    End Sub
End Class
