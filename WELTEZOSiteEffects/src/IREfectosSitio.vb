''' <summary>
''' Site effects at one site: the amplification for a period index, acceleration level and type.
''' </summary>
Public Interface IREfectosSitio
    Function GetAmplitude(Optional ByVal JPeriodo As Integer = 1, _
        Optional ByVal nivelAceleracion As Double = 0, Optional TipoBase As Integer = 0) As Double
End Interface
