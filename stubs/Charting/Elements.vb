' Stand-in for Mono's unimplemented System.Windows.Forms.DataVisualization.Charting:
' the chart's elements (areas, axes, series, points, legends, titles) with the members the
' SASID callers use. Properties that callers change while the chart is shown redraw it.
Imports System.Collections.ObjectModel

Namespace System.Windows.Forms.DataVisualization.Charting

    ''' <summary>Any part of a chart. Changed() redraws the chart that holds it.</summary>
    Public MustInherit Class ChartElement
        Friend Parent As ChartElement
        Friend Owner As Chart

        Friend Sub Changed()
            Dim el As ChartElement = Me
            Do While el.Parent IsNot Nothing
                el = el.Parent
            Loop
            If el.Owner IsNot Nothing Then el.Owner.Redraw()
        End Sub
    End Class

    Public MustInherit Class ChartNamedElement
        Inherits ChartElement
        Public Property Name As String = ""
    End Class

    ''' <summary>ChartAreas, Series, Legends and Titles: found by index or by name.</summary>
    Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits Collection(Of T)
        Private ReadOnly _chart As Chart

        Friend Sub New(chart As Chart)
            _chart = chart
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                For Each el As T In Me
                    If el.Name = name Then Return el
                Next
                Throw New ArgumentException("No chart element named '" & name & "'.")
            End Get
        End Property

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            item.Owner = _chart
            MyBase.InsertItem(index, item)
            _chart.Redraw()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            item.Owner = _chart
            MyBase.SetItem(index, item)
            _chart.Redraw()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _chart.Redraw()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _chart.Redraw()
        End Sub
    End Class

    ''' <summary>
    ''' A rectangle in percent: of the chart for ChartArea.Position, of the area's Position for
    ''' InnerPlotPosition. With Auto the chart computes it at every paint; setting X, Y, Width or
    ''' Height turns Auto off.
    ''' </summary>
    Public Class ElementPosition
        Inherits ChartElement
        Private _auto As Boolean = True
        Private _x, _y, _width, _height As Single

        Friend Sub New(parent As ChartElement)
            Me.Parent = parent
        End Sub

        Public Property Auto As Boolean
            Get
                Return _auto
            End Get
            Set(value As Boolean)
                _auto = value
                Changed()
            End Set
        End Property

        Public Property X As Single
            Get
                Return _x
            End Get
            Set(value As Single)
                _x = value : _auto = False : Changed()
            End Set
        End Property

        Public Property Y As Single
            Get
                Return _y
            End Get
            Set(value As Single)
                _y = value : _auto = False : Changed()
            End Set
        End Property

        Public Property Width As Single
            Get
                Return _width
            End Get
            Set(value As Single)
                _width = value : _auto = False : Changed()
            End Set
        End Property

        Public Property Height As Single
            Get
                Return _height
            End Get
            Set(value As Single)
                _height = value : _auto = False : Changed()
            End Set
        End Property

        ''' <summary>Stores the layout computed by the chart, keeping Auto on.</summary>
        Friend Sub SetLayout(x As Single, y As Single, width As Single, height As Single)
            _x = x : _y = y : _width = width : _height = height
        End Sub

        ''' <summary>This position, in percent of outer, as pixels.</summary>
        Friend Function ToRect(outer As RectangleF) As RectangleF
            Return New RectangleF(outer.X + _x * outer.Width / 100, outer.Y + _y * outer.Height / 100,
                                  _width * outer.Width / 100, _height * outer.Height / 100)
        End Function
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement
        Private _borderColor As Color = Color.Black

        Public Sub New()
            AxisX = New Axis(Me, True)
            AxisY = New Axis(Me, False)
            Position = New ElementPosition(Me)
            InnerPlotPosition = New ElementPosition(Me)
        End Sub

        Public ReadOnly Property AxisX As Axis
        Public ReadOnly Property AxisY As Axis
        ''' <summary>The area in percent of the chart.</summary>
        Public ReadOnly Property Position As ElementPosition
        ''' <summary>The plot rectangle (inside the axis labels) in percent of Position.</summary>
        Public ReadOnly Property InnerPlotPosition As ElementPosition
        ''' <summary>Fill of the plot rectangle.</summary>
        Public Property BackColor As Color = Color.Empty
        ''' <summary>Only matters between several areas; kept as set.</summary>
        Public Property AlignmentOrientation As AreaAlignmentOrientations = AreaAlignmentOrientations.None
        Public Property BorderDashStyle As ChartDashStyle = ChartDashStyle.NotSet

        ''' <summary>Line around the plot rectangle, drawn when BorderDashStyle is set.</summary>
        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(value As Color)
                _borderColor = value : Changed()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' An axis from Minimum to Maximum with a tick, grid line and label every Interval. Minimum and
    ''' Maximum left NaN (and Interval 0) are taken from the data at every paint. Labels use the
    ''' chart's font; a label that would overlap the one before it is skipped.
    ''' </summary>
    Public Class Axis
        Inherits ChartElement
        Private _minimum As Double = Double.NaN
        Private _maximum As Double = Double.NaN
        Private _interval As Double
        Private _lineColor As Color = Color.Black
        Friend ReadOnly IsX As Boolean
        ' The scale used by the last paint.
        Friend ViewMin, ViewMax, ViewInterval As Double

        Friend Sub New(parent As ChartElement, isX As Boolean)
            Me.Parent = parent
            Me.IsX = isX
            LabelStyle = New LabelStyle(Me)
            MajorGrid = New Grid()
            MajorTickMark = New TickMark()
        End Sub

        Public Property Minimum As Double
            Get
                Return _minimum
            End Get
            Set(value As Double)
                _minimum = value : Changed()
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return _maximum
            End Get
            Set(value As Double)
                _maximum = value : Changed()
            End Set
        End Property

        ''' <summary>Distance between labels; 0 means automatic.</summary>
        Public Property Interval As Double
            Get
                Return _interval
            End Get
            Set(value As Double)
                _interval = value : Changed()
            End Set
        End Property

        Public Property LineColor As Color
            Get
                Return _lineColor
            End Get
            Set(value As Color)
                _lineColor = value : Changed()
            End Set
        End Property

        Public Property Title As String = ""
        Public Property TextOrientation As TextOrientation = TextOrientation.Auto
        Public Property Enabled As AxisEnabled = AxisEnabled.Auto
        ''' <summary>With automatic limits, keeps zero inside the range.</summary>
        Public Property IsStartedFromZero As Boolean = True
        ''' <summary>Kept as set: labels are drawn in the chart's font.</summary>
        Public Property IsLabelAutoFit As Boolean = True
        ''' <summary>Kept as set: labels are drawn in the chart's font.</summary>
        Public Property LabelAutoFitMaxFontSize As Integer = 10
        Public ReadOnly Property LabelStyle As LabelStyle
        Public ReadOnly Property MajorGrid As Grid
        Public ReadOnly Property MajorTickMark As TickMark

        Friend ReadOnly Property Visible As Boolean
            Get
                Return Enabled <> AxisEnabled.False
            End Get
        End Property

        ''' <summary>Label text of a value, in LabelStyle.Format when set.</summary>
        Friend Function LabelText(value As Double) As String
            If Math.Abs(value) < ViewInterval * 0.000000001 Then value = 0
            If LabelStyle.Format <> "" Then Return value.ToString(LabelStyle.Format)
            Return value.ToString("G10")
        End Function
    End Class

    Public Class LabelStyle
        Inherits ChartElement
        Private _format As String = ""

        Friend Sub New(parent As ChartElement)
            Me.Parent = parent
        End Sub

        ''' <summary>.NET number format of the labels, e.g. "0.00".</summary>
        Public Property Format As String
            Get
                Return _format
            End Get
            Set(value As String)
                _format = If(value, "") : Changed()
            End Set
        End Property

        ''' <summary>False hides the labels at both ends of the axis.</summary>
        Public Property IsEndLabelVisible As Boolean = True
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
        Public Property LineColor As Color = Color.Black
    End Class

    Public Class TickMark
        Inherits Grid
        ''' <summary>Length of the ticks, in percent of the chart area.</summary>
        Public Property Size As Single = 1.0F
    End Class

    ''' <summary>A row of legend items (line sample and text) at the bottom of the chart.</summary>
    Public Class Legend
        Inherits ChartNamedElement
        Public Property Alignment As StringAlignment = StringAlignment.Near
        Public Property Docking As Docking = Docking.Bottom
        ''' <summary>Gives every item the width of the widest one.</summary>
        Public Property IsEquallySpacedItems As Boolean
        Public Property LegendItemOrder As LegendItemOrder = LegendItemOrder.Auto
    End Class

    ''' <summary>A line of text centred at the top of the chart.</summary>
    Public Class Title
        Inherits ChartNamedElement
        Public Property Text As String = ""
    End Class

    ''' <summary>A line series, drawn in the area named by ChartArea (the first area when empty).</summary>
    Public Class Series
        Inherits ChartNamedElement
        Private _enabled As Boolean = True
        Private _legendText As String = ""
        Private _color As Color = Color.Empty

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub

        Public ReadOnly Property Points As DataPointCollection
        Public Property ChartArea As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Line
        ''' <summary>Name of the legend that lists the series (the first legend when empty).</summary>
        Public Property Legend As String = ""
        Public Property IsVisibleInLegend As Boolean = True
        Public Property BorderDashStyle As ChartDashStyle = ChartDashStyle.Solid
        ''' <summary>Width of the line in pixels.</summary>
        Public Property BorderWidth As Integer = 1

        ''' <summary>Line colour; when empty, the chart's palette colour of the series' index.</summary>
        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value : Changed()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value : Changed()
            End Set
        End Property

        Public Property LegendText As String
            Get
                Return _legendText
            End Get
            Set(value As String)
                _legendText = If(value, "") : Changed()
            End Set
        End Property
    End Class

    Public Class DataPoint
        Public Sub New(xValue As Double, yValue As Double)
            Me.XValue = xValue
            YValues = New Double() {yValue}
        End Sub

        Public Property XValue As Double
        Public Property YValues As Double()
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)
        Private ReadOnly _series As Series

        Friend Sub New(series As Series)
            _series = series
        End Sub

        Public Function AddXY(xValue As Double, yValue As Double) As Integer
            Add(New DataPoint(xValue, yValue))
            Return Count - 1
        End Function

        ''' <summary>
        ''' The first point with the largest value: valueName "X" compares XValue, any other
        ''' ("Y", the default) the first Y value. Nothing when there are no points.
        ''' </summary>
        Public Function FindMaxByValue(Optional valueName As String = "Y") As DataPoint
            Dim useX As Boolean = String.Equals(valueName, "X", StringComparison.OrdinalIgnoreCase)
            Dim best As DataPoint = Nothing
            For Each p As DataPoint In Me
                If best Is Nothing OrElse If(useX, p.XValue > best.XValue, p.YValues(0) > best.YValues(0)) Then best = p
            Next
            Return best
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As DataPoint)
            MyBase.InsertItem(index, item)
            _series.Changed()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As DataPoint)
            MyBase.SetItem(index, item)
            _series.Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _series.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _series.Changed()
        End Sub
    End Class

    ''' <summary>Arguments of Chart.PostPaint.</summary>
    Public Class ChartPaintEventArgs
        Inherits EventArgs
    End Class

End Namespace
