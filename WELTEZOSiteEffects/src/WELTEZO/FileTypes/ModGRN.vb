Imports System.IO
Imports System.Globalization
Imports Crisis.Geometry

Namespace Global.WELTEZO.FileTypes
''' <summary>
''' Extent of a grid of Nx × Ny nodes; node 1 lies on Xlo (Ylo) and node Nx (Ny) on Xhi (Yhi).
''' </summary>
Public Class GridHeader
    Public Nx As Integer
    Public Ny As Integer
    Public Xlo As Double
    Public Xhi As Double
    Public Ylo As Double
    Public Yhi As Double

    Public ReadOnly Property Dx() As Double
        Get
            Return (Xhi - Xlo) / (Nx - 1)
        End Get
    End Property

    Public ReadOnly Property Dy() As Double
        Get
            Return (Yhi - Ylo) / (Ny - 1)
        End Get
    End Property

    Public Function InsideGrid(ByVal P As PointType) As Boolean
        Return P.X >= Xlo AndAlso P.X <= Xhi AndAlso P.Y >= Ylo AndAlso P.Y <= Yhi
    End Function
End Class

''' <summary>
''' A grid of Z values over Nx × Ny nodes, indexed from 1. Row and column 0 stay 0, so the node
''' (0, 0) that SacaIndices gives outside the grid reads as Z = 0.
''' </summary>
Public Class ModGRN
    Private mvarHeader As New GridHeader
    Private mvarZ(0, 0) As Double

    ''' <summary>
    ''' The kind of variable is not kept: nothing here depends on it.
    ''' </summary>
    Public Sub New(ByVal tipo As Enumeraciones.TipoVariable)
    End Sub

    ''' <summary>
    ''' An empty grid of nx × ny nodes (all Z = 0). zlo and zhi, the Z range of the header, are
    ''' not kept.
    ''' </summary>
    Public Sub New(ByVal tipo As Enumeraciones.TipoVariable, ByVal nx As Integer, ByVal ny As Integer, _
                   ByVal xlo As Double, ByVal xhi As Double, ByVal ylo As Double, ByVal yhi As Double, _
                   ByVal zlo As Double, ByVal zhi As Double)
        Dimensiona(nx, ny, xlo, xhi, ylo, yhi)
    End Sub

    Private Sub Dimensiona(ByVal nx As Integer, ByVal ny As Integer, ByVal xlo As Double, ByVal xhi As Double, ByVal ylo As Double, ByVal yhi As Double)
        mvarHeader = New GridHeader With {.Nx = nx, .Ny = ny, .Xlo = xlo, .Xhi = xhi, .Ylo = ylo, .Yhi = yhi}
        ReDim mvarZ(nx, ny)
    End Sub

    ''' <summary>
    ''' Reads a Surfer ASCII grid: "DSAA", then Nx Ny, Xlo Xhi, Ylo Yhi, Zlo Zhi, then the Z values
    ''' row by row from Ylo to Yhi, X varying fastest. Returns "" when read, else the error.
    ''' </summary>
    Public Function ReadGRNFromFile(ByVal archivo As String, Optional ByVal version As VersionesGRNSoportadas = VersionesGRNSoportadas.Auto) As String
        Try
            Dim w() As String = File.ReadAllText(archivo).Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            If w(0) <> "DSAA" Then Return "El archivo " & archivo & " no es una malla DSAA"
            Dim n As Integer = 8 ' w(7), w(8): Zlo Zhi, not kept
            Dimensiona(CInt(w(1)), CInt(w(2)), Lee(w(3)), Lee(w(4)), Lee(w(5)), Lee(w(6)))
            For iy As Integer = 1 To Ny
                For ix As Integer = 1 To Nx
                    n += 1
                    mvarZ(ix, iy) = Lee(w(n))
                Next
            Next
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Private Shared Function Lee(ByVal s As String) As Double
        Return Double.Parse(s, CultureInfo.InvariantCulture)
    End Function

    Public Sub Clear()
        Dimensiona(0, 0, 0, 0, 0, 0)
    End Sub

    Public Function GetZ(ByVal ix As Integer, ByVal iy As Integer) As Double
        Return mvarZ(ix, iy)
    End Function

    Public Sub SetZValue(ByVal ix As Integer, ByVal iy As Integer, ByVal z As Double)
        mvarZ(ix, iy) = z
    End Sub

    ''' <summary>
    ''' The 1-based node of P: the nearest one for ZOrderNeighbor, else the lower-left node of the
    ''' cell holding P. (0, 0) when P is outside the grid.
    ''' </summary>
    Public Function SacaIndices(ByVal P As PointType, ByVal tipo As TipoInterpolacion) As Point
        If Not InsideGrid(P) Then Return New Point(0, 0)
        Dim fx As Double = (P.X - Xlo) / mvarHeader.Dx
        Dim fy As Double = (P.Y - Ylo) / mvarHeader.Dy
        If tipo = TipoInterpolacion.ZOrderNeighbor Then Return New Point(CInt(Math.Round(fx)) + 1, CInt(Math.Round(fy)) + 1)
        Return New Point(Math.Min(CInt(Math.Floor(fx)), Nx - 2) + 1, Math.Min(CInt(Math.Floor(fy)), Ny - 2) + 1)
    End Function

    ''' <summary>
    ''' Z at P by the given interpolation; 0 outside the grid.
    ''' </summary>
    Public Function GetZValue(ByVal P As PointType, ByVal tipo As TipoInterpolacion) As Double
        Dim n As Point = SacaIndices(P, tipo)
        If tipo = TipoInterpolacion.ZOrderNeighbor OrElse n.X = 0 Then Return mvarZ(n.X, n.Y)
        Dim u As Double = (P.X - Xlo) / mvarHeader.Dx - (n.X - 1)
        Dim v As Double = (P.Y - Ylo) / mvarHeader.Dy - (n.Y - 1)
        Dim z() As Double = {mvarZ(n.X, n.Y), mvarZ(n.X + 1, n.Y), mvarZ(n.X, n.Y + 1), mvarZ(n.X + 1, n.Y + 1)}
        Dim enLog As Boolean = (tipo = TipoInterpolacion.Log10ZLinXY)
        If enLog Then
            For i As Integer = 0 To 3
                z(i) = Math.Log10(z(i))
            Next
        End If
        Dim r As Double = (1 - u) * (1 - v) * z(0) + u * (1 - v) * z(1) + (1 - u) * v * z(2) + u * v * z(3)
        Return If(enLog, 10 ^ r, r)
    End Function

    Public Function InsideGrid(ByVal P As PointType) As Boolean
        Return mvarHeader.InsideGrid(P)
    End Function

    Public ReadOnly Property MyGridHeader() As GridHeader
        Get
            Return mvarHeader
        End Get
    End Property

    Public ReadOnly Property Nx() As Integer
        Get
            Return mvarHeader.Nx
        End Get
    End Property

    Public ReadOnly Property Ny() As Integer
        Get
            Return mvarHeader.Ny
        End Get
    End Property

    Public ReadOnly Property Xlo() As Double
        Get
            Return mvarHeader.Xlo
        End Get
    End Property

    Public ReadOnly Property Xhi() As Double
        Get
            Return mvarHeader.Xhi
        End Get
    End Property

    Public ReadOnly Property Ylo() As Double
        Get
            Return mvarHeader.Ylo
        End Get
    End Property

    Public ReadOnly Property Yhi() As Double
        Get
            Return mvarHeader.Yhi
        End Get
    End Property
End Class
End Namespace
