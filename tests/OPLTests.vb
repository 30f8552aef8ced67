Imports OPL
Imports Xunit

Public Class OPLTests
    ' L shape: the square 0..4 with its upper right quarter cut away.
    Private Shared ReadOnly L As Double(,) = {{0, 4, 4, 2, 2, 0}, {0, 0, 2, 2, 4, 4}}

    ''' <summary>
    ''' (3,3) lies in the cut quarter; (4,1), (3,2) and (1,4) lie on edges, including the inner edge
    ''' y = 2, and count as inside.
    ''' </summary>
    <Theory>
    <InlineData(1.0, 1.0, True)>
    <InlineData(3.0, 3.0, False)>
    <InlineData(5.0, 1.0, False)>
    <InlineData(4.0, 1.0, True)>
    <InlineData(3.0, 2.0, True)>
    <InlineData(1.0, 4.0, True)>
    Public Sub PointIsInsideCountsCrossingsAndEdges(x As Double, y As Double, inside As Boolean)
        Assert.Equal(inside, New Fabrica().GetPoligono(L).PointIsInside(New Verti(x, y)))
    End Sub

    <Fact>
    Public Sub BarycentreKeepsNegativeCoordinates()
        ' The square spans -3 to -1 on both axes, so its centre is (-2, -2).
        Dim b = New Fabrica().GetPoligono(New Double(,) {{-3, -1, -1, -3}, {-3, -3, -1, -1}}).Baricentro
        Assert.Equal(-2.0, b.X, 9)
        Assert.Equal(-2.0, b.Y, 9)
    End Sub

    <Fact>
    Public Sub GetPoligonoRejectsSelfIntersectingOutline()
        ' The vertices in this order give crossing edges (a bow-tie), so no polygon is returned.
        Assert.Null(New Fabrica().GetPoligono(New Double(,) {{0, 2, 2, 0}, {0, 2, 0, 2}}))
    End Sub
End Class
