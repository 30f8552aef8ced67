' Drives the spectrum form: startup wiring, the three ways of choosing a site (clicking the map,
' typing coordinates, or an address lookup), the spectrum chart with its optional data grid, and
' the map isolines. A site mode chosen in CBox_SelOp flows through SelectedOption into
' ManageControls, which shows the matching input panel and keeps the menu checks and the map
' selection flag in step. Chosen coordinates go to Load_Coordenate and set the shared wasDirection
' flag. The chart series' Enabled state and legend texts feed Prepare_CBoxEligeEsp, which in turn
' calls Load_Data whenever the data panel is visible.
Imports System.Windows.Forms.DataVisualization.Charting
Imports DrawerLibrary
Imports MapViewerLibrary
Imports SASID_A.StyleMng

Partial Public Class SASID_A
    Inherits System.Windows.Forms.Form

#Region "Main Methods"
    ''' <summary>
    ''' Fills DataView_3 with the X and Y of every point of the enabled series whose legend equals
    ''' the text chosen in CBox_EligeEsp, each rounded to StyleMng.Number.DataRound places and
    ''' formatted with DataFormat. The search runs only while Panel_Space is shown; if no enabled
    ''' series matches, the grid is just left empty. When several enabled series share the legend,
    ''' the loop keeps the last one.
    ''' </summary>
    Sub Load_Data()
        Dim col_idx As Integer = -1
        Dim row() As String = Nothing
        Dim formatNumber As String = StyleMng.Number.DataFormat
        Dim found As Boolean = Panel_Space.Visible
        Dim iSerie, iPunto As Integer

        If Panel_Space.Visible Then
            With Graf_1.Series
                For iSerie = 0 To .Count - 1
                    With .Item(iSerie)
                        If .Enabled Then
                            If CBox_EligeEsp.SelectedItem.ToString = .LegendText Then
                                col_idx = iSerie
                            End If
                        End If
                    End With
                Next
            End With
        End If
        found = col_idx > -1
        With DataView_3
            .Rows.Clear()
            If found Then
                With Graf_1.Series.Item(col_idx)
                    ' One two-cell array is reused for every point; each Rows.Add call writes its
                    ' current values into a new row.
                    ReDim row(1)
                    For iPunto = 0 To .Points.Count - 1
                        With .Points(iPunto)
                            row(0) = String.Format(formatNumber, Math.Round(.XValue, StyleMng.Number.DataRound))
                            row(1) = String.Format(formatNumber, Math.Round(.YValues(0), StyleMng.Number.DataRound))
                        End With
                        DataView_3.Rows.Add(row)
                    Next
                End With

            End If
        End With

    End Sub
    ''' <summary>
    ''' Rebuilds CBox_EligeEsp from the legend texts of the enabled chart series, keeping the
    ''' previous choice when its text is still listed and falling back to the first item otherwise.
    ''' </summary>
    Private Sub Prepare_CBoxEligeEsp()
        Dim CommonCount, col_sel As Integer
        Dim ok As Boolean
        Dim VectText() As String = Nothing
        Dim theSelected As String = Nothing
        Dim col_count As Integer
        With Graf_1.Series
            CommonCount = -1
            For col_count = 0 To .Count - 1
                With .Item(col_count)
                    If .Enabled Then
                        CommonCount += 1
                        ReDim Preserve VectText(CommonCount)
                        VectText(CommonCount) = .LegendText
                    End If
                End With

            Next
            ' CommonCount is the last index used, so ok needs at least two enabled series; with
            ' one or none the combo keeps its old items and no grid reload happens here.
            ok = CommonCount > 0
        End With
        If Not ok Then Exit Sub
        With CBox_EligeEsp
            ' The old choice is kept by text before Clear, since Clear resets SelectedIndex to -1
            ' and positions shift once series are enabled or disabled.
            col_sel = .SelectedIndex
            If col_sel >= 0 Then
                theSelected = .SelectedItem.ToString
            End If
            .Items.Clear()
            .Items.AddRange(VectText)
            If col_sel >= 0 Then
                ok = False
                For col_count = 0 To .Items.Count - 1
                    If .Items.Item(col_count).ToString = theSelected Then
                        .SelectedIndex = col_count
                        ok = True
                        Exit For
                    End If
                Next
                If Not ok Then .SelectedIndex = 0
            Else
                .SelectedIndex = 0
            End If
            ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so the grid
            ' is reloaded here explicitly when it is on screen.
            If Panel_Space.Visible Then Load_Data()
        End With
    End Sub
    ''' <summary>
    ''' Places image01 and image02 side by side on a white bitmap with a gap of space_cm
    ''' centimetres; the shorter image is scaled up to the taller one's height, keeping its aspect
    ''' ratio. The gap in pixels uses the horizontal DPI of the image being scaled (image01 when
    ''' heights match), at 2.54 cm per inch.
    ''' </summary>
    Private Function JoinToImage(ByRef image01 As System.Drawing.Bitmap,
                                 ByRef image02 As System.Drawing.Bitmap,
                                 ByVal space_cm As Single) As System.Drawing.Bitmap
        Dim PX_1, PX_2, PX_Full, PY_Full, PY_01, PY_02 As Integer
        Dim space_PX As Integer
        PY_01 = image01.Height
        PY_02 = image02.Height
        PX_1 = image01.Width
        PX_2 = image02.Width
        ' Example: image01 200x100, image02 300x150 at 96 dpi and space_cm 1 give space_PX =
        ' Round(37.8) = 38 and PX_1 = 150*200\100 = 300, so the result is 638x150.
        If PY_01 < PY_02 Then
            space_PX = Math.Round(space_cm * image01.HorizontalResolution / 2.54F)
            ' Integer division truncates the scaled width, so it can be a pixel short of the exact
            ' ratio.
            PX_1 = PY_02 * PX_1 \ PY_01
            PY_01 = PY_02
        ElseIf PY_01 > PY_02 Then
            space_PX = Math.Round(space_cm * image02.HorizontalResolution / 2.54F)
            PX_2 = PY_01 * PX_2 \ PY_02
            PY_02 = PY_01
        Else
            space_PX = Math.Round(space_cm * image01.HorizontalResolution / 2.54F)
        End If

        PX_Full = PX_1 + PX_2 + space_PX

        ' Equal to the height both images end up with, since the shorter one was scaled to match.
        PY_Full = Math.Max(image01.Height, image02.Height)

        Dim nBitM As New Bitmap(PX_Full, PY_Full)

        Using grafImg As Graphics = Graphics.FromImage(nBitM)
            ' Mono gives a new Bitmap 0 dpi (GDI+ gives the screen's); the PDF sizes the image by it.
            nBitM.SetResolution(grafImg.DpiX, grafImg.DpiY)

            grafImg.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            grafImg.FillRectangle(Brushes.White, 0, 0, PX_Full, PY_Full)
            grafImg.DrawImage(image01, 0, 0, PX_1, PY_01)
            grafImg.DrawImage(image02, PX_1 + space_PX, 0, PX_2, PY_02)

            grafImg.Save()
        End Using

        Return nBitM
    End Function
    ''' <summary>
    ''' Delegates to the map control's own image capture.
    ''' </summary>
    Private Function MapaToImage() As Bitmap
        Return CDMX_MapV.MapaToImage()
    End Function
    ''' <summary>
    ''' Moves the map view to a fixed rectangle given as two corner coordinate pairs; the load
    ''' handler calls it once, after the site mode is set.
    ''' </summary>
    Private Sub MapaInPosicion()
        CDMX_MapV.MoveMapToCoords(19.58, -99.3, 19.24, -98.9)
    End Sub
    ''' <summary>
    ''' Shows the input panel for the chosen site mode (0 map point, 1 coordinates, 2 address), fits
    ''' the first row of TableLayoutPanel1 to it, and mirrors the mode in the three Tsm_04 menu
    ''' checks. Any mode other than 0 turns map selection off; mode 0 does not turn it on here,
    ''' since SelectedOption does that once ChBox_SelDot is checked.
    ''' </summary>
    Private Sub ManageControls()
        ' Layout is suspended so the visibility and row-height changes are laid out once at
        ' ResumeLayout.
        Me.SuspendLayout()

        Flow_Coord.Visible = CBox_SelOp.SelectedIndex = 1
        With Flow_Dir
            If CBox_SelOp.SelectedIndex = 2 Then
                .Visible = True
            Else
                .Visible = False
            End If
        End With
        CB_Modificar.Visible = CBox_SelOp.SelectedIndex <> 0
        ChBox_SelDot.Visible = CBox_SelOp.SelectedIndex = 0
        If CBox_SelOp.SelectedIndex <> 0 Then
            CDMX_MapV.SeleccionHabilitada = False
        End If
        With TableLayoutPanel1.RowStyles(0)
            ' The row gets the visible panel's height plus 6 pixels; for an index outside 0 to 2
            ' the height stays as it was, but SizeType still becomes Absolute.
            .SizeType = System.Windows.Forms.SizeType.Absolute
            Select Case CBox_SelOp.SelectedIndex
                Case 0
                    .Height = CB_Modificar.Height + 6
                Case 1
                    .Height = Flow_Coord.Height + 6
                Case 2
                    .Height = Flow_Dir.Height + 6
            End Select
        End With

        Tsm_04_sel_punto.Checked = CBox_SelOp.SelectedIndex = 0
        Tsm_04_sel_coord.Checked = CBox_SelOp.SelectedIndex = 1
        Tsm_04_sel_dir.Checked = CBox_SelOp.SelectedIndex = 2

        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Creates the chart helper GrafC and CMalla_4, fills the four design combos with fixed options
    ''' and default choices, names the first chart series, and then builds the spectrum choice
    ''' combo.
    ''' </summary>
    Private Sub Prepare_EspectMenu()
        GrafC = New GrafControl(Graf_1)
        With GrafC
            With .Eje(0)
                .Max = StyleMng.Grafica.Y_Max
            End With
            With .Eje(1)
                .Max = StyleMng.Grafica.X_Max
            End With
        End With
        CMalla_4 = New Mallas(Mallas.Malla.m_1985, Mallas.Malla._Infinito)

        Dim textos() As String = Nothing
        'Grupo------------------------------------------------
        textos = New String(2) {"B", "A1", "A2"}
        CBox_Grupo_4.Items.AddRange(textos)
        CBox_Grupo_4.SelectedIndex = 0
        'Regularidad------------------------------------------
        textos = New String(2) {"1.0", "0.8", "0.7"}
        CBox_Irreg_4.Items.AddRange(textos)
        CBox_Irreg_4.SelectedIndex = 0
        'Factor comportamiento------------------------------------------
        textos = New String(4) {"1.0", "1.5", "2.0", "3.0", "4.0"}
        CBox_Q_4.Items.AddRange(textos)
        CBox_Q_4.SelectedIndex = 0
        'k1=x1/x-----------------------------------------------
        textos = New String(2) {"0.8", "1.0", "1.25"}
        CBox_k1_4.Items.AddRange(textos)
        ' k1 defaults to its middle entry, 1.0, while the other combos default to their first
        ' entry.
        CBox_k1_4.SelectedIndex = 1

        'Espectros para gráfica
        textos = New String(2) {"E. Diseño 2017", "E. Elástico 2017", "E. Peligro Uniforme 2017"}
        Dim count_0, limite As Integer
        With Graf_1.Series
            ' Legends go only to series that exist: with two series in Graf_1 the third text is
            ' skipped by the Exit For.
            limite = UBound(textos)
            For count_0 = 0 To limite
                If count_0 > .Count - 1 Then Exit For
                .Item(count_0).LegendText = textos(count_0)
            Next
        End With

        'Elije espectro 
        Prepare_CBoxEligeEsp()
    End Sub
    ''' <summary>
    ''' Widens the drop-down list of CBox_Results so the longest result text fits, measured with the
    ''' combo's font; the width never falls below the smaller of its current drop-down width and the
    ''' control width.
    ''' </summary>
    Private Sub ResizeCBox_Results()
        Dim horizontalExtra As Integer

        With CBox_Results
            Dim g As Graphics = .CreateGraphics()
            Dim font As System.Drawing.Font = .Font
            Dim maxLineWidth As Integer = Math.Min(.DropDownWidth, .Width)

            ' If the vertical scrollbar will be shown then consider its width.
            If .Items.Count > .MaxDropDownItems Then
                horizontalExtra = SystemInformation.VerticalScrollBarWidth
            End If
            For Each lineitem In .Items
                ' Example: items measuring 180 and 240 pixels, with 10 items and MaxDropDownItems
                ' 8, give 240 plus the scroll bar width as the new drop-down width.
                Dim lineWidth As Integer = CType(g.MeasureString(.GetItemText(lineitem), font).Width, Integer) + horizontalExtra
                If maxLineWidth < lineWidth Then
                    maxLineWidth = lineWidth
                End If
            Next
            g.Dispose()
            .DropDownWidth = maxLineWidth
        End With
    End Sub
    ''' <summary>
    ''' Applies a site mode, in two passes when needed: if the combo shows another index, setting
    ''' SelectedIndex raises SelectedIndexChanged, whose handler calls back here with the now
    ''' matching index.
    ''' </summary>
    Private Sub SelectedOption(ByVal selectedIndex As Integer)
        If CBox_SelOp.SelectedIndex = selectedIndex Then
            Select Case selectedIndex
                Case 0
                    ' In mode 0 map selection is switched on only once ChBox_SelDot is checked;
                    ' checking it from here raises CheckedChanged, which calls SelectedOption(0)
                    ' again and reaches this first branch.
                    If ChBox_SelDot.Checked Then
                        CDMX_MapV.SeleccionHabilitada = True
                        ManageControls()
                    Else
                        ChBox_SelDot.Checked = True
                    End If
                Case 1
                    ManageControls()
                Case 2
                    ManageControls()
            End Select
        Else
            CBox_SelOp.SelectedIndex = selectedIndex
        End If
    End Sub
    ''' <summary>
    ''' Remembers the control that had focus so a later Tab in Flow_01 can give it back, then moves
    ''' focus to Flow_01.
    ''' </summary>
    Private Sub Set_Flow_01_Focus()
        lastActiveCtr = FindCtrlFocus(Me)
        Flow_01.Focus()
    End Sub
    ''' <summary>
    ''' Sends the CalculaLomas grid, computed from NorvaDex and the meshes selected in CMalla_4, to
    ''' the map as isolines named StyleMng.CDMX.LomasNombre over the NorvaDex bounds and grid steps.
    ''' NorvaDex must already exist, so this works only after the load handler has created it.
    ''' </summary>
    Private Sub SetAreaLomas()
        Using watch As New Hourglass
            With NorvaDex
                Dim ci As New Coordenada(.Ylo, .Xlo)
                Dim cf As New Coordenada(.Yhi, .Xhi)
                Dim CalcESP As New Calcula_Espectros
                CDMX_MapV.SetIsoLineas(StyleMng.CDMX.LomasNombre, ci, cf, .deltaX, .deltaY, CalcESP.CalculaLomas(NorvaDex, CMalla_4.MatrizSelectedMallas()), StyleMng.CDMX.Lomas_Color, StyleMng.CDMX.TransLago_Color, True)
            End With

        End Using
    End Sub
    ''' <summary>
    ''' Computes the variation of one parameter over the NorvaDex grid for the selected meshes,
    ''' hands it to the map under a name for that parameter and turns isoline display on.
    ''' </summary>
    Private Sub SetIsoline(ByVal theParam As NTC16_MO_v1_Esp.Parametro)
        Dim NombIso As String

        Using watch As New Hourglass
            Select Case theParam
                Case NTC16_MO_v1_Esp.Parametro.Ts
                    NombIso = StyleMng.CDMX.IsoLine_Name_Ts
                Case NTC16_MO_v1_Esp.Parametro.k
                    NombIso = StyleMng.CDMX.IsoLine_Name_k
                Case NTC16_MO_v1_Esp.Parametro.c
                    NombIso = StyleMng.CDMX.IsoLine_Name_c
                Case NTC16_MO_v1_Esp.Parametro.a0
                    NombIso = StyleMng.CDMX.IsoLine_Name_a0
                ' Any other parameter is still drawn, under the literal name Null.
                Case Else
                    NombIso = "Null"
            End Select
            With NorvaDex
                Dim ci As New Coordenada(.Ylo, .Xlo)
                Dim cf As New Coordenada(.Yhi, .Xhi)
                Dim CalcESP As New Calcula_Espectros
                ' The fourth argument is Nothing where SetAreaLomas passes a colour, and the last
                ' one follows the checked state of Tsm_02_InterBi at the moment of the call.
                CDMX_MapV.SetIsoLineas(NombIso, ci, cf, .deltaX, .deltaY,
                                   CalcESP.CalculaVariacion(NorvaDex, CMalla_4.MatrizSelectedMallas(), theParam),
                                   Nothing,
                                   StyleMng.CDMX.Isoline_MaxColor,
                                   Tsm_02_InterBi.Checked)
            End With
            CDMX_MapV.ShowIsoLineas = True
        End Using

    End Sub
    ''' <summary>
    ''' Reads the number before the first space, so "12.5 %" gives 12.5; CDbl follows the current
    ''' culture's decimal separator. Empty text, a non-numeric first word or any other failure gives
    ''' 0.
    ''' </summary>
    Private Function TextoAPorcentaje(Texto As String) As Double
        Dim partes() As String
        Try
            partes = Split(Texto, " ")
            TextoAPorcentaje = CDbl(partes(0))
        Catch ex As Exception
            TextoAPorcentaje = 0.0
        End Try
    End Function
    ''' <summary>
    ''' Toggles the data panel beside the chart and the button caption; hiding clears the grid,
    ''' while showing stretches DataView_3 down to the bottom of Graf_1 and rebuilds the spectrum
    ''' combo.
    ''' </summary>
    Private Sub ViewData_ShowHide()
        With DataView_3
            If Panel_Space.Visible Then
                Panel_Space.Visible = False
                CB_ViewData.Text = "Mostrar &datos"
                .Rows.Clear()
            Else
                .SuspendLayout()
                ' The panel is made visible before Prepare_CBoxEligeEsp, because that method and
                ' Load_Data fill the grid only while Panel_Space is visible.
                Panel_Space.Visible = True
                .Height = Graf_1.Top + Graf_1.Height - .Top + .Margin.Top
                CB_ViewData.Text = "Ocultar &datos"
                Prepare_CBoxEligeEsp()
                .ResumeLayout()
            End If
        End With
    End Sub
#End Region

#Region "WinEvents"
    ''' <summary>
    ''' Escape anywhere in the form moves focus to Flow_01 and is consumed by returning True; every
    ''' other key, or a message whose WParam cannot be read as a key, goes to the base handling.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim goodData As Boolean = True
        Dim msgKeyDown As System.Windows.Forms.Keys
        Try
            ' WParam carries the key code alone, without the modifier bits in keyData, so Escape
            ' matches whatever modifiers are held; ToInt32 throws when the value does not fit 32
            ' bits.
            msgKeyDown = CType(msg.WParam.ToInt32(), System.Windows.Forms.Keys)
        Catch ex As Exception
            goodData = False
        End Try
        If goodData Then
            Select Case msgKeyDown
                Case Keys.Escape
                    Set_Flow_01_Focus()
                    Return True
                Case Else
                    Return MyBase.ProcessCmdKey(msg, keyData)
            End Select
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function
    ''' <summary>
    ''' Several handlers are called directly with the load's sender and e, to put the chart, map and
    ''' panels into the state their controls' starting values imply. The site mode is set to
    ''' coordinates (1) before the map is positioned.
    ''' </summary>
    Private Sub SASID_A_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using c_ico As New C_Icon
            Me.Icon = c_ico.Icon
        End Using

        Hide_MyFlow()

        ArrangeFlow()
        ViewData_ShowHide()

        ' Syncs the third chart series' Enabled flag with the checkbox's starting state and
        ' rebuilds the spectrum combo to match.
        ChBox_EPUShow_CheckedChanged(sender, e)
        Tsm_03_MostrarMuni_Click(sender, e)

        Prepare_EspectMenu()

        DesignFormValues()

        SelectedOption(1)
        MapaInPosicion()
        ' The click handler flips between the two coordinate layouts according to the button
        ' caption, so its effect here depends on the caption set in the designer.
        CB_CoordMoreLess_Click(sender, e)

        AllowAdvanceOptions(sp_SASID_A.Dev)
        AllowComparativa(False, Espectro.tipoEspectro.DeDiseño, False)
        ' NorvaDex is built after Prepare_EspectMenu because CargaForma takes CMalla_4's selection,
        ' and that method creates CMalla_4.
        NorvaDex = New NorvaDex.Esp
        NorvaDex.CargaForma(CMalla_4.MatrizSelectedMallas())
        Tsm_03_DivLomas_Click(sender, e)
        ' Loads whatever coordinate Txt_Latitud and Txt_Longitud hold; text that does not parse
        ' shows the error message box.
        CB_Modificar_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Looks up the typed address through GMaps and lists each result as "n. address" in
    ''' CBox_Results. One result is shown in Txt_OneResult instead of the combo, several leave the
    ''' combo visible, and none, an invalid reply or no reply show "[Sin resultados]". An error text
    ''' is shown only after the Using block ends.
    ''' </summary>
    Private Sub CB_Buscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Buscar.Click
        Dim gmap As New GMaps.GMaps
        Dim message As String = Nothing
        Dim procConError As Boolean
        Dim maxVector As Integer

        Using watch As New Hourglass
            procConError = True
            oRequest = gmap.RequestDirection(Txt_Calle.Text, Txt_Numero.Text, Txt_Colonia.Text, Txt_CodigoPostal.Text, CBox_Municipio.SelectedItem.ToString)

            If oRequest Is Nothing = False Then
                With oRequest
                    If .gmValid Then
                        'Request Results----------------------------------------------------------
                        CBox_Results.Items.Clear()
                        For count_0 As Integer = 0 To .numberResults - 1
                            CBox_Results.Items.Add(CStr(count_0 + 1) & ". " & .Result(count_0).formattedAddress)
                        Next
                        If .numberResults > 0 Then
                            ' Moving the index from -1 to 0 raises SelectedIndexChanged, so the
                            ' first result's coordinate is loaded right away and wasDirection
                            ' becomes True.
                            CBox_Results.SelectedIndex = 0
                            ResizeCBox_Results()
                        End If
                        'Selected Result from CBox_Results
                        maxVector = .numberResults
                        If maxVector < 1 Then
                            procConError = True
                        ElseIf maxVector = 1 Then
                            procConError = False
                            Panel_OneResult.Visible = True
                            Txt_OneResult.Text = GetSelectedDirection()
                            CBox_Results.Visible = False
                        Else
                            procConError = False
                            Panel_OneResult.Visible = False
                            Txt_OneResult.Text = Nothing
                            CBox_Results.Visible = True
                        End If
                    Else
                        message = .ErrorMessage
                        procConError = True
                    End If
                End With
            Else
                ' procConError keeps its starting True here, so this path also shows [Sin
                ' resultados].
                message = "Error general al procesar dirección"
            End If

            If procConError Then
                Panel_OneResult.Visible = True
                CBox_Results.Visible = False
                Txt_OneResult.Text = "[Sin resultados]"
            End If
        End Using

        If message <> Nothing Then
            MessageBox.Show(message, Mensaje.MsgTitle())
        End If
    End Sub
    ''' <summary>
    ''' Copies the coordinate held in column 1 of DataView_2 (row 0 latitude, row 1 longitude) into
    ''' the text boxes and loads it. A cell that is missing or not numeric, or a value of exactly
    ''' zero in either, leaves everything unchanged.
    ''' </summary>
    Private Sub CB_Current_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Current.Click
        Dim latit As Double
        Dim longit As Double

        Try
            With DataView_2
                longit = CDbl(.Item(1, 1).Value)
                latit = CDbl(.Item(1, 0).Value)
            End With
        Catch ex As Exception
            longit = 0.0
            latit = 0.0
        End Try
        If longit = 0.0 OrElse latit = 0.0 Then Exit Sub

        'Use current Coordinate
        With Txt_Longitud
            .Text = CStr(longit)
        End With
        With Txt_Latitud
            .Text = CStr(latit)
        End With

        Load_Coordenate(latit, longit)
        wasDirection = False

    End Sub
    ''' <summary>
    ''' Any failure, whether parsing the text boxes or inside Load_Coordenate, shows one message and
    ''' leaves wasDirection unchanged.
    ''' </summary>
    Private Sub CB_Modificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Modificar.Click
        Dim lat_tmp As Double
        Dim lon_tmp As Double

        Try
            lon_tmp = CDbl(Txt_Longitud.Text)
            lat_tmp = CDbl(Txt_Latitud.Text)
            Load_Coordenate(lat_tmp, lon_tmp)
            wasDirection = False
        Catch ex As Exception
            MessageBox.Show("Error en los valores inicados", Mensaje.MsgTitle())
        End Try
    End Sub
    ''' <summary>
    ''' The button caption is the state: "+" shows the separate latitude and longitude rows and
    ''' hides v_CoordTxt, "-" does the reverse, and each click flips the caption.
    ''' </summary>
    Private Sub CB_CoordMoreLess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_CoordMoreLess.Click
        If CB_CoordMoreLess.Text = "+" Then
            Flow_Latitud.Visible = True
            Flow_Longitud.Visible = True
            v_CoordTxt.Visible = False
            CB_CoordMoreLess.Text = "-"
        Else
            Flow_Latitud.Visible = False
            Flow_Longitud.Visible = False
            v_CoordTxt.Visible = True
            CB_CoordMoreLess.Text = "+"
        End If
    End Sub
    Private Sub CB_ViewData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_ViewData.Click
        ViewData_ShowHide()
    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted fires only for a user's choice, so rebuilding the combo from code
    ''' does not reload the grid twice.
    ''' </summary>
    Private Sub CBox_EligeEsp_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBox_EligeEsp.SelectionChangeCommitted
        Load_Data()
    End Sub
    ''' <summary>
    ''' Each of the four design combos reruns Automatic_ED when the user commits a new choice.
    ''' </summary>
    Private Sub CBox_Grupo_4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBox_Grupo_4.SelectionChangeCommitted
        Automatic_ED()
    End Sub
    Private Sub CBox_Irreg_4_SelectionChangeComitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBox_Irreg_4.SelectionChangeCommitted
        Automatic_ED()
    End Sub
    Private Sub CBox_Q_4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBox_Q_4.SelectionChangeCommitted
        Automatic_ED()
    End Sub
    Private Sub CBox_k1_4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBox_k1_4.SelectionChangeCommitted
        Automatic_ED()
    End Sub
    ''' <summary>
    ''' Loads the coordinate of the chosen address result and marks the site as coming from an
    ''' address. An index outside the result list, a missing or invalid request, or a failure
    ''' reading the result gives a message box instead.
    ''' </summary>
    Private Sub CBox_Results_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBox_Results.SelectedIndexChanged
        Dim resIndx As Integer
        Dim message As String = Nothing

        resIndx = CBox_Results.SelectedIndex
        If resIndx > -1 Then
            Try
                If oRequest Is Nothing = False AndAlso oRequest.gmValid Then
                    If resIndx <= oRequest.numberResults - 1 Then
                        Try
                            With oRequest.Result(resIndx)
                                Load_Coordenate(.Latitud, .Longitud)
                                wasDirection = True
                            End With
                        Catch ex As Exception
                            message = "Error al procesar los datos"
                        End Try
                    Else
                        message = "Índice no válido"
                    End If
                Else
                    message = "No existen resultados de búsqueda"
                End If
            Catch ex As Exception
            End Try
        Else
            message = "Índice no válido"
        End If
        'Mensaje si es necesario--------------------------------------------
        If message <> Nothing Then
            MessageBox.Show(message, Mensaje.MsgTitle())
        End If
    End Sub
    ''' <summary>
    ''' Every index change, from the user or from code, goes through SelectedOption.
    ''' </summary>
    Private Sub CBox_SelOp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBox_SelOp.SelectedIndexChanged
        SelectedOption(CBox_SelOp.SelectedIndex)
    End Sub
    Private Sub ChBox_EPUShow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChBox_EPUShow.CheckedChanged
        ' Series 2 is the third series, named E. Peligro Uniforme 2017 by Prepare_EspectMenu;
        ' rebuilding the combo drops or restores its legend.
        Graf_1.Series.Item(2).Enabled = ChBox_EPUShow.Checked
        Prepare_CBoxEligeEsp()
    End Sub
    ''' <summary>
    ''' Checking routes through SelectedOption(0), which switches to map mode if needed and turns
    ''' map selection on; unchecking only turns selection off. The caption names the action the next
    ''' click performs.
    ''' </summary>
    Private Sub ChBox_SelDot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChBox_SelDot.CheckedChanged
        With ChBox_SelDot
            If ChBox_SelDot.Checked Then
                SelectedOption(0)
                .Text = "Desactivar"
            Else
                CDMX_MapV.SeleccionHabilitada = False
                .Text = "Activar"
            End If
        End With
    End Sub
    ''' <summary>
    ''' Right-click opens the shared grid context menu at the pointer position; other buttons are
    ''' ignored.
    ''' </summary>
    Private Sub DataView_2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataView_2.MouseDown
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Right
                DataGView_Right_ContextMenu(DataView_2, e.Location)
        End Select
    End Sub
    Private Sub DataView_2_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataView_2.RowsAdded
        With DataView_2
            .SuspendLayout()
            ' GetRowsHeight with Visible counts every row (Mono counts none with None), and the header
            ' is added, so the grid grows to show all rows without its own scrolling.
            .Height = .Rows.GetRowsHeight(DataGridViewElementStates.Visible) + .ColumnHeadersHeight
            .ResumeLayout()
        End With
    End Sub
    ''' <summary>
    ''' Same right-click menu as DataView_2, for the spectrum data grid.
    ''' </summary>
    Private Sub DataView_3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataView_3.MouseDown
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Right
                DataGView_Right_ContextMenu(DataView_3, e.Location)
        End Select
    End Sub
    ''' <summary>
    ''' After rearranging, the scroll minimum is set to the bottom of Flow_Graph plus one pixel, so
    ''' Flow_01 scrolls far enough to show the whole graph; a width of 0 asks for no horizontal
    ''' scrolling.
    ''' </summary>
    Private Sub Flow_01_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Flow_01.ClientSizeChanged
        ArrangeFlow()
        With Flow_01
            .AutoScrollMinSize = New Size(0, Flow_Graph.Top + Flow_Graph.Height + 1)
        End With
    End Sub
    ''' <summary>
    ''' A Tab after Set_Flow_01_Focus gives focus back, once, to the control remembered there, then
    ''' forgets it.
    ''' </summary>
    Private Sub Flow_01_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Flow_01.PreviewKeyDown
        If e.KeyCode = Keys.Tab AndAlso lastActiveCtr IsNot Nothing Then
            lastActiveCtr.Select()
            lastActiveCtr = Nothing
        End If
    End Sub
    ''' <summary>
    ''' ArrangeFlow runs on every layout pass, not only on size changes.
    ''' </summary>
    Private Sub Flow_01_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Flow_01.Layout
        ArrangeFlow()
    End Sub
    Private Sub Flow_01_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Flow_01.MouseDown
        'No da focus a las cajas de texto cuando canbia la coordenada
        Set_Flow_01_Focus()
    End Sub
    ''' <summary>
    ''' Only in address mode, Panel_OneResult is stretched to the right edge of Flow_Dir less its
    ''' own horizontal margins; for example Flow_Dir 400 wide, Left 100 and margins 3+3 give 294.
    ''' </summary>
    Private Sub Flow_Dir_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Flow_Dir.SizeChanged
        If CBox_SelOp.SelectedIndex = 2 Then
            With Panel_OneResult
                .Width = Flow_Dir.Width - .Margin.Horizontal - .Left
            End With
        End If
    End Sub
    'MAPA -----------------------------------------------------------------------------------------------------------------------------
    Private Sub CDMX_MapV_CoordinateMove(ByVal sender As Object, ByVal e As System.EventArgs) Handles CDMX_MapV.CoordinateMove
        ' Shows the coordinate under the pointer in the status strip, latitude first.
        With CDMX_MapV.HooverCoord
            SS_01_Coord.Text = String.Format(StyleMng.Number.CoordFormatForTwo, .Latitud, .Longitud)
        End With
    End Sub
    ''' <summary>
    ''' Reacts only to a defined selection: wasDirection becomes True only when CBox_SelOp is at
    ''' index 3, the controls are rearranged, Automatic_ED runs, the status strip shows the choice
    ''' and the variation display is refreshed.
    ''' </summary>
    Private Sub CDMX_MapV_CoordinateSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles CDMX_MapV.CoordinateSelected
        With CDMX_MapV
            If .SelectedCoordinate.Defined Then
                wasDirection = CBox_SelOp.SelectedIndex = 3
                ManageControls()
                Automatic_ED()
                With .SelectedCoordinate
                    SS_Main_CoordSel.Text = String.Format(StyleMng.Number.CoordFormatForTwo, .Latitud, .Longitud)
                End With
                CDMX_MapV_showVariation()
            End If
        End With
    End Sub

#End Region

End Class
