''' <summary>
''' Declares an abstract planar shape built from Verti points. Derived classes supply area,
''' centroid, point-in-shape tests and cuts along one or two coordinates, using the X axis by
''' default or the Y axis when EjeY is set. The nested IPuntos keeps the shape's own copy of its
''' vertex list and answers bounding queries over it. Verti stores one X/Y pair, and the bounds code
''' reads it by axis index through CoordOf, with 0 for X and 1 for Y.
''' </summary>
Public MustInherit Class OPL

    Public MustOverride Function AreaAt(ByVal At1 As Double, Optional ByVal EjeY As Boolean = False, Optional ByVal ToDown As Boolean = False) As Double

    Public MustOverride Function AreaAt(ByVal At1 As Double, ByVal At2 As Double, Optional ByVal EjeY As Boolean = False) As Double


    Public MustOverride ReadOnly Property Area() As Double

    Public MustOverride ReadOnly Property Baricentro() As Verti

    Public MustOverride Function CutAt(ByVal At1 As Double, Optional EjeY As Boolean = False, Optional CutToDown As Boolean = False) As Verti()

    Public MustOverride Function CutAt(ByVal At1 As Double, ByVal At2 As Double, Optional EjeY As Boolean = False) As Verti()

    Public MustOverride Function PointIsInside(ByVal Punto As Verti) As Boolean

    ''' <summary>
    ''' Puntos exposes the whole vertex list as an IPuntos, while the default Punto property lets
    ''' callers index the shape directly.
    ''' </summary>
    Public MustOverride ReadOnly Property Puntos() As IPuntos
    Default Public MustOverride ReadOnly Property Punto(ByVal Indice As Integer) As Verti


    Public Class IPuntos
        Private MP() As Verti = Nothing

        Public Sub New(ByVal MVector() As Verti)
            ' Nothing or an empty array leaves MP as Nothing, which Count and GetUpperBound both
            ' report as -1.
            If MVector Is Nothing OrElse UBound(MVector) < 0 Then Exit Sub
            ReDim MP(UBound(MVector))
            For C As Integer = 0 To UBound(MVector)
                ' Each vertex is rebuilt as a new Verti, so the list holds its own objects rather
                ' than the caller's.
                MP(C) = New Verti(MVector(C).X, MVector(C).Y)
            Next
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                ' An unfilled list reports -1 rather than 0, so callers must test against -1.
                If MP IsNot Nothing Then Return MP.Length Else Return -1
            End Get
        End Property

        Public Function GetCopy() As Verti()
            Return MP
        End Function

        Public Function GetUpperBound() As Integer
            If MP IsNot Nothing Then Return UBound(MP) Else Return -1
        End Function

        Default Public ReadOnly Property Point(ByVal Indice As Integer) As Verti
            Get
                ' An index outside 0 to UBound, or a list that was never filled, lands in the
                ' Catch.
                Try
                    Return MP(Indice)
                Catch ex As Exception
                    ' Si ocurre alguna falla, retornamos Nothing
                    Return Nothing
                End Try
            End Get
        End Property

        Public ReadOnly Property Rango() As Verti()
            Get
                Return RangoOf(MP)
            End Get
        End Property

        ''' <summary>
        ''' Entry 0 collects the smallest X and smallest Y, and entry 1 the largest X and largest Y,
        ''' with each axis tracked separately, so a corner need not be an input point. For (2,5),
        ''' (1,7), (3,0), entry 0 moves to (1,5) and then (1,0), while entry 1 moves to (2,7) and
        ''' then (3,7).
        ''' </summary>
        Public Function RangoOf(ByVal MV As Verti()) As Verti()
            Dim MResult(1) As Verti
            ' With fewer than two points the scan is skipped and both entries stay Nothing.
            If MV IsNot Nothing AndAlso UBound(MV) > 0 Then
                MResult(0) = New Verti(MV(0).X, MV(0).Y)
                MResult(1) = New Verti(MV(0).X, MV(0).Y)
                For C As Integer = 1 To UBound(MV)
                    ' Verti has no setters, so each update builds a new one that keeps the
                    ' unchanged coordinate.
                    If MV(C).X < MResult(0).X Then
                        If MV(C).Y < MResult(0).Y Then
                            MResult(0) = New Verti(MV(C).X, MV(C).Y)
                        Else
                            MResult(0) = New Verti(MV(C).X, MResult(0).Y)
                        End If

                    ElseIf MV(C).Y < MResult(0).Y Then
                        MResult(0) = New Verti(MResult(0).X, MV(C).Y)

                    End If
                    If MV(C).X > MResult(1).X Then
                        If MV(C).Y > MResult(1).Y Then
                            MResult(1) = New Verti(MV(C).X, MV(C).Y)
                        Else
                            MResult(1) = New Verti(MV(C).X, MResult(1).Y)
                        End If

                    ElseIf MV(C).Y > MResult(1).Y Then
                        MResult(1) = New Verti(MResult(1).X, MV(C).Y)

                    End If
                Next
            End If
            Return MResult
        End Function

        Public ReadOnly Property XYMax(Optional ByVal EjeY As Boolean = False) As Double
            Get
                Dim Eje As Integer
                ' The flag maps to CoordOf's index: 0 for X and 1 for Y.
                If EjeY = False Then Eje = 0 Else Eje = 1
                ' Seeding from the first point requires the list to hold at least one point.
                Dim DMax As Double = MP(0).CoordOf(Eje)
                For C As Integer = 1 To UBound(MP)
                    If MP(C).CoordOf(Eje) > DMax Then
                        DMax = MP(C).CoordOf(Eje)
                    End If
                Next
                Return DMax
            End Get
        End Property

        Public ReadOnly Property XYMin(Optional ByVal EjeY As Boolean = False) As Double
            Get
                Dim Eje As Integer
                If EjeY = False Then Eje = 0 Else Eje = 1
                Dim DMin As Double = MP(0).CoordOf(Eje)
                For C As Integer = 1 To UBound(MP)
                    If MP(C).CoordOf(Eje) < DMin Then DMin = MP(C).CoordOf(Eje)
                Next
                Return DMin
            End Get
        End Property

        ''' <summary>
        ''' Both bounds come from a single pass: element 0 is the minimum and element 1 the maximum
        ''' along the chosen axis.
        ''' </summary>
        Public ReadOnly Property XYRango(Optional ByVal EjeY As Boolean = False) As Double()
            Get
                Dim Eje As Integer
                If EjeY = False Then Eje = 0 Else Eje = 1
                Dim DRango(1) As Double
                DRango(0) = MP(0).CoordOf(Eje)
                DRango(1) = MP(0).CoordOf(Eje)
                For C As Integer = 1 To UBound(MP)
                    If MP(C).CoordOf(Eje) < DRango(0) Then DRango(0) = MP(C).CoordOf(Eje)
                    If MP(C).CoordOf(Eje) > DRango(1) Then DRango(1) = MP(C).CoordOf(Eje)
                Next
                Return DRango
            End Get
        End Property

    End Class

End Class


Public Class Verti

    ''' <summary>
    ''' Both coordinates share one two-slot array indexed by the Eje values, so the named properties
    ''' and the by-axis lookups read the same storage.
    ''' </summary>
    Private MEje(1) As Double
    Private Enum Eje As Integer
        X = 0
        Y = 1
    End Enum

    Public Sub New(ByVal Xval As Double, ByVal Yval As Double)
        MEje(0) = Xval : MEje(1) = Yval
    End Sub

    Public Function CoordOf(ByVal EnEje As Integer) As Double
        Try
            ' The cast does not check the range, so any index other than 0 or 1 fails on the array
            ' access and returns 0.
            Return MEje(CType(EnEje, Eje))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function CoordOf(ByVal EnEje As String) As Double
        Try
            ' Accepts the names "X" and "Y" or their numeric text; any other string makes Parse
            ' throw, and the method returns 0.
            Return MEje(CType(CInt(System.Enum.Parse(GetType(Eje), EnEje)), Eje))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function EjeName(ByVal Indice As Integer) As String
        Try
            ' An undefined value does not throw here: EjeName(5) gives the text "5".
            Return CType(Indice, Eje).ToString
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public ReadOnly Property X() As Double
        Get
            Return MEje(Eje.X)
        End Get
    End Property

    Public ReadOnly Property Y() As Double
        Get
            Return MEje(Eje.Y)
        End Get
    End Property

End Class
