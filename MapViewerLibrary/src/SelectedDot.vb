''' <summary>
''' Holds one selected map coordinate and draws a small marker image for it. Load_Image takes three
''' callbacks that supply a scale factor, map a coordinate to a pixel and map a pixel back to a
''' coordinate. It uses them to find the marker's top-left pixel and stores that corner's coordinate
''' in SupIzq. PuntoImagen is Nothing until Load_Image has run.
''' </summary>
Public Class SelectedDot
    Dim DotSelected As Coordenada
    Dim _DotImage As Bitmap
    Dim _SupIzq As Coordenada
    Public Delegate Function Coordenada_A_Pixel(ByVal latitud As Double, ByVal longitud As Double, ByVal factorlat As Double, ByVal factorlon As Double) As Point
    Public Delegate Function FactorCordenada_A_Pixel() As Coordenada
    Public Delegate Function Pixel_A_Coordenada(ByVal punto As Point, ByVal factor As Coordenada) As Coordenada
    Public Sub New(ByVal InDot As Coordenada)
        DotSelected = InDot
        _DotImage = Nothing
    End Sub
    ''' <summary>
    ''' Draws the dot as a red disc 9 px wide centred on the point; SupIzq becomes the coordinate
    ''' of the image's top-left pixel.
    ''' </summary>
    Public Sub Load_Image(ByVal FactorCordenadaPixel As FactorCordenada_A_Pixel, ByVal CoordenadaToPixel As Coordenada_A_Pixel, ByVal PixelToCoordenada As Pixel_A_Coordenada)
        Dim factor As Coordenada = FactorCordenadaPixel.Invoke()
        Dim centro As Point = CoordenadaToPixel.Invoke(DotSelected.Latitud, DotSelected.Longitud, factor.Latitud, factor.Longitud)
        ' The centre pixel minus 4 on each axis is the corner of the 9×9 image, e.g. centre
        ' (100,50) gives corner (96,46), so image pixel 4 sits on the point.
        _SupIzq = PixelToCoordenada.Invoke(New Point(centro.X - 4, centro.Y - 4), factor)
        _DotImage = New Bitmap(9, 9)
        Using G As Graphics = Graphics.FromImage(_DotImage)
            ' A bounding box from 0 to 8 keeps the disc centred on pixel 4 of the 9-pixel bitmap.
            G.FillEllipse(Brushes.Red, 0, 0, 8, 8)
        End Using
    End Sub
    Public ReadOnly Property Punto As Coordenada
        Get
            Return DotSelected
        End Get
    End Property
    Public ReadOnly Property PuntoImagen As Bitmap
        Get
            Return _DotImage
        End Get
    End Property
    Public ReadOnly Property SupIzq As Coordenada
        Get
            Return _SupIzq
        End Get
    End Property

End Class
