' Handles the main form's menu, map, status-strip and coordinate-box events. When the map reports
' a new isoline, the matching menu item is checked and the status-strip legend gets its min/max
' labels, a colour gradient and a marker for the selected point's value. Export items only pick a
' format for Exportar. Comparison items set check states and call AllowComparativa. The
' latitude/longitude boxes and v_CoordTxt copy text to each other in both directions. The
' background worker runs Grafica_ED off the UI thread.
Imports SASID_A.NTC16_MO_v1_Esp
Imports OperacionLibrary.OperationClass
Imports System.ComponentModel
Imports DrawerLibrary
Imports DrawerLibrary.Drawer
Imports KahamSum
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports PDFObject
Imports MapViewerLibrary.Estados

Partial Public Class SASID_A
    Inherits System.Windows.Forms.Form

#Region "Tsm_03 Add the imageVariation and ColorGradient"
#Region "CDMX_MapV Events, Sub and Functions"
    ''' <summary>
    ''' Key algor to show the image variation. The value that modifies the shade is the selected cell.
    ''' We use the Drawer.Image_showVariation method to show the variation in the form of a scale.
    ''' 
    ''' Una vez que seleccionas un punto, haces calculos, etc., hay alguna forma de mostrar/remarcar en la
    ''' escala de colores el valor de la isolinea que selecciono. 
    ''' Para ello; se toma el valor del resultado, (marcador de tabla) corresponde al Ts,a0 ,c,.. El valor 
    ''' que se toma para hacer la sombra no es el de las isolineas, es el punto que seleccionan.
    ''' </summary>
    ''' <remarks>
    ''' Key algor to show the image variation. The value that modifies the shade is the selected cell.
    ''' We use the Drawer.Image_showVariation method to show the variation in the form of a scale.
    ''' </remarks>
    Private Sub CDMX_MapV_showVariation()
        ' Value of the selected point for the current isoline's parameter, read from column 1 of
        ' DataView_2.
        Dim val As Double

        With CDMX_MapV
            If Not .IsoLinea Is Nothing Then
                With .IsoLinea
                    If CDMX_MapV.SelectedCoordinate.Defined Then

                        ' Lomas and Ts both read row 2, because the Lomas split is a Ts threshold.
                        ' Rows 3 and 4 hold a0 and c, and any other name, including k, reads row
                        ' 7. For example, with the c isoline shown, val comes from cell (1, 4).
                        Select Case .Name
                            Case StyleMng.CDMX.LomasNombre, StyleMng.CDMX.IsoLine_Name_Ts
                                ' CDbl throws on a cell that cannot convert to Double, and nothing
                                ' in this method catches it.
                                val = CDbl(DataView_2.Item(1, 2).Value)
                            Case StyleMng.CDMX.IsoLine_Name_a0
                                val = CDbl(DataView_2.Item(1, 3).Value)
                            Case StyleMng.CDMX.IsoLine_Name_c
                                val = CDbl(DataView_2.Item(1, 4).Value)
                            Case Else
                                val = CDbl(DataView_2.Item(1, 7).Value)
                        End Select

                        ' The marker image is drawn over the gradient BackgroundImage set in
                        ' CDMX_MapV_IsolineaSetted. The last argument is False only for the Lomas
                        ' split.
                        TSS_Lb_Img.Image = Drawer.Image_showVariation(TSS_Lb_Img.Size, .MinVal, .MaxVal, val, .Name <> StyleMng.CDMX.LomasNombre)
                    Else
                        ' With no coordinate selected, only the marker is cleared and the gradient
                        ' background stays.
                        TSS_Lb_Img.Image = Nothing
                    End If

                End With
            End If
        End With

    End Sub

    ''' <summary>
    ''' Runs whenever the map's isoline changes, and keeps the menu check marks and status-strip
    ''' legend in step with it.
    ''' </summary>
    Private Sub CDMX_MapV_IsolineaSetted(sender As Object, e As EventArgs) Handles CDMX_MapV.IsolineaSetted

        Dim success As Boolean = False
        ' Paired with ResumeLayout at the end, so the label and visibility changes apply in one
        ' layout pass.
        SuspendLayout()
        'Ahora marco las opciones que ya encontre
        Tsm_03_DivLomas.Checked = False
        Tsm_02_vara0.Checked = False
        Tsm_02_varc.Checked = False
        Tsm_02_vark.Checked = False
        Tsm_02_varTs.Checked = False

        With CDMX_MapV
            If Not .IsoLinea Is Nothing Then
                With .IsoLinea
                    success = True
                    ' A name not listed leaves success False, which hides the three legend
                    ' controls below.
                    Select Case .Name
                        Case StyleMng.CDMX.LomasNombre
                            Tsm_03_DivLomas.Checked = True
                            ' Lomas labels are fixed text around the 0.5 s Ts boundary instead of
                            ' the isoline's MinVal/MaxVal.
                            TSS_Lb_menor.Text = "Lomas (Ts <= 0.5s)"
                            TSS_Lb_mayor.Text = "(Ts > 0.5s) Transicion y Lago"
                        Case StyleMng.CDMX.IsoLine_Name_a0
                            Tsm_02_vara0.Checked = True
                            ' F3 rounds to three decimals. For example, MinVal 0.1234 gives "a0 =
                            ' 0.123 ".
                            TSS_Lb_menor.Text = String.Format("a0 = {0:F3} ", .MinVal)
                            TSS_Lb_mayor.Text = String.Format("{0:F3} ", .MaxVal)
                        Case StyleMng.CDMX.IsoLine_Name_c
                            Tsm_02_varc.Checked = True
                            TSS_Lb_menor.Text = String.Format("c = {0:F3} ", .MinVal)
                            TSS_Lb_mayor.Text = String.Format("{0:F3} ", .MaxVal)
                        Case StyleMng.CDMX.IsoLine_Name_Ts
                            Tsm_02_varTs.Checked = True
                            TSS_Lb_menor.Text = String.Format("Ts = {0:F3}s", .MinVal)
                            TSS_Lb_mayor.Text = String.Format("{0:F3}s", .MaxVal)
                        Case StyleMng.CDMX.IsoLine_Name_k
                            Tsm_02_vark.Checked = True
                            TSS_Lb_menor.Text = String.Format("k = {0:F3}", .MinVal)
                            TSS_Lb_mayor.Text = String.Format("{0:F3}", .MaxVal)
                        Case Else
                            success = False
                    End Select

                    If success Then
                        ' The gradient must be set before CDMX_MapV_showVariation, which draws its
                        ' marker on top of it as the foreground Image.
                        TSS_Lb_Img.BackgroundImage = Drawer.Image_withVariation(TSS_Lb_Img.Size, .MinVal, .MaxVal, .Start_Color, .End_Color, .Name <> StyleMng.CDMX.LomasNombre)
                        CDMX_MapV_showVariation()
                    End If

                End With
            End If
        End With
        ' When there is no isoline or the name is unknown, all three legend controls are hidden.
        TSS_Lb_menor.Visible = success
        TSS_Lb_Img.Visible = success
        TSS_Lb_mayor.Visible = success

        ResumeLayout()
    End Sub
#End Region
#End Region

    Private Sub CDMX_MapV_SizeChanged(sender As Object, e As EventArgs) Handles CDMX_MapV.SizeChanged

        ' The form's minimum width follows the map panel at 110 %. For example, a panel 800 px
        ' wide gives 880. A height of 0 leaves the height unconstrained.
        Me.MinimumSize = New Size(CInt(Panel_Mapa.Width * 1.1), 0)

    End Sub

    Private Sub Tsm_01_Cerrar_Click(sender As Object, e As EventArgs) Handles Tsm_01_Cerrar.Click
        Me.Close()
    End Sub

    Private Sub Tsm_02_ArchivoPDF_Click(sender As Object, e As EventArgs) Handles Tsm_02_ArchivoPDF.Click

        ' The three export handlers differ only in the format passed to Exportar.
        Exportar(Export.exportFormat.PDF)

    End Sub

    Private Sub Tsm_02_ArhivoTexto_Click(sender As Object, e As EventArgs) Handles Tsm_02_ArhivoTexto.Click
        Exportar(Export.exportFormat.TabTXT)
    End Sub

    Private Sub Tsm_02_ArchivoComas_Click(sender As Object, e As EventArgs) Handles Tsm_02_ArchivoComas.Click
        Exportar(Export.exportFormat.CSV)
    End Sub

    ''' <summary>
    ''' Re-applies the parameter of the isoline already shown. Lomas or any other name does nothing.
    ''' </summary>
    Private Sub Tsm_02_InterBi_Click(sender As Object, e As EventArgs) Handles Tsm_02_InterBi.Click
        With CDMX_MapV
            If Not .IsoLinea Is Nothing Then
                Select Case .IsoLinea.Name
                    Case StyleMng.CDMX.IsoLine_Name_a0
                        SetIsoline(Parametro.a0)
                    Case StyleMng.CDMX.IsoLine_Name_c
                        SetIsoline(Parametro.c)
                    Case StyleMng.CDMX.IsoLine_Name_k
                        SetIsoline(Parametro.k)
                    Case StyleMng.CDMX.IsoLine_Name_Ts
                        SetIsoline(Parametro.Ts)
                End Select
            End If
        End With
    End Sub

    Private Sub Tsm_02_MasOp_Click(sender As Object, e As EventArgs) Handles Tsm_02_MasOp.Click
        If CDMX_MapV.SelectedCoordinate.Defined Then
            ' The dialog gets delegates so it can pull export data and fill spectrum properties
            ' from this form. It is disposed once it closes.
            Dim Esp_Frm As New Export_Esp(AddressOf RetriveExportData, Me.NorvaDex, AddressOf Fill_Spectrum_Properties)
            Esp_Frm.ShowDialog()
            Esp_Frm.Dispose()
        Else
            ' The extra export options need a selected point, so without one only a message is
            ' shown.
            MessageBox.Show("Primero debe de seleccionar una coordenada o dirección.", Mensaje.MsgTitle, MessageBoxButtons.OK)
        End If

    End Sub

    'Hace el espectro interactivo al modificar a0
    Private Sub Tsm_02_vara0_Click(sender As Object, e As EventArgs) Handles Tsm_02_vara0.Click
        SetIsoline(Parametro.a0)
    End Sub

    'Hace el espectro interactivo al modificar c
    Private Sub Tsm_02_varc_Click(sender As Object, e As EventArgs) Handles Tsm_02_varc.Click
        SetIsoline(Parametro.c)
    End Sub

    'Hace el espectro interactivo al modificar k
    Private Sub Tsm_02_vark_Click(sender As Object, e As EventArgs) Handles Tsm_02_vark.Click
        SetIsoline(Parametro.k)
    End Sub

    'Hace el espectro interactivo al modificar Ts
    Private Sub Tsm_02_varTs_Click(sender As Object, e As EventArgs) Handles Tsm_02_varTs.Click
        SetIsoline(Parametro.Ts)
    End Sub

    Private Sub Tsm_02_Com_04ApA_Click(sender As Object, e As EventArgs) Handles Tsm_02_Com_04ApA.Click
        ' The first argument is the item's Checked state when Click is handled. The mode is
        ' PeligroUniforme here, ElasticoSinModificar for zones, and DeDiseño for none and all.
        AllowComparativa(Tsm_02_Com_04ApA.Checked, Espectro.tipoEspectro.PeligroUniforme, True)
    End Sub

    Private Sub Tsm_02_Com_04Zona_Click(sender As Object, e As EventArgs) Handles Tsm_02_Com_04Zona.Click
        AllowComparativa(Tsm_02_Com_04Zona.Checked, Espectro.tipoEspectro.ElasticoSinModificar, True)
    End Sub

    Private Sub Tsm_02_Com_Nada_Click(sender As Object, e As EventArgs) Handles Tsm_02_Com_Nada.Click
        Tsm_02_Com_04ApA.Checked = False
        Tsm_02_Com_04Zona.Checked = False
        AllowComparativa(False, Espectro.tipoEspectro.DeDiseño, True)
    End Sub

    Private Sub Tsm_02_Com_Todo_Click(sender As Object, e As EventArgs) Handles Tsm_02_Com_Todo.Click
        Tsm_02_Com_04ApA.Checked = True
        Tsm_02_Com_04Zona.Checked = True
        AllowComparativa(True, Espectro.tipoEspectro.DeDiseño, True)
    End Sub

    Private Sub Tsm_03_MostrarMuni_Click(sender As Object, e As EventArgs) Handles Tsm_03_MostrarMuni.Click
        ' The flag alone does not redraw, so RePaintMe is called right after it.
        CDMX_MapV.ShowAllMunicipios = Tsm_03_MostrarMuni.Checked
        CDMX_MapV.RePaintMe()
    End Sub

    Private Sub Tsm_03_CentrarMapa_Click(sender As Object, e As EventArgs) Handles Tsm_03_CentrarMapa.Click
        CDMX_MapV.CenterMap()
    End Sub

    Private Sub Tsm_03_DivLomas_Click(sender As Object, e As EventArgs) Handles Tsm_03_DivLomas.Click
        With Tsm_03_DivLomas
            If .Checked Then
                ' SetAreaLomas is called only when the Lomas isoline is not already loaded.
                If Not (Not CDMX_MapV.IsoLinea Is Nothing AndAlso CDMX_MapV.IsoLinea.Name = StyleMng.CDMX.LomasNombre) Then
                    SetAreaLomas()
                End If
                CDMX_MapV.ShowIsoLineas = True
                ' ShowIsoLineas is read back. If the map did not keep it True, the check is
                ' reverted and the user is told.
                If Tsm_03_DivLomas.Checked <> CDMX_MapV.ShowIsoLineas Then
                    MessageBox.Show("Lo sentimos, no se pudo mostrár la división con el área de lomas", Mensaje.MsgTitle)
                    Tsm_03_DivLomas.Checked = False
                End If
            Else
                CDMX_MapV.ShowIsoLineas = False
            End If
        End With
    End Sub

    Private Sub Tsm_03_PosIni_Click(sender As Object, e As EventArgs) Handles Tsm_03_PosIni.Click
        MapaInPosicion()
    End Sub

    Private Sub Tsm_04_sel_punto_Click(sender As Object, e As EventArgs) Handles Tsm_04_sel_punto.Click
        ' Indices 0, 1 and 2 go to SelectedOption for the point, coordinate and address items.
        SelectedOption(0)
    End Sub

    Private Sub Tsm_04_sel_coord_Click(sender As Object, e As EventArgs) Handles Tsm_04_sel_coord.Click
        SelectedOption(1)
    End Sub

    Private Sub Tsm_04_sel_dir_Click(sender As Object, e As EventArgs) Handles Tsm_04_sel_dir.Click
        SelectedOption(2)
    End Sub

    Private Sub Tsm_05_About_Click(sender As Object, e As EventArgs) Handles Tsm_05_About.Click
        Dim _about As New About
        _about.ShowDialog()
        _about.Dispose()
    End Sub

    Private Delegate Function CBox_Grupo_4_ReadSelectedIndex_CallBack() As Integer
    Private Delegate Function CBox_Irreg_4_ReadSelectedIndex_CallBack() As Integer
    Private Delegate Function CBox_Q_4_ReadSelectedItem_CallBack() As String
    Private Delegate Function CBox_k1_4_ReadSelectedItem_CallBack() As String
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, not the UI thread. An exception from Grafica_ED is
    ''' caught here, ends the work and is shown to the user.
    ''' </summary>
    Private Sub BkWk_DoWork(sender As Object, e As DoWorkEventArgs) Handles BkWk.DoWork
        Try
            Grafica_ED()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Mensaje.MsgTitle())
        End Try
    End Sub

    Private Sub SS_Mapa_Layout(sender As Object, e As LayoutEventArgs) Handles SS_Mapa.Layout
        ' Runs on each status-strip layout pass, so TSS_Lb_Doomy is resized whenever the strip's
        ' layout changes.
        Change_TSS_Lb_Doomy_Size()
    End Sub

    Private Sub Txt_Latitud_TextChanged(sender As Object, e As EventArgs) Handles Txt_Latitud.TextChanged
        ' Any exception from setting LeftText is discarded, so the text box keeps what the user
        ' typed.
        Try
            v_CoordTxt.LeftText = Txt_Latitud.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Txt_Longitud_TextChanged(sender As Object, e As EventArgs) Handles Txt_Longitud.TextChanged
        Try
            v_CoordTxt.RightText = Txt_Longitud.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Panel_Mapa_SizeChanged(sender As Object, e As EventArgs) Handles Panel_Mapa.SizeChanged
        SuspendLayout()
        ' The options table tracks the map panel's width. With option index 2 selected, the
        ' selection handler is re-run so its layout fits the new width.
        With Table_Options
            .Width = Panel_Mapa.Width
            If CBox_SelOp.SelectedIndex = 2 Then
                CBox_SelOp_SelectedIndexChanged(sender, e)
            End If
        End With
        ResumeLayout()
    End Sub

    Private Sub Panel_OneResult_SizeChanged(sender As Object, e As EventArgs) Handles Panel_OneResult.SizeChanged
        ' The results combo box fills its panel on every resize.
        CBox_Results.Size = Panel_OneResult.Size
    End Sub
    Private Sub v_CoordTxt_LeftText_Changed(sender As Object, e As EventArgs) Handles v_CoordTxt.LeftText_Changed
        ' Copies text from v_CoordTxt back into the text boxes, the reverse of the TextChanged
        ' handlers above.
        Txt_Latitud.Text = v_CoordTxt.LeftText
    End Sub

    Private Sub v_CoordTxt_RightText_Changed(sender As Object, e As EventArgs) Handles v_CoordTxt.RightText_Changed
        Txt_Longitud.Text = v_CoordTxt.RightText
    End Sub

End Class
