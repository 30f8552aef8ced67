''' <summary>
''' Tipos de espectro. Los nombres de un mismo valor son los que usan los distintos llamadores:
''' 0 de diseño (serie 0), 1 de peligro uniforme (serie 2), 2 elástico sin modificar (serie 1).
''' </summary>
Public Class Espectro
    Public Enum tipoEspectro
        DeDiseño = 0
        Estimado = 0
        PeligroUniforme = 1
        NormaTitulos1a3 = 1
        Peligro = 1
        ElasticoSinModificar = 2
        Elastico = 2
        Elástico = 2
    End Enum

    ''' <summary>Nombres para el usuario, en el orden de tipoEspectro.</summary>
    Public Shared ReadOnly TiposEspectro() As String = {"E. Diseño 2017", "E. Peligro Uniforme 2017", "E. Elástico 2017"}
End Class
