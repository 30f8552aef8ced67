''' <summary>
''' Holds one selected map point, fixed at construction and exposed read-only.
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
    Public ReadOnly Property Punto As Coordenada
        Get
            Return DotSelected
        End Get
    End Property
    ''' <summary>
    ''' Nothing until an image is assigned, so callers must check for Nothing.
    ''' </summary>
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
