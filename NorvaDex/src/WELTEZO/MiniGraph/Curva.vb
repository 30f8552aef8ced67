Option Strict On
Namespace WELTEZO.MiniGraph
''' <summary>
''' Polyline of points stored 1-based. Element 0 of both arrays is never a point, and NumPuntos is
''' the upper bound.
''' </summary>
Public Class Curva


    Private mvarX() As Double
    Private mvarY() As Double
    Private mvarAncho As Integer
    ''' <summary>
    ''' These sentinels let the first point replace them. An empty curve therefore reports Xmin
    ''' greater than Xmax.
    ''' </summary>
    Private mvarXmin As Double = +1.0E+20
    Private mvarXmax As Double = -1.0E+20
    Private mvarYmin As Double = +1.0E+20
    Private mvarYmax As Double = -1.0E+20

    Private mvarName As String = ""

    Public ReadOnly Property Ordenadas() As Double()
        Get
            Return mvarY
        End Get
    End Property

    Public ReadOnly Property Abscisas() As Double()
        Get
            Return mvarX
        End Get
    End Property

    Public ReadOnly Property NumPuntos() As Integer
        Get
            If mvarX Is Nothing Then Return 0
            ' The arrays always keep element 0, so an empty curve has upper bound 0 and no points.
            Return UBound(mvarX)
        End Get
    End Property

    Public Function X(ByVal index As Integer) As Double
        ' An out-of-range index returns 0 instead of throwing, so a loop that runs past the end
        ' reads period 0.
        If index > NumPuntos Or index < 1 Then Return 0
        Return mvarX(index)
    End Function

    Public Function Y(ByVal index As Integer) As Double
        If index > NumPuntos Or index < 1 Then Return 0
        Return mvarY(index)
    End Function

    Public Property Ancho() As Integer
        Get
            Ancho = mvarAncho
        End Get
        Set(ByVal value As Integer)
            mvarAncho = value
        End Set
    End Property

    Public ReadOnly Property Xmin() As Double
        Get
            Return mvarXmin
        End Get
    End Property

    Public ReadOnly Property Ymin() As Double
        Get
            Return mvarYmin
        End Get
    End Property
    Public ReadOnly Property Xmax() As Double
        Get
            Return mvarXmax
        End Get
    End Property

    Public ReadOnly Property Ymax() As Double
        Get
            Return mvarYmax
        End Get
    End Property

    Public Property Name() As String
        Get
            Return Me.mvarName
        End Get
        Set(ByVal value As String)
            mvarName = value
        End Set
    End Property
    Sub New(ByVal width As Integer)
        ReDim mvarX(0)
        ReDim mvarY(0)
        mvarAncho = width
    End Sub

    Sub New()
        ReDim mvarX(0)
        ReDim mvarY(0)
        mvarAncho = 1
    End Sub

    Public Sub ClearPoints()
        ReDim mvarX(0)
        ReDim mvarY(0)
        mvarXmin = 1.0E+20
        mvarYmin = 1.0E+20
        mvarXmax = -1.0E+20
        mvarYmax = -1.0E+20
    End Sub

    Public Sub AddPoint(ByVal x As Double, ByVal y As Double)
        Dim n As Integer = NumPuntos + 1
        ReDim Preserve mvarX(n), mvarY(n)
        mvarX(n) = x
        mvarY(n) = y
        mvarXmin = Math.Min(mvarXmin, x)
        mvarYmin = Math.Min(mvarYmin, y)
        mvarXmax = Math.Max(mvarXmax, x)
        mvarYmax = Math.Max(mvarYmax, y)
    End Sub

    Public Sub SetValue(ByVal index As Integer, ByVal value As Double)
        ' Only the ordinate changes; Ymin and Ymax keep the values from the last load.
        If index > 0 And index <= NumPuntos Then
            mvarY(index) = value
        Else
            Throw New IndexOutOfRangeException("An attempt has been made to reach an inexistent index: " & index)
        End If
    End Sub

    ''' <summary>
    ''' Assigna unos nuevos puntos
    ''' </summary>
    ''' <param name="newX"></param>
    ''' <param name="newY"></param>
    ''' <remarks></remarks>
    Public Sub SetValues(ByVal newX As List(Of Double), ByVal newY As List(Of Double))
        mvarXmin = +1.0E+20
        mvarXmax = -1.0E+20
        mvarYmin = +1.0E+20
        mvarYmax = -1.0E+20

        Dim lenX As Integer = newX.Count
        Dim lenY As Integer = newY.Count
        Dim Nmin As Integer = Math.Min(lenX, lenY)
        ReDim mvarX(Nmin), mvarY(Nmin)
        ' List input is 0-based and is shifted into slots 1..n. An empty list leaves an empty
        ' curve.
        For i = 0 To Nmin - 1
            mvarX(i + 1) = newX(i)
            mvarY(i + 1) = newY(i)
            mvarXmin = Math.Min(mvarXmin, mvarX(i + 1))
            mvarYmin = Math.Min(mvarYmin, mvarY(i + 1))
            mvarXmax = Math.Max(mvarXmax, mvarX(i + 1))
            mvarYmax = Math.Max(mvarYmax, mvarY(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' Asigna un nuevo conjunto de puntos
    ''' </summary>
    ''' <param name="newX">Vector de abscisas</param>
    ''' <param name="newY">Vector de ordenadas</param>
    ''' <param name="Nmax">Numero de puntos que se asignan</param>
    ''' <remarks>Utilizar el parametro Nmax para controlar el numero de puntos que se le asignan. Fecha: 31/07/2009</remarks>
    Public Sub SetValues(ByVal newX() As Double, ByVal newY() As Double, Optional ByVal Nmax As Integer = 0)
        mvarXmin = +1.0E+20
        mvarXmax = -1.0E+20
        mvarYmin = +1.0E+20
        mvarYmax = -1.0E+20

        ' Array input is read as 1-based: element 0 is ignored and the upper bound is the count.
        ' Example: {0, 0.5, 1} loads two points. Nmax ≤ 0 means no limit; an empty array loads none.
        Dim lenX As Integer = UBound(newX)
        Dim lenY As Integer = UBound(newY)
        Dim Nmin As Integer = Math.Min(lenX, lenY)
        Dim Ntot = Math.Max(If(Nmax > 0, Math.Min(Nmin, Nmax), Nmin), 0)
        ReDim mvarX(Ntot), mvarY(Ntot)
        For i = 1 To Ntot
            mvarX(i) = newX(i)
            mvarY(i) = newY(i)
            mvarXmin = Math.Min(mvarXmin, mvarX(i))
            mvarYmin = Math.Min(mvarYmin, mvarY(i))
            mvarXmax = Math.Max(mvarXmax, mvarX(i))
            mvarYmax = Math.Max(mvarYmax, mvarY(i))
        Next
    End Sub

    Public Function To_GetY(ByVal Xobj As Double) As Double
        Dim Yobj As Double
        ' Needs at least one point and ascending X. Outside the range the end ordinate is returned
        ' with no extrapolation.
        If Xobj <= mvarX(1) Then
            'No pongo Return porque puede que el usuario quiera dar valores negativos al extrapolar
            Yobj = mvarY(1)
        ElseIf Xobj >= mvarX(NumPuntos) Then
            'No pongo Return porque puede que el usuario quiera dar valores negativos al extrapolar
            Yobj = mvarY(NumPuntos)
        Else
            For r = 2 To NumPuntos
                If Xobj = mvarX(r) Then
                    Yobj = mvarY(r)
                    Exit For
                ElseIf Xobj < mvarX(r) Then
                    Dim M = (mvarY(r) - mvarY(r - 1)) / (mvarX(r) - mvarX(r - 1))
                    Yobj = mvarY(r - 1) + M * (Xobj - mvarX(r - 1))
                    Exit For
                End If
            Next
        End If
        Return Yobj
    End Function

    ''' <summary>
    ''' Obtiene la ordenada en función de X
    ''' </summary>
    ''' <param name="Xobj">Vector de abscisas</param>
    ''' <returns>Vector de ordenadas</returns>
    ''' <remarks>Este procedimiento tiene una eficiencia de 0.14 ms para 
    ''' 17817 puntos repartidos en 1.000.000 de objetivos, 30-04-2013</remarks>
    Public Function To_GetMultiY(ByVal Xobj() As Double) As Double()
        Dim Yobj() As Double = Nothing
        ' Nothing or an empty array returns Nothing.
        If Xobj Is Nothing Then Return Yobj

        Dim Nm As Integer = Xobj.Length
        If Nm <= 0 Then Return Yobj

        Dim r As Integer = 2
        Dim NumPuntos As Integer = Me.NumPuntos

        ReDim Yobj(Nm - 1)
        ' Targets must be ascending, because the search resumes at segment r. The first target
        ' beyond the last abscissa fills every remaining output with the last ordinate.
        For L = 0 To Nm - 1
            If Xobj(L) <= mvarX(1) Then
                'No pongo Return porque puede que el usuario quiera dar valores negativos al extrapolar
                Yobj(L) = mvarY(1)
            ElseIf Xobj(L) >= mvarX(NumPuntos) Then
                'No pongo Return porque puede que el usuario quiera dar valores negativos al extrapolar
                For Z = L To Nm - 1
                    Yobj(Z) = mvarY(NumPuntos)
                Next
                Exit For
            Else
                For k = r To NumPuntos
                    If Xobj(L) = mvarX(k) Then
                        Yobj(L) = mvarY(k)
                        'Le digo donde estoy par que la siguiente vez que entre me pille cerca
                        r = k
                        Exit For
                    ElseIf Xobj(L) < mvarX(k) Then
                        Dim M = (mvarY(k) - mvarY(k - 1)) / (mvarX(k) - mvarX(k - 1))
                        Yobj(L) = mvarY(k - 1) + M * (Xobj(L) - mvarX(k - 1))
                        r = k
                        Exit For
                    End If
                Next
            End If
        Next L

        Return Yobj
    End Function

    Public Function To_GetX(ByVal Yobj As Double) As Double
        Dim Xobj As Double
        ' Assumes the ordinates decrease along the curve. Values at or above the first ordinate
        ' map to the first abscissa, and values at or below the last ordinate map to the last
        ' abscissa.
        If Yobj >= mvarY(1) Then
            'No pongo Return porque puede que el usuario quiera dar valores negativos al extrapolar
            Xobj = mvarX(1)
        ElseIf Yobj <= mvarY(NumPuntos) Then
            'No pongo Return porque puede que el usuario quiera dar valores negativos al extrapolar
            Xobj = mvarX(NumPuntos)
        Else
            Dim yi As Double
            Dim yj As Double
            Dim xi As Double
            Dim xj As Double
            Dim M As Double
            For r As Integer = 2 To NumPuntos
                yi = mvarY(r - 1) : yj = mvarY(r)
                ' The product is ≤ 0 only when Yobj lies between yi and yj; the first such segment
                ' is used.
                If (Yobj - yi) * (Yobj - yj) <= 0 Then
                    xi = mvarX(r - 1) : xj = mvarX(r)
                    M = (xj - xi) / (yj - yi)
                    Xobj = xi + M * (Yobj - yi)
                    Exit For
                End If
            Next
        End If
        Return Xobj
    End Function

End Class
End Namespace
