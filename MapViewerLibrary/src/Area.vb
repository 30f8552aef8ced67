' Represents a geographic area read from a tab-separated text file and draws it as a polygon
' bitmap. Setting DataFileName or ResourceFolder runs Load_Area. Load_Area succeeds only once both
' are set and the file exists. It reads the header and points, tracks the bounding corners, builds
' the polygon through OPL.Fabrica, sets AllGood and raises AreaLoaded. Load_Image then projects
' the polygon to pixels with caller-supplied delegates, placing it relative to the top-left
' corner, and draws it into MapaImage, filled when Selected.
Imports OPL
Imports System.IO
Imports System.ComponentModel
Imports DrawerLibrary
Imports System.Math

<Serializable, TypeConverter(GetType(AreaEditor))>
Public Class Area
    Public Event AreaLoaded As EventHandler

    Private Area_Pol As OPL.OPL
    Public Sub New()
    End Sub
    Public Sub New(ByVal fileName As String)
        ' The folder is still unset at this point, so this load fails and AllGood stays False
        ' until ResourceFolder is assigned.
        DataFileName = fileName
    End Sub

    Private AllGood_Flag As Boolean
    Public Property AllGood As Boolean
        Get
            Return AllGood_Flag
        End Get
        Private Set(value As Boolean)
            AllGood_Flag = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property AreaPol As OPL.OPL
        Get
            ' Callers get the polygon only while the last load succeeded, even if an older polygon
            ' is still held.
            If AllGood Then Return Area_Pol
            Return Nothing
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BackColor As Color
        Get
            ' Constant green used to fill the polygon when the area is selected.
            Return Color.FromArgb(37, 125, 0)
        End Get
    End Property
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property ID As Int32
        Get
            Return _id
        End Get
    End Property

    Private _fileName As String
    <System.ComponentModel.Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property DataFileName As String
        Get
            Return _fileName
        End Get
        Set(value As String)
            _fileName = value
            ' Every assignment reloads the file, replacing name, id, corners and polygon on
            ' success.
            Load_Area()
        End Set
    End Property

    Private _pathName As String

    Private _MapaImage As Bitmap
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property MapaImage As Bitmap
        Get
            Return _MapaImage
        End Get
    End Property

    Private _maxSupIzq As Coordenada
    <Browsable(False)>
    Public ReadOnly Property SupIzq As Coordenada
        Get
            Return _maxSupIzq
        End Get
    End Property
    Private _minInfDer As Coordenada
    <Browsable(False)>
    Public ReadOnly Property InfDer As Coordenada
        Get
            Return _minInfDer
        End Get
    End Property

    Private _name As String
    Private _id As Int32

    Private _isSelected As Boolean
    <System.ComponentModel.Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Selected As Boolean
        Get
            Return _isSelected
        End Get
        Set(value As Boolean)
            _isSelected = value
        End Set
    End Property

    Private Sub Load_Area()
        ' In Visual Basic, a string compared to Nothing also matches an empty string, so both
        ' values must be non-empty.
        Dim MustBeGood As Boolean = Not ResourceFolder = Nothing And Not DataFileName = Nothing
        Dim Path As String = Nothing
        If MustBeGood Then
            ' The folder and file name are joined with a backslash, so the folder should not end
            ' with one.
            Path = ResourceFolder + "\" + DataFileName
            MustBeGood = File.Exists(Path)
        End If
        Dim F As Integer
        Dim Fabrica As OPL.Fabrica
        Dim filas() As String
        Dim Datos(0, 0) As Double
        If MustBeGood Then
            Using reader As New StreamReader(Path)
                ' Header line: name, id and point count separated by tabs; a short or unparsable
                ' header clears MustBeGood.
                Dim Linea As String = reader.ReadLine()
                filas = Split(Linea, vbTab)
                Try
                    _name = filas(0)
                Catch ex As Exception
                    MustBeGood = False
                End Try
                If MustBeGood Then
                    Try
                        _id = CInt(filas(1))
                    Catch ex As Exception
                        MustBeGood = False
                    End Try
                End If
                If MustBeGood Then
                    Try
                        ' F is the last point index, so F > 1 needs at least three points; a count
                        ' of 4 gives F = 3 and reads indices 0 to 3.
                        F = CInt(filas(2)) - 1
                        MustBeGood = F > 1
                        ' The line after the header is read and discarded before the point lines.
                        Linea = reader.ReadLine()
                    Catch ex As Exception
                        MustBeGood = False
                    End Try
                End If
                If MustBeGood Then
                    ' Row 0 holds the first column of each point line (longitude), row 1 the
                    ' second (latitude).
                    ReDim Datos(1, F)
                    Dim OK As Int32 = 0
                    Try
                        For i As Integer = 0 To F
                            Linea = reader.ReadLine()
                            filas = Split(Linea, vbTab)
                            ' A missing or non-numeric line throws here and the catch clears
                            ' MustBeGood.
                            Datos(0, i) = CDbl(filas(0))
                            Datos(1, i) = CDbl(filas(1))
                            OK += 1
                            ' SupIzq keeps the largest latitude and smallest longitude, InfDer the
                            ' smallest latitude and largest longitude. The first point sets all four.
                            If i = 0 OrElse _maxSupIzq.Latitud < Datos(1, i) Then
                                _maxSupIzq.Latitud = Datos(1, i)
                                If i = 0 Then _minInfDer.Latitud = Datos(1, i)
                            Else
                                If _minInfDer.Latitud > Datos(1, i) Then _minInfDer.Latitud = Datos(1, i)
                            End If
                            If i = 0 OrElse _maxSupIzq.Longitud > Datos(0, i) Then
                                _maxSupIzq.Longitud = Datos(0, i)
                                If i = 0 Then _minInfDer.Longitud = Datos(0, i)
                            Else
                                If _minInfDer.Longitud < Datos(0, i) Then _minInfDer.Longitud = Datos(0, i)
                            End If
                        Next
                    Catch ex As Exception
                        MustBeGood = False
                    End Try
                End If
            End Using
        End If
        ' AllGood must be True before the polygon check, because AreaPol returns Nothing while it
        ' is False.
        AllGood = MustBeGood
        If MustBeGood Then
            Fabrica = New OPL.Fabrica
            Area_Pol = Fabrica.GetPoligono(Datos)
            MustBeGood = AreaPol IsNot Nothing
        End If
        AllGood = MustBeGood
        ' AreaLoaded is raised only after a full success, with Nothing as its event arguments.
        If MustBeGood Then OnAreaLoaded(Nothing)
    End Sub

    ''' <summary>
    ''' Supplies latitude and longitude factors that are passed on to every Coordenada_A_Pixel call.
    ''' </summary>
    Public Delegate Function FactorCordenada_A_Pixel() As Coordenada
    Public Delegate Function Coordenada_A_Pixel(latitud As Double, longitud As Double, factorlat As Double, factorlon As Double) As Point
    Public Sub Load_Image(ByVal FactorCordenadaPixel As FactorCordenada_A_Pixel, ByVal CoordenadaToPixel As Coordenada_A_Pixel, ByVal withSize As Drawing.Size)
        ' Nothing is drawn and MapaImage is left unchanged unless the area loaded.
        If Not AllGood Then Return

        ' The previous bitmap is disposed first, so a failed redraw leaves MapaImage as Nothing.
        RealiseMemory()
        Dim FactorCoordenadaPuntos As Coordenada = FactorCordenadaPixel.Invoke()
        Dim pixelSupIzq, pixelInfDer As Point

        Dim Puntos As OPL.OPL.IPuntos

        ' The projected top-left corner becomes the bitmap origin, and the bottom-right corner
        ' sets the bitmap extent.
        pixelSupIzq = CoordenadaToPixel.Invoke(SupIzq.Latitud, SupIzq.Longitud, FactorCoordenadaPuntos.Latitud, FactorCoordenadaPuntos.Longitud)
        pixelInfDer = CoordenadaToPixel.Invoke(InfDer.Latitud, InfDer.Longitud, FactorCoordenadaPuntos.Latitud, FactorCoordenadaPuntos.Longitud)

        Puntos = AreaPol.Puntos
        Dim F As Integer = Puntos.Count - 1
        Dim listPoints(F) As Drawing.Point
        Dim V As OPL.Verti
        For i As Integer = 0 To F
            V = Puntos.Point(i)
            ' Vertex Y is passed as latitude and X as longitude.
            listPoints(i) = CoordenadaToPixel.Invoke(V.Y, V.X, FactorCoordenadaPuntos.Latitud, FactorCoordenadaPuntos.Longitud)
            ' Shifting by the top-left pixel moves the polygon so that corner lands at (0,0).
            listPoints(i).X -= pixelSupIzq.X
            listPoints(i).Y -= pixelSupIzq.Y
            V = Nothing
        Next i
        Puntos = Nothing
        If listPoints IsNot Nothing Then
            Try
                ' Width is the lesser of the corner span and the requested width plus the top-left
                ' X offset. Example: corners at X -50 and 249 give 300; requested 200 gives 200 +
                ' 50 = 250, so 250 is used.
                withSize.Width = Min(pixelInfDer.X - pixelSupIzq.X + 1, withSize.Width + Abs(pixelSupIzq.X))
                withSize.Height = Min(pixelInfDer.Y - pixelSupIzq.Y + 1, withSize.Height + Abs(pixelSupIzq.Y))
                ' A zero or negative size makes the Bitmap constructor throw, which the catch
                ' handles.
                _MapaImage = New Bitmap(withSize.Width, withSize.Height)
                If _isSelected Then
                    Using Brocha As New SolidBrush(Me.BackColor)
                        Drawer.PaintPolygon(_MapaImage, listPoints, Brocha)
                    End Using
                End If
                ' The black outline is drawn whether or not the area is selected, on top of any
                ' fill.
                Drawer.DrawMatrix(_MapaImage, listPoints, True, True, Pens.Black)
            Catch ex As Exception
                ' Any drawing failure disposes the partial bitmap and leaves MapaImage as Nothing.
                RealiseMemory()
            End Try
        End If
    End Sub

    Public Sub RealiseMemory()
        ' Clearing the field after disposing lets this be called repeatedly and lets MapaImage
        ' report Nothing.
        If _MapaImage IsNot Nothing Then _MapaImage.Dispose() : _MapaImage = Nothing
    End Sub

    <System.ComponentModel.Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ResourceFolder As String
        Get
            Return _pathName
        End Get
        Set(value As String)
            _pathName = value
            ' Reloads on every change; either property may be set first, since loading succeeds
            ' once both are present.
            Load_Area()
        End Set
    End Property

    Protected Overridable Sub OnAreaLoaded(e As EventArgs)
        RaiseEvent AreaLoaded(Me, e)
    End Sub
End Class
