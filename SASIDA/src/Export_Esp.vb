' A dialog that collects export settings (file format, spectrum type, maximum period and step, the
' forced-Ts check box and a target file) and writes a computed spectrum table as PDF,
' tab-delimited text or CSV. The constructor stores three collaborators: a callback that supplies
' site data, a NorvaDex.Esp object and a callback that fills spectrum properties. The Accept
' handler validates the file name and any overwrite, then calls Exportar. Exportar pulls the site
' data, gets a string matrix from PreCalcula and hands both to the matching Export method. The
' browse button records its chosen file in _lastCheckedFile so that file is not confirmed a second
' time.
Imports System.Windows.Forms

Public Class Export_Esp

    ''' <summary>
    ''' Supplied by the caller. It fills every ByRef output, and returning False cancels the export
    ''' before any calculation starts.
    ''' </summary>
    Public Delegate Function RetriveExportData_CallBack(ByRef out_fs As Export.FactoresSismicos, _
                                                        ByRef out_lat As String, _
                                                        ByRef out_long As String, _
                                                        ByRef out_espProp As Export.ParamSismicos, _
                                                        ByRef out_imgMapa As Bitmap, _
                                                        ByRef out_MallaCode As String, _
                                                        ByRef out_dir As String) As Boolean

    ''' <summary>
    ''' Created in the Load handler. The file-type handler and both button handlers use it, so they
    ''' depend on Load having run.
    ''' </summary>
    Dim _export As Export
    'carga datos de precálculo
    Private _rdataF As RetriveExportData_CallBack

    Private Function Exportar(tipoExport As Export.exportFormat,
                              tipoEspectro As Espectro.tipoEspectro, _
                              forzarTs As Boolean, _
                              T_max As Double, _
                              T_delta As Double) As Boolean

        Dim BdExport As Boolean = False
        Dim out_Lat As String = Nothing
        Dim out_Long As String = Nothing
        Dim out_fs As Export.FactoresSismicos = Nothing
        Dim out_sitio As Export.ParamSismicos
        Dim out_mapa As Bitmap = Nothing
        Dim out_codigoMalla As String = Nothing
        Dim out_dir As String = Nothing
        ' If the callback reports failure, Exportar returns False and the dialog stays open.
        If Not _rdataF.Invoke(out_fs,
                                     out_Lat,
                                     out_Long,
                                     out_sitio,
                                     out_mapa,
                                     out_codigoMalla,
                                     out_dir) Then Return False
        ' The site data carry the main window's spectrum type; the file is of the type chosen here.
        out_fs = New Export.FactoresSismicos(tipoEspectro, out_fs.ItemValue(0), out_fs.ItemValue(1), out_fs.ItemValue(2), out_fs.ItemValue(3))

        ' The matrix depends only on the dialog's settings and the properties callback, not on the
        ' site data fetched above.
        Dim out_matrizdata(,) As String = PreCalcula(tipoEspectro,
                                         forzarTs,
                                         T_max,
                                         T_delta)

        'buscar el método de exportación
        If _export.CheckDataArray(out_matrizdata) Then
            ' Runs only when CheckDataArray accepts the matrix; otherwise BdExport stays False. A
            ' format value outside these three cases also leaves it False.
            Select Case tipoExport
                Case Export.exportFormat.PDF
                    ' In VB, comparing a string with Nothing treats Nothing as an empty string, so
                    ' both a null and an empty directory take the overload without a directory
                    ' argument.
                    If out_dir <> Nothing Then
                        BdExport = _export.ToPDF("NTC-DS 2016", out_codigoMalla, out_dir, out_Lat, out_Long, _
                                     out_fs, out_sitio, out_mapa, out_matrizdata, True)
                    Else
                        BdExport = _export.ToPDF("NTC-DS 2016", out_codigoMalla, out_Lat, out_Long, _
                                     out_fs, out_sitio, out_mapa, out_matrizdata, True)
                    End If
                Case Export.exportFormat.TabTXT
                    If out_dir <> Nothing Then
                        BdExport = _export.ToTXT("NTC-DS 2016", out_codigoMalla, out_dir, out_Lat, out_Long, _
                                     out_fs, out_sitio, out_matrizdata, True)
                    Else
                        BdExport = _export.ToTXT("NTC-DS 2016", out_codigoMalla, out_Lat, out_Long, _
                                     out_fs, out_sitio, out_matrizdata, True)
                    End If
                Case Export.exportFormat.CSV
                    If out_dir <> Nothing Then
                        BdExport = _export.ToCSV("NTC-DS 2016", out_codigoMalla, out_dir, out_Lat, out_Long, _
                                     out_fs, out_sitio, out_matrizdata, True)
                    Else
                        BdExport = _export.ToCSV("NTC-DS 2016", out_codigoMalla, out_Lat, out_Long, _
                                     out_fs, out_sitio, out_matrizdata, True)
                    End If
            End Select

        End If

        ' CB_Aceptar closes the form only on True, so any False here keeps the user's entries on
        ' screen for another try.
        Return BdExport

    End Function

    ''' <summary>
    ''' Builds a period axis from 0 to T_max with step T_delta and asks Calcula_Espectros for the
    ''' spectrum as a string table.
    ''' </summary>
    Private Function PreCalcula(tipoEspectro As Espectro.tipoEspectro, _
                              forzarTs As Boolean, _
                              T_max As Double, _
                              T_delta As Double) As String(,)


        'pre-calcula
        Dim Calc As Calcula_Espectros
        Dim DatosVector As Calcula_Espectros.ED_Prop

        DatosVector.ForzarTs = forzarTs
        DatosVector.Vector = New EJE
        Dim dProperties_NTC16v1 As Calcula_Espectros.NTC16v1_Prop
        With DatosVector.Vector
            .Min = 0.0
            .Max = T_max
            .UnidadMayor = T_delta
        End With

        ' Cleared before the callback runs; the callback receives the structure ByRef and fills
        ' it, with fullProperties set to True. Its Boolean result is not checked.
        dProperties_NTC16v1.IncluirMalla = Nothing
        _fillProperties.Invoke(dProperties_NTC16v1, True)

        Dim out_matrizdata(,) As String = Nothing
        Calc = New Calcula_Espectros
        ' The NorvaDex object given to the constructor is passed straight through to the
        ' calculation.
        out_matrizdata = Calc.CalculaToString(tipoEspectro, _NorvaDex, DatosVector, dProperties_NTC16v1)
        Calc = Nothing

        Return out_matrizdata
    End Function

    ''' <summary>
    ''' Finds the farthest right and bottom edges of the direct child controls, then adds the window
    ''' frame (outer size minus client size) and the padding. Example: controls reaching 416 px with
    ''' no frame or padding give a minimum width of 312, a maximum of 624 and a starting width of
    ''' 332.8, which VB rounds to 333. Minimum and maximum height are equal, so the form cannot be
    ''' resized vertically.
    ''' </summary>
    Private Sub SetMyLimitsSize()
        Dim BottomBox As Integer
        Dim RightBox As Integer

        With Me
            For Each ctrl As Control In .Controls
                With ctrl
                    BottomBox = Math.Max(BottomBox, _
                                         .Top + .Height)
                    RightBox = Math.Max(RightBox, _
                                        .Left + .Width)
                End With
            Next
            RightBox += .Width - .ClientSize.Width + .Padding.Horizontal
            BottomBox += .Height - .ClientSize.Height + .Padding.Vertical
            .MinimumSize = New Size(0.75 * RightBox, BottomBox)
            .MaximumSize = New Size(1.5 * RightBox, BottomBox)
            .Width = 0.8 * RightBox
        End With

    End Sub


    Private Sub Export_Esp_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'icono de la aplicación
        Using ico As New C_Icon
            Me.Icon = ico.Icon
        End Using

        SetMyLimitsSize()

        ' Must exist before the combo boxes are filled, because setting SelectedIndex raises
        ' SelectedIndexChanged, whose handler uses _export.
        _export = New Export

        With Me
            With .CBox_FileType
                .Items.AddRange(_export.FileFilterNames)
                ' At this point the file name box is still empty, so the SelectedIndexChanged
                ' handler this raises changes nothing.
                .SelectedIndex = 0
            End With

            With .CBox_TipoEspectro
                .Items.AddRange(Espectro.TiposEspectro)
                .SelectedIndex = 0
            End With

            With .Num_T
                ' A NumericUpDown throws if the assigned value lies outside its Minimum and
                ' Maximum.
                .Value = StyleMng.Espectro.T_Max
            End With

            With .Num_deltaT
                .Value = StyleMng.Espectro.T_delta
            End With
        End With
    End Sub

    Private _NorvaDex As NorvaDex.Esp
    Private Sub CB_Aceptar_Click(sender As Object, e As EventArgs) Handles CB_Aceptar.Click

        Dim out_ok As Boolean = True
        Dim T_max As Double
        Dim T_delta As Double
        Dim tipoEspectro As Espectro.tipoEspectro
        Dim tipoExport As Export.exportFormat
        Try
            ' The combo index is cast straight to the enum, so the order of FileFilterNames must
            ' match the order of exportFormat.
            tipoExport = CBox_FileType.SelectedIndex
        Catch ex As Exception
            out_ok = False
        End Try

        If out_ok Then

            Dim sFile As String = Txt_FileName.Text
            ' Both an empty text box and a Nothing value fail this test.
            out_ok = sFile <> Nothing
            If Not out_ok Then
                MessageBox.Show("Debe seleccionar archivo", Mensaje.MsgTitle, MessageBoxButtons.OK)
            End If

            If out_ok Then
                Dim path As String = Nothing
                Dim fileName As String = Nothing
                out_ok = Op_File.SplitFolderAndFile(sFile, path, fileName)
                If out_ok Then
                    ' Both helpers are treated as returning a negative value when no invalid
                    ' character is found; And evaluates both calls.
                    out_ok = Op_File.ValidFolderName(path, False) < 0 And Op_File.ValidFileName(fileName) < 0
                    If Not out_ok Then
                        MessageBox.Show("El nombre contiene caracteres no válidos", Mensaje.MsgTitle, MessageBoxButtons.OK)
                    End If
                End If
            End If

            If out_ok Then
                ' Any edit to the path after browsing makes this comparison fail, so the existence
                ' check and prompt run again.
                If StrComp(sFile, _lastCheckedFile, vbTextCompare) <> 0 Then
                    If IO.File.Exists(sFile) Then 'pide confirmación para sobreescribir
                        If MessageBox.Show("El archivo ya existe ¿quiere sobreescribirlo?", Mensaje.MsgTitle, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                            _export.SetFileToSave(sFile)
                        Else
                            ' If the user declines the overwrite, the rest of the steps are
                            ' skipped and the dialog stays open.
                            out_ok = False
                        End If
                    Else
                        _export.SetFileToSave(sFile)
                    End If
                Else '¡ya se había confirmado el directorio!
                    _export.SetFileToSave(sFile)
                End If
            End If
        End If

        If out_ok Then
            Try
                ' The spectrum combo index is cast to the enum in the same way, so
                ' Espectro.TiposEspectro must list the types in enum order.
                tipoEspectro = CBox_TipoEspectro.SelectedIndex
            Catch ex As Exception
                out_ok = False
            End Try
        End If

        If out_ok Then
            Try
                ' The NumericUpDown values are Decimal and are widened to Double here.
                T_max = Num_T.Value
                T_delta = Num_deltaT.Value
            Catch ex As Exception
                out_ok = False
            End Try

        End If

        If out_ok Then
            out_ok = Exportar(tipoExport,
                                tipoEspectro,
                                ChBox_FPC.Checked,
                                T_max, T_delta)
        End If

        If out_ok Then
            Me.Close()
        End If
    End Sub

    Private Sub CB_Cancelar_Click(sender As Object, e As EventArgs) Handles CB_Cancelar.Click
        Me.Close()
    End Sub


    Private _lastCheckedFile As String
    Private Sub CB_GetFolderName_Click(sender As Object, e As EventArgs) Handles CB_GetFolderName.Click
        Dim sFile As String = Txt_FileName.Text
        Dim tipoExport As Export.exportFormat
        Try
            ' If reading the index fails, tipoExport keeps its default value 0.
            tipoExport = CBox_FileType.SelectedIndex
        Catch ex As Exception
            'do nothing
        End Try

        ' The returned path both fills the text box and becomes the path that CB_Aceptar_Click
        ' later accepts without an overwrite prompt.
        sFile = _export.SaveInFile(tipoExport, "NTC-DS 2016")

        _lastCheckedFile = sFile
        Txt_FileName.Text = sFile
    End Sub

    ''' <summary>
    ''' Replaces a known extension at the end of the file name with the extension of the newly
    ''' chosen format. Example: if the list held ".csv" and ".pdf", switching "espectro.csv" to PDF
    ''' strips ".csv" and yields "espectro.pdf". A name with no known extension just gets the new
    ''' one appended.
    ''' </summary>
    Private Sub CBox_FileType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBox_FileType.SelectedIndexChanged
        Dim sActualFile As String = Txt_FileName.Text

        If sActualFile <> Nothing Then
            Dim tipoExport As Export.exportFormat
            tipoExport = CBox_FileType.SelectedIndex
            Dim sExt As String = _export.FileFilterExtension(tipoExport)
            If StrComp(Microsoft.VisualBasic.Right(sActualFile, Len(sExt)), sExt, vbTextCompare) <> 0 Then
                Dim sExtensions() As String = _export.FileFilterExtensions
                Dim i As Integer
                For i = 0 To UBound(sExtensions, 1)
                    ' The loop continues after a removal, so several known extensions at the end
                    ' of the name can be stripped one after another in list order.
                    If sExtensions(i) <> sExt Then 'no procesa la última extensión
                        If StrComp(Microsoft.VisualBasic.Right(sActualFile, Len(sExtensions(i))), sExtensions(i), vbTextCompare) = 0 Then 'remueve la extensión actual
                            sActualFile = Microsoft.VisualBasic.Left(sActualFile, Len(sActualFile) - Len(sExtensions(i)))
                        End If
                    End If
                Next
                Txt_FileName.Text = sActualFile & sExt
            End If
        End If

    End Sub


    ''' <summary>
    ''' Fills the NTC16v1 properties ByRef. PreCalcula always passes True for fullProperties.
    ''' </summary>
    Public Delegate Function FillSpectrumProperties_Call(ByRef ED_NTC16v1 As Calcula_Espectros.NTC16v1_Prop, fullProperties As Boolean) As Boolean
    Private _fillProperties As FillSpectrumProperties_Call
    ''' <summary>
    ''' All three arguments are stored as given. Exportar invokes _rdataF and PreCalcula invokes
    ''' _fillProperties, so both must be non-null before Accept is clicked.
    ''' </summary>
    Public Sub New(ByRef retriveData As Export_Esp.RetriveExportData_CallBack, _
               ByRef Using_NorvaDex As NorvaDex.Esp, _
               ByRef fillSpectrumProp As FillSpectrumProperties_Call)

        InitializeComponent()
        _rdataF = retriveData
        _NorvaDex = Using_NorvaDex
        _fillProperties = fillSpectrumProp

    End Sub
End Class
