' Supplies the measuring and encoding helpers for building PDF text: unit conversion, character
' codes, the eight Helvetica and Times faces with their PDF names, encoding and GDI+ families,
' page boxes, paragraph enums, line wrapping and string escaping. FindFontFamilyNumber has to run
' first, because it stores the installed-font index of the Helvetica and Times families in
' NumberFont, and TextSize picks its measuring font through that index. processTextInPanel splits
' a paragraph into lines. It finds break characters with posicionNextTrimChar and measures each
' candidate prefix with TextSize. TextSize converts GDI+ device units to 72 per inch, the same
' units as the page boxes from pageSizeRectangel. TextValidChar turns text into ASCII with octal
' escapes.
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Public Module Properties

#Region "Auxiliares"


    'Converts an integer units number from centimeters measure
    Public Function centimetersToUnits(ByVal centimeters As Single) As Integer

        ' Converts through inches to points at 72 per inch; the Single result is rounded on
        ' conversion to Integer, so 2.54 gives 72 and 1 gives 28 (from 28.35).
        Return centimeters / 2.54 * 72

    End Function

    ''' <summary>
    ''' Returns a code for the first character of Character. With Exact_functionality it is AscW,
    ''' lifted into 0 to 65535 when negative unless DBCS is set. Otherwise the character is compared
    ''' with Chr of each code from &amp;H80 to &amp;H9F; on a text-compare match its Asc value is
    ''' used, else the lifted AscW.
    ''' </summary>
    Public Function CodeW(ByVal Character As String, Optional ByVal Exact_functionality As Boolean = False, _
        Optional ByVal DBCS As Boolean = False) As Integer

        Dim functionCodeW As Integer
        Dim countChar As Integer
        ' Comparing a String with Nothing by = also matches the empty string, so both give 0.
        If Character = Nothing Then
            CodeW = 0
            Exit Function
        End If
        If Len(Character) > 1 Then Character = Left(Character, 1)
        functionCodeW = 0

        If Exact_functionality Then
            functionCodeW = AscW(Character)
            If Not DBCS Then
                If functionCodeW < 0 Then functionCodeW = &H10000 + functionCodeW
            End If
        Else

            For countChar = &H80 To &H9F

                ' StrComp returns 0 for equal strings and 0 equals False, so this branch runs on a
                ' match, not a mismatch.
                If StrComp(Character, Chr(countChar), CompareMethod.Text) = False Then

                    functionCodeW = Asc(Character)
                    Exit For

                End If

            Next countChar
            If functionCodeW = 0 Then
                functionCodeW = AscW(Character)
                If functionCodeW < 0 Then functionCodeW = &H10000 + functionCodeW
            End If

        End If

        Return functionCodeW

    End Function

    ''' <summary>
    ''' Null is 0 and gives Nothing or a default in each mapping function below.
    ''' </summary>
    Public Enum TextFont

        [Null]
        Helvetica
        Helvetica_Bold
        Helvetica_Oblique
        Helvetica_BoldOblique
        Times_Roman
        Times_Bold
        Times_Italic
        Times_BoldItalic

    End Enum

    ''' <summary>
    ''' Every non-Null face uses WinAnsiEncoding, the encoding that matches the code page 1252 bytes
    ''' TextValidChar escapes.
    ''' </summary>
    Public Function FontEncoding(ByVal ofFont As TextFont) As String


        Select Case ofFont

            Case TextFont.Helvetica, TextFont.Helvetica_Bold, TextFont.Helvetica_Oblique, _
                TextFont.Helvetica_BoldOblique, TextFont.Times_Roman, TextFont.Times_Bold, _
                    TextFont.Times_Italic, TextFont.Times_BoldItalic : Return "WinAnsiEncoding"

        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Gives the GDI+ family name to look up among installed fonts; alternativo switches Helvetica
    ''' to Arial but leaves Times as Times New Roman.
    ''' </summary>
    Private Function FontToFamilyName(ByVal ofFont As TextFont, Optional ByVal alternativo As Boolean = False) As String

        Select Case ofFont

            Case TextFont.Helvetica, TextFont.Helvetica_Bold, TextFont.Helvetica_Oblique, _
                TextFont.Helvetica_BoldOblique : If Not alternativo Then Return "Helvetica" Else Return "Arial"
            Case TextFont.Times_Roman, TextFont.Times_Bold, TextFont.Times_Italic, _
            TextFont.Times_BoldItalic : Return "Times New Roman"

        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the PDF base font name for each face, such as Times-BoldItalic; Null gives Nothing.
    ''' </summary>
    Public Function FontToName(ByVal ofFont As TextFont) As String

        Select Case ofFont

            Case TextFont.Helvetica : Return "Helvetica"
            Case TextFont.Helvetica_Bold : Return "Helvetica-Bold"
            Case TextFont.Helvetica_Oblique : Return "Helvetica-Oblique"
            Case TextFont.Helvetica_BoldOblique : Return "Helvetica-BoldOblique"
            Case TextFont.Times_Roman : Return "Times-Roman"
            Case TextFont.Times_Bold : Return "Times-Bold"
            Case TextFont.Times_Italic : Return "Times-Italic"
            Case TextFont.Times_BoldItalic : Return "Times-BoldItalic"


        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Slot 0 holds the installed-family index for the Helvetica faces and slot 1 for the Times
    ''' faces; 0 reads as not found, because an Integer compared with Nothing tests for 0.
    ''' </summary>
    Private NumberFont(1) As Integer

    ''' <summary>
    ''' Returns 0 for Null or on any exception, so before FindFontFamilyNumber fills the slots every
    ''' face resolves to the first installed family.
    ''' </summary>
    Private Function FontFamilyNumber(ByVal ofFont As TextFont) As Integer
        Try
            If NumberFont Is Nothing = False Then

                Select Case ofFont

                    Case TextFont.Helvetica, TextFont.Helvetica_Bold, TextFont.Helvetica_Oblique, _
                    TextFont.Helvetica_BoldOblique : Return NumberFont(0)
                    Case TextFont.Times_Roman, TextFont.Times_Bold, TextFont.Times_Italic, _
                    TextFont.Times_BoldItalic : Return NumberFont(1)

                End Select

            End If
            Return 0
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Numbers installed families from 0 in collection order and records in slot 0 a family named
    ''' Helvetica or Arial and in slot 1 one named Times New Roman. Returns True only when both
    ''' slots end nonzero; an exception returns False.
    ''' </summary>
    Public Function FindFontFamilyNumber() As Boolean
        Dim contadorCiclo As Integer = -1

        Try
            Using collection As New System.Drawing.Text.InstalledFontCollection

                For Each fm As FontFamily In collection.Families

                    contadorCiclo += 1
                    If NumberFont(0) = Nothing Then

                        If fm.Name = FontToFamilyName(TextFont.Helvetica) Then
                            NumberFont(0) = contadorCiclo
                        ElseIf fm.Name = FontToFamilyName(TextFont.Helvetica, True) Then
                            NumberFont(0) = contadorCiclo
                        End If

                    End If

                    If NumberFont(1) = Nothing Then

                        If fm.Name = FontToFamilyName(TextFont.Times_Roman) Then NumberFont(1) = contadorCiclo

                    End If

                Next fm

                FindFontFamilyNumber = NumberFont(0) <> Nothing And NumberFont(1) <> Nothing

                If Not FindFontFamilyNumber Then

                    contadorCiclo = -1
                    For Each fm As FontFamily In collection.Families

                        contadorCiclo += 1
                        If NumberFont(0) = Nothing Then

                            If fm.Name = FontToFamilyName(TextFont.Helvetica, True) Then NumberFont(0) = contadorCiclo

                        End If

                        If NumberFont(1) = Nothing Then

                            If fm.Name = FontToFamilyName(TextFont.Times_Roman, True) Then NumberFont(1) = contadorCiclo

                        End If

                    Next fm


                End If

            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gives the GDI+ style used when measuring: oblique and italic both become Italic, and Null
    ''' falls through to Regular.
    ''' </summary>
    Private Function FontDrawingStyle(ByVal ofFont As TextFont) As System.Drawing.FontStyle

        Select Case ofFont

            Case TextFont.Helvetica, TextFont.Times_Roman : Return System.Drawing.FontStyle.Regular
            Case TextFont.Helvetica_Bold, TextFont.Times_Bold : Return System.Drawing.FontStyle.Bold
            Case TextFont.Helvetica_Oblique, TextFont.Times_Italic : Return System.Drawing.FontStyle.Italic
            Case TextFont.Helvetica_BoldOblique, TextFont.Times_BoldItalic : Return System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic


        End Select

        Return System.Drawing.FontStyle.Regular

    End Function

    Public Enum PageSize

        [Null]
        Letter
        A4

    End Enum

    ''' <summary>
    ''' Returns the page box in points at 72 per inch: Letter is 8.5 by 11 inches, so 612 by 792,
    ''' and A4 is 595.44 by 842.4. Null gives Nothing.
    ''' </summary>
    Public Function pageSizeRectangel(ByVal ofPage As PageSize) As String

        Dim Size As String = Nothing

        Select Case ofPage

            Case PageSize.Letter : Size = "0 0 612 792"
            Case PageSize.A4 : Size = "0 0 595.44 842.4"

        End Select

        Return Size

    End Function

    Public Enum ParagAligne As Integer
        Left
        Center
        Right
        Justify

    End Enum

    ''' <summary>
    ''' Exacto adds the paragraph's InterExacto to each line after the first; Sencillo multiplies
    ''' that line's height by 1.15.
    ''' </summary>
    Public Enum ParagInterline As Integer
        Exacto
        Sencillo
    End Enum

    ''' <summary>
    ''' Arguments of objFile.parrafo: Interlineado(conExacto), Sangria(Derecha) and
    ''' Espaciado(Superior). Both indents are left indents; Before is the upper spacing.
    ''' </summary>
    Public Enum TextLine As Integer
        Simple = 1
    End Enum

    Public Enum TextPosition As Integer
        ''' <summary>
        ''' Both members equal 0, so they are two names for one value.
        ''' </summary>
        FirstPartBlock = 0
        LeftBlock = 0
    End Enum

    Public Enum TextSide As Integer
        ''' <summary>
        ''' These are the numeric values of True and False in Visual Basic.
        ''' </summary>
        Before = -1
        After = 0
    End Enum

    ''' <summary>
    ''' Wraps Texto into lines that fit inPanel.boundaryWidth after both indents; a word wider
    ''' than that takes a line of its own. Each output array gets one entry per line: text, left
    ''' offset and flags, where only MFirstLine(0) is True and MInLine is always False. Returns
    ''' {x after the last line, posY plus the sum of all line heights}.
    ''' </summary>
    Public Function processTextInPanel(ByVal Texto As String, ByVal mainPara As objFile.parrafo, _
             ByVal mainFont As objFile.fuente, ByVal inPanel As objFile.pdfPanel, ByVal posX As Integer, _
              ByVal posY As Integer, ByRef MReturnText As String(), ByRef MInLine As Boolean(), _
              ByRef MFirstLine As Boolean(), ByRef MFirstWord As Boolean(), ByRef MSangriaIzq As Integer(), _
              ByRef FirstLineHeight As Integer) As Integer()


        Dim NlenTrimable As Boolean
        Dim intEscritas, intLenTexto As Integer
        Dim arrPosTextSize As Integer()
        Dim LenTrimableChars, LenActualPanelToEscribir As Integer
        Dim heightMaxFont As Integer
        Dim widthPanel As Integer
        Dim numLine As Integer
        Dim ParaHeight As Integer(), ParaDesp As Integer()
        Dim InText As String

        numLine = 0
        ' Each output array starts with one slot and grows by one per line, so all stay the same
        ' length.
        ReDim MInLine(numLine), MReturnText(numLine), MFirstLine(numLine), MFirstWord(numLine), _
                MSangriaIzq(numLine)

        ReDim ParaHeight(1)
        ' ParaHeight(1) accumulates the y position, starting at posY and adding each finished
        ' line's height.
        ParaHeight(1) = posY


        InText = Texto
        arrPosTextSize = {0, 0}
        intLenTexto = InText.Length()

        MFirstLine(numLine) = True

        While True

            MFirstWord(numLine) = True
            MInLine(numLine) = False
            intEscritas = 0
            NlenTrimable = False
            ' A line's height starts at the font size and only grows when a measured prefix is
            ' taller.
            heightMaxFont = mainFont.tamaño
            widthPanel = inPanel.boundaryWidth

            Do

                ' Index of the next break character at or after intEscritas, or the last index
                ' when none follows; the candidate prefix runs from 0 through that index, break
                ' included.
                LenTrimableChars = posicionNextTrimChar(InText, intEscritas)

                ' The prefix reaches the end of the remaining text. For an empty Texto the index
                ' is -1, so this holds at once and yields one empty line.
                If (LenTrimableChars + 1) = intLenTexto Then NlenTrimable = True

                arrPosTextSize = TextSize(InText.Substring(0, LenTrimableChars + 1), mainFont.Fuente, mainFont.tamaño)
                LenActualPanelToEscribir = arrPosTextSize(0) + mainPara.Sangria(False) + _
            mainPara.Sangria(True)


                If arrPosTextSize(1) > heightMaxFont Then heightMaxFont = arrPosTextSize(1)

                ' The test is strict: with a panel 500 wide, a prefix of 470 plus indents of 20
                ' and 10 totals 500 and goes to the overflow branch.
                If LenActualPanelToEscribir < inPanel.boundaryWidth Then


                    ' Remembers the fitted length and width, then tries a longer prefix on the
                    ' next pass.
                    intEscritas = LenTrimableChars + 1
                    widthPanel = LenActualPanelToEscribir

                    If NlenTrimable Then
                        MReturnText(numLine) = InText
                        Exit Do
                    End If

                Else

                    ' The line keeps only what fitted on earlier passes, or the whole
                    ' chunk when nothing fitted; the remainder restarts at index 0 for
                    ' the next line.
                    If intEscritas = 0 Then intEscritas = LenTrimableChars + 1
                    MReturnText(numLine) = InText.Substring(0, intEscritas)
                    InText = InText.Substring(intEscritas)
                    intLenTexto = InText.Length()
                    NlenTrimable = intLenTexto = 0
                    Exit Do

                End If

            Loop

            ' FirstLineHeight excludes Espaciado(True), which is added only to the first
            ' line's height. Later lines get the interline rule, and the last of them also
            ' Espaciado(False).
            If MFirstLine(numLine) Then

                ' heightMaxFont already holds the tallest measured prefix and is at least the font
                ' size, so this is the first line's text height before spacing.
                FirstLineHeight = Math.Max(arrPosTextSize(1), heightMaxFont)

                heightMaxFont += mainPara.Espaciado(True)

            Else

                Select Case mainPara.Interlineado

                    Case ParagInterline.Exacto : heightMaxFont += mainPara.InterExacto
                    ' The product is stored back into an Integer, so a height of 12 becomes 13.8
                    ' and rounds to 14.
                    Case ParagInterline.Sencillo : heightMaxFont *= 1.15

                End Select

                ' A one-line paragraph takes this first-line branch only, so it gets
                ' Espaciado(True) and never Espaciado(False).
                If NlenTrimable Then heightMaxFont += mainPara.Espaciado(False)

            End If


            ParaHeight(1) += heightMaxFont

            ' widthPanel includes both indents. With panel 400, widthPanel 300 and Sangria(False)
            ' 20, Center gives 70, Right 120, and Left and Justify 20. A word too wide for the
            ' panel leaves widthPanel at the panel width, so every alignment gives 20.
            Select Case mainPara.Alineacion

                Case ParagAligne.Center : MSangriaIzq(numLine) = ((inPanel.boundaryWidth - widthPanel) / 2) + mainPara.Sangria(False)
                Case ParagAligne.Right : MSangriaIzq(numLine) = inPanel.boundaryWidth - widthPanel + mainPara.Sangria(False)
                Case Else : MSangriaIzq(numLine) = mainPara.Sangria(False)

            End Select


            ' Stops after a line that reaches the end of the text; otherwise a new slot is opened
            ' and the already-cut InText is wrapped from index 0.
            If NlenTrimable Then Exit While

            numLine += 1
            ReDim Preserve MInLine(numLine), MReturnText(numLine), MFirstLine(numLine), _
             MFirstWord(numLine), MSangriaIzq(numLine)

        End While

        ReDim ParaDesp(1)
        ' arrPosTextSize still holds the last measured chunk, which is the text of the last line,
        ' so this is that line's right edge.
        ParaDesp(0) = arrPosTextSize(0) + MSangriaIzq(numLine)
        ParaDesp(1) = ParaHeight(1)

        Return ParaDesp

    End Function

    ''' <summary>
    ''' Scans from startPos and returns the index of the first character whose code is outside the
    ''' ranges below, which count as part of a word. If none is found it returns the last index, and
    ''' an empty string gives -1.
    ''' </summary>
    Private Function posicionNextTrimChar(ByRef InText As String, Optional ByVal startPos As Integer = 0) As Integer

        Dim InChar As Integer
        posicionNextTrimChar = InText.Length() - 1
        For InChar = startPos To InText.Length() - 1
            Select Case CodeW(InText.Substring(InChar, 1), True, True)
                Case 48 To 57 'numeros
                Case 65 To 90 'letras
                Case 97 To 122 'letras
                Case 34 To 39 'comillas
                Case 123 To 124 'lllaves
                ' Every non-ASCII character counts as part of a word, so lines break only at ASCII
                ' characters outside these ranges.
                Case Is > 127 'caracteres a partir de 127

                Case Else
                    posicionNextTrimChar = InChar 'pare
                    Exit For
            End Select
        Next InChar


    End Function

    ''' <summary>
    ''' Returns {width, bottom} of the rendered text in 72-per-inch units; Nothing or empty text
    ''' returns {0, 0}.
    ''' </summary>
    Public Function TextSize(ByVal texto As String, ByVal withfont As Properties.TextFont, ByVal fontSize As Integer) As Integer()
        Dim posiciontex() As Integer = {0, 0}
        If Not texto = vbNullString Then
            Using sf As New StringFormat()
                Dim _rect As New RectangleF(0.0F, 0.0F, 10000.0F, 10000.0F)
                ' One range covering the whole string yields a single region, read as regions(0).
                Dim ranges As CharacterRange() = {New CharacterRange(0, texto.Length())}
                Dim regions As Region()


                sf.SetMeasurableCharacterRanges(ranges)
                Using textimg As New Bitmap(1, 1)


                    Using measuringGraphics As Graphics = Graphics.FromImage(textimg)


                        Using collection As New System.Drawing.Text.InstalledFontCollection
                        ' The family is chosen by installed-collection index, so this depends on
                        ' FindFontFamilyNumber having run and on the collection listing families
                        ' in the same order.
                        Using fm As New FontFamily(collection.Families(FontFamilyNumber(withfont)).Name)

                            ' fontSize is an em size in points, the Font constructor's default
                            ' unit.
                            Using fnt As New Font(fm, fontSize, FontDrawingStyle(withfont))


                                regions = measuringGraphics.MeasureCharacterRanges(texto, fnt, _rect, sf)


                                _rect = regions(0).GetBounds(measuringGraphics)
                                regions(0).Dispose()

                                posiciontex(0) = _rect.Width
                                ' Bottom rather than Height, so any space above the glyphs counts
                                ' toward the line height.
                                posiciontex(1) = _rect.Bottom

                                'conversion de resolucion de objeto Graphics a    72 dpi
                                posiciontex(0) = posiciontex(0) * 72 / measuringGraphics.DpiX
                                ' Device units scale to 72 per inch: at 96 dpi a width of 128
                                ' becomes 96, and the Integer assignment rounds.
                                posiciontex(1) = posiciontex(1) * 72 / measuringGraphics.DpiY

                            End Using
                        End Using
                        End Using
                    End Using
                End Using
            End Using
        End If

        Return posiciontex

    End Function
    ''' <summary>
    ''' Replaces parentheses, backslash and every character above code 127 with a backslash and
    ''' three octal digits of its code page 1252 byte, as PDF literal strings expect. Other
    ''' characters pass through, so the result holds only codes up to 127. Texto must not be
    ''' Nothing, since its Length is read.
    ''' </summary>
    Public Function TextValidChar(ByVal Texto As String) As String

        Dim e, controlChar As Integer
        Dim auxChar As String
        Dim textAcentos As String
        Dim local As System.Text.Encoding

        e = 0

        Using arrayTexto As New IO.MemoryStream
            arrayTexto.Capacity = Texto.Length * 8
            Using leerTexto As New IO.StreamWriter(arrayTexto, System.Text.Encoding.UTF8)
                ' Code page 1252 maps each escaped character to a single byte, taken as element 0
                ' of GetBytes.
                local = System.Text.Encoding.GetEncoding(1252)
                Do While e <= Texto.Length - 1
                    auxChar = Texto.Substring(e, 1)
                    controlChar = CodeW(auxChar, True, True)
                    Select Case controlChar
                        Case 40, 41, 92
                            ' For example, '(' is byte 40, octal 50, padded to 050 and written as
                            ' \050.
                            textAcentos = Convert.ToString((local.GetBytes(auxChar)(0)), 8)
                            ' A byte is at most 255, octal 377, so the pad count is never
                            ' negative.
                            textAcentos = StrDup((3 - textAcentos.Length), "0") + textAcentos
                            leerTexto.Write("\" & textAcentos)
                        Case Is > 127
                            textAcentos = Convert.ToString((local.GetBytes(auxChar)(0)), 8)
                            textAcentos = StrDup((3 - textAcentos.Length), "0") + textAcentos
                            leerTexto.Write("\" & textAcentos)
                        Case Else
                            leerTexto.Write(Texto.Substring(e, 1))
                    End Select
                    e = e + 1
                Loop
                leerTexto.Flush()
                ' Rewinds after the flush so the reader sees everything written; the UTF-8 writer
                ' and reader return the same characters.
                arrayTexto.Position = 0
                Using reader As New IO.StreamReader(arrayTexto, System.Text.Encoding.UTF8)
                    Return reader.ReadToEnd()
                End Using
            End Using
        End Using
    End Function

#End Region

End Module
