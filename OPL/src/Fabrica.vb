' Builds simple polygons from vertex lists and answers geometric questions about them. GetPoligono
' checks the input shape and vertex count and rejects self-crossing outlines through EsComplejo
' and its segment test Intersectan. Only then does it wrap the vertices in the private Producto
' type, which callers see only as OPL. Producto keeps its vertices in one IPuntos holder and
' computes area, centroid, axis-parallel cuts and point containment on the array returned by
' GetCopy. The cutting helpers feed AreaAt, so the area of a strip is found by clipping first and
' then applying the shoelace sum to the clipped outline.
Imports System.Math
''' <summary>
''' Producto is private, so the GetPoligono overloads are the route from this class to a Producto;
''' they return Nothing rather than throwing for rejected input.
''' </summary>
Public Class Fabrica
    ''' <summary>
    ''' Concrete OPL polygon whose public members all read the vertices from CP. A constructor given
    ''' Nothing, or a 2D array without exactly two rows, leaves CP as Nothing; GetPoligono checks
    ''' the same conditions before constructing.
    ''' </summary>
    Private Class Producto
        Inherits OPL
        ''' <summary>
        ''' Holds the polygon's vertices in ring order; every algorithm below closes the outline by
        ''' pairing the last vertex with the first.
        ''' </summary>
        Private CP As OPL.IPuntos
        ''' <summary>
        ''' Row 0 of the array is read as X and row 1 as Y, one column per vertex; a triangle is a
        ''' 2x3 array with UBound(MVector,1)=1 and UBound(MVector,2)=2.
        ''' </summary>
        Public Sub New(ByVal MVector As Double(,))
            If Not MVector Is Nothing Then
                If UBound(MVector, 1) = 1 Then 'controla que sea ortogonal a los ejes "x","y"
                    Dim MPuntos(UBound(MVector, 2)) As Verti
                    For i As Integer = 0 To UBound(MVector, 2)
                        MPuntos(i) = New Verti(MVector(0, i), MVector(1, i))
                    Next i
                    CP = New IPuntos(MPuntos)
                End If
            End If
        End Sub
        ''' <summary>
        ''' The array goes to IPuntos as is; this constructor performs no vertex-count or crossing
        ''' check.
        ''' </summary>
        Public Sub New(ByVal MVector As Verti())
            If Not MVector Is Nothing Then
                CP = New IPuntos(MVector)
            End If
        End Sub
        Public Overrides ReadOnly Property Area As Double
            Get
                Return AreaDe(CP.GetCopy)
            End Get
        End Property
        ''' <summary>
        ''' Area of the part kept by a single cut; when the cut keeps nothing, CutAt returns Nothing
        ''' and AreaDe turns that into 0.
        ''' </summary>
        Public Overrides Function AreaAt(ByVal At1 As Double, Optional ByVal EjeY As Boolean = False, Optional ByVal ToDown As Boolean = False) As Double
            Return AreaDe(CutAt(At1, EjeY, ToDown))
        End Function
        ''' <summary>
        ''' Area of the band between two cut positions, both inclusive. Example: the square
        ''' (0,0)-(2,2) with At1=0.5 and At2=1.5 on X leaves a 1x2 strip of area 2.
        ''' </summary>
        Public Overrides Function AreaAt(ByVal At1 As Double, ByVal At2 As Double, Optional ByVal EjeY As Boolean = False) As Double
            Return AreaDe(CutAt(At1, At2, EjeY))
        End Function
        ''' <summary>
        ''' Shoelace formula: sums the cross product of each edge from j to i, starting with the
        ''' closing edge from the last vertex to vertex 0, then halves the sum and drops its sign,
        ''' so clockwise and counterclockwise order give the same area. Unit square
        ''' (0,0),(1,0),(1,1),(0,1): edge terms 0, 0, 1, 1, sum 2, area 1. Nothing or fewer than
        ''' three vertices gives 0.
        ''' </summary>
        Private Function AreaDe(ByVal MVer As Verti()) As Double
            Dim dbArea As Double = 0
            Dim dbAreaTemp As Double = 0
            If Not MVer Is Nothing Then
                Dim uboundPoli As Integer
                Dim j As Integer
                uboundPoli = UBound(MVer)
                If uboundPoli > 1 Then
                    j = uboundPoli
                    For i As Integer = 0 To UBound(MVer)
                        dbAreaTemp = MVer(j).X * MVer(i).Y
                        dbAreaTemp -= MVer(i).X * MVer(j).Y
                        dbArea = dbArea + dbAreaTemp
                        ' j trails i by one, so each pass handles the edge from the previous
                        ' vertex to the current one.
                        j = i
                    Next i
                    dbArea = dbArea / 2
                    If dbArea < 0 Then
                        dbArea = (-1) * dbArea
                    End If
                End If
            End If
            Return dbArea
        End Function
        ''' <summary>
        ''' Centroid of the enclosed area, not the average of the vertices, computed on the array
        ''' GetCopy returns.
        ''' </summary>
        Public Overrides ReadOnly Property Baricentro As Verti
            Get
                Return BaricentroDe(CP.GetCopy)
            End Get
        End Property
        ''' <summary>
        ''' Area-weighted centroid: each edge's cross product weights the sum of its endpoint
        ''' coordinates, and both totals are divided by three times the signed doubled area, that is
        ''' by 6A. Both sums use the same signed cross products, so the sign that comes from vertex
        ''' order cancels. Unit square: X total 2+1=3, Y total 1+2=3, doubled area 2, centroid
        ''' (0.5,0.5). Fewer than three vertices returns Nothing.
        ''' </summary>
        Private Function BaricentroDe(ByVal MVer As Verti()) As Verti
            Dim dbArea As Double = 0
            Dim dbAreaTemp As Double = 0
            Dim ResultadoBaricentro(1) As Double
            Dim P As Verti = Nothing
            If Not MVer Is Nothing Then
                Dim uboundPoli As Integer
                Dim j As Integer
                uboundPoli = UBound(MVer)
                If uboundPoli > 1 Then
                    j = uboundPoli
                    For i As Integer = 0 To UBound(MVer)
                        dbAreaTemp = MVer(j).X * MVer(i).Y
                        dbAreaTemp -= MVer(i).X * MVer(j).Y
                        'Arma el sumatorio ponderado
                        ResultadoBaricentro(0) = ResultadoBaricentro(0) + (MVer(j).X + MVer(i).X) * dbAreaTemp
                        ResultadoBaricentro(1) = ResultadoBaricentro(1) + (MVer(j).Y + MVer(i).Y) * dbAreaTemp

                        dbArea = dbArea + dbAreaTemp
                        j = i
                    Next i
                    ' With collinear vertices the signed area is 0 and this Double division yields
                    ' NaN or Infinity instead of raising an exception.
                    For n As Integer = 0 To 1
                        ResultadoBaricentro(n) = ResultadoBaricentro(n) / (dbArea * 3)
                    Next
                    P = New Verti(ResultadoBaricentro(0), ResultadoBaricentro(1))
                End If
            End If
            Return P
        End Function
        ''' <summary>
        ''' Keeps the part of the polygon on one side of the line X=At1, or Y=At1 when EjeY is True:
        ''' the side with larger coordinates by default, the side with smaller ones when CutToDown
        ''' is True. Vertices lying exactly on the line are kept either way.
        ''' </summary>
        Public Overrides Function CutAt(ByVal At1 As Double, Optional ByVal EjeY As Boolean = False, Optional ByVal CutToDown As Boolean = False) As Verti()
            Return CutAtOf(CP.GetCopy, At1, EjeY, CutToDown)
        End Function
        ''' <summary>
        ''' Keeps the band between the two positions; their order does not matter.
        ''' </summary>
        Public Overrides Function CutAt(ByVal At1 As Double, ByVal At2 As Double, Optional ByVal EjeY As Boolean = False) As Verti()
            Return CutAtOf(CP.GetCopy, At1, At2, EjeY)
        End Function
        ''' <summary>
        ''' Builds the two points that define the cut line: the cut coordinate replaces X (or Y) in
        ''' the first two entries RangoOf returns for MV, keeping their other coordinate. Both
        ''' points then lie on the cut line and serve as the second line for PuntoEnCruce. Fewer
        ''' than three vertices returns Nothing.
        ''' </summary>
        Private Function CutAtOf(ByVal MV As Verti(), ByVal At1 As Double, Optional ByVal EjeY As Boolean = False, Optional ByVal CutToDown As Boolean = False) As Verti()
            If Not MV Is Nothing AndAlso UBound(MV) > 1 Then
                Dim MRangos As Verti() = CP.RangoOf(MV)
                If Not EjeY Then
                    MRangos(0) = New Verti(At1, MRangos(0).Y)
                    MRangos(1) = New Verti(At1, MRangos(1).Y)
                Else
                    MRangos(0) = New Verti(MRangos(0).X, At1)
                    MRangos(1) = New Verti(MRangos(1).X, At1)
                End If
                ' CutUp keeps vertices not below At1, CutDown keeps those not above it.
                If Not CutToDown Then
                    Return CutUp(MV, MRangos, EjeY)
                Else
                    Return CutDown(MV, MRangos, EjeY)
                End If
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Applies the single-cut overload twice: it first keeps everything at or above the smaller
        ''' bound, then clips that result down to the larger bound.
        ''' </summary>
        Private Function CutAtOf(ByVal MV As Verti(), ByVal At1 As Double, ByVal At2 As Double, Optional ByVal EjeY As Boolean = False) As Verti()
            If Not MV Is Nothing AndAlso UBound(MV) > 1 Then
                Dim TMVertices As Verti()
                'At1<At2 ---> corta en At1, luego corta en At2 hacia abajo.
                'At1>At2 ---> corta en At2, luego corta en At1 hacia abajo.
                'At1 y At2 son inclusivos, ejemplo: (At1<At2) tanto At1 como At2 seran cortados.
                Select Case At1
                    Case Is < At2
                        TMVertices = CutAtOf(MV, At1, EjeY, False)
                        ' If the first cut kept nothing, TMVertices is Nothing and this call
                        ' returns Nothing too.
                        Return CutAtOf(TMVertices, At2, EjeY, True)
                    ' Equal bounds make only the upward cut, so the result is everything at or
                    ' above At1, not a zero-width band.
                    Case At2
                        Return CutAtOf(MV, At1, EjeY, False)
                    Case Else
                        TMVertices = CutAtOf(MV, At2, EjeY, False)
                        Return CutAtOf(TMVertices, At1, EjeY, True)
                End Select
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Single-line clip that keeps vertices whose chosen coordinate is at or below the cut,
        ''' walking each edge from previous vertex i to current vertex c. A kept vertex is copied,
        ''' preceded by the crossing point when the previous vertex lay strictly above. A dropped
        ''' vertex adds only the crossing point, and only when the previous vertex lay strictly
        ''' below. A vertex exactly on the line adds no crossing point. Returns Nothing when nothing
        ''' is kept or MAt does not hold exactly two points.
        ''' </summary>
        Private Function CutDown(ByVal MV As Verti(), ByVal MAt As Verti(), Optional ByVal EjeY As Boolean = False) As Verti()
            If Not MV Is Nothing AndAlso UBound(MV) > 1 Then
                If Not MAt Is Nothing AndAlso UBound(MAt) = 1 Then
                    ' Index passed to CoordOf: 0 when cutting at X, 1 when cutting at Y, matching
                    ' the coordinate CutAtOf overwrote in MAt.
                    Dim Get_Index_Coord As Integer
                    Dim Last_Index_Vertex As Integer
                    Dim Current_Coord As Double
                    Dim Index_MV As Integer
                    If Not EjeY Then
                        Get_Index_Coord = 0
                    Else
                        Get_Index_Coord = 1
                    End If
                    Last_Index_Vertex = -1
                    Index_MV = UBound(MV)
                    ' NewMVertices starts with one empty slot and grows through ReDim Preserve;
                    ' Last_Index_Vertex = -1 means nothing has been stored yet.
                    Dim NewMVertices(0) As Verti
                    Dim i As Integer
                    Dim c As Integer
                    ' i starts at the last vertex, so the first edge processed is the closing edge
                    ' into vertex 0.
                    i = Index_MV
                    For c = 0 To Index_MV
                        If Not MV(c).CoordOf(Get_Index_Coord) > MAt(0).CoordOf(Get_Index_Coord) Then
                            Current_Coord = MV(i).CoordOf(Get_Index_Coord)
                            If Current_Coord > MAt(0).CoordOf(Get_Index_Coord) Then
                                Last_Index_Vertex += 1
                                ReDim Preserve NewMVertices(Last_Index_Vertex)
                                NewMVertices(Last_Index_Vertex) = PuntoEnCruce(MV(i), MV(c), MAt(0), MAt(1))
                            End If
                            Last_Index_Vertex += 1
                            ReDim Preserve NewMVertices(Last_Index_Vertex)
                            NewMVertices(Last_Index_Vertex) = New Verti(MV(c).X, MV(c).Y)
                        Else
                            Current_Coord = MV(i).CoordOf(Get_Index_Coord)
                            If Current_Coord < MAt(0).CoordOf(Get_Index_Coord) Then
                                Last_Index_Vertex += 1
                                ReDim Preserve NewMVertices(Last_Index_Vertex)
                                NewMVertices(Last_Index_Vertex) = PuntoEnCruce(MV(i), MV(c), MAt(0), MAt(1))
                            End If
                        End If
                        i = c
                    Next c
                    If Last_Index_Vertex >= 0 Then
                        Return NewMVertices
                    End If
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Mirror of CutDown that keeps the side at or above the cut. Square
        ''' (0,0),(2,0),(2,2),(0,2) cut at X=1: (0,0) is dropped with no crossing, (2,0) adds (1,0)
        ''' and then itself, (2,2) adds itself, and (0,2) adds (1,2). The result
        ''' (1,0),(2,0),(2,2),(1,2) has area 2.
        ''' </summary>
        Private Function CutUp(ByVal MV As Verti(), ByVal MAt As Verti(), Optional ByVal EjeY As Boolean = False) As Verti()
            If Not MV Is Nothing AndAlso UBound(MV) > 1 Then
                If Not MAt Is Nothing AndAlso UBound(MAt) = 1 Then
                    Dim Get_Index_Coord As Integer
                    Dim Last_Index_Vertex As Integer
                    Dim Current_Coord As Double
                    Dim Index_MV As Integer
                    If Not EjeY Then
                        Get_Index_Coord = 0
                    Else
                        Get_Index_Coord = 1
                    End If
                    Last_Index_Vertex = -1
                    Index_MV = UBound(MV)
                    Dim NewMVertices(0) As Verti
                    Dim i As Integer
                    Dim c As Integer
                    i = Index_MV
                    For c = 0 To Index_MV
                        If Not MV(c).CoordOf(Get_Index_Coord) < MAt(0).CoordOf(Get_Index_Coord) Then
                            Current_Coord = MV(i).CoordOf(Get_Index_Coord)
                            If Current_Coord < MAt(0).CoordOf(Get_Index_Coord) Then
                                Last_Index_Vertex += 1
                                ReDim Preserve NewMVertices(Last_Index_Vertex)
                                NewMVertices(Last_Index_Vertex) = PuntoEnCruce(MV(i), MV(c), MAt(0), MAt(1))
                            End If
                            Last_Index_Vertex += 1
                            ReDim Preserve NewMVertices(Last_Index_Vertex)
                            NewMVertices(Last_Index_Vertex) = New Verti(MV(c).X, MV(c).Y)
                        Else
                            Current_Coord = MV(i).CoordOf(Get_Index_Coord)
                            If Current_Coord > MAt(0).CoordOf(Get_Index_Coord) Then
                                Last_Index_Vertex += 1
                                ReDim Preserve NewMVertices(Last_Index_Vertex)
                                NewMVertices(Last_Index_Vertex) = PuntoEnCruce(MV(i), MV(c), MAt(0), MAt(1))
                            End If
                        End If
                        i = c
                    Next c
                    If Last_Index_Vertex >= 0 Then
                        Return NewMVertices
                    End If
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' A Nothing point is reported as outside.
        ''' </summary>
        Public Overrides Function PointIsInside(ByVal Punto As Verti) As Boolean
            If Not Punto Is Nothing Then
                Return PointIsInsideOf(Punto, CP.GetCopy)
            End If
            Return False
        End Function
        ''' <summary>
        ''' Crossing-number test using a ray from P toward larger X, over every edge from vertex j
        ''' to vertex i. Vueltas counts crossings, while -1 is a separate flag meaning P lies on an
        ''' edge; that flag ends the loop and makes the result True. Area is the cross product of
        ''' the edge ends taken relative to P: its sign tells which side of the edge P is on, and 0
        ''' means P is collinear with the edge.
        ''' </summary>
        Private Function PointIsInsideOf(ByVal P As Verti, ByVal MV As Verti()) As Boolean
            Dim Vueltas As Integer
            Dim Area As Double = 0
            Vueltas = 0
            Dim Result As Boolean
            Dim Change As Boolean
            'INICIALIZING
            Result = False
            If Not MV Is Nothing Then
                If Not P Is Nothing Then
                    Dim i As Integer
                    Dim uboundPoli As Integer
                    Dim j As Integer
                    uboundPoli = UBound(MV)
                    If uboundPoli > 1 Then
                        j = uboundPoli
                        For i = 0 To UBound(MV)
                            Change = False
                            Area = (MV(j).X - P.X) * (MV(i).Y - P.Y)
                            Area -= (MV(i).X - P.X) * (MV(j).Y - P.Y)
                            ' Edges descending from j to i take this branch; ascending and
                            ' horizontal edges take the Else branch, where the roles of the two
                            ' ends are swapped.
                            If MV(j).Y > MV(i).Y Then
                                ' Only an edge whose Y span contains P.Y, ends included, can meet
                                ' the ray.
                                If P.Y >= MV(i).Y AndAlso P.Y <= MV(j).Y Then
                                    If Not Area = 0 Then
                                        ' The upper end never counts, and the lower end i counts
                                        ' only when the next vertex is lower still. So a vertex
                                        ' the outline passes straight through at P.Y adds one
                                        ' crossing, while a local top or bottom adds none.
                                        Select Case P.Y
                                            Case MV(j).Y
                                                Change = False
                                            Case MV(i).Y
                                                ' Vertex 0 follows the last vertex, so for the last
                                                ' index the next vertex is MV(0).
                                                If Not i = uboundPoli Then
                                                    If MV(i + 1).Y < MV(i).Y Then
                                                        Change = True
                                                    Else
                                                        Change = False
                                                    End If
                                                Else
                                                    If MV(0).Y < MV(i).Y Then
                                                        Change = True
                                                    Else
                                                        Change = False
                                                    End If
                                                End If
                                            Case Else
                                                Change = True
                                        End Select
                                    Else
                                        ' P is collinear with the edge and inside its Y span; if
                                        ' its X is also within the edge's X span, P lies on the
                                        ' boundary, and the -1 flag reports that as inside.
                                        If MV(j).X < MV(i).X Then
                                            If P.X >= MV(j).X AndAlso P.X <= MV(i).X Then
                                                Vueltas = -1
                                            Else
                                                Change = False
                                            End If
                                        Else
                                            If P.X >= MV(i).X AndAlso P.X <= MV(j).X Then
                                                Vueltas = -1
                                            Else
                                                Change = False
                                            End If
                                        End If
                                        If Vueltas < 0 Then
                                            Exit For
                                        End If
                                    End If
                                End If
                            Else
                                ' Ascending or horizontal edge, with i as the upper end. A
                                ' horizontal edge at P.Y always gives Area = 0 and goes to the
                                ' boundary check, so it never adds a crossing.
                                If P.Y <= MV(i).Y AndAlso P.Y >= MV(j).Y Then
                                    If Not Area = 0 Then
                                        Select Case P.Y
                                            Case MV(j).Y
                                                Change = False
                                            ' Mirror of the descending case: the upper end i
                                            ' counts only when the next vertex is higher still.
                                            Case MV(i).Y
                                                If Not i = uboundPoli Then
                                                    If MV(i + 1).Y > MV(i).Y Then
                                                        Change = True
                                                    Else
                                                        Change = False
                                                    End If
                                                Else
                                                    If MV(0).Y > MV(i).Y Then
                                                        Change = True
                                                    Else
                                                        Change = False
                                                    End If
                                                End If
                                            Case Else
                                                Change = True
                                        End Select
                                    Else
                                        If MV(j).X < MV(i).X Then
                                            If P.X >= MV(j).X AndAlso P.X <= MV(i).X Then
                                                Vueltas = -1
                                            Else
                                                Change = False
                                            End If
                                        Else
                                            If P.X >= MV(i).X AndAlso P.X <= MV(j).X Then
                                                Vueltas = -1
                                            Else
                                                Change = False
                                            End If
                                        End If
                                        If Vueltas < 0 Then
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                            ' Decides whether the crossing lies on the ray, that is to the right
                            ' of P. If P.X is at or left of the edge's smaller X it does; if P.X
                            ' is right of the larger X it does not. In between, the sign of Area
                            ' together with the edge's direction says whether P is left of the
                            ' edge. Example: edge (0,2) to (2,0) with P=(0.5,1) gives Area = 0.5 -
                            ' 1.5 = -1, which counts for a descending edge.
                            If Change Then
                                If MV(j).X < MV(i).X Then
                                    If P.X <= MV(j).X Then
                                        Change = True
                                    Else
                                        If P.X <= MV(i).X Then
                                            If MV(i).Y < MV(j).Y Then
                                                If Area < 0 Then
                                                    Change = True
                                                Else
                                                    Change = False
                                                End If
                                            Else
                                                If Area > 0 Then
                                                    Change = True
                                                Else
                                                    Change = False
                                                End If
                                            End If
                                        Else
                                            Change = False
                                        End If
                                    End If
                                Else
                                    If P.X <= MV(i).X Then
                                        Change = True
                                    Else
                                        If P.X <= MV(j).X Then
                                            If MV(j).Y < MV(i).Y Then
                                                If Area > 0 Then
                                                    Change = True
                                                Else
                                                    Change = False
                                                End If
                                            Else
                                                If Area < 0 Then
                                                    Change = True
                                                Else
                                                    Change = False
                                                End If
                                            End If
                                        Else
                                            Change = False
                                        End If
                                    End If
                                End If
                            End If
                            If Change Then
                                Vueltas += 1
                            End If
                            j = i
                        Next i
                    End If
                End If
            End If
            ' A negative value means P is on the boundary and counts as inside; zero crossings
            ' means outside; otherwise an odd count means inside.
            Select Case Vueltas
                Case Is < 0
                    Result = True
                Case 0
                    Result = False
                Case Is > 0
                    Result = Not (Vueltas Mod 2 = 0)
            End Select
            Return Result
        End Function
        ''' <summary>
        ''' Unlike the other members, returns CP itself rather than the GetCopy array.
        ''' </summary>
        Public Overrides ReadOnly Property Puntos As OPL.IPuntos
            Get
                Return CP
            End Get
        End Property
        ''' <summary>
        ''' Indexes CP directly, so the valid index range is whatever CP's default property accepts.
        ''' </summary>
        Default Public Overrides ReadOnly Property Punto(ByVal Indice As Integer) As Verti
            Get
                Return CP(Indice)
            End Get
        End Property
        ''' <summary>
        ''' Intersection of the infinite lines through V1-V2 and V3-V4 by the determinant formula;
        ''' no segment range is checked, because the clipping code calls it only for edges with one
        ''' end strictly on the far side of the cut. Parallel lines give a zero denominator and
        ''' return Nothing. Example: V1=(0,0), V2=(2,0), V3=(1,0), V4=(1,2): denominator 4, X
        ''' numerator 4, Y numerator 0, giving (1,0).
        ''' </summary>
        Private Function PuntoEnCruce(ByVal V1 As Verti, ByVal V2 As Verti, ByVal V3 As Verti, ByVal V4 As Verti) As Verti
            Dim dbResults As Double
            'Cuando es 0 (cero) o van en igual sentido el primer y segundo par de vertices
            'o un par es vertical y el otro  horizontal y van en igual sentido.
            dbResults = (V1.X - V2.X) * (V3.Y - V4.Y)
            dbResults -= (V1.Y - V2.Y) * (V3.X - V4.X)

            'Detreminar si se cortan
            If Not dbResults = 0 Then
                Dim AreaTemp_V1_V2 As Double
                Dim AreaTemp_V3_V4 As Double
                Dim TempX As Double
                Dim TempY As Double
                AreaTemp_V1_V2 = V1.X * V2.Y - V1.Y * V2.X
                AreaTemp_V3_V4 = V3.X * V4.Y - V3.Y * V4.X
                ' Intersection point
                TempX = AreaTemp_V1_V2 * (V3.X - V4.X)
                TempX -= (V1.X - V2.X) * AreaTemp_V3_V4
                TempX /= dbResults
                TempY = AreaTemp_V1_V2 * (V3.Y - V4.Y)
                TempY -= (V1.Y - V2.Y) * AreaTemp_V3_V4
                TempY /= dbResults
                Return New Verti(TempX, TempY)
            End If
            Return Nothing
        End Function
    End Class
    ''' <summary>
    ''' Z component of the 2D cross product V1 x V2, positive when V2 lies counterclockwise from V1;
    ''' (1,0) and (0,1) give 1.
    ''' </summary>
    Private Function Determinante(ByVal V1 As Verti, ByVal V2 As Verti) As Double
        Dim Det As Double = 0
        Det = V1.X * V2.Y
        Det -= V1.Y * V2.X
        Return Det
    End Function
#Region "Funciones de Control"
    ''' <summary>
    ''' Reports whether the closed outline crosses itself and treats Nothing as complex. Each edge
    ''' from z to i is tested against the edges from j to zi, for zi from the last index down to i.
    ''' A pair is skipped when the start points z and j, or the end points i and zi, coincide,
    ''' because Intersectan counts a shared endpoint as a crossing and adjacent edges always share
    ''' one. The search stops at the first crossing; fewer than three vertices gives False.
    ''' </summary>
    Public Function EsComplejo(ByVal MV As Verti()) As Boolean
        Dim Complejo As Boolean = False
        Dim ubMVertices As Integer
        Dim i, j, z, zi As Integer
        If Not MV Is Nothing Then
            ubMVertices = UBound(MV)
        Else
            Complejo = True
            ubMVertices = -1
        End If
        If ubMVertices > 1 Then
            ' z trails i, so (z, i) walks every edge, starting with the closing edge from the last
            ' vertex to vertex 0.
            z = ubMVertices
            For i = 0 To ubMVertices
                j = ubMVertices
                ' Walks edges backward from (last, last-1) down to (i+1, i); when i is the last
                ' index the loop runs zero times.
                For zi = ubMVertices - 1 To i Step -1
                    If Not (MV(z).X = MV(j).X AndAlso MV(z).Y = MV(j).Y) Then
                        If Not (MV(i).X = MV(zi).X AndAlso MV(i).Y = MV(zi).Y) Then
                            Complejo = Intersectan(MV(z), MV(i), MV(j), MV(zi))
                            If Complejo Then
                                Exit For
                            End If
                        End If
                    End If
                    j = zi
                Next zi
                If Complejo Then
                    Exit For
                End If
                z = i
            Next i
        End If
        Return Complejo
    End Function
    ''' <summary>
    ''' Same test for a coordinate array with X in row 0 and Y in row 1; an array without exactly
    ''' two rows is reported as complex.
    ''' </summary>
    Public Function EsComplejo(ByVal MV(,) As Double) As Boolean
        Dim Complejo As Boolean = False
        Dim ubMVertices As Integer
        Dim i, j, z, zi As Integer
        If Not MV Is Nothing Then
            If UBound(MV, 1) = 1 Then
                ubMVertices = UBound(MV, 2)
            Else
                Complejo = True
                ubMVertices = -1
            End If
        Else
            Complejo = True
            ubMVertices = -1
        End If
        If ubMVertices > 1 Then
            z = ubMVertices
            For i = 0 To ubMVertices
                j = ubMVertices
                For zi = ubMVertices - 1 To i Step -1
                    If Not (MV(0, z) = MV(0, j) AndAlso MV(1, z) = MV(1, j)) Then
                        If Not (MV(0, i) = MV(0, zi) AndAlso MV(1, i) = MV(1, zi)) Then
                            Complejo = Intersectan(MV(0, z), MV(1, z), MV(0, i), MV(1, i), MV(0, j), MV(1, j), MV(0, zi), MV(1, zi))
                            If Complejo Then
                                Exit For
                            End If
                        End If
                    End If
                    j = zi
                Next zi
                If Complejo Then
                    Exit For
                End If
                z = i
            Next i
        End If
        Return Complejo
    End Function
    ''' <summary>
    ''' Returns a Producto only for a two-row array with at least three columns whose outline does
    ''' not cross itself. Any other input, or any exception thrown while checking or constructing,
    ''' yields Nothing.
    ''' </summary>
    Public Function GetPoligono(ByVal MV As Double(,)) As OPL
        Dim PoliTemp As OPL = Nothing
        If Not MV Is Nothing Then
            If UBound(MV, 1) = 1 Then
                If UBound(MV, 2) > 1 Then
                    Try
                        If Not EsComplejo(MV) Then
                            PoliTemp = New Producto(MV)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
        Return PoliTemp
    End Function
    ''' <summary>
    ''' Same rules for a Verti array: at least three vertices and no self-crossing, otherwise
    ''' Nothing, with exceptions swallowed into Nothing.
    ''' </summary>
    Public Function GetPoligono(ByVal MV As Verti()) As OPL
        Dim PoliTemp As OPL = Nothing
        If Not MV Is Nothing Then
            If UBound(MV) > 1 Then
                Try
                    If Not EsComplejo(MV) Then
                        PoliTemp = New Producto(MV)
                    End If
                Catch ex As Exception
                End Try

            End If
        End If
        Return PoliTemp
    End Function
    ''' <summary>
    ''' Segment test for (X1,Y1)-(X2,Y2) against (X3,Y3)-(X4,Y4): finds where the two lines meet, as
    ''' PuntoEnCruce does, and returns True only when that point lies within both segments' X and Y
    ''' ranges, ends included, so touching at an endpoint counts. Parallel or collinear segments
    ''' give a zero denominator and return False.
    ''' </summary>
    Private Function Intersectan(ByVal X1 As Double, _
                                 ByVal Y1 As Double, _
                                 ByVal X2 As Double, _
                                 ByVal Y2 As Double, _
                                 ByVal X3 As Double, _
                                 ByVal Y3 As Double, _
                                 ByVal X4 As Double, _
                                 ByVal Y4 As Double) _
                                                    As Boolean
        Dim Intersecan As Boolean = False
        Dim dbResults As Double
        'Cuando es 0 (cero) o van en igual sentido el primer y segundo par de vertices
        'o un par es vertical y el otro  horizontal y van en igual sentido.
        dbResults = (X1 - X2) * (Y3 - Y4)
        dbResults -= (Y1 - Y2) * (X3 - X4)

        'Detreminar si se cortan
        'Dentro de los rangos
        If Not dbResults = 0 Then
            Dim AreaTemp_V1_V2 As Double
            Dim AreaTemp_V3_V4 As Double
            Dim TempX As Double
            Dim TempY As Double
            AreaTemp_V1_V2 = X1 * Y2 - Y1 * X2
            AreaTemp_V3_V4 = X3 * Y4 - Y3 * X4
            ' Intersection X
            TempX = AreaTemp_V1_V2 * (X3 - X4)
            TempX -= (X1 - X2) * AreaTemp_V3_V4
            TempX /= dbResults
            ' Both X and Y ranges are needed: for a vertical segment the X range is a single
            ' value, and the X check alone would pass for any Y on the line.
            If PointInRange(TempX, X1, X2) Then
                If PointInRange(TempX, X3, X4) Then
                    ' Intersection Y
                    TempY = AreaTemp_V1_V2 * (Y3 - Y4)
                    TempY -= (Y1 - Y2) * AreaTemp_V3_V4
                    TempY /= dbResults
                    If PointInRange(TempY, Y1, Y2) Then
                        If PointInRange(TempY, Y3, Y4) Then
                            Intersecan = True
                        End If
                    End If
                End If
            End If
        End If
        Return Intersecan
    End Function
    ''' <summary>
    ''' Verti overload of the same segment test, used by the Verti version of EsComplejo.
    ''' </summary>
    Private Function Intersectan(ByVal V1 As Verti, ByVal V2 As Verti, ByVal V3 As Verti, ByVal V4 As Verti) As Boolean
        Dim Intersecan As Boolean = False
        Dim dbResults As Double
        'Cuando es 0 (cero) o van en igual sentido el primer y segundo par de vertices
        'o un par es vertical y el otro  horizontal y van en igual sentido.
        dbResults = (V1.X - V2.X) * (V3.Y - V4.Y)
        dbResults -= (V1.Y - V2.Y) * (V3.X - V4.X)

        'Detreminar si se cortan
        'Dentro de los rangos
        If Not dbResults = 0 Then
            Dim AreaTemp_V1_V2 As Double
            Dim AreaTemp_V3_V4 As Double
            Dim TempX As Double
            Dim TempY As Double
            AreaTemp_V1_V2 = V1.X * V2.Y - V1.Y * V2.X
            AreaTemp_V3_V4 = V3.X * V4.Y - V3.Y * V4.X
            ' Intersection X
            TempX = AreaTemp_V1_V2 * (V3.X - V4.X)
            TempX -= (V1.X - V2.X) * AreaTemp_V3_V4
            TempX /= dbResults
            If PointInRange(TempX, V1.X, V2.X) Then
                If PointInRange(TempX, V3.X, V4.X) Then
                    ' Intersection Y
                    TempY = AreaTemp_V1_V2 * (V3.Y - V4.Y)
                    TempY -= (V1.Y - V2.Y) * AreaTemp_V3_V4
                    TempY /= dbResults
                    If PointInRange(TempY, V1.Y, V2.Y) Then
                        If PointInRange(TempY, V3.Y, V4.Y) Then
                            Intersecan = True
                        End If
                    End If
                End If
            End If
        End If
        Return Intersecan
    End Function
    ''' <summary>
    ''' Inclusive range test that accepts the bounds in either order; P=1 is in range for both (2,0)
    ''' and (0,2).
    ''' </summary>
    Private Function PointInRange(ByVal P As Double, ByVal X1 As Double, ByVal X2 As Double) As Boolean
        Dim EnRango As Boolean = False
        If X1 > X2 Then
            If P <= X1 AndAlso P >= X2 Then
                EnRango = True
            End If
        Else
            If P <= X2 AndAlso P >= X1 Then
                EnRango = True
            End If
        End If
        Return EnRango
    End Function
#End Region

End Class
