' Supplies fixed style settings as shared read-only properties grouped in nested structures: CDMX
' colors and layer names, the Espectro step and maximum, Grafica axis limits, PDF paragraph and
' font settings for titles and body text, and number format strings. None of the structures has
' instance fields, so values are read through the type path, for example
' StyleMng.PDF.Texto.Fuente.FuenteTamaño. The spacing totals and the format strings are rebuilt
' from sibling properties on every read, so editing one base value updates everything computed
' from it.
Imports DrawerLibrary

Friend Module StyleMng

    Public Structure CDMX
        Public Shared ReadOnly Property BackColor As Color
            Get
                ' FromArgb with three components sets alpha to 255, so this back color is fully
                ' opaque.
                Return System.Drawing.Color.FromArgb(152, 204, 152)
            End Get
        End Property
        Public Shared ReadOnly Property Border() As Pen
            Get
                ' This is the shared pen from System.Drawing.Pens, which is immutable: setting its
                ' width or other properties raises an exception, so callers needing a different
                ' pen must create and dispose their own.
                Return System.Drawing.Pens.Black
            End Get
        End Property
        ''' <summary>
        ''' Each read builds a new HSV, so a caller that alters the returned color does not affect
        ''' later reads; Lomas_Color and TransLago_Color pass the same first two arguments and
        ''' differ only in the third, 49 against 30.
        ''' </summary>
        Public Shared ReadOnly Property Lomas_Color() As Drawer.HSV
            Get
                Return New Drawer.HSV(102, 100, 49)
            End Get
        End Property
        Public Shared ReadOnly Property TransLago_Color() As Drawer.HSV
            Get
                Return New Drawer.HSV(102, 100, 30)
            End Get
        End Property
        '
        Public Shared ReadOnly Property LomasNombre() As String
            Get
                Return "Area_Lomas"
            End Get
        End Property

        Public Shared ReadOnly Property Isoline_MaxColor() As Drawer.HSV
            Get
                Return New Drawer.HSV(0, 90, 100)
            End Get
        End Property
        Public Shared ReadOnly Property IsoLine_Name_Ts() As String
            Get
                Return "IsoLine_Ts"
            End Get
        End Property
        Public Shared ReadOnly Property IsoLine_Name_k() As String
            Get
                Return "IsoLine_k"
            End Get
        End Property
        Public Shared ReadOnly Property IsoLine_Name_c() As String
            Get
                Return "IsoLine_c"
            End Get
        End Property
        Public Shared ReadOnly Property IsoLine_Name_a0() As String
            Get
                Return "isoLine_a0"
            End Get
        End Property
    End Structure

    Public Structure Espectro
        ''' <summary>
        ''' 0.1 has no exact Double representation, so adding T_delta to itself fifty times may land
        ''' slightly off 5 rather than exactly on T_Max, even though T_Max divided by T_delta is 50.
        ''' </summary>
        Public Shared ReadOnly Property T_delta As Double
            Get
                Return 0.1
            End Get
        End Property
        Public Shared ReadOnly Property T_Max As Double
            Get
                Return 5
            End Get
        End Property
    End Structure

    Public Structure Grafica
        ''' <summary>
        ''' X_Max has the same value as Espectro.T_Max, 5, but is a separate literal, so changing
        ''' one leaves the other unchanged.
        ''' </summary>
        Public Shared ReadOnly Property X_Max As Double
            Get
                Return 5
            End Get
        End Property
        Public Shared ReadOnly Property Y_Max As Double
            Get
                Return 1
            End Get
        End Property
    End Structure

    Public Structure PDF
        ''' <summary>
        ''' Title paragraphs differ from Texto only in alignment, spacing and font: centered instead
        ''' of justified, 12 above and 6 below instead of 6 and 6, and Times_Bold 16 instead of
        ''' Times_roman 12; indent and line spacing are the same.
        ''' </summary>
        Public Structure Título
            Public Structure Párrafo
                Public Shared ReadOnly Property Sangria() As Integer
                    Get
                        Return 0
                    End Get
                End Property
                Public Shared ReadOnly Property Alineacion() As PDFObject.Properties.ParagAligne
                    Get
                        Return PDFObject.Properties.ParagAligne.Center
                    End Get
                End Property
                Public Shared ReadOnly Property Interlineado() As PDFObject.Properties.ParagInterline
                    Get
                        Return PDFObject.Properties.ParagInterline.Sencillo
                    End Get
                End Property
                'Espaciado dentro del párrafo
                Public Structure Espaciado
                    Public Shared ReadOnly Property Total() As Integer
                        Get
                            ' Total is summed from the two properties below on each read: 12 above
                            ' plus 6 below gives 18.
                            Return Superior + Inferior
                        End Get
                    End Property
                    Public Shared ReadOnly Property Superior() As Integer
                        Get
                            Return 12
                        End Get
                    End Property
                    Public Shared ReadOnly Property Inferior() As Integer
                        Get
                            Return 6
                        End Get
                    End Property

                End Structure
            End Structure

            Public Structure Fuente
                Public Shared ReadOnly Property Tipo() As PDFObject.Properties.TextFont
                    Get
                        Return PDFObject.Properties.TextFont.Times_Bold
                    End Get
                End Property
                Public Shared ReadOnly Property FuenteTamaño() As Integer
                    Get
                        Return 16
                    End Get
                End Property
            End Structure
        End Structure

        Public Structure Texto
            Public Structure Párrafo
                Public Shared ReadOnly Property Sangria() As Integer
                    Get
                        Return 0
                    End Get
                End Property
                Public Shared ReadOnly Property Alineacion() As PDFObject.Properties.ParagAligne
                    Get
                        Return PDFObject.Properties.ParagAligne.Justify
                    End Get
                End Property
                Public Shared ReadOnly Property Interlineado() As PDFObject.Properties.ParagInterline
                    Get
                        Return PDFObject.Properties.ParagInterline.Sencillo
                    End Get
                End Property
                'Espaciado dentro del párrafo
                Public Structure Espaciado
                    Public Shared ReadOnly Property Total() As Integer
                        Get
                            ' For body text, 6 above plus 6 below gives 12.
                            Return Superior + Inferior
                        End Get
                    End Property
                    Public Shared ReadOnly Property Superior() As Integer
                        Get
                            Return 6
                        End Get
                    End Property
                    Public Shared ReadOnly Property Inferior() As Integer
                        Get
                            Return 6
                        End Get
                    End Property

                End Structure
            End Structure

            Public Structure Fuente
                Public Shared ReadOnly Property Tipo() As PDFObject.Properties.TextFont
                    Get
                        Return PDFObject.Properties.TextFont.Times_roman
                    End Get
                End Property
                Public Shared ReadOnly Property FuenteTamaño() As Integer
                    Get
                        Return 12
                    End Get
                End Property
            End Structure

        End Structure
    End Structure

    Public Structure Number

        ''' <summary>
        ''' Número de dígitos mostrados después del punto para las Coordenadas.
        ''' </summary>
        Public Shared ReadOnly Property CoordRound As Integer
            Get
                ' CoordRound feeds both CoordFormat and CoordFormatForTwo, so changing it changes
                ' the decimals of every coordinate shown with either string.
                Return 6
            End Get
        End Property

        ''' <summary>
        ''' Formato para escribir las Coordenadas en la interfaz
        ''' </summary>
        ''' <value>{0:Fx}, donde x es el CoordRound</value>
        ''' <returns>{0:Fx}, donde x es el CoordRound</returns>
        Public Shared ReadOnly Property CoordFormat As String
            Get
                ' With CoordRound at 6 this builds "{0:F6}", so String.Format(CoordFormat,
                ' 19.4326077) gives 19.432608; F rounds to six decimals, pads with zeros and uses
                ' the current culture's decimal separator.
                Return "{0:F" & CoordRound.ToString & "}"
            End Get
        End Property

        ''' <summary>
        ''' Formato para escribir las Coordenadas en la interfaz
        ''' </summary>
        ''' <value>{0:Fx}, {1:Fx}, donde x es el CoordRound</value>
        ''' <returns>{0:Fx}, {1:Fx}, donde x es el CoordRound</returns>
        Public Shared ReadOnly Property CoordFormatForTwo As String
            Get
                ' Builds "{0:F6}, {1:F6}" for a pair of values; in a culture whose decimal
                ' separator is a comma, 19.5 and -99.1 appear as 19,500000, -99,100000.
                Return "{0:F" & CoordRound.ToString & "}, {1:F" & CoordRound.ToString & "}"
            End Get
        End Property


        ''' <summary>
        ''' Número de dígitos mostrados después del punto para los Datos del modelo. Ej. ar ac
        ''' </summary>
        Public Shared ReadOnly Property DataRound As Integer
            Get
                ' DataRound feeds DataFormat the same way CoordRound feeds the coordinate formats.
                Return 3
            End Get
        End Property

        ''' <summary>
        ''' Formato para escribir los Datos del modelo en la interfaz
        ''' </summary>
        ''' <value>{0:Fx}, donde x es el DataRound</value>
        ''' <returns>{0:Fx}, donde x es el DataRound</returns>
        Public Shared ReadOnly Property DataFormat As String
            Get
                ' With DataRound at 3 this gives "{0:F3}", so 0.12345 is shown as 0.123 and 2 as
                ' 2.000.
                Return "{0:F" & DataRound.ToString & "}"
            End Get
        End Property

    End Structure

End Module
