' Writes a seismic spectrum result to a PDF, tab-separated text or CSV file: site or coordinates,
' seismic factors and parameters, a map image for the PDF, and a two-column array of period and
' value strings. Each public ToPDF, ToTXT and ToCSV overload calls MainExport. MainExport gets the
' target path through FileNameToSave, hands the data to WriteToPDF or, through WriteToTxt and
' WriteToCSV, to the shared WriteToFile, and turns the returned exportError code into a message
' box. The target path lives in _saveInFile: SetFileToSave or SetFileToSaveDialog can fix it
' beforehand, otherwise the first export asks with a dialog, and later exports from the same
' instance reuse it. CheckDataArray can be run on the data array first to merge rows with repeated
' periods.
Imports PDFObject

Public Class Export
    ''' <summary>
    ''' Shown as the left page header of every PDF page and as the first line of text and CSV files.
    ''' </summary>
    Private _programName As String
    Private _programAbrev As String
    Private _programVersion As String
    ''' <summary>
    ''' Target path shared by all exports of this instance; Nothing makes the next export open a
    ''' save dialog, and once set it persists until SetFileToSave or SetFileToSaveDialog replaces
    ''' it.
    ''' </summary>
    Private _saveInFile As String

    Public Sub New()
        Dim info As New AssemblyInfo()
        ' The name comes from the resources and the abbreviation and version from the assembly,
        ' once per instance; the latter two and the mesh text form the footer line of every
        ' output.
        _programName = My.Resources.Nombre
        _programAbrev = info.Title
        _programVersion = info.Version
    End Sub

    ''' <summary>
    ''' Verifica que los datos no tengan periodos repetidos.
    ''' </summary>
    ''' <param name="MData">Los datos a verificar. Deben estar en formato de arreglo bidimensional</param>
    Public Function CheckDataArray(ByRef MData As String(,)) As Boolean
        ' The result starts True and each stage below can only turn it False; a False from an
        ' earlier stage skips the later ones.
        CheckDataArray = True
        Try
            ' Requires exactly two columns (upper bound 1 in dimension 2); a Nothing array throws
            ' here and is reported as False.
            CheckDataArray = (UBound(MData, 2) = 1)
        Catch ex As Exception
            CheckDataArray = False
        End Try
        Dim dataRows As Integer = -1
        If CheckDataArray Then
            Try
                ' dataRows is the upper row index, so at least two rows are needed; it shrinks as
                ' duplicate rows are merged.
                dataRows = UBound(MData, 1)
                CheckDataArray = dataRows > 0
            Catch ex As Exception
                CheckDataArray = False
            End Try
        End If
        If CheckDataArray Then
            Dim i As Integer = 0
            ' Compares each row with the next; the loop normally ends through the exception raised
            ' when row i + 1 does not exist, not through the Until test.
            Do Until i > dataRows
                Try
                    ' Assigning the cells to Doubles makes a non-numeric period or value throw an
                    ' InvalidCastException, which ends the check with False.
                    Dim T1 As Double = MData(i, 0)
                    Dim I1 As Double = MData(i, 1)
                    ' Periods are compared as strings, so "0.1" and "0.10" are not treated as
                    ' repeated. Example: rows (0.1, 2.0), (0.1, 2.5), (0.2, 3.0) become (0.1,
                    ' 2.5), (0.2, 3.0), with dataRows going from 2 to 1.
                    If MData(i, 0) = MData(i + 1, 0) Then
                        ' Of two rows with the same period the larger value is kept, compared
                        ' numerically.
                        Dim maximo = Math.Max(CDbl(MData(i, 1)), CDbl(MData(i + 1, 1)))
                        ' RemoveRow shifts rows inside MData and returns a new array one row
                        ' shorter; assigning it to the ByRef MData replaces the caller's array,
                        ' and the row now at i is the one that was at i + 1.
                        MData = RemoveRow(MData, i, dataRows)
                        ' The merged maximum is written back into the string cell through Visual
                        ' Basic's implicit Double-to-String conversion.
                        MData(i, 1) = maximo
                        dataRows -= 1
                        ' The merged row is compared again with the one after it.
                        i -= 1
                    End If
                Catch ex As Exception
                    ' Any exception stops the walk; its HResult decides whether that counts as
                    ' success.
                    Select Case ex.HResult
                        ' IndexOutOfRangeException, raised by reading row i + 1 past the last row,
                        ' marks the normal end of the data and leaves the result True.
                        Case &H80131508
                            'Fin de los datos
                        Case &H80004002
                            ' InvalidCastException, from a cell that is not a number.
                            CheckDataArray = False
                        Case Else
                            CheckDataArray = False
                    End Select
                    Exit Do
                End Try
                i += 1
            Loop
        End If
    End Function

    ''' <summary>
    ''' Shows the Spanish message for an exportError code; NoError and any value outside the listed
    ''' ones show nothing, including the -1 that MainExport uses when no file was chosen.
    ''' </summary>
    Private Sub exportErrorMsg(ByVal errorNumber As Integer)
        Dim sMsg As String
        Select Case errorNumber
            Case exportError.Cancel
                sMsg = "Proceso cancelado"
            Case exportError.GeneralError
                sMsg = "Error al procesar la solicitud"
            Case exportError.PDF
                sMsg = "Error al procesar el archivo PDF"
            Case exportError.PDFWrite
                sMsg = "Error al tratar de escribir el archivo PDF"
            Case exportError.Txt
                sMsg = "Error al procesar el archivo TXT"
            Case exportError.CSV
                sMsg = "Error al procesar el archivo CSV"
            Case Else
                sMsg = Nothing
        End Select
        ' Visual Basic treats Nothing as an empty string in this comparison, so only a listed code
        ' reaches MessageBox.
        If sMsg <> Nothing Then
            MessageBox.Show(sMsg, Mensaje.MsgTitle(), MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' Builds the SaveFileDialog filter as description|pattern; an unknown format falls back to all
    ''' files.
    ''' </summary>
    Private Function FileFilter(formato As exportFormat) As String
        Select Case formato
            Case exportFormat.PDF
                Return "Archivo PDF (*.pdf)|*.pdf"
            Case exportFormat.TabTXT
                Return "Archivo de texto separado por tabulaciones (*.txt)|*.txt"
            Case exportFormat.CSV
                Return "Archivo separado por comas (*.CSV)|*.CSV"
            Case Else
                Return "Todos los archivos (*.*)|*.*"
        End Select
    End Function

    ''' <summary>
    ''' The CSV extension is upper case; FileNameToSave compares extensions without regard to case,
    ''' so a path ending in .csv is accepted as it is. Unknown formats give Nothing.
    ''' </summary>
    Public Function FileFilterExtension(formato As exportFormat) As String
        Select Case formato
            Case exportFormat.PDF
                Return ".pdf"
            Case exportFormat.TabTXT
                Return ".txt"
            Case exportFormat.CSV
                Return ".CSV"
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Enum.GetValues returns the values sorted by their numbers, so position n holds the extension
    ''' of the format whose value is n (0 PDF, 1 TabTXT, 2 CSV), and the array lines up with
    ''' FileFilterNames.
    ''' </summary>
    Public Function FileFilterExtensions() As String()
        Dim extensions() As String
        Dim enumVals As Array = [Enum].GetValues(GetType(exportFormat))
        ReDim extensions(enumVals.Length - 1)
        Dim n As Integer = 0
        For Each formato As exportFormat In enumVals
            extensions(n) = FileFilterExtension(formato)
            n += 1
        Next
        Return extensions
    End Function

    Private Function FileFilterName(formato As exportFormat) As String
        Select Case formato
            Case exportFormat.PDF
                Return "(*.pdf) Archivo PDF"
            Case exportFormat.TabTXT
                Return "(*.txt) Archivo de texto separado por tabulaciones"
            Case exportFormat.CSV
                Return "(*.CSV) Archivo separado por comas"
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Same ordering as FileFilterExtensions, so a name and an extension at the same index belong
    ''' to the same format.
    ''' </summary>
    Public Function FileFilterNames() As String()
        Dim names() As String
        Dim enumVals As Array = [Enum].GetValues(GetType(exportFormat))
        ReDim names(enumVals.Length - 1)
        Dim n As Integer = 0
        For Each formato As exportFormat In enumVals
            names(n) = FileFilterName(formato)
            n += 1
        Next
        Return names
    End Function

    ''' <summary>
    ''' Returns the stored target path, asking with a dialog when none is stored; the result is kept
    ''' in _saveInFile for later exports, and is Nothing after a cancelled dialog.
    ''' </summary>
    Private ReadOnly Property FileNameToSave(ByVal formato As exportFormat,
                                             Optional EspName As String = Nothing) As String
        Get
            ' Nothing and an empty string both count as no path here, as Visual Basic compares
            ' strings.
            If _saveInFile = Nothing Then
                SetFileToSaveDialog(formato, EspName)
            Else
                Dim extension As String = FileFilterExtension(formato)
                ' StrComp returns 0 on a match and nonzero otherwise, and If treats nonzero as
                ' True, so the extension is appended only when the path does not already end with
                ' it, ignoring case. Example: espectro becomes espectro.pdf for PDF, while
                ' espectro.PDF is left unchanged. On the call that opens the dialog, the chosen
                ' path is returned without this check.
                If StrComp(Right(_saveInFile, Len(extension)), extension, vbTextCompare) Then
                    _saveInFile = _saveInFile & extension
                End If
            End If
            Return _saveInFile
        End Get
    End Property

    ''' <summary>
    ''' Resolves the target, writes the chosen format and optionally reports the result; returns
    ''' True only when the writer returned NoError.
    ''' </summary>
    Private Function MainExport(formato As exportFormat, showMesseges As Boolean,
                                EspName As String,
                                Malla As String,
                                direccion As String,
                                latitud As String,
                                longitud As String,
                                factorSismo As FactoresSismicos,
                                ByRef paramSismo As ParamSismicos,
                                ByRef graphica As Bitmap,
                                ByRef MData As String(,)) As Boolean
        ' May open the save dialog. The path stays stored afterwards, so a second export from this
        ' instance writes to the same file, with the new format's extension appended when it is
        ' not already there.
        Dim FileName As String = FileNameToSave(formato, EspName)
        Dim errNumber As Integer
        If FileName <> Nothing Then
            errNumber = exportError.NoError
        Else
            ' -1 is not an exportError member, so a cancelled or empty path skips the writers and
            ' exportErrorMsg shows nothing for it.
            errNumber = -1
        End If
        If errNumber = exportError.NoError Then
            Select Case formato
                Case exportFormat.PDF
                    errNumber = WriteToPDF(FileName, EspName, Malla, direccion, latitud, longitud, factorSismo, paramSismo, graphica, MData)
                Case exportFormat.TabTXT
                    errNumber = WriteToTxt(FileName, EspName, Malla, direccion, latitud, longitud, factorSismo, paramSismo, MData)
                Case exportFormat.CSV
                    errNumber = WriteToCSV(FileName, EspName, Malla, direccion, latitud, longitud, factorSismo, paramSismo, MData)
                Case Else
                    errNumber = exportError.GeneralError
            End Select
        End If

        ' With showMesseges False the outcome is given only by the return value.
        If showMesseges Then
            If errNumber = exportError.NoError Then
                MessageBox.Show("Archivo generado exitosamente.", Mensaje.MsgTitle(), MessageBoxButtons.OK)
            Else
                exportErrorMsg(errNumber)
            End If
        End If
        Return errNumber = exportError.NoError
    End Function

    ''' <summary>
    ''' Removes row atRow from a two-column array whose upper row index is actualNumRows. Rows after
    ''' atRow are first shifted up one place inside MData itself, then rows 0 through the new upper
    ''' index are copied into a new array. Example: upper index 3 and atRow 1 move rows 2 and 3 to 1
    ''' and 2, and the returned array has upper index 2.
    ''' </summary>
    Private Function RemoveRow(ByRef MData As String(,), ByVal atRow As Integer, ByVal actualNumRows As Integer) As String(,)
        If atRow < actualNumRows Then
            actualNumRows = actualNumRows - 1
            For i As Integer = atRow To actualNumRows
                MData(i, 0) = MData(i + 1, 0)
                MData(i, 1) = MData(i + 1, 1)
            Next
        End If
        ' ReDim takes upper bounds, so NewData gets actualNumRows + 1 rows and two columns.
        Dim NewData As String(,)
        ReDim NewData(actualNumRows, 1)
        For i As Integer = 0 To actualNumRows
            NewData(i, 0) = MData(i, 0)
            NewData(i, 1) = MData(i, 1)
        Next
        Return NewData
    End Function

    ''' <summary>
    ''' Opens a modal save dialog with the format's filter and EspName as the suggested name;
    ''' returns the chosen full path, or Nothing when the user cancels.
    ''' </summary>
    Public Function SaveInFile(formato As exportFormat, EspName As String) As String
        SaveInFile = Nothing
        Using saveFileDialog As New SaveFileDialog()   'Forma que realiza la selección del archivo
            With saveFileDialog
                .Title = "Exportar en "
                .Filter = FileFilter(formato)
                .FileName = EspName
                If .ShowDialog() = DialogResult.OK Then
                    SaveInFile = .FileName
                Else
                    SaveInFile = Nothing
                End If
            End With
        End Using
    End Function

    ''' <summary>
    ''' Stores the dialog's answer as the target for later exports; returns False when cancelled,
    ''' which also clears any path stored before.
    ''' </summary>
    Public Function SetFileToSaveDialog(formato As exportFormat, EspName As String) As Boolean
        _saveInFile = SaveInFile(formato, EspName)
        Return _saveInFile <> Nothing
    End Function
    ''' <summary>
    ''' Sets the target without a dialog; passing Nothing or an empty string clears it, so the next
    ''' export asks again.
    ''' </summary>
    Public Function SetFileToSave(fullFileName As String) As Boolean
        _saveInFile = fullFileName
        Return _saveInFile <> Nothing
    End Function
    Public Function ToPDF(EspName As String,
                          Malla As String,
                          direccion As String,
                          latitud As String,
                          longitud As String,
                          factorSismo As FactoresSismicos,
                          ByRef paramSismo As ParamSismicos,
                          ByRef graphica As Bitmap,
                          ByRef MData As String(,),
                          Optional showMesseges As Boolean = True) As Boolean
        Return MainExport(exportFormat.PDF, showMesseges, EspName, Malla, direccion, latitud, longitud, factorSismo, paramSismo, graphica, MData)
    End Function

    ''' <summary>
    ''' Same as the overload above but with no site text: direccion is passed as Nothing, so the
    ''' description names the coordinates instead of a site.
    ''' </summary>
    Public Function ToPDF(EspName As String,
                          Malla As String,
                          latitud As String,
                          longitud As String,
                          factorSismo As FactoresSismicos,
                          ByRef paramSismo As ParamSismicos,
                          ByRef graphica As Bitmap,
                          ByRef MData As String(,),
                          Optional showMesseges As Boolean = True) As Boolean
        Return MainExport(exportFormat.PDF, showMesseges, EspName, Malla, Nothing, latitud, longitud, factorSismo, paramSismo, graphica, MData)
    End Function

    ''' <summary>
    ''' Text and CSV exports take no image, so MainExport receives Nothing for it.
    ''' </summary>
    Public Function ToTXT(EspName As String,
                          Malla As String,
                          direccion As String,
                          latitud As String,
                          longitud As String,
                          factorSismo As FactoresSismicos,
                          ByRef paramSismo As ParamSismicos,
                          ByRef MData As String(,),
                          Optional showMesseges As Boolean = True) As Boolean
        Return MainExport(exportFormat.TabTXT, showMesseges, EspName, Malla, direccion, latitud, longitud, factorSismo, paramSismo, Nothing, MData)
    End Function

    Public Function ToTXT(EspName As String,
                          Malla As String,
                          latitud As String,
                          longitud As String,
                          factorSismo As FactoresSismicos,
                          ByRef paramSismo As ParamSismicos,
                          ByRef MData As String(,),
                          Optional showMesseges As Boolean = True) As Boolean
        Return MainExport(exportFormat.TabTXT, showMesseges, EspName, Malla, Nothing, latitud, longitud, factorSismo, paramSismo, Nothing, MData)
    End Function

    Public Function ToCSV(EspName As String,
                          Malla As String,
                          direccion As String,
                          latitud As String,
                          longitud As String,
                          factorSismo As FactoresSismicos,
                          ByRef paramSismo As ParamSismicos,
                          ByRef MData As String(,),
                          Optional showMesseges As Boolean = True) As Boolean
        Return MainExport(exportFormat.CSV, showMesseges, EspName, Malla, direccion, latitud, longitud, factorSismo, paramSismo, Nothing, MData)
    End Function

    Public Function ToCSV(EspName As String,
                          Malla As String,
                          latitud As String,
                          longitud As String,
                          factorSismo As FactoresSismicos,
                          ByRef paramSismo As ParamSismicos,
                          ByRef MData As String(,),
                          Optional showMesseges As Boolean = True) As Boolean
        Return MainExport(exportFormat.CSV, showMesseges, EspName, Malla, Nothing, latitud, longitud, factorSismo, paramSismo, Nothing, MData)
    End Function

    ''' <summary>
    ''' Builds a PDF of one or two Letter pages in an objFile document and saves it through Writer.
    ''' Page 1 holds the header, title, description, coordinate table, factor table (design spectrum
    ''' only), parameter table, map image and captions. Page 2 holds the data table and exists only
    ''' when MData is given. Returns NoError, PDFWrite when saving fails, or PDF when any step
    ''' throws.
    ''' </summary>
    Private Function WriteToPDF(fileName As String,
                                EspName As String,
                                Malla As String,
                                direccion As String,
                                latitud As String,
                                longitud As String,
                                factorSismo As FactoresSismicos,
                                ByRef paramSismo As ParamSismicos,
                                ByRef imgMapa As Bitmap,
                                ByRef MData As String(,)) As Integer
        Dim errorNumber As Integer = exportError.NoError
        Dim tipoEspectro As String
        Dim doc As New objFile
        Dim par As New objFile.parrafo
        Dim txt As New objFile.fuente(Properties.TextFont.Helvetica, 12)
        Dim writer As New Writer()
        Dim tbl As objFile.table
        Dim texto As String
        Dim j As Integer
        Dim param As ParamSismicos.paramItem
        ' Spanish phrase for the spectrum type, used in titles and captions; any other type leaves
        ' it Nothing, so those texts read just Espectro.
        With factorSismo
            Select Case .TipoDeEspectro
                Case Espectro.tipoEspectro.DeDiseño
                    tipoEspectro = "de diseño"
                Case Espectro.tipoEspectro.Elástico
                    tipoEspectro = "elástico sin modificar"
                Case Espectro.tipoEspectro.Peligro
                    tipoEspectro = "de peligro uniforme"
                Case Else
                    tipoEspectro = Nothing
            End Select
        End With
        ' The same par and txt objects carry the style for every Add call and are changed between
        ' calls, so each block's look depends on the settings made before it; moving a block means
        ' moving its style settings with it.
        Try
            'Página No.1
            doc.AddPage(Properties.PageSize.Letter, 3, 3, 2, 2)
            ' Page 1 is opened before any header or paragraph is added; the header and footer
            ' limits are set per page, and page 2 repeats both calls.
            doc.setHeaderFooterLimits(1.2, 1.2)
            With txt
                .fuente = StyleMng.PDF.Texto.Fuente.Tipo
                .tamaño = 10
            End With
            With par
                .Interlineado(TextLine.Simple) = StyleMng.PDF.Texto.Párrafo.Interlineado
                .Sangria(TextPosition.FirstPartBlock) = StyleMng.PDF.Texto.Párrafo.Sangria
                .Sangria(TextPosition.LeftBlock) = StyleMng.PDF.Texto.Párrafo.Sangria
                .Espaciado(TextSide.Before) = 0
                .Espaciado(TextSide.After) = 0
                .Alineacion = Properties.ParagAligne.left
            End With
            ' Header: the program name on the left, then the alignment switches to right for
            ' today's long date, formatted by the current culture.
            texto = _programName
            doc.AddHeader(texto, par, txt)
            par.Alineacion = Properties.ParagAligne.right
            texto = Date.Now.ToLongDateString()
            doc.AddHeader(texto, par, txt)
            'Settings de los títulos
            With txt
                .fuente = StyleMng.PDF.Título.Fuente.Tipo
                .tamaño = StyleMng.PDF.Título.Fuente.FuenteTamaño
            End With
            With par
                .Interlineado(TextLine.Simple) = StyleMng.PDF.Título.Párrafo.Interlineado
                .Sangria(TextPosition.FirstPartBlock) = StyleMng.PDF.Título.Párrafo.Sangria
                .Sangria(TextPosition.LeftBlock) = StyleMng.PDF.Título.Párrafo.Sangria
                .Espaciado(TextSide.Before) = StyleMng.PDF.Título.Párrafo.Espaciado.Superior
                .Espaciado(TextSide.After) = StyleMng.PDF.Título.Párrafo.Espaciado.Inferior
                .Alineacion = StyleMng.PDF.Título.Párrafo.Alineacion
            End With
            texto = "Espectro " & tipoEspectro
            doc.AddParagraph(texto, par, txt)
            'Settings del texto
            With txt
                .fuente = StyleMng.PDF.Texto.Fuente.Tipo
                .tamaño = StyleMng.PDF.Texto.Fuente.FuenteTamaño
            End With
            With par
                .Interlineado(TextLine.Simple) = StyleMng.PDF.Texto.Párrafo.Interlineado
                .Sangria(TextPosition.FirstPartBlock) = StyleMng.PDF.Texto.Párrafo.Sangria
                .Sangria(TextPosition.LeftBlock) = StyleMng.PDF.Texto.Párrafo.Sangria
                .Espaciado(TextSide.Before) = StyleMng.PDF.Texto.Párrafo.Espaciado.Superior
                .Espaciado(TextSide.After) = StyleMng.PDF.Texto.Párrafo.Espaciado.Inferior
                .Alineacion = StyleMng.PDF.Texto.Párrafo.Alineacion
            End With
            If direccion <> Nothing Then
                texto = "Espectro " & tipoEspectro & " para el sitio: " & direccion & "."
            Else
                texto = "Espectro " & tipoEspectro & " para las coordenadas indicadas."
            End If
            doc.AddParagraph(texto, par, txt)
            ' A paragraph holding a single space serves as vertical spacing before the next
            ' section; the same pattern recurs before each table.
            texto = " "
            doc.AddParagraph(texto, par, txt)
            ' The caption uses regular Helvetica; the bold font set just after it is used by the
            ' table cells.
            txt.fuente = Properties.TextFont.Helvetica
            With par
                .Alineacion = Properties.ParagAligne.center
                .Espaciado(TextSide.Before) = StyleMng.PDF.Texto.Párrafo.Espaciado.Superior
                .Espaciado(TextSide.After) = 0
            End With
            texto = "Coordenadas"
            doc.AddParagraph(texto, par, txt)
            txt.fuente = Properties.TextFont.Helvetica_Bold
            With par
                .Alineacion = Properties.ParagAligne.center
                .Espaciado(TextSide.Before) = 3
                .Espaciado(TextSide.After) = 3
            End With
            'Insertar Tabla de coordenadas
            tbl = New objFile.table(par, txt, par)
            ' The indices used here show that Cells is addressed 1-based as (row, column) while
            ' Rows and Columns are 0-based; one added column and one added row give a 2 by 2 grid
            ' of labels over values.
            With tbl
                .Columns.AddColumn()
                .Rows.AddRow()
                .Cells(1, 1).AddTexto("Latitud")
                .Cells(2, 1).AddTexto(latitud)
                .Cells(1, 2).AddTexto("Longitud")
                .Cells(2, 2).AddTexto(longitud)
                .Rows(0).Bordes.Superior = True
                .Rows(1).Bordes.Inferior = True
            End With
            doc.AddTable(tbl)
            tbl = Nothing
            ' The factor table is shown only for the design spectrum; the text and CSV exports
            ' apply the same rule.
            If factorSismo.TipoDeEspectro = Espectro.tipoEspectro.DeDiseño Then
                'Separación para la tabla de factores sísmicos
                With par
                    .Espaciado(TextSide.Before) = StyleMng.PDF.Texto.Párrafo.Espaciado.Superior
                    .Espaciado(TextSide.After) = StyleMng.PDF.Texto.Párrafo.Espaciado.Inferior
                End With
                texto = " "
                doc.AddParagraph(texto, par, txt)
                txt.fuente = Properties.TextFont.Helvetica
                With par
                    .Alineacion = Properties.ParagAligne.center
                    .Espaciado(TextSide.Before) = StyleMng.PDF.Texto.Párrafo.Espaciado.Superior
                    .Espaciado(TextSide.After) = 0
                End With
                texto = "Factores sísmicos"
                doc.AddParagraph(texto, par, txt)
                txt.fuente = Properties.TextFont.Helvetica_Bold
                With par
                    .Alineacion = Properties.ParagAligne.center
                    .Espaciado(TextSide.Before) = 3
                    .Espaciado(TextSide.After) = 3
                End With
                'Insertar Tabla de factores
                tbl = New objFile.table(par, txt, par)
                With tbl
                    .Rows.AddRow()
                    ' The table starts with one column, so a column is added for every factor
                    ' after the first; the four factors of FactoresSismicos give four columns of
                    ' title over value.
                    For j = 0 To factorSismo.Count - 1
                        If j <> 0 Then
                            .Columns.AddColumn()
                        End If
                        .Cells(1, j + 1).AddTexto(factorSismo.ItemTitle(j))
                        .Cells(2, j + 1).AddTexto(factorSismo.ItemValue(j))
                    Next
                    .Rows(0).Bordes.Superior = True
                    .Rows(1).Bordes.Inferior = True
                End With
                doc.AddTable(tbl)
                tbl = Nothing
            End If
            'Separación para la tabla de parámetros
            With par
                .Espaciado(TextSide.Before) = StyleMng.PDF.Texto.Párrafo.Espaciado.Superior
                .Espaciado(TextSide.After) = StyleMng.PDF.Texto.Párrafo.Espaciado.Inferior
            End With
            texto = " "
            doc.AddParagraph(texto, par, txt)
            txt.fuente = Properties.TextFont.Helvetica
            With par
                .Alineacion = Properties.ParagAligne.center
                .Espaciado(TextSide.Before) = StyleMng.PDF.Texto.Párrafo.Espaciado.Superior
                .Espaciado(TextSide.After) = 0
            End With
            texto = "Parámetros sísmicos"
            doc.AddParagraph(texto, par, txt)
            txt.fuente = Properties.TextFont.Helvetica_Bold
            With par
                .Alineacion = Properties.ParagAligne.center
                .Espaciado(TextSide.Before) = 3
                .Espaciado(TextSide.After) = 3
            End With
            'Insertar Tabla de parámetros 
            tbl = New objFile.table(par, txt, par)
            ' Two added rows give three (names, units and values), with one column per parameter
            ' and the first column already present.
            With tbl
                .Rows.AddRow() 'Títulos parámetros
                .Rows.AddRow() 'Unidades parámetros
                j = 1
                ' With no parameters added, Items is Nothing and For Each throws, so the export
                ' ends with exportError.PDF.
                For Each param In paramSismo.Items
                    If j <> 1 Then
                        .Columns.AddColumn()
                    End If
                    .Cells(1, j).AddTexto(param.Name)        'Columna de títulos
                    .Cells(2, j).AddTexto(param.Unidad)      'Columna de Unidades
                    .Cells(3, j).AddTexto(param.Value)       'Columna de valores
                    j += 1
                Next
                ' Borders run above the names and above and below the values, which sets the
                ' values row apart from the units.
                .Rows(0).Bordes.Superior = True
                With .Rows(2).Bordes
                    .Superior = True
                    .Inferior = True
                End With
            End With
            doc.AddTable(tbl)
            tbl = Nothing
            With par
                .Espaciado(TextSide.Before) = StyleMng.PDF.Texto.Párrafo.Espaciado.Superior
                .Espaciado(TextSide.After) = StyleMng.PDF.Texto.Párrafo.Espaciado.Inferior
            End With
            texto = " "
            doc.AddParagraph(texto, par, txt)
            With txt
                .fuente = Properties.TextFont.Helvetica_Oblique
                .tamaño = StyleMng.PDF.Texto.Fuente.FuenteTamaño
            End With
            ' Centered paragraph with no space after it, used to place the map image.
            With par
                .Alineacion = Properties.ParagAligne.center
                .Espaciado(TextSide.Before) = StyleMng.PDF.Texto.Párrafo.Espaciado.Superior
                .Espaciado(TextSide.After) = 0
            End With
            'Añadiendo el mapa
            doc.AddImage(imgMapa, par, 6, -1)
            'Añadiendo la numeración de las imágenes
            With par
                .Espaciado(TextSide.Before) = 0
                .Espaciado(TextSide.After) = StyleMng.PDF.Texto.Párrafo.Espaciado.Inferior
            End With
            'Colocando la numeraciones de las imágenes debajo de ellas
            tbl = New objFile.table(par, txt, par)
            ' A one-row table of three columns sits under the image: the outer columns carry the
            ' two captions and the middle one is a 2 cm gap, together as wide as imgWidth.
            With tbl
                .Columns.AddColumn()
                .Columns.AddColumn()
                ' Width in 1/72-inch units of the image scaled to 6 cm high with its aspect ratio
                ' kept, since 72/2.54 converts centimetres to those units. Example: a 1200 by 600
                ' pixel image gives 6 × 1200 × 72 / (2.54 × 600) ≈ 340.
                Dim imgWidth As Integer = 6 * imgMapa.Width * 72 / (2.54F * imgMapa.Height)
                Dim half As Integer = Properties.centimetersToUnits(2)
                With .Columns
                    ' Integer division splits what remains after the gap evenly; an odd remainder
                    ' loses one unit.
                    .Item(0).Width = (imgWidth - half) \ 2
                    .Item(1).Width = half
                    .Item(2).Width = (imgWidth - half) \ 2
                End With
                With .Cells
                    ' Captions go in row 1 of the outer columns; the middle cell stays empty.
                    .Item(1, 1).AddTexto("Figura 1. Espectro " & tipoEspectro)
                    .Item(1, 3).AddTexto("Figura 2. Mapa de localización")
                End With
            End With
            doc.AddTable(tbl)
            tbl = Nothing
            'Restituimos las configuraciones del texto
            With txt
                .fuente = StyleMng.PDF.Texto.Fuente.Tipo
                .tamaño = 10
            End With
            With par
                .Interlineado(TextLine.Simple) = StyleMng.PDF.Texto.Párrafo.Interlineado
                .Sangria(TextPosition.FirstPartBlock) = StyleMng.PDF.Texto.Párrafo.Sangria
                .Sangria(TextPosition.LeftBlock) = StyleMng.PDF.Texto.Párrafo.Sangria
                .Espaciado(TextSide.Before) = 0
                .Espaciado(TextSide.After) = 0
                .Alineacion = Properties.ParagAligne.left
            End With
            'Pie de página
            texto = _programAbrev & "v" & _programVersion & "m" & Malla
            ' The footer joins the abbreviation, v, the version, m and the mesh text; for example
            ' A, 2.1 and 5 give Av2.1m5.
            doc.AddFooter(texto, par, txt)
            par.Alineacion = Properties.ParagAligne.right
            ' The data page is added only when MData is given; the page counter then reads 1/2 and
            ' 2/2, or 1/1 without it.
            If MData IsNot Nothing Then
                'Número de página
                texto = "1/2"
                doc.AddFooter(texto, par, txt)
                'Página No.2
                doc.AddPage(Properties.PageSize.Letter, 3, 3, 2, 2)
                ' Page 2 repeats the page setup, header and footer of page 1 around its own
                ' content.
                doc.setHeaderFooterLimits(1.2, 1.2)
                With txt
                    .fuente = StyleMng.PDF.Texto.Fuente.Tipo
                    .tamaño = 10
                End With
                With par
                    .Interlineado(TextLine.Simple) = StyleMng.PDF.Texto.Párrafo.Interlineado
                    .Sangria(TextPosition.FirstPartBlock) = StyleMng.PDF.Texto.Párrafo.Sangria
                    .Sangria(TextPosition.LeftBlock) = StyleMng.PDF.Texto.Párrafo.Sangria
                    .Espaciado(TextSide.Before) = 0
                    .Espaciado(TextSide.After) = 0
                    .Alineacion = Properties.ParagAligne.left
                End With
                texto = _programName
                doc.AddHeader(texto, par, txt)
                par.Alineacion = Properties.ParagAligne.right
                texto = Date.Now.ToLongDateString()
                doc.AddHeader(texto, par, txt)
                txt.fuente = Properties.TextFont.Helvetica
                With par
                    .Alineacion = Properties.ParagAligne.center
                    .Espaciado(TextSide.Before) = StyleMng.PDF.Texto.Párrafo.Espaciado.Superior
                    .Espaciado(TextSide.After) = 3
                End With
                texto = "Espectro " & tipoEspectro
                doc.AddParagraph(texto, par, txt)
                txt.fuente = Properties.TextFont.Helvetica_Bold
                txt.tamaño = 12
                With par
                    .Alineacion = Properties.ParagAligne.center
                    .Espaciado(TextSide.Before) = 3
                    .Espaciado(TextSide.After) = 3
                End With
                ' Blocks counts the extra T/a column pairs placed side by side. rowlast is the
                ' upper data index, and rowperPage is the upper row index inside one block, so
                ' each block holds up to rowperPage + 1 rows.
                Dim Blocks As Integer = 0
                Dim rowlast As Integer = UBound(MData, 1)
                Dim rowperPage As Integer
                ' Up to four layouts are tried, with one to four blocks, starting from a single
                ' tall pair of columns.
                For intento As Integer = 0 To 3
                    'Insertar Tabla de datos de espectro
                    tbl = New objFile.table(par, txt, par)
                    ' Integer division still gives (rowperPage + 1) × (Blocks + 1) ≥ rowlast + 1,
                    ' so every data row fits. Example: 100 rows (rowlast 99) with Blocks 1 give
                    ' rowperPage 49 and two blocks of 50; with Blocks 2, rowperPage is 33 and the
                    ' blocks hold 34, 34 and 32.
                    rowperPage = rowlast \ (Blocks + 1)
                    With tbl
                        j = 0
                        ' Block blk uses cell columns 1 + 3·blk and 2 + 3·blk, and a spacer column
                        ' is added between blocks, so blocks sit three columns apart. Only block 0
                        ' adds rows, so later blocks fill the rows it created.
                        For blk As Integer = 0 To Blocks
                            .Columns.AddColumn()
                            If blk = 0 Then
                                .Rows.AddRow()
                            Else
                                .Columns.AddColumn()
                            End If
                            ' Row 1 holds T and a, row 2 the unit [s] under T; data start at row
                            ' 3.
                            .Cells(1, 1 + 3 * blk).AddTexto("T")
                            .Cells(2, 1 + 3 * blk).AddTexto("[s]")
                            .Cells(1, 2 + 3 * blk).AddTexto("a")
                            For n As Integer = 0 To rowperPage
                                If blk = 0 Then
                                    .Rows.AddRow()
                                End If
                                ' j runs over the data rows across all blocks and is reset only at
                                ' the start of each attempt.
                                .Cells(n + 3, 1 + 3 * blk).AddTexto(MData(j, 0))
                                .Cells(n + 3, 2 + 3 * blk).AddTexto(MData(j, 1))
                                j += 1
                                ' After the last data row the inner loop stops, so the final block
                                ' may be shorter than the others, and its lower cells stay empty.
                                If j = rowlast + 1 Then
                                    Exit For
                                End If
                            Next
                            ' Borders are set once, after the last block: above the header, below
                            ' the units row and below the last row of a full block.
                            If blk = Blocks Then
                                .Rows(0).Bordes.Superior = True
                                .Rows(1).Bordes.Inferior = True
                                .Rows(rowperPage + 2).Bordes.Inferior = True
                            Else
                                ' The spacer has 0-based index 3·(blk + 1) − 1, e.g. 2 after block
                                ' 0 and 5 after block 1, and is 1 cm wide.
                                .Columns.AddColumn()
                                .Columns.Item(3 * (blk + 1) - 1).Width = Properties.centimetersToUnits(1)
                            End If
                        Next
                        ' A table that is too tall is dropped and rebuilt from scratch with one
                        ' more block, because the rows and columns already added are not removed.
                        ' The four-block layout of the last try is kept even when it is too tall.
                        If .Columns(0).Height > doc.CurrentPageBoundaryHeight AndAlso intento < 3 Then
                            Blocks += 1
                            tbl = Nothing
                        Else
                            Exit For
                        End If
                    End With
                Next
                doc.AddTable(tbl)
                tbl = Nothing
                'Restituimos las configuraciones del texto
                With txt
                    .fuente = StyleMng.PDF.Texto.Fuente.Tipo
                    .tamaño = 10
                End With
                With par
                    .Interlineado(TextLine.Simple) = StyleMng.PDF.Texto.Párrafo.Interlineado
                    .Sangria(TextPosition.FirstPartBlock) = StyleMng.PDF.Texto.Párrafo.Sangria
                    .Sangria(TextPosition.LeftBlock) = StyleMng.PDF.Texto.Párrafo.Sangria
                    .Espaciado(TextSide.Before) = 0
                    .Espaciado(TextSide.After) = 0
                    .Alineacion = Properties.ParagAligne.left
                End With
                'Pie de página
                texto = _programAbrev & "v" & _programVersion & "m" & Malla
                doc.AddFooter(texto, par, txt)
                par.Alineacion = Properties.ParagAligne.right
                'Número de página
                texto = "2/2"
                doc.AddFooter(texto, par, txt)
            Else
                'Número de página
                texto = "1/1"
                doc.AddFooter(texto, par, txt)
            End If
            'Creación del archivo
            If writer.writeToFile(doc, fileName) Then
                ' writeToFile reports failure through its Boolean result, mapped to PDFWrite;
                ' exceptions from it or from any earlier step land in the Catch.
                errorNumber = exportError.NoError
            Else
                errorNumber = exportError.PDFWrite
            End If
        Catch ex As Exception
            ' Any exception while building or saving gives the general PDF code, for instance from
            ' a Nothing image or a data array with fewer than two columns.
            errorNumber = exportError.PDF
        End Try
        Return errorNumber
    End Function

    ''' <summary>
    ''' Writes UTF-8 without a byte-order mark, as the parameterless UTF8Encoding constructor gives,
    ''' and overwrites any existing file. An exception while opening the file is not caught here or
    ''' in MainExport and reaches the caller of the public method; errors while writing are caught
    ''' inside WriteToFile.
    ''' </summary>
    Private Function WriteToCSV(fileName As String,
                                EspName As String,
                                Malla As String,
                                direccion As String,
                                latitud As String,
                                lontigud As String,
                                factorSismo As FactoresSismicos,
                                paramSismo As ParamSismicos,
                                ByRef MData As String(,)) As Integer
        Dim errorNumber As Integer = exportError.NoError
        Dim charset As System.Text.Encoding = New System.Text.UTF8Encoding
        Using writter = New IO.StreamWriter(fileName, False, charset)
            errorNumber = WriteToFile(exportFormat.CSV, writter, EspName, Malla, direccion, latitud, lontigud, factorSismo, paramSismo, MData)
        End Using
        Return errorNumber
    End Function

    ''' <summary>
    ''' Same as WriteToCSV but with the tab-separated layout.
    ''' </summary>
    Private Function WriteToTxt(fileName As String,
                                EspName As String,
                                Malla As String,
                                direccion As String,
                                latitud As String,
                                lontigud As String,
                                factorSismo As FactoresSismicos,
                                paramSismo As ParamSismicos,
                                ByRef MData As String(,)) As Integer
        Dim errorNumber As Integer = exportError.NoError
        Dim charset As System.Text.Encoding = New System.Text.UTF8Encoding
        Using writter = New IO.StreamWriter(fileName, False, charset)
            errorNumber = WriteToFile(exportFormat.TabTXT, writter, EspName, Malla, direccion, latitud, lontigud, factorSismo, paramSismo, MData)
        End Using
        Return errorNumber
    End Function

    ''' <summary>
    ''' Writes the report to an open writer: metadata lines first, each starting with the $ marker
    ''' and the delimiter, then the column header and one line per data row. Example CSV lines:
    ''' $,Latitud:,10.5 and later 0.1,0.35. The caller owns and disposes the writer.
    ''' </summary>
    Private Function WriteToFile(tipoFormato As exportFormat,
                                ByRef inFile As IO.StreamWriter,
                                EspName As String,
                                Malla As String,
                                direccion As String,
                                latitud As String,
                                lontigud As String,
                                factorSismo As FactoresSismicos,
                                paramSismo As ParamSismicos,
                                ByRef MData As String(,)) As Integer
        Dim errorNumber As Integer = exportError.NoError
        Dim tipoEspectro As String
        ' Marker at the start of every metadata line, including the column header; data lines
        ' carry no marker, so the two kinds can be told apart by the first character.
        Dim _separator As String = "$"
        ' The field delimiter (tab or comma) placed between values; WriteLine ends each line.
        Dim _delimiter As String
        Select Case tipoFormato
            Case exportFormat.TabTXT
                _delimiter = vbTab
            Case exportFormat.CSV
                _delimiter = ","
            Case Else
                _delimiter = Nothing
                errorNumber = exportError.GeneralError
        End Select
        With factorSismo
            Select Case .TipoDeEspectro
                Case Espectro.tipoEspectro.DeDiseño
                    tipoEspectro = "de diseño"
                Case Espectro.tipoEspectro.Elástico
                    tipoEspectro = "elástico sin modificar"
                Case Espectro.tipoEspectro.Peligro
                    tipoEspectro = "de peligro uniforme"
                Case Else
                    tipoEspectro = Nothing
            End Select
        End With
        Try
            With inFile
                'Población del archivo
                .WriteLine(_separator & _delimiter & _programName)
                If direccion <> Nothing Then
                    ' Only the site line is wrapped in double quotes for CSV, which keeps any
                    ' commas in the site text inside one field; other fields are written unquoted.
                    If tipoFormato = exportFormat.CSV Then
                        .WriteLine(_separator & _delimiter & """Espectro " & tipoEspectro & " para el sitio: " & direccion & ".""")
                    Else
                        .WriteLine(_separator & _delimiter & "Espectro " & tipoEspectro & " para el sitio: " & direccion & ".")
                    End If
                Else
                    .WriteLine(_separator & _delimiter & "Espectro " & tipoEspectro & " para las coordenadas indicadas.")
                End If
                .WriteLine(_separator & _delimiter & "Coordenadas")
                .WriteLine(_separator & _delimiter & "Latitud:" & _delimiter & latitud)
                .WriteLine(_separator & _delimiter & "Longitud:" & _delimiter & lontigud)
                ' Factor lines, title then value, appear only for the design spectrum, as in the
                ' PDF.
                If factorSismo.TipoDeEspectro = Espectro.tipoEspectro.DeDiseño Then
                    .WriteLine(_separator & _delimiter)
                    .WriteLine(_separator & _delimiter & "Factores sísmicos")
                    For i As Integer = 0 To factorSismo.Count - 1
                        .WriteLine(_separator & _delimiter & factorSismo.ItemTitle(i) & _delimiter & factorSismo.ItemValue(i))
                    Next
                End If
                .WriteLine(_separator & _delimiter)
                .WriteLine(_separator & _delimiter & "Parámetros sísmicos")
                Dim item As ParamSismicos.paramItem
                ' Each parameter line gives name, value and unit, unlike the PDF table, which
                ' stacks name, unit and value; an empty parameter set makes For Each throw and
                ' yields the format's error code.
                For Each item In paramSismo.Items
                    .WriteLine(_separator & _delimiter & item.Name & _delimiter & item.Value & _delimiter & item.Unidad)
                Next
                .WriteLine(_separator & _delimiter & _programAbrev & "v" & _programVersion & "m" & Malla)
                .WriteLine(_separator & _delimiter)
                ' Column header T [s] and a, marked like the metadata lines.
                .WriteLine(_separator & "T [s]" & _delimiter & "a")
                ' Data cells are written as stored, one row per line, with no quoting.
                For n As Integer = 0 To UBound(MData, 1)
                    .WriteLine(MData(n, 0) & _delimiter & MData(n, 1))
                Next
            End With
        Catch ex As Exception
            ' A failure while writing is reported as the format's own code so MainExport shows the
            ' matching message.
            Select Case tipoFormato
                Case exportFormat.CSV
                    errorNumber = exportError.CSV
                Case exportFormat.TabTXT
                    errorNumber = exportError.Txt
                Case Else
                    errorNumber = exportError.GeneralError
            End Select
        End Try
        Return errorNumber
    End Function

    ''' <summary>
    ''' The numbers double as indexes into FileFilterExtensions and FileFilterNames.
    ''' </summary>
    Public Enum exportFormat
        PDF = 0
        TabTXT = 1
        CSV = 2
    End Enum

    ''' <summary>
    ''' Codes returned by the writers and shown by exportErrorMsg; NoError is the only success
    ''' value.
    ''' </summary>
    Public Enum exportError
        NoError = 0
        Cancel = 1
        GeneralError = 2
        PDF = 3
        PDFWrite = 4
        Txt = 5
        CSV = 6
    End Enum

    ''' <summary>
    ''' Value type around an array of paramItem. Add replaces the array with a longer copy, so
    ''' calling Add on a copy of the structure leaves the original unchanged.
    ''' </summary>
    Public Structure ParamSismicos
        Private _item() As paramItem
        ''' <summary>
        ''' An instance with nothing added has a Nothing array; the resulting exception is turned
        ''' into 0.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Try
                    Return _item.Length
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property
        ''' <summary>
        ''' An index out of range gives the default paramItem, whose fields are all Nothing, rather
        ''' than an exception.
        ''' </summary>
        Public ReadOnly Property Item(Indice As Integer) As paramItem
            Get
                Try
                    Return _item(Indice)
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Returns the internal array itself, or Nothing when nothing has been added.
        ''' </summary>
        Public ReadOnly Property Items As paramItem()
            Get
                Return _item
            End Get
        End Property

        ''' <summary>
        ''' Appends a parameter; its unit is derived from the name unless paramUnidad is given.
        ''' </summary>
        Public Sub Add(ByVal paramName As String, ByVal paramValue As String, ByVal paramUnidad As String)
            Dim nuevo As New paramItem(paramName, paramValue)
            ' An empty or Nothing unit keeps the one derived from the name; e.g. Add("Ta", "0.2",
            ' Nothing) stores the unit [s].
            If paramUnidad <> Nothing Then nuevo.Unidad = paramUnidad
            ' Count is the old length, so ReDim to that upper bound adds exactly one slot.
            ' Example: with two items, ReDim Preserve _item(2) gives three slots and the new item
            ' goes to index 2; on the first call Count is 0 and a one-slot array is created.
            ReDim Preserve _item(Count)
            _item(_item.Length - 1) = nuevo
        End Sub

        Public Structure paramItem
            Private _paramName As String
            Private _paramValue As String
            Private _paramUnidad As String
            ''' <summary>
            ''' The unit is derived from the name at construction; Unidad can overwrite it later.
            ''' </summary>
            Public Sub New(ByVal paramName As String, ByVal paramValue As String)
                _paramName = paramName
                _paramValue = paramValue
                _paramUnidad = Unidad_De(_paramName)
            End Sub
            Public ReadOnly Property Name As String
                Get
                    Return _paramName
                End Get
            End Property
            Public ReadOnly Property Value As String
                Get
                    Return _paramValue
                End Get
            End Property
            Public Property Unidad As String
                Get
                    Return _paramUnidad
                End Get
                Set(ByVal value As String)
                    _paramUnidad = value
                End Set
            End Property
            ''' <summary>
            ''' The exact names Ts, Ta and Tb get [s]; every other name, including Nothing, gets a
            ''' single space.
            ''' </summary>
            Public Function Unidad_De(ByVal NameParam As String) As String
                Select Case NameParam
                    Case "Ts", "Ta", "Tb"
                        Return "[s]"
                    Case Else
                        Return " "
                End Select
            End Function
        End Structure
    End Structure
    ''' <summary>
    ''' Holds the spectrum type and four factor strings in fixed order; index i of ItemValue pairs
    ''' with index i of ItemTitle, and Count is 4 once constructed.
    ''' </summary>
    Public Class FactoresSismicos
        Public Sub New(ByVal EsEspectro As Espectro.tipoEspectro,
                       ByVal importancia As String,
                       ByVal irregularidad As String,
                       ByVal sismico As String,
                       ByVal hiper As String)
            ' ReDim to upper bound 3 gives four slots, filled in the order of ItemTitle's labels.
            ReDim _factores(3)
            _EsEspectro = EsEspectro
            _factores(0) = importancia
            _factores(1) = irregularidad
            _factores(2) = sismico
            _factores(3) = hiper
        End Sub
        Private _EsEspectro As Espectro.tipoEspectro
        Private _factores() As String
        Public ReadOnly Property TipoDeEspectro As Espectro.tipoEspectro
            Get
                Return _EsEspectro
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Try
                    Return _factores.Length
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property
        ''' <summary>
        ''' No bounds check: an index outside 0 to 3 throws, whereas ItemTitle returns Nothing for
        ''' it.
        ''' </summary>
        Public ReadOnly Property ItemValue(indice As Integer) As String
            Get
                Return _factores(indice)
            End Get
        End Property
        Public Function ItemTitle(indice As Integer) As String
            Select Case indice
                Case 0
                    Return "Importancia"
                Case 1
                    Return "Irregularidad"
                Case 2
                    Return "Comportamiento sísmico"
                Case 3
                    Return "Hiperestaticidad"
                Case Else
                    Return Nothing
            End Select
        End Function
    End Class
End Class
