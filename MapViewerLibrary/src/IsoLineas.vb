' Renders a grid of Z values, placed between two geographic corners, as a colored bitmap clipped
' to a viewport. The constructor stores the grid and its corners, and finds the grid's smallest
' and largest values, which bound the HSV color scale. Load_Image turns the corners into pixels
' through caller delegates and sizes the bitmap to the visible overlap. It then walks every pixel,
' with CalculaNum setting the starting grid cell and offset, and writes interpolated colors
' through LockBits. Coordenada is a latitude/longitude pair that records whether it has ever been
' set.
Imports System.Drawing.Imaging
Imports DrawerLibrary.Drawer
Imports MapViewerLibrary.IsoLineas
Imports OPL
Imports OperacionLibrary

Public Class IsoLineas

    Private AllGood_Flag As Boolean
    Public Property AllGood() As Boolean
        Get
            Return AllGood_Flag
        End Get
        Private Set(ByVal value As Boolean)
            AllGood_Flag = value
        End Set
    End Property

    Private minMax() As Double
    Private _deltaX As Double
    Public ReadOnly Property DeltaX() As Double
        Get
            Return _deltaX
        End Get
    End Property
    Private _deltaY As Double
    Public ReadOnly Property DeltaY() As Double
        Get
            Return _deltaY
        End Get
    End Property

    ''' <summary>
    ''' Set once in the constructor: the upper-left corner takes the top latitude and west
    ''' longitude, the lower-right the bottom latitude and east longitude.
    ''' </summary>
    Private _maxSupIzq, _minInfDer As Coordenada

    Public ReadOnly Property InfDer As Coordenada
        Get
            Return _minInfDer
        End Get
    End Property

    ''' <summary>
    ''' Owned by this instance; replaced on each Load_Image and disposed by RealaseMemory.
    ''' </summary>
    Private _MapaImage As Bitmap

    ''' <summary>
    ''' Imagen del mapa en Bits
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MapaImage As Bitmap
        Get
            Return _MapaImage
        End Get
    End Property

    ''' <summary>
    ''' Its result is passed unchanged as factorlat/factorlon to every Coordenada_A_Pixel call in
    ''' one render.
    ''' </summary>
    Public Delegate Function FactorCordenada_A_Pixel() As Coordenada

    ''' <summary>
    ''' Load_Image treats the returned point as a viewport pixel, where negative X or Y means left
    ''' of or above the viewport.
    ''' </summary>
    Public Delegate Function Coordenada_A_Pixel(latitud As Double, longitud As Double, factorlat As Double, factorlon As Double) As Point

    Dim _startColor, _endColor As HSV
    ''' <summary>
    ''' Holds the caller's array itself, so later edits to it show up in the next render, but
    ''' MinVal/MaxVal are not recomputed.
    ''' </summary>
    Private MZ(0, 0) As Double

    ''' <summary>
    ''' posX0Y0 is the lower-left grid corner and posX1Y1 the upper-right one. MatrixZ is indexed
    ''' (row = Y, column = X); its smallest and largest values bound the color scale.
    ''' </summary>
    Public Sub New(withName As String, posX0Y0 As Coordenada, posX1Y1 As Coordenada, deltaX As Double, deltaY As Double, ByRef MatrixZ As Double(,), startColor As HSV, endColor As HSV, InterpolaBilineal As Boolean)
        _name = withName
        _maxSupIzq = New Coordenada(posX1Y1.Latitud, posX0Y0.Longitud)
        _minInfDer = New Coordenada(posX0Y0.Latitud, posX1Y1.Longitud)
        _deltaX = deltaX
        _deltaY = deltaY
        MZ = MatrixZ
        _startColor = startColor
        _endColor = endColor
        _interBilineal = InterpolaBilineal
        ' The seeds make the first element replace both bounds; an empty matrix leaves min at
        ' Double.MaxValue and max at Double.MinValue.
        minMax = {Double.MaxValue, Double.MinValue}
        For Each v As Double In MatrixZ
            minMax(0) = Math.Min(minMax(0), v)
            minMax(1) = Math.Max(minMax(1), v)
        Next
        ' Set only after the constructor succeeds; Load_Image does nothing while it is False.
        AllGood = True
    End Sub

    ''' <summary>
    ''' Esquina superior Izquierda del recuadro dibujado
    ''' </summary>
    ''' <remarks></remarks>
    Dim _drawAtSupIzq As Coordenada

    ''' <summary>
    ''' CeroSupIzq is the viewport's upper-left coordinate, used as the drawing anchor on any axis
    ''' where the grid starts before the viewport edge.
    ''' </summary>
    Public Sub Load_Image(FactorCordenadaPixel As FactorCordenada_A_Pixel, CoordenadaToPixel As Coordenada_A_Pixel, withSize As Size, CeroSupIzq As Coordenada)
        If AllGood Then
            ' Disposes the previous bitmap first, so a failed render leaves MapaImage as Nothing
            ' rather than a stale image.
            RealaseMemory()
            _drawAtSupIzq = Nothing
            Dim factor As Coordenada = FactorCordenadaPixel()

            With Me
                'Ploteo solo con la sup Izq

                Dim PlotSupIzq As Point = CoordenadaToPixel.Invoke(.SupIzq.Latitud, .SupIzq.Longitud, factor.Latitud, factor.Longitud)
                Dim PlotInfDer As Point = CoordenadaToPixel.Invoke(.InfDer.Latitud, .InfDer.Longitud, factor.Latitud, factor.Longitud)

                'Acceso a la grilla
                Dim rowsUpperBound As Integer = UBound(MZ, 1)
                Dim columnsUpperBound As Integer = UBound(MZ, 2)


                'Largo y ancho de la grilla en pixeles
                Dim plotMaxSupIzq As Point = CoordenadaToPixel.Invoke(.SupIzq.Latitud, .SupIzq.Longitud, factor.Latitud, factor.Longitud)
                Dim plotMaxInfDer As Point = CoordenadaToPixel.Invoke(.InfDer.Latitud, .InfDer.Longitud, factor.Latitud, factor.Longitud)
                ' Shifts both corners so the grid's upper-left becomes pixel (0,0); only the span
                ' between them is used below.
                plotMaxSupIzq.X -= PlotSupIzq.X
                plotMaxSupIzq.Y -= PlotSupIzq.Y
                plotMaxInfDer.X -= PlotSupIzq.X
                plotMaxInfDer.Y -= PlotSupIzq.Y

                ' Pixels per grid cell: the pixel width divided by the number of column intervals
                ' (UBound, not count). For example, a 100-pixel span over 5 columns (UBound 4)
                ' gives 25.
                Dim deltaX_pixels As Double = (plotMaxInfDer.X - plotMaxSupIzq.X) / columnsUpperBound
                Dim deltaY_pixels As Double = (plotMaxInfDer.Y - plotMaxSupIzq.Y) / rowsUpperBound

                Dim ygridNew, ygridOldCounter, xgridNew, xgridOldCounter As Integer
                Dim ygridResidue, xgridResidue As Double
                Dim bmData As BitmapData = Nothing

                Try
                    ' Resets Defined to False; the setters below set it again, so DrawAtSupIzq is
                    ' only defined after a render gets this far.
                    _drawAtSupIzq = Nothing

                    _drawAtSupIzq.Longitud = CeroSupIzq.Longitud

                    Dim stepPixelCeroX, stepPixelCeroY As Integer

                    ' Clips the width. With X = -30, InfDer.X = 70 and a 50-pixel viewport, the
                    ' width is Min(71, 50) = 50 and 30 pixels are skipped. With X = 20 and
                    ' InfDer.X = 120 in an 80-pixel viewport, drawing starts at the grid corner
                    ' and the width is Min(101, 60) = 60.
                    If PlotSupIzq.X < 0 Then
                        withSize.Width = Math.Min((PlotInfDer.X - PlotSupIzq.X + 1) + PlotSupIzq.X, withSize.Width)
                        stepPixelCeroX = -1 * PlotSupIzq.X
                    ElseIf PlotSupIzq.X = 0 Then
                        withSize.Width = Math.Min((PlotInfDer.X - PlotSupIzq.X + 1), withSize.Width)
                    ElseIf PlotSupIzq.X > 0 Then
                        _drawAtSupIzq.Longitud = SupIzq.Longitud
                        withSize.Width = Math.Min(PlotInfDer.X - PlotSupIzq.X + 1, withSize.Width - PlotSupIzq.X)
                    End If
                    _drawAtSupIzq.Latitud = CeroSupIzq.Latitud
                    If PlotSupIzq.Y < 0 Then
                        withSize.Height = Math.Min((PlotInfDer.Y - PlotSupIzq.Y + 1) + PlotSupIzq.Y, withSize.Height)
                        stepPixelCeroY = -1 * PlotSupIzq.Y
                    ElseIf PlotSupIzq.Y = 0 Then
                        withSize.Height = Math.Min((PlotInfDer.Y - PlotSupIzq.Y + 1), withSize.Height)
                    ElseIf PlotSupIzq.Y > 0 Then
                        _drawAtSupIzq.Latitud = SupIzq.Latitud
                        withSize.Height = Math.Min(PlotInfDer.Y - PlotSupIzq.Y + 1, withSize.Height - PlotSupIzq.Y)
                    End If

                    ' A grid wholly outside the viewport gives a width or height of zero or less,
                    ' and this constructor then throws, which is handled by the Catch. The default
                    ' pixel format is 32bpp ARGB, hence 4 bytes per pixel below.
                    _MapaImage = New Bitmap(withSize.Width, withSize.Height)

                    'utilizamos LockBits 
                    bmData = _MapaImage.LockBits(New Rectangle(0, 0, _MapaImage.Width, _MapaImage.Height), Imaging.ImageLockMode.ReadWrite, _MapaImage.PixelFormat)

                    'Obtenemos el valor de la primera dirección de memoria 
                    Dim ptr As IntPtr = bmData.Scan0

                    'obtenemos el tamaño total de la matriz 
                    Dim tamañoTotal As Integer = Math.Abs(bmData.Stride) * _MapaImage.Height
                    'creamos una matriz de Bytes del tamaño adecuado tamañoTotal 
                    Dim rgbValues(tamañoTotal - 1) As Byte

                    'copiamos los bytes de ondr los recogemos , de ésta manera tendremos guardados en la matriz rgbValues los datos referentes a la imagen 
                    System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues, 0, tamañoTotal)

                    'Ahora todos los valores RGB de la imagen están guardados en 'rgbValues' 
                    'Recorremos los pixels ... 

                    'make the current xgridNew,ygridNew 
                    Dim ygridOld As Integer = CalculaNum(stepPixelCeroY, deltaY_pixels, ygridResidue, ygridOldCounter, ygridNew, rowsUpperBound)
                    ' Y is counted from the top of the matrix. With numMax, CalculaNum returns
                    ' rowsUpperBound minus the rows skipped, so the first image row reads the
                    ' highest row index, and ygridOld falls as rows go down. X returns the skipped
                    ' columns directly.
                    Dim xgridOld As Integer = CalculaNum(stepPixelCeroX, deltaX_pixels, xgridResidue, xgridOldCounter, xgridNew)

                    Dim pixelIndex As Integer = 0
                    For i As Integer = 0 To _MapaImage.Height - 1
                        ' The X stepping state is copied for each row, so every row starts from
                        ' the same column and offset.
                        Dim xgridOld_i As Integer = xgridOld
                        Dim xgridOldCounter_i As Integer = xgridOldCounter
                        Dim xgridNew_i As Integer = xgridNew
                        Dim xgridResidue_i As Double = xgridResidue


                        For j As Integer = 0 To _MapaImage.Width - 1
                            ' Passes the in-cell pixel counters, the cell sizes in pixels, the
                            ' four grid values around the cell (this row, the row index below it,
                            ' and the next column) and the bilinear flag.
                            Dim Vnew As Double = Operacion.Interpola(xgridNew_i, ygridNew, xgridOldCounter_i, ygridOldCounter, MZ(ygridOld, xgridOld_i), MZ(ygridOld - 1, xgridOld_i), MZ(ygridOld, xgridOld_i + 1), MZ(ygridOld - 1, xgridOld_i + 1), _interBilineal)
                            Dim Color_Local As HSV = TransitionHSV(Vnew, MinVal, MaxVal, Start_Color, End_Color)
                            Dim colorVnew As RGB = HSVtoRGB(Color_Local)

                            ' Bytes go in B, G, R, A order, which is how 32bpp ARGB sits in
                            ' memory; alpha 255 makes every pixel opaque.
                            rgbValues(pixelIndex) = Convert.ToByte(colorVnew.B)
                            rgbValues(pixelIndex + 1) = Convert.ToByte(colorVnew.G)
                            rgbValues(pixelIndex + 2) = Convert.ToByte(colorVnew.R)
                            rgbValues(pixelIndex + 3) = Convert.ToByte(255)

                            pixelIndex += 4

                            xgridOldCounter_i += 1

                            ' Cell widths are rounded with the remainder carried forward, so
                            ' fractional widths average out. With 2.5 pixels per cell, banker's
                            ' rounding gives widths 2, 3, 2, 3 and so on.
                            If xgridOldCounter_i > xgridNew_i Then
                                xgridResidue_i += deltaX_pixels
                                xgridNew_i = Math.Round(xgridResidue_i)
                                xgridResidue_i -= xgridNew_i
                                xgridOldCounter_i = 1
                                xgridOld_i += 1
                            End If
                        Next

                        ygridOldCounter += 1

                        ' Same stepping as for columns, but the row index goes down because rows
                        ' are drawn from the top grid row downward.
                        If ygridOldCounter > ygridNew Then
                            ygridResidue += deltaY_pixels
                            ygridNew = Math.Round(ygridResidue)
                            ygridResidue -= ygridNew
                            ygridOldCounter = 1
                            ygridOld -= 1
                        End If
                    Next


                    'Ahora, copiamos los valores de los bytes RGB de la matriz 'rgbValues' sobre la imagen 
                    System.Runtime.InteropServices.Marshal.Copy(rgbValues, 0, ptr, tamañoTotal)

                    'Por último, desbloqueamos la imagen 
                    _MapaImage.UnlockBits(bmData)

                Catch ex As Exception
                    ' Unlocks only if LockBits succeeded, then disposes; the exception is
                    ' swallowed and MapaImage ends as Nothing.
                    If bmData IsNot Nothing Then
                        _MapaImage.UnlockBits(bmData)
                    End If

                    RealaseMemory()
                End Try

            End With
        End If

    End Sub

    ''' <summary>
    ''' Replays the per-pixel stepping of Load_Image over the ceroStep skipped pixels. The ByRef
    ''' counter, remainder and cell width are left as the starting state for the visible pixels, and
    ''' it returns the number of cells passed. Example: delta 25 and ceroStep 30 give a return of 1
    ''' with contador 5, so drawing starts 5 pixels into the second cell.
    ''' </summary>
    Private Function CalculaNum(ByVal ceroStep As Integer, ByVal delta As Double, ByRef dresiduo As Double, ByRef contador As Integer, ByRef dpunto As Integer, Optional numMax As Integer = 0) As Integer

        'Calculamos los contadores
        contador = 0
        dresiduo = delta
        dpunto = Math.Round(dresiduo)
        Dim stepsumado As Integer

        dresiduo -= dpunto

        stepsumado = 0
        Dim j As Integer

        For j = 0 To ceroStep - 1
            'pasa directo si entra en negativo
            contador += 1
            If contador > dpunto Then
                dresiduo += delta
                dpunto = Math.Round(dresiduo)
                dresiduo -= dpunto
                contador = 1
                stepsumado += 1
            End If
        Next
        ' Only the Y call passes numMax. A single-row grid (UBound 0) falls back to the raw count.
        If numMax > 0 Then
            stepsumado = numMax - stepsumado
        End If

        Return stepsumado
    End Function

    ''' <summary>
    ''' Read on each pixel of Load_Image, so a change takes effect on the next render.
    ''' </summary>
    Private _interBilineal As Boolean
    Public Property InterpolaBilineal() As Boolean
        Get
            Return _interBilineal
        End Get
        Set(ByVal value As Boolean)
            _interBilineal = value
        End Set
    End Property


    Public ReadOnly Property MaxVal As Double
        Get
            Return minMax(1)
        End Get
    End Property

    Public ReadOnly Property MinVal As Double
        Get
            Return minMax(0)
        End Get
    End Property

    Private _name As String
    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property


    ''' <summary>
    ''' Calling it again after the bitmap is cleared does nothing, because of the Nothing check.
    ''' </summary>
    Public Sub RealaseMemory()
        If _MapaImage IsNot Nothing Then
            _MapaImage.Dispose()
            _MapaImage = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Esquina da Arriba izquierda verdadera calculada, se dibuja apartir del pixel determinado por 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupIzq As Coordenada
        Get
            Return _maxSupIzq
        End Get
    End Property

    ''' <summary>
    ''' Esquina respecto a la verdadera que se utilizo como referencia para el dibujo
    ''' tiene coord n*dy donde n es un entero
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DrawAtSupIzq() As Coordenada
        Get
            ' Either the viewport corner or the grid corner on each axis, as chosen during the
            ' last Load_Image.
            Return _drawAtSupIzq

        End Get
    End Property
    Public ReadOnly Property Start_Color() As HSV
        Get
            Return _startColor
        End Get
    End Property
    Public ReadOnly Property End_Color() As HSV
        Get
            Return _endColor
        End Get
    End Property
    ''' <summary>
    ''' Maps value linearly from [minimum, maximum] onto [start_point, end_point], rounding
    ''' midpoints away from zero. For example, 5 in [0,10] onto [0,255] gives 127.5, which rounds to
    ''' 128.
    ''' </summary>
    Private Function Transition(ByVal value As Double _
        , ByVal minimum As Double, ByVal maximum As Double _
        , ByVal start_point As Integer, ByVal end_point As Integer) As Integer

        Dim somevalue As Double = (end_point - start_point) / (maximum - minimum)
        somevalue = somevalue * (value - minimum)
        somevalue = somevalue + start_point

        Return Math.Round(somevalue, MidpointRounding.AwayFromZero)
    End Function


End Class

''' <summary>
''' Defined is False for a default (Nothing) value and becomes True once it is constructed or either
''' property is set.
''' </summary>
Public Structure Coordenada

    ''' <summary>
    '''  Crea una coordenada Seteando la latitud y la longitud
    ''' </summary>
    ''' <param name="latitud">Latitud </param>
    ''' <param name="longitud">longitud</param>
    ''' <remarks></remarks>
    Public Sub New(latitud As Double, longitud As Double)
        _lat = latitud
        _lon = longitud
        _defined = True
    End Sub

    Dim _defined As Boolean
    Public ReadOnly Property Defined() As Boolean
        Get
            Return _defined
        End Get
    End Property
    Dim _lat As Double

    ''' <summary>
    ''' Latitud
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Latitud() As Double
        Get
            Return _lat
        End Get
        Set(value As Double)
            _lat = value
            _defined = True
        End Set
    End Property
    Dim _lon As Double

    ''' <summary>
    ''' Longitud
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Longitud() As Double
        Get
            Return _lon
        End Get
        Set(value As Double)
            _lon = value
            _defined = True
        End Set
    End Property


End Structure
