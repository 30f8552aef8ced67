Imports DrawerLibrary
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.ComponentModel
Imports OperacionLibrary
Imports OPL
Imports System.IO

<DesignerAttribute(GetType(MapViewerDesigner))>
Public Class MapViewer
    Public Event CoordinateMove As EventHandler
    Public Event CoordinateSelected As EventHandler
    Public Event IsolineaSetted As EventHandler

    Private WithEvents MapPicture As SelectablePictureBox
    Private WithEvents MapAxis As Chart

    Sub New() ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Suppresses the size and map-box handlers until both child controls exist. _reAcomoda
            ' makes the first PostPaint align the picture.
            _skipEvents = True
            MyInitializeComponent()
            Me.Controls.Add(MapPicture)
            Me.Controls.Add(MapAxis)
            _reAcomoda = True
            _skipEvents = False
        Catch ex As Exception
            ' Clears the flag on failure so the control is not left with its events suppressed.
            _skipEvents = False
        End Try

    End Sub
#Region "Event Handles"
    Private WithEvents _recuadro As MapRecuadro
    Private MapL As Point
    Private MapSize As Size
    Private _resourceFolder As String
    Private WithEvents _estado As Area
    Private _municipio() As Area
    Private _reAcomoda As Boolean

#End Region

#Region "Private Procedures"
    Private _skipEvents As Boolean
    Private _hooverCord As Coordenada
    Private _allowSelect As Boolean
    Private _selectedCord As SelectedDot
    Private WithEvents _blinkTimer As Timer
    Private _showAllMunicipios As Boolean
    Private _showIsoLineas As Boolean
    Private _isoLinea As IsoLineas

    Private _holdPict As Bitmap

    Private Sub AdjustMapPicture()
        'Al actualizar el MapAxis, Reajusta el MapPicture para cubrir el InnerPlotPosition del MapAxis
        If Not MapAxis Is Nothing Then
            With MapAxis
                .Size = Me.Size

                Try
                    If Not MapPicture Is Nothing Then
                        With .ChartAreas(0)
                            ' A zero-sized chart area means the chart has not laid itself out yet.
                            ' The last good location and size are reused instead, and _reAcomoda
                            ' is set so the next PostPaint tries again.
                            If .Position.Width <> 0 AndAlso .Position.Height <> 0 Then
                                With .InnerPlotPosition
                                    ' Fixes the plot inside the chart area, leaving 6% at the left
                                    ' and 3% at the bottom for the axis labels, so the picture
                                    ' lines up with the axes.
                                    If _reAcomoda Then
                                        .Auto = False
                                        .X = 6
                                        .Y = 0
                                        .Height = 97
                                        .Width = 94
                                    End If
                                End With

                                'asumo que el elemento grafico picture esta en la misma posicion que el chartare  en el Axis
                                Dim cux, cuy, ancho, alto As Double
                                With .Position
                                    cux = .X * MapAxis.Width / 100
                                    cuy = .Y * MapAxis.Height / 100
                                End With

                                'Aki se supone que correjo la posicion del recuadro segun el InnerPlotPosition
                                cux += (.InnerPlotPosition.X * .Position.Width * MapAxis.Width / 10000)
                                ' Position is a percentage of the chart and InnerPlotPosition a
                                ' percentage of Position, hence the division by 10000. With a 500
                                ' px wide chart, Position.X 3, Position.Width 94 and inner X 6,
                                ' cux is 3*500/100 = 15 plus 6*94*500/10000 = 28.2, so 43.2, and
                                ' ancho is 94*94*500/10000 = 441.8.
                                cuy += (.InnerPlotPosition.Y * .Position.Height * MapAxis.Height / 10000)
                                ancho = .InnerPlotPosition.Width * .Position.Width * MapAxis.Width / 10000
                                alto = .InnerPlotPosition.Height * .Position.Height * MapAxis.Height / 10000

                                MapPicture.Location = New Point(cux, cuy)
                                MapPicture.Size = New Size(ancho, alto)
                                ' Kept as the fallback location and size for the next time the
                                ' chart layout is not ready.
                                MapL = MapPicture.Location
                                MapSize = MapPicture.Size
                            Else
                                'El 0, 0 no me agrada
                                'Entonces respeto la posicion inicial del MapPicture
                                MapPicture.Location = MapL
                                MapPicture.Size = MapSize
                                _reAcomoda = True
                            End If
                        End With
                    End If
                Catch ex As Exception
                    'Ignoro el error....
                    MapPicture.Location = MapL
                    MapPicture.Size = MapSize
                    _reAcomoda = True
                End Try
            End With
        End If
    End Sub
    Public Sub CenterMap()
        If Not RecuadroMapa Is Nothing And Not Estado Is Nothing Then
            With Estado
                ' Does nothing until Estado is AllGood.
                If .AllGood Then RecuadroMapa.CenterToCords(.SupIzq, .InfDer)
            End With
        End If
    End Sub
    Private Function CoordenadaToPixel(latitud As Double, longitud As Double) As Point
        'Los factores de conversion suelen ser el limite 
        'superior derecho menos el inferior izquierda divido por
        'el width (para longitud) y el height (paras latitud) del picturbox
        'Factor de longitud y latitud
        Dim Factores As Coordenada = FactorCordenadaPixel()

        Dim px, py As Single
        With RecuadroMapa
            'La latitud incrementa hacia arriba
            'De esta forma la forma inferior derecha queda si y solo si el punto
            'esta mas abajo y mas a la derecha de la forma superior izquierda
            px = (longitud - .SuperiorIzquierda.Longitud) / Factores.Longitud
            py = (latitud - .SuperiorIzquierda.Latitud) / Factores.Latitud
        End With

        CoordenadaToPixel = CastPoint(px, py)
        'el again desplazamiento del recuadro
        'Pero esto se agrega en el metodo que llama a la function
        'esta puede ser utilizada para poner puntos en un pictureboxa
    End Function
    Private Function CoordenadaToPixel(latitud As Double, longitud As Double, factorLat As Double, factorLon As Double) As Point
        'Los factores de conversion suelen ser el limite 
        'superior derecho menos el inferior izquierda divido por
        'el width (para longitud) y el height (paras latitud) del picturbox
        Dim px, py As Single
        With RecuadroMapa
            'La latitud incrementa hacia arriba
            'De esta forma la forma inferior derecha queda si y solo si el punto
            'esta mas abajo y mas a la derecha de la forma superior izquierda
            px = (longitud - .SuperiorIzquierda.Longitud) / factorLon
            ' With factorLon 0.0005 and a left edge of -99.3, longitude -99.2 gives px 200.
            py = (latitud - .SuperiorIzquierda.Latitud) / factorLat
        End With

        CoordenadaToPixel = CastPoint(px, py)
        'el again desplazamiento del recuadro
        'Pero esto se agrega en el metodo que llama a la function
        'esta puede ser utilizada para poner puntos en un pictureboxa
    End Function
    Private Function PixelToCoordenada(punto As Point) As Coordenada
        '________________________
        'este metodo no es tan facil de utilizar como parece
        'pues no serviria  para un picture box trasladado
        'se calcularia las coordenadas en funcion del recuardo y
        'retornaria un puntos que solo servirian para la linea principal 
        Dim factor As Coordenada = FactorCordenadaPixel()

        Dim longitud, latitud As Double
        'como no necesito cambiar el punto solo usare la varible
        With RecuadroMapa
            ' Inverse of CoordenadaToPixel for the same factor, relative to the map box's top-left
            ' corner.
            latitud = (punto.Y * factor.Latitud) + .SuperiorIzquierda.Latitud
            longitud = (punto.X * factor.Longitud) + .SuperiorIzquierda.Longitud
        End With

        Return New Coordenada(latitud, longitud)
    End Function
    Private Function PixelToCoordenada(punto As Point, factor As Coordenada) As Coordenada
        '________________________
        'este metodo no es tan facil de utilizar como parece
        'pues no serviria  para un picture box trasladado
        'se calcularia las coordenadas en funcion del recuardo y
        'retornaria un puntos que solo servirian para la linea principal 

        Dim longitud, latitud As Double
        'como no necesito cambiar el punto solo usare la varible
        With RecuadroMapa
            latitud = (punto.Y * factor.Latitud) + .SuperiorIzquierda.Latitud
            longitud = (punto.X * factor.Longitud) + .SuperiorIzquierda.Longitud
        End With

        Return New Coordenada(latitud, longitud)
    End Function
    Private Sub CruzEnCoord(punto As Coordenada)
        ' Marks the exact pixel of the coordinate with a small cross.
        DrawPointAsCross(MapPicture, CoordenadaToPixel(punto.Latitud, punto.Longitud))
    End Sub
    Private Function FactorCordenadaPixel() As Coordenada
        'Funcion que determina la relacion de coordenadas a pixeleare
        With RecuadroMapa.Delta
            ' Degrees per pixel. A 0.2 degree span over 400 px gives 0.0005.
            Return New Coordenada(.Latitud / MapPicture.Height, .Longitud / MapPicture.Width)
        End With
    End Function
#End Region

#Region "Propiedades New"
    <Browsable(False)>
    Public ReadOnly Property HooverCoord As Coordenada
        Get
            Return _hooverCord
        End Get
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property IsoLinea As IsoLineas
        Get
            Return _isoLinea
        End Get
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property MapaPosition As Point
        Get
            Return MapL
        End Get
        Set(value As Point)
            MapL = value
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property MapaSize As Size
        Get
            Return MapSize
        End Get
        Set(value As Size)
            MapSize = value
        End Set
    End Property
    Public Function MapaToImage() As Bitmap
        'Es el primer punto
        'crea un Bitmap con todo el control representado pensé 
        'Public Sub DrawToBitmap (bitmap As Bitmap, targetBounds As Rectangle) ver esto, pero no me gusta el resutado
        'puede ser el picture un factor

        'Creo una bitmap en blanco que sea el tamaño del MapAxis
        'Al mismo tiempo se extraen el MapPicture
        'se buggea cuando quiero dibujar tooodo el mapa a la ves

        Dim im As Bitmap = Nothing

        Me.SuspendLayout()
        Try
            ' Centering on Estado first makes the export cover the whole region, and it also moves
            ' the on-screen view.
            CenterMap()
            'Elijo en este punto el MapAxis ya que este mantiene
            'Tamaños y proporciones (el MapPicture esta un poco "corrido"
            Using imagenEjes As New Bitmap(MapAxis.Width, MapAxis.Height)
                ' The chart sits at (0,0) in this control, so the picture's Location is also its
                ' offset inside the chart bitmap. The picture is drawn second so it covers the
                ' plot area.
                MapAxis.DrawToBitmap(imagenEjes, MapAxis.ClientRectangle)
                Using imagenMapa As New Bitmap(MapPicture.Width, MapPicture.Height)
                    MapPicture.DrawToBitmap(imagenMapa, MapPicture.ClientRectangle)

                    im = New Bitmap(imagenEjes.Width, imagenEjes.Height)

                    ' Make a Graphics object for the result Bitmap.
                    Using gr As Graphics = Graphics.FromImage(im)
                        'Un metodo medio raro...
                        gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        ' Draw the chart image onto the result.
                        gr.DrawImage(imagenEjes, New Point(0, 0))

                        ' Draw the map picture onto the result.
                        gr.DrawImage(imagenMapa, MapPicture.Location)

                        ' Save the result.
                        gr.Save()

                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Any failure returns Nothing instead of throwing.
            im = Nothing
        End Try
        Me.ResumeLayout()
        Return im
    End Function
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <[ReadOnly](True)>
    Public Overrides Property MinimumSize As Size
        Get
            Return MyBase.MinimumSize
        End Get
        Set(value As Size)
            ' Values under 300 in either dimension are ignored, so the control never gets smaller
            ' than 300x300.
            If value.Height >= 300 AndAlso value.Width >= 300 Then
                MyBase.MinimumSize = value
            End If
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Private Property MoveMap As Boolean
        Get
            Return _MoveMap
        End Get
        Set(value As Boolean)
            ' Setting False always ends a drag by reloading and redrawing, even if no drag was in
            ' progress. The wheel pan, Leave and MouseUp handlers rely on this to refresh the
            ' view.
            _MoveMap = value
            If value Then
                ' Snapshot of the current map, redrawn at an offset while dragging so the map
                ' images are not reloaded on every mouse move.
                If MapPicture.Image IsNot Nothing Then _holdPict = New Bitmap(MapPicture.Image)
                Me.Cursor = Cursors.Hand
            Else
                Me.Cursor = Cursors.Default
                If _holdPict IsNot Nothing Then _holdPict.Dispose() : _holdPict = Nothing
                LoadState()
                PositionChange()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Argument order is top latitude, left longitude, bottom latitude, right longitude.
    ''' </summary>
    Public Sub MoveMapToCoords(lat_superior As Double, lon_izquierda As Double, lat_inferior As Double, lon_derecha As Double)
        If Not RecuadroMapa Is Nothing Then
            RecuadroMapa.CenterToCords(New Coordenada(lat_superior, lon_izquierda), New Coordenada(lat_inferior, lon_derecha))
        End If
    End Sub
    Private Sub MyInitializeComponent()
        Me.SuspendLayout()
        MinimumSize = New Size(300, 300)
        Dim ChartArea1 As New ChartArea()
        With ChartArea1
            .AlignmentOrientation = AreaAlignmentOrientations.All
            With .AxisX
                ' Enable the scale breaks on x axis
                .Enabled = AxisEnabled.True
                .IsLabelAutoFit = False
                .IsStartedFromZero = False
                .LabelAutoFitMaxFontSize = 8
                .LabelStyle.Format = "0.00"
                .MajorGrid.Enabled = False
                .MajorTickMark.Size = 0.5F
            End With
            With .AxisY
                ' Enable the scale breaks on y axis
                .Enabled = AxisEnabled.True
                .IsLabelAutoFit = False
                .LabelAutoFitMaxFontSize = 8
                .LabelStyle.Format = "0.00"
                .LabelStyle.IsEndLabelVisible = False
                .MajorGrid.Enabled = False
                .MajorTickMark.Size = 0.5F
            End With
            .BackColor = System.Drawing.Color.White
            .BorderDashStyle = ChartDashStyle.Solid
            .InnerPlotPosition.Auto = True
            .Name = "ChartArea1"
            With .Position
                .Auto = False
                .X = 3.0!
                .Y = 3.0!
                .Height = 94.0!
                .Width = 94.0!
            End With
        End With
        Dim series1 As New Series()
        With series1
            .ChartArea = ChartArea1.Name
            .ChartType = SeriesChartType.Line
            .Name = "Doomy"
            ' The series exists so the chart draws its axes. Its two points are replaced by the
            ' box corners once the bounds are known.
            .Points.Add(New DataPoint(0.0, 0.0))
            .Points.Add(New DataPoint(1.0, 1.0))
        End With
        MapAxis = New Chart
        With Me.MapAxis
            .ChartAreas.Add(ChartArea1)
            .Series.Add(series1)
            .Location = New Point(0, 0)
            .TabStop = False
        End With

        MapPicture = New SelectablePictureBox
        With MapPicture
            .BorderStyle = BorderStyle.FixedSingle
            ' Temporary location, replaced by AdjustMapPicture after the first chart paint.
            .Location = New Point(CInt(MapAxis.ChartAreas(0).Position.X), CInt(MapAxis.ChartAreas(0).Position.Y))
            .Size = Me.Size
        End With

        Estado = New Area
        Estado.Selected = True
        ReDim _municipio(15)
        For i As Integer = 0 To 15
            _municipio(i) = New Area
            ' Pads to two digits: index 0 gives "Area02.txt" and index 15 gives "Area17.txt".
            _municipio(i).DataFileName = "Area" & StrDup(2 - Len(CStr(i + 2)), "0") & CStr(i + 2) & ".txt"
        Next

        _recuadro = New MapRecuadro
        With _recuadro
            .Tamaño = MapPicture.Size

            'Historia de esto: Las coordenadas que se cargaron en el txt
            'Estan en formato UTM (Unviersal Coordinate System) en metros
            'Aun asi se me ocurrio importar las coordenadas como doubles
            'Y resulto ser exitoso.
            'Lo malo es que no coinciden con los puntos obtenidos por
            'Un GPS
            'Se realizo la conversion entre 
            'la medida de latitud y longitud en pixelez
            'Ok no tiene mucho sentido lo que voy a decir pero el metodo CenterTo
            'no solo centra el punto en el centro de la pantalla 
            'sino que toma en cuenta el Width y Height de la PictureBox
            'para establecer que tan grande es su punto central

            .SuperiorIzquierda = New Coordenada(19.58!, -99.3!)
            .InferiorDerecha = New Coordenada(19.38!, -99.1!)
        End With
        'establece el maximo maximorun
        With Me.MapAxis
            If .Series.Count = 1 Then
                With .Series(0)
                    .Points(0) = New DataPoint(_recuadro.SuperiorIzquierda.Longitud, _recuadro.SuperiorIzquierda.Latitud)
                    .Points(1) = New DataPoint(_recuadro.InferiorDerecha.Longitud, _recuadro.InferiorDerecha.Latitud)
                End With
            End If
            If .ChartAreas.Count = 1 Then
                With .ChartAreas(0)
                    'En este caso la longitud se representa como X
                    With .AxisX
                        .Minimum = _recuadro.SuperiorIzquierda.Longitud
                        .Maximum = _recuadro.InferiorDerecha.Longitud
                        ' Ten axis divisions: from -99.3 to -99.1 gives an interval of 0.02.
                        .Interval = (_recuadro.InferiorDerecha.Longitud - _recuadro.SuperiorIzquierda.Longitud) / 10
                    End With

                    'Parece que el valor maximo pasado en este caso como Y sera interpretado
                    'como el inferior (inicial) en este caso la latitud
                    'La latitud se representa como el eje Y
                    With .AxisY
                        ' Top latitude as the maximum keeps north at the top of the axis.
                        .Maximum = _recuadro.SuperiorIzquierda.Latitud
                        .Minimum = _recuadro.InferiorDerecha.Latitud
                        .Interval = (_recuadro.SuperiorIzquierda.Latitud - _recuadro.InferiorDerecha.Latitud) / 10
                    End With
                End With
            End If
        End With
        Me.ResumeLayout()
    End Sub
    Private Sub PositionChange()
        If Not MapAxis Is Nothing Then
            With MapAxis
                If .Series.Count = 1 Then
                    With .Series(0)
                        .Points(0) = New DataPoint(_recuadro.SuperiorIzquierda.Longitud, _recuadro.SuperiorIzquierda.Latitud)
                        .Points(1) = New DataPoint(_recuadro.InferiorDerecha.Longitud, _recuadro.InferiorDerecha.Latitud)
                    End With
                End If
                If .ChartAreas.Count = 1 Then
                    With .ChartAreas(0)
                        'En este caso la longitud se representa como X
                        With .AxisX
                            .Minimum = _recuadro.SuperiorIzquierda.Longitud
                            .Maximum = _recuadro.InferiorDerecha.Longitud
                            .Interval = (_recuadro.InferiorDerecha.Longitud - _recuadro.SuperiorIzquierda.Longitud) / 10
                        End With

                        'Parece que el valor maximo pasado en este caso como Y sera interpretado
                        'como el inferior (inicial) en este caso la latitud
                        'La latitud se representa como el eje Y
                        With .AxisY
                            .Maximum = _recuadro.SuperiorIzquierda.Latitud
                            .Minimum = _recuadro.InferiorDerecha.Latitud
                            .Interval = (_recuadro.SuperiorIzquierda.Latitud - _recuadro.InferiorDerecha.Latitud) / 10
                        End With
                    End With
                End If
                ' During a drag only the axes follow the box. The map is redrawn once, when
                ' MoveMap becomes False.
                If Not MoveMap Then
                    ShowState()
                End If
            End With
        End If
    End Sub
    Private ReadOnly Property RecuadroMapa As MapRecuadro
        Get
            Return _recuadro
        End Get
    End Property
    Public Sub RePaintMe()
        LoadState()
        ShowState()
    End Sub

    <Browsable(True)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property ResourceFolderName As String
        Get
            Return _resourceFolder
        End Get
        Set(value As String)
            _resourceFolder = value
            SetResourcesFolder(value)
        End Set
    End Property

    <Browsable(True)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public Property Estado As Area
        Get
            Return _estado
        End Get
        Set(value As Area)
            _estado = value
        End Set
    End Property
    <Browsable(True)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property SeleccionHabilitada As Boolean
        Get
            Return _allowSelect
        End Get
        Set(value As Boolean)
            _allowSelect = value
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property SelectedCoordinate As Coordenada
        Get
            ' With no selection the getter falls through and returns the default value of
            ' Coordenada.
            If Not _selectedCord Is Nothing Then
                Return _selectedCord.Punto
            End If
        End Get
    End Property
    Private _MoveMap As Boolean = False

    Public Sub SetIsoLineas(withName As String, posX0Y0 As Coordenada, posX1Y1 As Coordenada, deltaX As Double, deltaY As Double, ByRef MatrixZ As Double(,), Optional startColor As Drawer.HSV = Nothing, Optional endColor As Drawer.HSV = Nothing, Optional InterpolaBilineal As Boolean = True)
        If Not _isoLinea Is Nothing Then
            _isoLinea = Nothing
        End If
        ' Replaces the overlay without drawing it. ShowIsoLineas must be set to show it.
        _isoLinea = New IsoLineas(withName, posX0Y0, posX1Y1, deltaX, deltaY, MatrixZ, startColor, endColor, InterpolaBilineal)

        OnIsoLineaSetted(Nothing)
    End Sub
    Private Function SetSelectedCoordinate(value As Coordenada) As Boolean
        SetSelectedCoordinate = False
        If Not Estado Is Nothing Then
            If Estado.AllGood Then
                'Estado.PointIsInsideArea() pense en este y me parece más lento que el PointIsInside
                If Estado.AreaPol.PointIsInside(New Verti(value.Longitud, value.Latitud)) Then
                    _selectedCord = New SelectedDot(value)

                    ShowState()

                    SetSelectedCoordinate = True
                    OnCoordinateSelected(Nothing)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Argument order is latitude then longitude. Returns True only if the point was accepted,
    ''' which also raises CoordinateSelected.
    ''' </summary>
    Public Function SetSelectedCoordinate(latitud As Double, longitud As Double) As Boolean
        Return SetSelectedCoordinate(New Coordenada(latitud, longitud))
    End Function
    Private Sub SetResourcesFolder(folderName As String)
        'De esta forma obtenemos la raiz de la carpeta
        Dim Root As String = Path.GetDirectoryName(System.Reflection.Assembly.GetAssembly(GetType(MapViewer)).Location)
        If Root.Substring(Root.Length - 1, 1) <> "\" Then
            Root &= "\"
        End If
        Root &= folderName


        ' Applies to Estado and all 16 areas, so it must be set before their data is loaded.
        If Not Estado Is Nothing Then
            Estado.ResourceFolder = Root
        End If
        If Not _municipio Is Nothing Then
            For Each m As Area In _municipio
                m.ResourceFolder = Root
            Next
        End If

    End Sub

    Private Sub ShowState()

        'Despues de mover en la cuarta linea
        'Estado hace falta mover el Rectangulo segun el cambio de mapa
        If Not Estado Is Nothing Then
            Dim PuntoPoint As Point
            With Estado
                If .AllGood Then
                    If .MapaImage Is Nothing Then LoadState()
                    '#Dibujar al estado
                    PuntoPoint = CoordenadaToPixel(.SupIzq.Latitud, .SupIzq.Longitud)
                    Try
                        ' Drawing errors are swallowed, leaving the picture as it was.
                        DrawImageOnPictureBox(MapPicture, .MapaImage, PuntoPoint, False, True)
                        .RealiseMemory()
                    Catch ex As Exception
                    End Try
                End If
            End With

            If Not _selectedCord Is Nothing Then
                With _selectedCord
                    ' Only the Estado reload is switched off here. Area outlines and isolines are
                    ' still reloaded when they are enabled.
                    If .PuntoImagen Is Nothing Then LoadState(False)
                    PuntoPoint = CoordenadaToPixel(.SupIzq.Latitud, .SupIzq.Longitud)

                    Try
                        ' The selected dot is drawn after Estado so it stays on top.
                        DrawImageOnPictureBox(MapPicture, .PuntoImagen, PuntoPoint, True, False)
                        CruzEnCoord(.Punto)
                    Catch ex As Exception
                    End Try
                End With
            End If

        End If
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Browsable(True)>
    Public Property ShowAllMunicipios As Boolean
        Get
            Return _showAllMunicipios
        End Get
        Set(value As Boolean)
            _showAllMunicipios = value
        End Set
    End Property

    ''' <summary>
    ''' Suppresses the size and map-box handlers; pair it with RenableEvents.
    ''' </summary>
    Public Sub DisableEvents()
        _skipEvents = True
    End Sub
    Public Sub RenableEvents()
        _skipEvents = False
        ' Applies any resize that happened while events were off.
        MapViewer_SizeChanged(Nothing, Nothing)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property ShowIsoLineas As Boolean
        Get
            Return _showIsoLineas
        End Get
        Set(value As Boolean)
            ' True is only kept when an isoline set exists and is AllGood. Either way the map is
            ' reloaded and repainted.
            If value Then
                If Not _isoLinea Is Nothing AndAlso _isoLinea.AllGood Then
                    _showIsoLineas = value
                Else
                    _showIsoLineas = False
                End If
            Else
                _showIsoLineas = value
            End If

            RePaintMe()

        End Set
    End Property

    Private Sub StopTimer()
        If Not _blinkTimer Is Nothing Then
            _blinkTimer.Stop()
            ' Releasing the WithEvents field detaches the Tick handler.
            _blinkTimer = Nothing
        End If
    End Sub
    Private Sub LoadState(Optional elEstado As Boolean = True, Optional elPunto As Boolean = True, Optional elMunicipio As Integer = -1, Optional elisoLinea As Boolean = True)
        Dim faccor As Coordenada = FactorCordenadaPixel()
        Dim Ref As Point

        ' Estado is reloaded first because the area outlines and isolines below are drawn into
        ' Estado.MapaImage.
        If elEstado And Not Estado Is Nothing Then
            With Estado
                .Load_Image(AddressOf FactorCordenadaPixel, AddressOf CoordenadaToPixel, MapPicture.Size)
            End With

        End If

        If elPunto And Not _selectedCord Is Nothing Then
            'NOTA: La ultima vez en que se cargo el selecctionDot
            'se hizo con el factor de coordenada a pixel
            'distinto √
            _selectedCord.Load_Image(AddressOf FactorCordenadaPixel, AddressOf CoordenadaToPixel, AddressOf PixelToCoordenada)
        End If

        If Not Estado Is Nothing AndAlso Not Estado.MapaImage Is Nothing Then
            ' Ref is Estado's top-left pixel in map-box coordinates. Subtracting it turns other
            ' positions into positions inside Estado's image. With Estado at (40,25) and an area
            ' at (100,60), the area is drawn at (60,35).
            Ref = CoordenadaToPixel(Estado.SupIzq.Latitud, Estado.SupIzq.Longitud)
        End If
        If ShowAllMunicipios Then
            Dim primero, ultimo As Integer

            ' -1 means all 16 areas, indexes 0 to 15. Any other value loads and draws only that
            ' index.
            If elMunicipio = -1 Then
                primero = 0
                ultimo = UBound(_municipio)
            Else
                primero = elMunicipio
                ultimo = primero
            End If

            For i As Integer = primero To ultimo
                With _municipio(i)
                    .Load_Image(AddressOf FactorCordenadaPixel, AddressOf CoordenadaToPixel, MapPicture.Size)
                    ' Without an Estado image the area image is still loaded, but it is not drawn
                    ' anywhere.
                    If Not Estado Is Nothing AndAlso Not Estado.MapaImage Is Nothing Then
                        Dim pto1 = CoordenadaToPixel(.SupIzq.Latitud, .SupIzq.Longitud)
                        pto1.X -= Ref.X
                        pto1.Y -= Ref.Y
                        DrawImageOnImage(Estado.MapaImage, .MapaImage, pto1, True, False)
                        .RealiseMemory()
                    End If
                End With
            Next
        End If

        ' The flag was only checked against the isoline set that existed when it was set.
        ' SetIsoLineas may have replaced that set since, so AllGood is checked again.
        If ShowIsoLineas AndAlso elisoLinea Then

            Dim iso As IsoLineas = _isoLinea
            If iso.AllGood Then
                'Version actual
                iso.Load_Image(AddressOf FactorCordenadaPixel, AddressOf CoordenadaToPixel, MapPicture.Size, RecuadroMapa.SuperiorIzquierda)
                If Not iso.MapaImage Is Nothing Then
                    If Not Estado Is Nothing AndAlso Not Estado.MapaImage Is Nothing Then
                        Dim pto1 = CoordenadaToPixel(iso.DrawAtSupIzq.Latitud, iso.DrawAtSupIzq.Longitud)
                        pto1.X -= Ref.X
                        pto1.Y -= Ref.Y
                        ImageToImagePlusSwap(iso.MapaImage, Estado.MapaImage, pto1, Estado.BackColor)
                        iso.RealaseMemory()
                    End If
                End If
            End If

        End If

    End Sub

    Private Sub _estado_AreaLoaded(sender As Object, e As EventArgs) Handles _estado.AreaLoaded
        If Not RecuadroMapa Is Nothing Then
            ' Once Estado's data loads, the map box is limited to Estado's corners.
            RecuadroMapa.SetLimits(Estado.SupIzq, Estado.InfDer)
        End If
    End Sub

    Private Sub MapAxis_PostPaint(sender As Object, e As ChartPaintEventArgs) Handles MapAxis.PostPaint
        'Parecia que no me habia dado cuenta pero el evento no terminaba de calcular 
        'el area del plot y el de la imagen de fondo debian de estar desfazados
        'por lo que esta rutina sera llamad siguiente paint

        'Este es el problema con la imagen del fondo de los mapas
        'se encuentran mas al centro de lo requerido y es necesario 
        'consultarlos de nuevo para reajustarlos esto se vuelve
        'infinito por que es necesario que se calcule de nuevo el plot posiyio
        'des del punto anterior 
        If _reAcomoda Then
            ' The chart only knows its final plot rectangle after it has painted, so the picture
            ' is realigned here, after the paint. Events are suppressed so the resize below does
            ' not call AdjustMapPicture again through SizeChanged or redraw through the map-box
            ' handlers. Clearing _reAcomoda makes this run once, unless AdjustMapPicture sets it
            ' again because the layout was not ready, which retries on the next paint.
            Try
                'Paro el autoreajuste para que no se vuelva infinito este loop
                _skipEvents = True
                'Recargo el plotposition
                AdjustMapPicture()
                'Renabilito -también- el autoreajuste
                _skipEvents = False
                _reAcomoda = False
            Catch ex As Exception
                'Parece que es necesario hacer esto pero
                'fue dificil deducir esto
                _skipEvents = False
            End Try
        End If

    End Sub

    Private Sub MapViewer_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        MoveMap = False
    End Sub

    Private Sub MapViewer_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Wheel input goes to the focused control, so focus is taken here.
        Me.Focus()
    End Sub

    Private Sub MapViewer_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If Not _skipEvents Then
            AdjustMapPicture()
        End If
    End Sub
#End Region

#Region "Proecedimientos Protected"
    Protected Overridable Sub OnCoordinateMove(e As EventArgs)
        ' Every caller passes e as Nothing.
        RaiseEvent CoordinateMove(Me, e)
    End Sub
    Protected Overridable Sub OnCoordinateSelected(e As EventArgs)
        RaiseEvent CoordinateSelected(Me, e)
    End Sub
    Protected Overridable Sub OnIsoLineaSetted(e As EventArgs)
        RaiseEvent IsolineaSetted(Me, e)
    End Sub
#End Region

#Region "Eventos de ratonh"
    Private Sub MapPicture_MouseClick(sender As Object, e As MouseEventArgs) Handles MapPicture.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If SeleccionHabilitada And Not MoveMap Then
                Select Case Control.ModifierKeys
                    ' Ctrl and Shift clicks are reserved for dragging and zooming, so they never
                    ' select.
                    Case Keys.Control, Keys.Shift
                        'Force click
                    Case Else
                        ' A point outside Estado is rejected and the cursor shows No for 400 ms.
                        ' Any earlier blink timer is stopped first so its tick cannot reset the
                        ' cursor early.
                        If Not SetSelectedCoordinate(PixelToCoordenada(e.Location)) Then
                            StopTimer()
                            _blinkTimer = New Timer
                            With _blinkTimer
                                .Interval = 400
                                .Enabled = True
                                Me.Cursor = Cursors.No
                                .Start()
                            End With
                        End If
                End Select

            End If
        End If
    End Sub
    Private Sub MapPicture_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles MapPicture.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim Factor As Integer
            If Control.ModifierKeys = Keys.Shift Then
                Factor = -3
            ElseIf SeleccionHabilitada Then
                If Control.ModifierKeys = Keys.Control Then
                    Factor = +3
                Else
                    Factor = 0
                End If
            Else
                Factor = 3
            End If
            ' Any nonzero Factor counts as True. Factor 0 is a plain double-click while selection
            ' is enabled, and it does nothing.
            If Factor Then
                With RecuadroMapa
                    Dim delta As New Coordenada
                    delta.Longitud = .SuperiorIzquierda.Longitud - .InferiorDerecha.Longitud
                    delta.Latitud = .SuperiorIzquierda.Latitud - .InferiorDerecha.Latitud
                    'ZoomIn << 0 < escalar < 1:
                    'ZoomOut << escalar > 1
                    delta.Longitud = delta.Longitud * 0.01 * Factor
                    delta.Latitud = delta.Latitud * 0.01 * Factor
                    .VerticalZoom(delta)
                End With
            End If
        End If
    End Sub
    Private Sub MapPicture_MouseDown(sender As Object, e As MouseEventArgs) Handles MapPicture.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' When selection is enabled, dragging needs Ctrl so that a plain click still selects a
            ' point.
            If (SeleccionHabilitada AndAlso Control.ModifierKeys = Keys.Control) Or Not SeleccionHabilitada Then
                MoveMap = True
                refCoord = PixelToCoordenada(e.Location)
                refPoint = e.Location
            End If
        End If
    End Sub
    Private Sub MapPicture_MouseLeave(sender As Object, e As EventArgs) Handles MapPicture.MouseLeave
        MoveMap = False
    End Sub
    Private refCoord As Coordenada
    Private refPoint As Point

    Private Sub MapPicture_MouseMove(sender As Object, e As MouseEventArgs) Handles MapPicture.MouseMove
        'La latitud decrese a medida de que te mueves hacia abajo
        'La latitud incrementa hacia arriba

        _hooverCord = PixelToCoordenada(e.Location)
        Dim Move As Coordenada
        ' The box is shifted by the grabbed coordinate minus the one now under the cursor. After
        ' the shift, that pixel maps back to the grabbed coordinate, so each call moves only by
        ' the change since the last one. The snapshot is drawn at the total pixel offset from
        ' refPoint as a preview until the drag ends.
        If MoveMap Then
            Move.Latitud = refCoord.Latitud - _hooverCord.Latitud
            Move.Longitud = refCoord.Longitud - _hooverCord.Longitud
            If _holdPict IsNot Nothing Then DrawImageOnPictureBox(MapPicture, _holdPict, New Point(e.X - refPoint.X, e.Y - refPoint.Y), False, True)
            RecuadroMapa.MoveSuperiorIzquierda(Move)
        End If
        OnCoordinateMove(Nothing)
    End Sub

    Private Sub MapPicture_MouseUp(sender As Object, e As MouseEventArgs) Handles MapPicture.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MoveMap = False
        End If
    End Sub

    Private Sub MapPicture_MouseWheel(sender As Object, e As MouseEventArgs) Handles MapPicture.MouseWheel
        ' One wheel notch is 120, so Factor is ±1 per notch. Assigning the Double to an Integer
        ' rounds to even, so a delta of 60 gives 0 and 180 gives 2.
        Dim Factor As Integer = e.Delta / 120
        With RecuadroMapa
            If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                Dim delta As New Coordenada
                delta.Longitud = .SuperiorIzquierda.Longitud - .InferiorDerecha.Longitud
                ' Pans by 1% of the box width per notch. With the initial box, -99.3 - -99.1 =
                ' -0.2 degrees, so the shift is -0.002 per notch.
                delta.Longitud = delta.Longitud * 0.01 * Factor
                .MoveSuperiorIzquierda(delta)
                ' Ends the pan so the map is reloaded and redrawn at the new position.
                MoveMap = False
            ElseIf (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                Dim delta As New Coordenada
                delta.Latitud = .SuperiorIzquierda.Latitud - .InferiorDerecha.Latitud
                delta.Latitud = delta.Latitud * 0.01 * Factor

                .MoveSuperiorIzquierda(delta)
                MoveMap = False

            Else
                Dim delta As New Coordenada
                delta.Longitud = .SuperiorIzquierda.Longitud - .InferiorDerecha.Longitud
                delta.Latitud = .SuperiorIzquierda.Latitud - .InferiorDerecha.Latitud
                'ZoomIn << 0 < escalar < 1:
                'ZoomOut << escalar > 1
                delta.Longitud = delta.Longitud * 0.01 * Factor
                delta.Latitud = delta.Latitud * 0.01 * Factor
                .VerticalZoom(delta)
            End If
        End With
    End Sub

    Private Sub MapPicture_SizeChanged(sender As Object, e As EventArgs) Handles MapPicture.SizeChanged
        ' Until MapaSize holds a non-empty value, picture resizes are not passed to the map box.
        If Not MapSize.IsEmpty Then
            MapaSize = MapPicture.Size
            If Not RecuadroMapa Is Nothing Then
                RecuadroMapa.Tamaño = MapPicture.Size
            End If
        End If
    End Sub

    Private Sub _recuadro_RecuadroSizeChanged(sender As Object, e As EventArgs) Handles _recuadro.RecuadroSizeChanged
        If Not _skipEvents Then
            PositionChange()
        End If
    End Sub


    Private Sub _recuadro_RecuadroZoomChanged(sender As Object, e As EventArgs) Handles _recuadro.RecuadroZoomChanged
        If Not _skipEvents Then
            LoadState()
            PositionChange()
        End If
    End Sub

    Private Sub _blinkTimer_Tick(sender As Object, e As EventArgs) Handles _blinkTimer.Tick
        Me.Cursor = Cursors.Default
        ' One-shot: the timer is stopped and released after its first tick.
        StopTimer()
    End Sub
#End Region

End Class
