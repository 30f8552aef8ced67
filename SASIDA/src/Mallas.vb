''' <summary>
''' Selects a contiguous range out of six mesh positions, indices 0 to 5, and reports it either as a
''' Boolean mask or as concatenated three-character codes. The constructor fixes the range once. An
''' end before the start becomes _Infinito, which MatrizMallas clips to the last index, so the range
''' then runs to the end.
''' </summary>
Public Class Mallas
    Private Net_Ini As Integer
    Private Net_Fin As Integer
    Const Contar As Integer = 6
    Public Sub New(ByVal IniIndex As Malla, ByVal FinIndex As Malla)
        Net_Ini = IniIndex
        If FinIndex >= IniIndex Then
            Net_Fin = FinIndex
        Else ' FinIndex < IniIndex
            Net_Fin = Malla._Infinito
        End If

    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return Contar
        End Get
    End Property
    ''' <summary>
    ''' Returns a six-element mask that is True from Inicio to Fin. A negative start, or a start
    ''' past the last index, leaves every element False.
    ''' </summary>
    Private Function MatrizMallas(ByVal Inicio As Integer, ByVal Fin As Integer) As Boolean()

        Dim Malla_Select(Length) As Boolean ' 00000
        Dim Indice As Integer
        If Inicio >= 0 Then
            If Inicio <= Fin Then
                If Fin > Length Then Fin = Length
                For Indice = 0 To Length
                    If Indice >= Inicio AndAlso Indice <= Fin Then
                        Malla_Select(Indice) = True
                    Else 'Indice < Inicio OrElse Indice > Fin 
                        Malla_Select(Indice) = False
                    End If
                Next
            End If
        End If
        Return Malla_Select
    End Function
    Public Function MatrizSelectedMallas() As Boolean()
        Return MatrizMallas(Net_Ini, Net_Fin)
    End Function
    ''' <summary>
    ''' Highest mask index, one less than Count.
    ''' </summary>
    Public ReadOnly Property Length() As Integer
        Get
            Return Contar - 1
        End Get
    End Property
    ''' <summary>
    ''' Appends the code of each selected index in order. For example, New(m_2010, m_2050) selects
    ''' indices 1 to 3 and gives "7DA7EE802", while an empty selection returns Nothing.
    ''' </summary>
    Public Function SelectedMallasCode() As String
        Dim Seleccion As Boolean() = MatrizSelectedMallas()
        Dim Indice As Integer

        Dim Max_Index As Integer
        'la siguiente linea se ha modificado para evitar el error unhandle
        Try
            Max_Index = Seleccion.Length - 1
        Catch
            Max_Index = -1
        End Try


        SelectedMallasCode = Nothing
        For Indice = 0 To Max_Index
            If Seleccion(Indice) Then
                SelectedMallasCode &= MallaHexCode(Indice)
            End If
        Next
    End Function
    Private ReadOnly Property MallaHexCode(ByVal Indice As Integer) As String
        Get
            Select Case Indice
                Case 0 'Malla.m_1985
                    Return "7C1"
                Case 1 ' Malla.m_2010
                    Return "7DA"
                Case 2 'Malla.m_2030
                    Return "7EE"
                Case 3 'Malla.m_2050
                    Return "802"
                Case 4 'Malla.m_2100
                    Return "834"
                Case Else
                    ' Index 5, reachable through the _Infinito end, has no code of its own and
                    ' yields "ZZZ".
                    Return "ZZZ"
            End Select
        End Get
    End Property

    Public Enum Malla
        m_1985 = 0
        m_2010
        m_2030
        m_2050
        m_2100
        _Infinito = 1000
    End Enum
End Class
