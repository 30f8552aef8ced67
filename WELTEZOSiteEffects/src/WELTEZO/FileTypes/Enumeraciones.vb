Namespace Global.WELTEZO.FileTypes
Public NotInheritable Class Enumeraciones
    ''' <summary>
    ''' What a grid holds.
    ''' </summary>
    Public Enum TipoVariable
        FT
        Desplazamiento
    End Enum
End Class

''' <summary>
''' Versions ReadGRNFromFile may be asked for. Every one is read as a Surfer ASCII grid ("DSAA").
''' </summary>
Public Enum VersionesGRNSoportadas
    Auto
    GRN
End Enum

''' <summary>
''' How a grid value is taken at a point: Lineal and BiLinear interpolate Z bilinearly in X and Y,
''' Log10ZLinXY interpolates Log10(Z) so, and ZOrderNeighbor takes the nearest node.
''' </summary>
Public Enum TipoInterpolacion
    Lineal
    BiLinear
    Log10ZLinXY
    ZOrderNeighbor
End Enum
End Namespace
