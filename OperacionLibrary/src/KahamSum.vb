Namespace Global.KahamSum

    ''' <summary>
    ''' Suma con compensación de Kahan: el error de redondeo de cada KSuma se lleva a la siguiente.
    ''' </summary>
    Public Class KahamSum
        Implements IDisposable

        Private _compensacion As Double

        Public Function KSuma(ByVal a As Double, ByVal b As Double) As Double
            Dim y As Double = b - _compensacion
            Dim t As Double = a + y
            _compensacion = (t - a) - y
            Return t
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _compensacion = 0
        End Sub
    End Class
End Namespace
