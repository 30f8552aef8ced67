Imports KahamSum
Public Module Operacion
    Public Function ElFormato(Numero As Double, Optional OldFormat As String = "") As String
        'Obtiene el número de desecimales para formato
        Dim NumDec As Short
        Select Case OldFormat
            Case "#0.0"
                NumDec = 1
            Case "#0.00"
                NumDec = 2
            Case "#0.000"
                NumDec = 3
            Case "#0.0E+0"
                NumDec = 4
            Case Else
                ' An unknown or empty OldFormat becomes "#0.0" with rank 1, which never outranks
                ' the new format.
                OldFormat = "#0.0"
                NumDec = 1
        End Select

        Dim NumeroReturn As String
        Dim TempLong As Double
        'Obtiene la última cifra significativa
        TempLong = Math.Abs(Numero - Fix(Numero))

        ' Ranks 1 to 4 by the size of the fractional part, and an integer value ranks as one
        ' decimal. For example, 3.25 gives "#0.0" and 3.004 gives "#0.000".
        Select Case TempLong
            Case 0, Is >= 0.1
                'Pone la fórmula de formato
                NumeroReturn = "#0.0"
                TempLong = 1
            Case Is >= 0.01
                NumeroReturn = "#0.00"
                TempLong = 2
            Case Is >= 0.001
                NumeroReturn = "#0.000"
                TempLong = 3
            Case Else 'Menor que 0.001
                NumeroReturn = "#0.0E+0"
                TempLong = 4
        End Select

        'Si el formato representado por el viejo NumDec tienen más cifras significativas
        'que los datos, se usa el viejo
        If NumDec > TempLong Then
            NumeroReturn = OldFormat
        End If

        Return NumeroReturn
    End Function
    Public Function FindStep(Numero As Double, NumDivisiones As Short) As Double
        'Encuentra el tamaño de paso más adecuado para el número de divisiones dado
        Dim Exp As Long = 0
        Dim Decimales As Long = 0

        'El número de divisiones no considera las dos fronteras del dominio
        NumDivisiones = NumDivisiones - 1

        Dim mayornumero As Double
        Dim sumaultimos As Double = 0
        Dim PrimeraCifraDiferente As Double
        Dim buscaDecimales As Boolean
        Dim FrankenStep As Double
        'Si el número original no es mayor que una unidad, entonces uno intentará
        'usar otro método con sumas ponderadas

        mayornumero = Numero / NumDivisiones
        If mayornumero < 1 Then
            buscaDecimales = True
        Else
            buscaDecimales = False
        End If


        If Not buscaDecimales Then
            Do
                ' Takes the leading digit of the integer part and its power of ten, so 250 gives 2
                ' with Exp=2, that is 200. Each pass then removes that amount from mayornumero.
                Decimales = LastLongNumber(mayornumero, Exp)
                ' An integer part of zero gives 0 with Exp=0, which hands the remainder to the
                ' decimal search.
                If Exp <= 0 AndAlso Decimales <= 0 Then
                    'Almacena porque será útil después
                    buscaDecimales = True
                    Exit Do
                End If
                'to get the right number has to be modified with Exp
                Decimales *= CLng(Math.Pow(10, Exp))

                'Suma los decimales
                sumaultimos += Decimales

                ' With n as the reduced count, the sum is accepted once sum*(n+0.5) exceeds
                ' Numero. Example: Numero=1000 and NumDivisiones=5 give n=4 and 250. Taking 200
                ' gives 200*4.5=900, so it goes on. Adding 50 gives 250*4.5=1125, and 250 is
                ' returned.
                FrankenStep = sumaultimos * NumDivisiones + 0.5 * sumaultimos
                If FrankenStep > Numero Then
                    Exit Do
                End If
                mayornumero -= Decimales
            Loop
        End If
        'La razón es que si el sumaultimos*NumDivisiones>Anchura, toma como step el
        'último número, que será mayor

        'De otra manera, encuentra el primer decimal 
        If buscaDecimales Then
            'Buscando que sea estable si es menor
            Using miKahamSum As New KahamSum.KahamSum
                Do
                    PrimeraCifraDiferente = FirstDecimalNumber(mayornumero, Exp)
                    If (Exp <= 0 AndAlso PrimeraCifraDiferente <= 0) Then
                        Exit Do
                    End If
                    If (sumaultimos >= 1) Then
                        ' Digits are rounded up to the 1, 2, 4, 5 series only once an integer part
                        ' has been taken. 3 becomes 4 and 4 becomes 5, while 1, 2 and 5 to 9 are
                        ' kept.
                        Select Case PrimeraCifraDiferente
                            Case 1
                            Case Is <= 2
                                PrimeraCifraDiferente = 2
                            Case Is < 4
                                PrimeraCifraDiferente = 4
                            Case Is < 5
                                PrimeraCifraDiferente = 5
                        End Select
                    End If

                    ' Puts the digit back in its decimal place, so 3 with Exp=2 adds 0.03.
                    PrimeraCifraDiferente *= Math.Pow(10, 0 - Exp)

                    'Suma los decimales
                    sumaultimos = miKahamSum.KSuma(sumaultimos, PrimeraCifraDiferente)
                    FrankenStep = sumaultimos * NumDivisiones + 0.5 * sumaultimos
                    If FrankenStep > Numero Then
                        Exit Do
                    End If
                    mayornumero -= PrimeraCifraDiferente
                Loop
            End Using
        End If
        Return sumaultimos
    End Function
    Private Function FirstDecimalNumber(Number As Double, Optional ByRef Contador As Long = 0) As Long
        'Devuelve el primer decimal existente del número
        Dim NumeroTemp As Double
        Dim longTemp As Long

        'Intenta con un contador
        NumeroTemp = Number Mod 1

        ' Contador ends at the position of the first non-zero decimal, and that digit is returned,
        ' so 0.035 gives 3 with Contador=2.
        Contador = 0
        Do
            longTemp = CLng(Fix(NumeroTemp * 10 ^ Contador))
            If longTemp > 0 Then
                Exit Do
            End If
            Contador = Contador + 1
        Loop
        Return longTemp
    End Function

    Public Function Interpola(deltaX As Integer, deltaY As Integer, nPX As Integer, nPY As Integer, x0y0 As Double, x0y1 As Double, x1y0 As Double, x1y1 As Double, Optional InterpolaBilinea As Boolean = True) As Double
        'Interpola doblemente un valor
        Dim ValorTemp As Double
        Try
            If InterpolaBilinea Then
                ' The 0.5 offsets weigh the corners from the cell centre at nPX+0.5, nPY+0.5. The
                ' four weights add up to deltaX*deltaY, so the division gives a weighted mean.
                ' Example: deltaX=deltaY=2 and nPX=nPY=0 weigh x0y0 2.25, x0y1 and x1y0 0.75 each,
                ' and x1y1 0.25, for a total of 4.
                ValorTemp = x0y0 * ((deltaX - nPX - 0.5) * (deltaY - nPY - 0.5))
                ValorTemp += x0y1 * ((deltaX - nPX - 0.5) * (nPY + 0.5))
                ValorTemp += x1y0 * ((nPX + 0.5) * (deltaY - nPY - 0.5))
                ValorTemp += x1y1 * ((nPX + 0.5) * (nPY + 0.5))
                ValorTemp /= deltaX * deltaY
            Else
                Dim ProporY As Double
                'Usando proporción 1
                If deltaX = 0 Then
                    ValorTemp = 0
                Else
                    ValorTemp = nPX / deltaX
                End If
                If deltaY = 0 Then
                    ProporY = 0
                Else
                    ProporY = nPY / deltaY
                End If
                ' A point exactly halfway stays on the 0 side, and a zero delta counts as
                ' proportion 0.
                If ValorTemp > 0.5 Then
                    If ProporY > 0.5 Then
                        ValorTemp = x1y1
                    Else
                        ValorTemp = x1y0
                    End If
                Else
                    If ProporY > 0.5 Then
                        ValorTemp = x0y1
                    Else
                        ValorTemp = x0y0
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception falls back to the x0y0 corner.
            ValorTemp = x0y0
        End Try
        Return ValorTemp
    End Function
    Private Function LastLongNumber(Number As Double, Optional ByRef Contador As Long = 0) As Long
        'Start with fix Number
        'Como en Exponente es la cifra anterior a la multiplicación por 10, usa el número
        'justo anterior a la última cifra.
        Dim NumeroTemp As Long
        Dim PrimeraCifra As Long

        ' Returns the leading digit and leaves Contador as the number of digits minus one, so 473
        ' gives 4 with Contador=2.
        NumeroTemp = CLng(Fix(Number))
        Contador = 0
        Do
            PrimeraCifra = NumeroTemp
            NumeroTemp \= 10
            If NumeroTemp <= 0 Then
                Exit Do
            End If
            Contador = Contador + 1
        Loop

        Return PrimeraCifra
    End Function

    Public Function Interpola(x0 As Double, x1 As Double, y0 As Double, y1 As Double, y As Double, Optional InterpolaLineal As Boolean = True) As Double
        Dim ValorTemp As Double

        Try
            ValorTemp = y1 - y0
            If InterpolaLineal Then
                ' This overload solves for x, returning the x at which the line through the two
                ' points reaches y. Equal y0 and y1 go to the x0 fallback below.
                If ValorTemp = 0 Then Throw New DivideByZeroException()
                ValorTemp = (x1 - x0) / (ValorTemp)
                ValorTemp *= y - y0
                ValorTemp += x0
            Else
                If ValorTemp = 0 Then
                    ValorTemp = 0
                Else
                    ValorTemp = (y - y0) / ValorTemp
                End If
                ' A ratio above 0.5 picks x1, and halfway or less picks x0.
                If ValorTemp > 0.5 Then
                    ValorTemp = x1
                Else
                    ValorTemp = x0
                End If
            End If
        Catch ex As Exception
            ValorTemp = x0
        End Try
        Return ValorTemp
    End Function

    Public Function Interpola(delta As Integer, nP As Integer, y0 As Double, y1 As Double, Optional InterpolaLineal As Boolean = True) As Double
        Dim ValorTemp As Double
        Dim Proporcion As Double

        Try
            If InterpolaLineal Then
                ' With delta zero the catch below returns y0.
                If delta = 0 Then Throw New DivideByZeroException()
                ValorTemp = (y1 - y0) / delta
                ValorTemp *= nP
                ValorTemp += y0
            Else
                ' With delta zero, Proporcion stays 0, so y0 is returned.
                If delta = 0 Then
                    ValorTemp = 0
                Else
                    Proporcion = nP / delta
                End If
                If Proporcion > 0.5 Then
                    ValorTemp = y1
                Else
                    ValorTemp = y0
                End If
            End If
        Catch ex As Exception
            ValorTemp = y0
        End Try
        Return ValorTemp
    End Function

    Public Sub PutInMatrix(ByRef Vector As Double(), ByRef Matrix As Double(,), InIndex As Integer)
        'Coloca un vector en una matriz
        Dim ND, NJ, NI As Integer
        ' ReDim Preserve can only resize the last dimension, which is why the new column goes in
        ' the second index.
        ND = UBound(Matrix, 1)
        NJ = UBound(Matrix, 2)

        'Hace espacio para una nueva columna
        ReDim Preserve Matrix(ND, NJ + 1)

        'Para todos las columnas anteriores al InIndex, las mueve a la derecha
        For NJ = NJ To InIndex Step -1
            'Por todas las filas del vector
            For NI = 0 To ND
                ' Columns move from the last one down to InIndex, so each is copied before it is
                ' overwritten. With columns 0 to 2 and InIndex 1, column 2 goes to 3, then 1 goes
                ' to 2.
                Matrix(NI, NJ + 1) = Matrix(NI, NJ)
            Next NI
        Next NJ

        'En la columna deseada, coloca los datos
        For NI = 0 To ND
            ' Vector needs at least ND+1 entries, and InIndex must lie between 0 and the old last
            ' column plus one.
            Matrix(NI, InIndex) = Vector(NI)
        Next NI
    End Sub

End Module
