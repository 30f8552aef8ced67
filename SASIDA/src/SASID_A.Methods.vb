' Drives a seismic-spectrum form. The user picks a point on a map of the CDMX, and Grafica_ED
' gathers that point, the selected grids and the combo-box factors into property objects and
' passes them to Calcula_Espectros, which fills Graf_1 and, when a comparison is active, four
' extra charts. AllowComparativa switches the form between the single and the comparative layout,
' then starts the background worker BkWk. Exportar reads the drawn series back, together with
' DataView_2 values and a joined chart-and-map image gathered by RetriveExportData, and passes
' them to Export as PDF, text or CSV. The combo-box readers re-enter themselves through Invoke
' when called off the UI thread. ArrangeFlow, Change_TSS_Lb_Doomy_Size and Hide_MyFlow size spacer
' controls so that rows are centred or filled.
Imports MapViewerLibrary
Imports DrawerLibrary
Imports SASID_A.Calcula_Espectros
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.ComponentModel


Partial Public Class SASID_A
    Inherits System.Windows.Forms.Form

    '
    '----------------------------------------+ ACCESORIOS
    '

    '
    '----------------------------------------+ Cálculos
    '
    '
    '----------------------------------------+ 
    '
    '
    '
    '----------------------------------------+ Espetros de Componentes Geotécnicas (DEFAULT)
    '
    Private Sub AllowComparativa(Flag As Boolean, nEspectrum As Integer, Optional processPoint As Boolean = True)
        '
        Dim flagChanged As Boolean = Flag
        '
        Select Case nEspectrum
            '
            Case Espectro.tipoEspectro.DeDiseño
                '
                flagChanged = flagChanged
            ' The layout stays comparative while the other comparison item, Tsm_02_Com_04Zona, is
            ' still checked. For example, Flag False with Zona checked gives flagChanged True, so
            ' unchecking one comparison does not collapse the layout.
            Case Espectro.tipoEspectro.PeligroUniforme
                '
                flagChanged = (flagChanged Or Tsm_02_Com_04Zona.Checked)
            ' This is the mirror case. Here the other comparison item is Tsm_02_Com_04ApA,
            ' matching the pairing in Grafica_ED, where ApA alone selects PeligroUniforme and Zona
            ' alone selects ElasticoSinModificar.
            Case Espectro.tipoEspectro.ElasticoSinModificar
                '
                flagChanged = (flagChanged Or Tsm_02_Com_04ApA.Checked)
                '
        End Select
        '
        If flagChanged Then
            '
            Panel_GraphData.Width = 1006
            '
            Me.Panel_Mapa.Size = DrawerLibrary.Drawer.ChangeSize_MaintainAspect(Me.Panel_Mapa.Size, 402, True)
            '
            CBox_Grupo_4.SelectedIndex = 0
            ' Comparative mode resets the factor combos to fixed entries (k1 to its second item,
            ' the rest to their first). The combos are disabled further down, so these values stay
            ' fixed while comparing.
            CBox_Irreg_4.SelectedIndex = 0
            CBox_Q_4.SelectedIndex = 0
            CBox_k1_4.SelectedIndex = 1
            '
            With DataView_3
                '
                If Panel_Space.Visible Then
                    '
                    Panel_Space.Visible = False : CB_ViewData.Text = "Mostrar datos"
                    ' Hiding the data panel also resets the toggle caption and clears DataView_3,
                    ' so the button text and the grid match the hidden state.
                    .Rows.Clear()
                    '
                End If
                '
            End With
            '
        Else
            '
            Panel_GraphData.Width = 506
            '
            CDMX_MapV.DisableEvents()
            ' Only this branch wraps the resize in DisableEvents/RenableEvents. The map viewer's
            ' own event handling is held off while Panel_Mapa shrinks back, and re-enabled right
            ' after.
            Panel_Mapa.Size = DrawerLibrary.Drawer.ChangeSize_MaintainAspect(Me.Panel_Mapa.Size, 569, True)
            CDMX_MapV.RenableEvents()
            '
        End If
        '
        Me.CBox_Grupo_4.Enabled = Not flagChanged
        ' The combos and CB_ViewData are editable only in the single layout. They are locked
        ' whenever flagChanged is True.
        Me.CBox_Irreg_4.Enabled = Not flagChanged
        Me.CBox_Q_4.Enabled = Not flagChanged
        Me.CBox_k1_4.Enabled = Not flagChanged
        '
        Me.CB_ViewData.Enabled = Not flagChanged
        '
        Select Case nEspectrum
            '
            Case Espectro.tipoEspectro.DeDiseño
                '
                Me.Graf_1.Series(3).Enabled = flagChanged
                ' For DeDiseño, both comparison series 3 and 4 follow the combined flag. For the
                ' other two types, only that type's own series follows the raw Flag, and the other
                ' series is left as it was.
                Me.Graf_1.Series(4).Enabled = flagChanged
                '
            Case Espectro.tipoEspectro.PeligroUniforme
                '
                Me.Graf_1.Series(3).Enabled = Flag
                '
            Case Espectro.tipoEspectro.ElasticoSinModificar
                '
                Me.Graf_1.Series(4).Enabled = Flag
                '
        End Select
        '
        ComparativeGraphVisibility(flagChanged, Flag, nEspectrum)
        '
        If nEspectrum = Espectro.tipoEspectro.ElasticoSinModificar Or nEspectrum = Espectro.tipoEspectro.DeDiseño Then
            '
            If Not Flag Then v_NTC_04 = Nothing
            '
        End If
        '
        Me.Tbl_Graphs.Visible = flagChanged
        '
        If processPoint Then BkWk.RunWorkerAsync()
        '
    End Sub
    ''' <summary>
    ''' Repeats on the four comparative charts what AllowComparativa does to Graf_1. There, series 1
    ''' and 2 take the place of Graf_1's series 3 and 4: PeligroUniforme toggles series 1,
    ''' ElasticoSinModificar toggles series 2, and DeDiseño sets both from fullFlag.
    ''' </summary>
    Private Sub ComparativeGraphVisibility(fullFlag As Boolean, flag As Boolean, nEspectrum As Integer)
        ' 
        Dim Tmp_ChartList(3) As Chart
        '
        Tmp_ChartList(0) = Chart_15
        ' The charts are kept in the same 15, 20, 30, 40 order as SpecColection in Grafica_ED, so
        ' index i refers to the same chart in both places.
        Tmp_ChartList(1) = Chart_20
        Tmp_ChartList(2) = Chart_30
        Tmp_ChartList(3) = Chart_40
        '
        For i As Integer = 0 To 3
            '
            With Tmp_ChartList(i)
                '
                Select Case nEspectrum
                    '
                    Case Espectro.tipoEspectro.DeDiseño
                        '
                        .Series(1).Enabled = fullFlag
                        .Series(2).Enabled = fullFlag
                        '
                    Case Espectro.tipoEspectro.PeligroUniforme
                        '
                        .Series(1).Enabled = flag
                        '
                    Case Espectro.tipoEspectro.ElasticoSinModificar
                        '
                        .Series(2).Enabled = flag
                        '
                End Select
                '
            End With
            '
        Next
        '
    End Sub
    ''' <summary>
    ''' The Using block disposes the Hourglass object when Grafica_ED returns or throws.
    ''' </summary>
    Private Sub Automatic_ED()
        '
        Using New Hourglass
            Grafica_ED()
        End Using
        '
    End Sub
    ''' <summary>
    ''' Flow_01 holds spacer controls named MyFlow_0, MyFlow_1 and so on, matched strictly in that
    ''' order while walking Controls. A spacer that starts a row (the first control, or one after a
    ''' flow break) adds up the widths plus horizontal margins of the following non-spacer controls
    ''' until the next one would overflow DisplayRectangle.Width. It then takes half the unused
    ''' width, which centres the row. For example, with a width of 600 and controls of 206 and 156,
    ''' the spacer width is (600 - 362) \ 2 = 119. Spacers that do not start a row get width 0.
    ''' </summary>
    Private Sub ArrangeFlow()
        '
        Dim Idx_MyFlow As Integer
        '
        With Me.Flow_01
            '
            .SuspendLayout()
            '
            For Idx_FlowLay As Integer = 0 To .Controls.Count - 1
                '
                Dim FlowControl As Control = .Controls(Idx_FlowLay)
                '
                If FlowControl.Name = "MyFlow_" & Idx_MyFlow Then
                    '
                    Dim FlowWidth As Integer
                    Dim FlowBreak As Boolean
                    ' CentSize starts at 0 for each row-starting spacer. It counts only controls
                    ' that fit, so the overflowing control is left out and begins the next row.
                    Dim CentSize As Integer = 0
                    '
                    If Idx_FlowLay = 0 OrElse .GetFlowBreak(.Controls(Idx_FlowLay - 1)) Then
                        '
                        For itrControl As Integer = Idx_FlowLay + 1 To .Controls.Count - 1
                            '
                            Dim ControlIterator As Control = .Controls(itrControl)
                            '
                            If InStr(ControlIterator.Name, "MyFlow_") <= 0 Then
                                '
                                Dim ControlIterator_WidthMargin As Integer = ControlIterator.Width + ControlIterator.Margin.Horizontal
                                '
                                If (CentSize + ControlIterator_WidthMargin) > .DisplayRectangle.Width Then
                                    '
                                    FlowBreak = True
                                    '
                                Else
                                    '
                                    FlowBreak = False
                                    ' When a control fits, its width and margins are added and
                                    ' FlowBreak stays False. That clears any break left on the
                                    ' previous control from an earlier layout.
                                    CentSize += (ControlIterator_WidthMargin)
                                    '
                                End If
                                '
                                Dim LastControl_Nested As Integer = (itrControl - 1)
                                '
                                If InStr(.Controls(LastControl_Nested).Name, "MyFlow_") > 0 Then LastControl_Nested -= 1
                                ' The break is written on the control before the current one,
                                ' stepping back over a spacer if there is one. A break after the
                                ' last fitting control therefore pushes the overflowing control
                                ' down. The guard keeps the row's own spacer, and anything before
                                ' it, untouched.
                                If LastControl_Nested >= (Idx_FlowLay + 1) Then .SetFlowBreak(.Controls(LastControl_Nested), FlowBreak)
                                '
                            End If
                            '
                            If FlowBreak Then Exit For
                            '
                        Next
                        '
                        FlowWidth = (.DisplayRectangle.Width - CentSize) \ 2
                        ' Keeps the spacer width from going negative.
                        If FlowWidth < 0 Then FlowWidth = 0
                        '
                    Else
                        '
                        FlowWidth = 0
                        '
                    End If
                    '
                    FlowControl.Width = FlowWidth
                    ' Advances to the next spacer name expected in sequence, so spacers are sized
                    ' only in the order of their numeric suffix.
                    Idx_MyFlow += 1
                    '
                End If
                '
            Next
            '
            .ResumeLayout()
            '
        End With
        '
    End Sub
    ''' <summary>
    ''' Sizes the TSS_Lb_Doomy label so it fills the free width of SS_Mapa. Items are scanned from
    ''' last to first: those after the label add their width, margin and padding to RightSide, and
    ''' those before it add to LeftSide. If everything fits, the label gets FullWidth minus both
    ''' sides, e.g. 800 - (300 + 200) = 300. If not, the right side is ignored, e.g. 300 + 600 &gt;
    ''' 800 gives 800 - 300 = 500.
    ''' </summary>
    Private Sub Change_TSS_Lb_Doomy_Size()
        '
        Dim RightSide As Integer, LeftSide As Integer
        ' IsRightSide starts True because the scan begins at the right end. It flips to False once
        ' the label itself is reached.
        Dim IsRightSide As Boolean
        Dim FullWidth As Integer
        '
        With Me.SS_Mapa
            '
            FullWidth = .DisplayRectangle.Width
            IsRightSide = True
            '
            For Idx_Doomy As Integer = Me.SS_Mapa.Items.Count - 1 To 0 Step -1
                '
                With Me.SS_Mapa.Items(Idx_Doomy)
                    '
                    If .Name <> Me.TSS_Lb_Doomy.Name Then
                        '
                        If IsRightSide Then
                            '
                            RightSide += (.Width + .Margin.Horizontal + .Padding.Horizontal)
                            '
                        Else
                            '
                            LeftSide += (.Width + .Margin.Horizontal + .Padding.Horizontal)
                            '
                        End If
                        '
                    Else
                        '
                        IsRightSide = False
                        '
                    End If
                End With
            Next
            '
        End With
        '
        If (LeftSide + RightSide) > FullWidth Then
            '
            Me.TSS_Lb_Doomy.Width = FullWidth - LeftSide
            '
        Else
            '
            Me.TSS_Lb_Doomy.Width = FullWidth - (LeftSide + RightSide)
            '
        End If
        '
    End Sub
    ''' <summary>
    ''' Menu handler shared by every grid: the grid is recovered from the menu item's Tag.
    ''' GetClipboardContent copies the selected cells, and passing True to SetDataObject keeps the
    ''' data on the clipboard after the application exits. Clipboard exceptions are swallowed, so a
    ''' failed copy leaves the clipboard unchanged without an error message.
    ''' </summary>
    Private Sub DataGView_MenuChoice(sender As Object, e As EventArgs)
        '
        Dim DView As DataGridView = DirectCast(DirectCast(sender, ToolStripItem).Tag, DataGridView)
        '
        If DView.SelectedCells.Count > 0 Then ' (Mono's GetCellCount(Selected) misses the cells of selected rows)
            '
            Try
                ' Add original selection object to Clipboard
                Clipboard.SetDataObject(DView.GetClipboardContent(), True)
            Catch exc As Exception
            End Try
            '
        End If
        '
    End Sub
    ''' <summary>
    ''' Builds a fresh one-item menu on every call. The Tag carries the grid, so one handler serves
    ''' any DataGridView. Mono's grid moves the selection to the clicked row after MouseDown, so
    ''' the selection of that moment is put back and "Copiar" copies what the user had selected.
    ''' </summary>
    Private Sub DataGView_Right_ContextMenu(DView As DataGridView, Here As Point)
        '
        Dim TmpContextMenu As New ContextMenuStrip
        Dim TmpContextMenuItems(0) As ToolStripItem
        ' The selection is snapshotted here, before the queued delegate below runs. The delegate
        ' therefore restores the cells selected when the menu was requested.
        Dim Seleccion As DataGridViewCell() = DView.SelectedCells.Cast(Of DataGridViewCell)().ToArray()
        '
        Me.BeginInvoke(Sub()
                           ' BeginInvoke defers the restore until the current event processing has
                           ' finished. A direct call would run before the grid changes its
                           ' selection, and would be overwritten.
                           DView.ClearSelection()
                           For Each Celda As DataGridViewCell In Seleccion : Celda.Selected = True : Next
                       End Sub)
        '
        With TmpContextMenu.Items
            '
            TmpContextMenuItems(0) = .Add("Copiar")
            '
            With TmpContextMenuItems(0)
                ' DataGView_MenuChoice casts this Tag straight to DataGridView. Any item routed to
                ' that handler must carry a grid here.
                .Tag = DView
                AddHandler .Click, AddressOf DataGView_MenuChoice
            End With
            '
        End With
        '
        TmpContextMenu.Show(DView, Here)
        '
    End Sub
    ''' <summary>
    ''' Sets the initial UI state. It fills and sizes CBox_SelOp, creates the CoordTextBox and adds
    ''' it to Flow_Coord, and sends CB_CoordMoreLess to the back of the z-order, which in a
    ''' FlowLayoutPanel places it after the new box. It also zeroes or sets several paddings and
    ''' writes the selected grid code into the status label.
    ''' </summary>
    Private Sub DesignFormValues()
        '
        Me.CDMX_MapV.TabStop = False
        '
        Me.CBox_Municipio.SelectedIndex = 0
        '
        ' Coordenada/Dirección
        '
        With CBox_SelOp
            '
            With .Items
                '
                .Clear()
                ' Index 0 is "Punto", which is selected right after the combo is sized.
                .AddRange(New Object() {"Punto", "Coordenada", "Dirección"})
                '
            End With
            '
            With .CreateGraphics
                '
                Dim MaxSize As SizeF = .MeasureString("Coordenada", CBox_SelOp.Font)
                ' The width is 1.25 times the measured width of "Coordenada" in the combo's font.
                ' For example, 80 pixels measured gives a width of 100.
                Me.CBox_SelOp.Width = (MaxSize.Width * 1.25)
                ' The Graphics object from CreateGraphics is disposed here, inside its own With
                ' block, once the measurement is done.
                .Dispose()
                '
            End With
            '
            Me.CBox_SelOp.SelectedIndex = 0
            '
        End With
        '
        v_CoordTxt = New CoordTextBox
        '
        With v_CoordTxt
            '
            .Name = "CoordTxt_01"
            '
            .Location = New Point(3, 15)
            ' The coordinate box takes its left and right captions from the existing latitude and
            ' longitude text boxes.
            .Margin = New Padding(2, 5, 2, 3)
            '
            .TabIndex = 2
            '
            .TabStop = False
            '
            .LeftText = Txt_Latitud.Text : .RightText = Txt_Longitud.Text
        End With
        '
        With Me.Flow_01
            ' Flow_01 gets 12 pixels of top padding. Flow_Coord, Flow_Graph, Panel_GraphData and
            ' TableLayoutPanel1 are set to zero padding below, and Flow_Dir to a 3-pixel left
            ' padding.
            .Padding = New Padding(0, 12, 0, 0)
        End With
        '
        With Flow_Coord
            '
            .Controls.Add(v_CoordTxt)
            '
            Me.CB_CoordMoreLess.SendToBack()
            .Padding = New Padding(0)
            '
        End With
        '
        With Me.Flow_Dir
            .Padding = New Padding(3, 0, 0, 0)
        End With
        '
        With Me.Flow_Graph
            .Padding = New Padding(0)
        End With
        '
        With Me.Panel_GraphData
            .Padding = New Padding(0)
        End With
        '
        With Me.SS_Lb_Mallas
            '
            .Text = "m: " & CMalla_4.SelectedMallasCode
            '
        End With
        '
        With Me.TableLayoutPanel1
            '
            .Padding = New Padding(0)
            '
        End With
        '
    End Sub
    ''' <summary>
    ''' Returns Nothing unless the last search was by address (wasDirection) and an item is selected
    ''' in CBox_Results. Otherwise it returns the item text after its first space.
    ''' </summary>
    Private Function GetSelectedDirection() As String
        '
        Dim dir As String = Nothing
        '
        If wasDirection Then
            '
            If CBox_Results.SelectedIndex <> -1 Then
                '
                dir = CBox_Results.SelectedItem.ToString
                ' InStr is 1-based and Substring is 0-based, so the space itself is dropped. For
                ' example, "7 Item" gives InStr 2, and Substring(2) returns "Item". Text without a
                ' space gives InStr 0, so the whole string is kept.
                If dir <> Nothing Then dir = dir.Substring(InStr(dir, " "))
                '
            End If
            '
        End If
        '
        Return dir
        '
    End Function
    ''' <summary>
    ''' Collects everything the export needs through ByRef outputs. DataView_2 column 1, rows 0 and
    ''' 1, supply latitude and longitude. Rows 2 to 7 become six name/value pairs. The returned flag
    ''' is never changed, so the function always returns True.
    ''' </summary>
    Private Function RetriveExportData(ByRef out_fs As Export.FactoresSismicos, ByRef out_lat As String, ByRef out_long As String, ByRef out_espProp As Export.ParamSismicos, _
                                       ByRef out_imgMapa As Bitmap, _
                                       ByRef out_MallaCode As String, ByRef out_dir As String) As Boolean
        '
        Dim success As Boolean = True
        '
        out_fs = GetAcutalFactorSismo()
        '
        With DataView_2
            '
            out_lat = .Item(1, 0).Value
            out_long = .Item(1, 1).Value
            '
            out_espProp = New Export.ParamSismicos
            '
            For iRow As Integer = 2 To 7
                '
                out_espProp.Add(.Item(0, iRow).Value, .Item(1, iRow).Value, Nothing)
                '
            Next
            '
            out_imgMapa = JoinToImage(GraficaToImage(), MapaToImage(), 2)
            ' The grid code and the selected address are taken directly from the controls. They
            ' are not read from DataView_2.
            out_MallaCode = CMalla_4.SelectedMallasCode
            out_dir = GetSelectedDirection()
            '
        End With
        '
        Return success
        '
    End Function
    ''' <summary>
    ''' Exportar stops at a message if no map coordinate is selected. Otherwise it gathers the
    ''' export data and picks the Graf_1 series that matches the spectrum type. It formats that
    ''' series' points into a two-column string array and calls the Export writer for the requested
    ''' format. coordDefined is reused as the go-ahead flag, so an empty series also stops the
    ''' export.
    ''' </summary>
    Private Sub Exportar(tipoExport As Export.exportFormat)
        '
        Dim coordDefined As Boolean = CDMX_MapV.SelectedCoordinate.Defined
        '
        If coordDefined = False Then MessageBox.Show("Primero debe de seleccionar una coordenada o dirección.", Mensaje.MsgTitle, MessageBoxButtons.OK)
        '
        Dim ExportFile As New Export
        '
        If coordDefined Then
            '
            Dim datosPuntos(,) As String
            '
            Dim ExportData As Export.ParamSismicos
            '
            Dim FactoresPropios As Export.FactoresSismicos
            Dim ImageMapAndChart As Bitmap
            '
            Dim lat As String, lng As String
            ' formatoDato is the String.Format pattern taken from StyleMng, applied to both
            ' columns of every point.
            Dim mallaCode, dirSel, formatoDato As String
            '
            Call RetriveExportData(FactoresPropios, lat, lng, ExportData, ImageMapAndChart, mallaCode, dirSel)
            '
            ' Series 0 is exported for DeDiseño, series 1 for ElasticoSinModificar and
            ' series 2 for PeligroUniforme.
            Dim indexEsp As Integer = 0
            '
            Select Case FactoresPropios.TipoDeEspectro
                '
                Case Espectro.tipoEspectro.PeligroUniforme
                    '
                    indexEsp = 2
                Case Espectro.tipoEspectro.ElasticoSinModificar
                    '
                    indexEsp = 1
            End Select
            '
            With Graf_1.Series(indexEsp)
                '
                formatoDato = StyleMng.Number.DataFormat
                '
                If .Points.Count > 0 Then
                    '
                    ReDim datosPuntos(.Points.Count - 1, 1)
                    '
                    For X As Integer = 0 To .Points.Count - 1
                        '
                        With .Points(X)
                            '
                            datosPuntos(X, 0) = String.Format(formatoDato, Math.Round(.XValue, StyleMng.Number.DataRound))
                            ' Each row holds the point's X value and its first Y value, each
                            ' rounded to DataRound decimals before formatting. For example, 3
                            ' points give an array sized (2, 1).
                            datosPuntos(X, 1) = String.Format(formatoDato, Math.Round(.YValues(0), StyleMng.Number.DataRound))
                            '
                        End With
                        '
                    Next
                    '
                Else
                    '
                    datosPuntos = Nothing
                    ' An empty series sends the method down the error branch, and no file is
                    ' written.
                    coordDefined = False
                    '
                End If
                '
            End With
            '
            If coordDefined Then
                '
                ExportFile.CheckDataArray(datosPuntos)
                '
            Else
                '
                MessageBox.Show("Error al cargar los puntos del espector.", Mensaje.MsgTitle, MessageBoxButtons.OK)
                '
            End If
            '
            If coordDefined Then
                '
                Select Case tipoExport
                    '
                    Case Export.exportFormat.PDF
                        '
                        If wasDirection Then '-+ Do not swap to ternary.
                            ' The two calls differ only by the dirSel argument, so an address
                            ' search uses the overload that also prints the address. The same
                            ' split repeats for the TXT and CSV formats.
                            ExportFile.ToPDF("NTC-DS 2016", mallaCode, _
                                         dirSel, lat, lng, _
                                         FactoresPropios, ExportData, ImageMapAndChart, datosPuntos, True)
                        Else
                            ExportFile.ToPDF("NTC-DS 2016", mallaCode, _
                                         lat, lng, _
                                         FactoresPropios, ExportData, ImageMapAndChart, datosPuntos, True)
                        End If
                        '
                    Case Export.exportFormat.TabTXT
                        '
                        If wasDirection Then '-+ Do not swap to ternary.
                            ExportFile.ToTXT("NTC-DS 2016", mallaCode, _
                                             dirSel, lat, lng, _
                                             FactoresPropios, ExportData, datosPuntos, True)
                        Else
                            ExportFile.ToTXT("NTC-DS 2016", mallaCode, _
                                             lat, lng, _
                                             FactoresPropios, ExportData, datosPuntos, True)
                        End If
                        '
                    Case Export.exportFormat.CSV
                        '
                        If wasDirection Then '-+ Do not swap to ternary.
                            ExportFile.ToCSV("NTC-DS 2016", mallaCode, _
                                             dirSel, lat, lng, _
                                             FactoresPropios, ExportData, datosPuntos, True)
                        Else
                            ExportFile.ToCSV("NTC-DS 2016", mallaCode, _
                                             lat, lng, _
                                             FactoresPropios, ExportData, datosPuntos, True)
                        End If
                        '
                End Select
                '
            End If
            '
        End If
        '
    End Sub
    ''' <summary>
    ''' Fills the spectrum properties from the map and the factor combos. The argument is ByRef, so
    ''' the caller's variable receives the values. With FullProperties False, the longitude and
    ''' latitude are left as they were. success is never set to False, so the function always
    ''' returns True.
    ''' </summary>
    Private Function Fill_Spectrum_Properties( _
                                        Optional ByRef ED_NTC16v1 As NTC16v1_Prop = Nothing, _
                                        Optional FullProperties As Boolean = True) As Boolean
        '
        Dim success As Boolean = True
        '
        ED_NTC16v1.IncluirMalla = Nothing
        '
        If success Then
            '
            If FullProperties Then
                '
                ED_NTC16v1.PLongitud = CDMX_MapV.SelectedCoordinate.Longitud
                ED_NTC16v1.PLatitud = CDMX_MapV.SelectedCoordinate.Latitud
                '
            End If
            '
            ED_NTC16v1.IncluirMalla = CMalla_4.MatrizSelectedMallas
            '
            ED_NTC16v1.Grupo = CBox_Grupo_4_ReadSelectedIndex()
            ' Grupo and FRegular receive combo indices, while Q and k1 receive the item text. All
            ' four reads go through the Invoke-aware readers below.
            ED_NTC16v1.FRegular = CBox_Irreg_4_ReadSelectedIndex()
            ED_NTC16v1.Q = CBox_Q_4_ReadSelectedItem()
            ' R is always set to True here, whatever the form shows.
            ED_NTC16v1.R = True
            ED_NTC16v1.k1 = CBox_k1_4_ReadSelectedItem()
            '
        End If
        '
        Return success
        '
    End Function
    ' DELEGATE FUNCTIONS
    Private Function CBox_k1_4_ReadSelectedItem() As String
        '
        If Me.CBox_k1_4.InvokeRequired Then
            '
            Dim x As New CBox_k1_4_ReadSelectedItem_CallBack(AddressOf CBox_k1_4_ReadSelectedItem)
            ' Invoke runs this same function on the UI thread, where InvokeRequired is False, so
            ' the recursion stops after one step. The Object returned by Invoke is converted to
            ' the String return type.
            Return Me.Invoke(x)
            '
        Else
            '
            Return Me.CBox_k1_4.SelectedItem.ToString
            '
        End If
        '
    End Function
    Private Function CBox_Q_4_ReadSelectedItem() As String
        '
        If Me.CBox_Q_4.InvokeRequired Then
            '
            Dim x As New CBox_Q_4_ReadSelectedItem_CallBack(AddressOf CBox_Q_4_ReadSelectedItem)
            ' Same marshalling as the k1 reader, for the Q combo text.
            Return Me.Invoke(x)
            '
        Else
            '
            Return Me.CBox_Q_4.SelectedItem.ToString
            '
        End If
        '
    End Function
    Private Function CBox_Irreg_4_ReadSelectedIndex() As Integer
        '
        If Me.CBox_Irreg_4.InvokeRequired Then
            '
            Dim x As New CBox_Irreg_4_ReadSelectedIndex_CallBack(AddressOf CBox_Irreg_4_ReadSelectedIndex)
            ' Same marshalling, returning the irregularity combo's index. It is -1 when nothing is
            ' selected.
            Return Me.Invoke(x)
            '
        Else
            '
            Return Me.CBox_Irreg_4.SelectedIndex
            '
        End If
        '
    End Function
    Private Function CBox_Grupo_4_ReadSelectedIndex() As Integer
        '
        If Me.CBox_Grupo_4.InvokeRequired Then
            '
            Dim x As New CBox_Grupo_4_ReadSelectedIndex_CallBack(AddressOf CBox_Grupo_4_ReadSelectedIndex)
            ' Same marshalling, returning the group combo's index.
            Return Me.Invoke(x)
            '
        Else
            '
            Return Me.CBox_Grupo_4.SelectedIndex
            '
        End If
        '
    End Function
    '
    Private Function GetAcutalFactorSismo() As Export.FactoresSismicos
        '
        Dim tipoEsp As Espectro.tipoEspectro = Espectro.tipoEspectro.DeDiseño
        ' The spectrum type comes from CBox_EligeEsp while the data panel is visible. "Elástico"
        ' is tested before "Peligro", and any other text means DeDiseño. While the panel is
        ' hidden, the type is PeligroUniforme if ChBox_EPUShow is checked, else DeDiseño. The
        ' combos are read directly here, not through the Invoke readers.
        Dim Q As String, R As String, k1 As String, grp As String
        '
        If Me.Panel_Space.Visible Then
            '
            Dim strSelectedItem As String = Me.CBox_EligeEsp.SelectedItem.ToString
            '
            If InStr(strSelectedItem, "Elástico") > 0 Then
                '
                tipoEsp = Espectro.tipoEspectro.ElasticoSinModificar
                '
            ElseIf InStr(strSelectedItem, "Peligro") > 0 Then
                '
                tipoEsp = Espectro.tipoEspectro.PeligroUniforme
                '
            Else
                '
                tipoEsp = Espectro.tipoEspectro.DeDiseño
                '
            End If
            '
        ElseIf Me.ChBox_EPUShow.Checked Then
            '
            tipoEsp = Espectro.tipoEspectro.PeligroUniforme
            '
        End If
        '
        With Me
            '
            grp = .CBox_Grupo_4.SelectedItem.ToString
            ' The irregularity combo text goes into R. The values are passed to FactoresSismicos
            ' in the order type, group, R, Q, k1.
            R = .CBox_Irreg_4.SelectedItem.ToString
            Q = .CBox_Q_4.SelectedItem.ToString
            k1 = .CBox_k1_4.SelectedItem.ToString
            '
        End With
        '
        Return (New Export.FactoresSismicos(tipoEsp, grp, R, Q, k1))
        '
    End Function
    ''' <summary>
    ''' Renders Graf_1 for export. It temporarily sets the border width to 0 and the chart-area
    ''' border and axis lines to black, and hides the data panel if it is open. After DrawToBitmap
    ''' it restores these settings. The axis lines are reset to the saved chart-area border colour,
    ''' and ViewData_ShowHide is called a second time to reopen the panel.
    ''' </summary>
    Private Function GraficaToImage() As Bitmap
        '
        With Me.Graf_1
            '
            Dim borderBrush As Color
            Dim ExportImg As Bitmap
            '
            Dim brdWidth As Integer = .BorderlineWidth
            ' The original border width is saved first, so it can be put back after drawing.
            .BorderlineWidth = 0
            '
            With .ChartAreas(0)
                borderBrush = .BorderColor
                '
                .BorderColor = Color.Black
                '
                .AxisX.LineColor = Color.Black
                .AxisY.LineColor = Color.Black
            End With
            '
            Dim DataViewBefStat As Boolean = Me.Panel_Space.Visible
            '
            If DataViewBefStat Then ViewData_ShowHide()
            '
            ExportImg = New Bitmap(.Width, .Height)
            ' The bitmap has the chart's own size and is drawn over its client rectangle, so the
            ' hidden border and the black lines appear only in the exported image.
            .DrawToBitmap(ExportImg, .ClientRectangle)
            '
            .BorderlineWidth = brdWidth
            '
            With .ChartAreas(0)
                '
                .BorderColor = borderBrush
                '
                .AxisX.LineColor = borderBrush
                .AxisY.LineColor = borderBrush
            End With
            '
            If DataViewBefStat Then ViewData_ShowHide()
            '
            Return ExportImg
            '
        End With
        '
    End Function
    ''' <summary>
    ''' Grafica_ED stops quietly when no coordinate is selected. Otherwise it builds a period axis
    ''' from 0 to T_Max, fills the NTC properties and sets the Y step as fixed. It then calls
    ''' Calcula_Espectros.Calcular, passing the four comparative charts when either comparison menu
    ''' item is checked. Load_Data runs only after a successful calculation.
    ''' </summary>
    Private Sub Grafica_ED() 'Un caso y Eje.
        '
        '
        Dim successD As Boolean
        '
        Dim ParaEsp As New Calcula_Espectros.ED_Prop
        '
        Dim ED_NTC16v1 As New Calcula_Espectros.NTC16v1_Prop
        ED_NTC16v1.IncluirMalla = Nothing
        '
        successD = CDMX_MapV.SelectedCoordinate.Defined
        '
        If successD Then
            '
            ParaEsp.ForzarTs = True ' Mostrar los Ts incluso si no hay punto en el objeto Eje.
            '
            ParaEsp.Vector = New EJE
            '
            With ParaEsp.Vector
                ' The period vector runs from 0 to StyleMng's T_Max, in major steps of T_delta.
                .Min = 0 : .Max = StyleMng.Espectro.T_Max : .UnidadMayor = StyleMng.Espectro.T_delta
            End With
            '
        End If
        '
        If successD Then successD = Fill_Spectrum_Properties(ED_NTC16v1)
        '
        If successD Then
            '
            Dim EY As New Calcula_Espectros.Eje_Prop
            '
            Try
                EY.X_MaxIsAuto = True
                If EY.X_MaxIsAuto = False Then EY.X_Max = StyleMng.Grafica.X_Max
            Catch ex As Exception
                EY.X_MaxIsAuto = True : EY.X_Max = 0
            End Try
            '
            Try
                EY.Y_MaxIsAuto = True
                If EY.Y_MaxIsAuto = False Then EY.Y_Max = StyleMng.Grafica.Y_Max
            Catch ex As Exception
                EY.Y_MaxIsAuto = True : EY.Y_Max = 0
            End Try
            '
            EY.Y_StepIsFijo = True ' Y step
            '
            '
            Dim CalEsp As New Calcula_Espectros
            '
            If Tsm_02_Com_04ApA.Checked Or Tsm_02_Com_04Zona.Checked Then
                '
                Dim SpecColection(3) As GrafControl
                ' The four comparative charts are wrapped in the same order used by
                ' ComparativeGraphVisibility. Then specSel is picked: both menu items checked
                ' gives DeDiseño, ApA alone gives PeligroUniforme, and Zona alone gives
                ' ElasticoSinModificar.
                SpecColection(0) = New GrafControl(Chart_15)
                SpecColection(1) = New GrafControl(Chart_20)
                SpecColection(2) = New GrafControl(Chart_30)
                SpecColection(3) = New GrafControl(Chart_40)
                '
                Dim specSel As Integer
                '
                If Tsm_02_Com_04ApA.Checked And Tsm_02_Com_04Zona.Checked Then
                    '
                    specSel = Espectro.tipoEspectro.DeDiseño
                    '
                ElseIf Tsm_02_Com_04ApA.Checked Then
                    '
                    specSel = Espectro.tipoEspectro.PeligroUniforme
                    '
                Else
                    '
                    specSel = Espectro.tipoEspectro.ElasticoSinModificar
                    '
                End If
                '
                CalEsp.Calcular(NorvaDex, ParaEsp, ED_NTC16v1, EY, GrafC, SpecColection, specSel, Me.DataView_2, v_NTC_04)
                '
            Else
                '
                CalEsp.Calcular(NorvaDex, ParaEsp, ED_NTC16v1, EY, GrafC, Me.DataView_2)
                '
            End If
            '
        End If
        '
        If successD Then Load_Data()
        '
    End Sub
    '
    Private Sub Hide_MyFlow()
        '
        For Each FlowEach As Control In Flow_01.Controls
            '
            If InStr(FlowEach.Name, "MyFlow_") > 0 Then
                '
                With FlowEach
                    ' Spacers become transparent with zero padding and margin. Each then adds only
                    ' the Width that ArrangeFlow assigns to its row.
                    .BackColor = Color.Transparent
                    .Padding = New Padding(0)
                    ' Margin is given the zero Padding value that was just set.
                    .Margin = .Padding
                End With
                '
            End If
            '
        Next
        '
    End Sub
    '
    Private Sub Load_Coordenate(ByVal Latitud As Double, ByVal Longitud As Double)
        '
        Dim Coord_valid As Boolean = Me.CDMX_MapV.SetSelectedCoordinate(Latitud, Longitud)
        '
        If Coord_valid = False Then
            '
            MessageBox.Show("La coordenada indicada no se encuentra dentro de la CDMX", Mensaje.MsgTitle)
            '
        End If
        '
    End Sub
End Class
