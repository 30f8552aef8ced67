Namespace Global.Crisis.Geometry
''' <summary>
''' A point of a grid: X is the longitude, Y the latitude, Z a height (0 for sites).
''' </summary>
Public Structure PointType
    Public X As Double
    Public Y As Double
    Public Z As Double

    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub

    ''' <summary>
    ''' Equal when X, Y and Z are equal; "P = Nothing" asks whether P is the point (0, 0, 0).
    ''' </summary>
    Public Shared Operator =(ByVal a As PointType, ByVal b As PointType) As Boolean
        Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
    End Operator

    Public Shared Operator <>(ByVal a As PointType, ByVal b As PointType) As Boolean
        Return Not a = b
    End Operator
End Structure
End Namespace
