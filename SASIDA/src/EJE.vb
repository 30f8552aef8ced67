''' <summary>
''' Holds one chart axis range and its step while keeping Min below Max. A limit given on the wrong
''' side is placed one UnidadMayor away from the other limit instead.
''' </summary>
Public Class EJE
    Private mMin As Double
    Private mMax As Double
    Private mUniMayor As Double

    Public Property Min() As Double
        Get
            Return mMin
        End Get
        Set(ByVal value As Double)
            ' For example, with Max 10 and UnidadMayor 2, setting Min to 12 stores 8.
            If value < mMax Then
                mMin = value
            Else
                mMin = mMax - mUniMayor
            End If
        End Set
    End Property
    Public Property Max() As Double
        Get
            Return mMax
        End Get
        Set(ByVal value As Double)
            If value > mMin Then
                mMax = value
            Else
                mMax = mMin + mUniMayor
            End If
        End Set
    End Property
    Public Property UnidadMayor() As Double
        Get
            Return mUniMayor
        End Get
        Set(ByVal value As Double)
            mUniMayor = Math.Abs(value)
        End Set
    End Property
End Class
