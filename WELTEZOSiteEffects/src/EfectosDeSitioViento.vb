''' <summary>
''' Clase que implementa efectos de sitio supuestos desde la ida en una catástrofe de
''' viento. No contempla amplificaciones, ni varía con el periodo.
''' </summary>
<System.CLSCompliant(True)> Public Class EfectosDeSitioViento
    Implements IREfectosSitio

    ''' <summary>
    ''' The single amplification returned for every period, acceleration level and base type.
    ''' </summary>
    Private mvarAmplificacion As Double

    Public Sub Iguala(EH As EfectosDeSitioViento)
        mvarAmplificacion = EH.mvarAmplificacion
    End Sub

    Public Sub New(amplificacion As Double)
        mvarAmplificacion = amplificacion
    End Sub

    ''' <summary>
    ''' All three arguments are ignored; only the value set in the constructor or copied by
    ''' Iguala is returned.
    ''' </summary>
    Public Function GetAmplitude(Optional ByVal JPeriodo As Integer = 1, _
        Optional ByVal nivelAceleracion As Double = 0, Optional TipoBase As _
        Integer = 0) As Double _
            Implements IREfectosSitio.GetAmplitude

        Return mvarAmplificacion

    End Function

End Class
