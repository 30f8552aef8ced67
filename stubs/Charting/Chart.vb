' Stand-in for Mono's unimplemented System.Windows.Forms.DataVisualization.Charting (Mono's
' Chart throws NotImplementedException from ChartAreas.Add). This small replacement, written
' from the SASID callers, draws line charts: the titles at the top, the legends at the bottom,
' each chart area with its axes (Minimum to Maximum, a tick, grid line and label every Interval,
' in the label format) and each enabled series as a line in its colour, width and dash.
' Position and InnerPlotPosition hold the layout of the paint (computed when Auto), PostPaint is
' raised after painting, and DrawToBitmap gives the same picture.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>
        ''' Every palette other than None uses these five colours here, chosen in this order by
        ''' series index, unlike the library, where each palette has its own set of colours.
        ''' </summary>
        Private Shared ReadOnly DefaultColors As Color() = {Color.SteelBlue, Color.Orange, Color.Firebrick, Color.SeaGreen, Color.Gray}
        Private _initializing As Boolean
        Private _palette As ChartColorPalette = ChartColorPalette.BrightPastel
        Private _paletteCustomColors As Color() = {}
        Private _borderlineColor As Color = Color.White
        Private _borderlineDashStyle As ChartDashStyle = ChartDashStyle.NotSet
        Private _borderlineWidth As Integer = 1

        ''' <summary>Raised after the chart has painted itself and laid out its areas.</summary>
        Public Event PostPaint As EventHandler(Of ChartPaintEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
            ChartAreas = New ChartNamedElementCollection(Of ChartArea)(Me)
            Series = New ChartNamedElementCollection(Of Charting.Series)(Me)
            Legends = New ChartNamedElementCollection(Of Legend)(Me)
            Titles = New ChartNamedElementCollection(Of Title)(Me)
        End Sub

        Public ReadOnly Property ChartAreas As ChartNamedElementCollection(Of ChartArea)
        Public ReadOnly Property Series As ChartNamedElementCollection(Of Charting.Series)
        Public ReadOnly Property Legends As ChartNamedElementCollection(Of Legend)
        Public ReadOnly Property Titles As ChartNamedElementCollection(Of Title)

        ''' <summary>Colours of series without a Color: None uses only PaletteCustomColors.</summary>
        Public Property Palette As ChartColorPalette
            Get
                Return _palette
            End Get
            Set(value As ChartColorPalette)
                _palette = value : Redraw()
            End Set
        End Property

        ''' <summary>When not empty, the colours of series without a Color, by series index.</summary>
        Public Property PaletteCustomColors As Color()
            Get
                Return _paletteCustomColors
            End Get
            Set(value As Color())
                _paletteCustomColors = If(value, New Color() {}) : Redraw()
            End Set
        End Property

        Public Property BorderlineColor As Color
            Get
                Return _borderlineColor
            End Get
            Set(value As Color)
                _borderlineColor = value : Redraw()
            End Set
        End Property

        ''' <summary>The line around the chart is drawn when this is set.</summary>
        Public Property BorderlineDashStyle As ChartDashStyle
            Get
                Return _borderlineDashStyle
            End Get
            Set(value As ChartDashStyle)
                _borderlineDashStyle = value : Redraw()
            End Set
        End Property

        Public Property BorderlineWidth As Integer
            Get
                Return _borderlineWidth
            End Get
            Set(value As Integer)
                _borderlineWidth = value : Redraw()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Redraw()
        End Sub

        Friend Sub Redraw()
            If Not _initializing Then Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Render(e.Graphics)
            ' Raised once per paint with empty arguments, unlike the library, which raises
            ' PostPaint for each chart element and passes that element and its graphics in the
            ' arguments.
            RaiseEvent PostPaint(Me, New ChartPaintEventArgs())
        End Sub

        Private Sub Render(g As Graphics)
            Dim w As Integer = ClientSize.Width, h As Integer = ClientSize.Height
            Using back As New SolidBrush(BackColor)
                g.FillRectangle(back, 0, 0, w, h)
            End Using
            If w < 10 OrElse h < 10 Then Return
            g.SmoothingMode = SmoothingMode.AntiAlias

            ' Titles from the top down, legends from the bottom up; the areas share what is left.
            Dim top As Single = 3, bottom As Single = h - 3
            Using brush As New SolidBrush(ForeColor)
                For Each t As Title In Titles
                    Dim ts As SizeF = g.MeasureString(t.Text, Font)
                    g.DrawString(t.Text, Font, brush, (w - ts.Width) / 2, top)
                    top += ts.Height + 2
                Next
            End Using
            ' Every legend is placed at the bottom here, whatever its docking; in the library a
            ' legend docks on the right by default.
            For Each lg As Legend In Legends
                bottom -= DrawLegend(g, lg, w, bottom)
            Next

            Dim chartRect As New RectangleF(0, 0, w, h)
            Dim n As Integer = ChartAreas.Count
            For i As Integer = 0 To n - 1
                Dim area As ChartArea = ChartAreas(i)
                If area.Position.Auto Then
                    Dim ah As Single = (bottom - top) / n
                    area.Position.SetLayout(300.0F / w, (top + i * ah + 3) * 100 / h, (w - 6) * 100.0F / w, (ah - 6) * 100 / h)
                End If
                DrawArea(g, area, area.Position.ToRect(chartRect))
            Next

            If BorderlineDashStyle <> ChartDashStyle.NotSet AndAlso BorderlineWidth > 0 Then
                Using pen As Pen = MakePen(BorderlineColor, BorderlineWidth, BorderlineDashStyle)
                    g.DrawRectangle(pen, BorderlineWidth / 2.0F, BorderlineWidth / 2.0F, w - BorderlineWidth, h - BorderlineWidth)
                End Using
            End If
        End Sub

        ''' <summary>Draws the legend's items in rows ending at bottom; returns the height used.</summary>
        Private Function DrawLegend(g As Graphics, lg As Legend, w As Integer, bottom As Single) As Single
            Const Sample As Single = 24
            Dim items As New List(Of Charting.Series)
            For Each s As Charting.Series In Series
                If s.Enabled AndAlso s.IsVisibleInLegend AndAlso
                   (s.Legend = lg.Name OrElse (s.Legend = "" AndAlso Legends.IndexOf(lg) = 0)) Then items.Add(s)
            Next
            If items.Count = 0 Then Return 0
            If lg.LegendItemOrder = LegendItemOrder.ReversedSeriesOrder Then items.Reverse()

            Dim texts As New List(Of String), widths As New List(Of Single)
            For Each s As Charting.Series In items
                texts.Add(If(s.LegendText <> "", s.LegendText, s.Name))
                widths.Add(Sample + 4 + g.MeasureString(texts.Last, Font).Width + 10)
            Next
            If lg.IsEquallySpacedItems Then
                Dim widest As Single = widths.Max
                For i As Integer = 0 To widths.Count - 1
                    widths(i) = widest
                Next
            End If

            ' Items fill a row up to the chart's width, then wrap.
            Dim rows As New List(Of List(Of Integer))
            Dim rowWidth As Single = 0
            For i As Integer = 0 To items.Count - 1
                If rows.Count = 0 OrElse rowWidth + widths(i) > w - 6 Then
                    rows.Add(New List(Of Integer))
                    rowWidth = 0
                End If
                rows.Last.Add(i)
                rowWidth += widths(i)
            Next

            Dim rowH As Single = Font.GetHeight(g) + 4
            Dim y As Single = bottom - rows.Count * rowH
            Using brush As New SolidBrush(ForeColor)
                For Each row As List(Of Integer) In rows
                    Dim rw As Single = row.Sum(Function(i) widths(i))
                    Dim x As Single = 3
                    If lg.Alignment = StringAlignment.Center Then x = (w - rw) / 2
                    If lg.Alignment = StringAlignment.Far Then x = w - 3 - rw
                    For Each i As Integer In row
                        Using pen As Pen = MakePen(SeriesColor(items(i)), items(i).BorderWidth, items(i).BorderDashStyle)
                            g.DrawLine(pen, x, y + rowH / 2, x + Sample, y + rowH / 2)
                        End Using
                        g.DrawString(texts(i), Font, brush, x + Sample + 4, y + 2)
                        x += widths(i)
                    Next
                    y += rowH
                Next
            End Using
            Return rows.Count * rowH + 2
        End Function

        ''' <summary>Draws one area inside rect (pixels): plot, grid, series, border, axes and labels.</summary>
        Private Sub DrawArea(g As Graphics, area As ChartArea, rect As RectangleF)
            If rect.Width < 4 OrElse rect.Height < 4 Then Return
            Dim lines As New List(Of Charting.Series)
            For Each s As Charting.Series In Series
                If s.Enabled AndAlso (s.ChartArea = area.Name OrElse (s.ChartArea = "" AndAlso ChartAreas.IndexOf(area) = 0)) Then lines.Add(s)
            Next
            Dim ax As Axis = area.AxisX, ay As Axis = area.AxisY
            SetScale(ax, lines)
            SetScale(ay, lines)
            Dim xs As List(Of Double) = TickValues(ax), ys As List(Of Double) = TickValues(ay)
            Dim lineH As Single = Font.GetHeight(g)
            Dim xTick As Single = If(ax.MajorTickMark.Enabled, ax.MajorTickMark.Size * rect.Height / 100, 0)
            Dim yTick As Single = If(ay.MajorTickMark.Enabled, ay.MajorTickMark.Size * rect.Width / 100, 0)

            ' The plot rectangle: Auto leaves room for the labels and titles of the axes.
            Dim plot As RectangleF
            If area.InnerPlotPosition.Auto Then
                Dim left As Single = 0, right As Single = 4, topM As Single = lineH / 2, bottomM As Single = 0
                If ay.Visible Then
                    For Each v As Double In ys
                        left = Math.Max(left, g.MeasureString(ay.LabelText(v), Font).Width)
                    Next
                    left += yTick + 2
                    If ay.Title <> "" Then
                        Dim ts As SizeF = g.MeasureString(ay.Title, Font)
                        left += If(ay.TextOrientation = TextOrientation.Horizontal, ts.Width, ts.Height) + 2
                    End If
                End If
                If ax.Visible Then
                    bottomM = lineH + xTick + 2
                    If ax.Title <> "" Then bottomM += lineH + 2
                    If xs.Count > 0 Then right = Math.Max(right, g.MeasureString(ax.LabelText(xs.Last), Font).Width / 2)
                End If
                plot = New RectangleF(rect.X + left, rect.Y + topM, rect.Width - left - right, rect.Height - topM - bottomM)
                area.InnerPlotPosition.SetLayout(left * 100 / rect.Width, topM * 100 / rect.Height,
                                                 plot.Width * 100 / rect.Width, plot.Height * 100 / rect.Height)
            Else
                plot = area.InnerPlotPosition.ToRect(rect)
            End If
            If plot.Width < 2 OrElse plot.Height < 2 Then Return

            If Not area.BackColor.IsEmpty Then
                Using b As New SolidBrush(area.BackColor)
                    g.FillRectangle(b, plot)
                End Using
            End If
            If ax.MajorGrid.Enabled Then
                Using pen As New Pen(ax.MajorGrid.LineColor)
                    For Each v As Double In xs
                        Dim px As Single = MapX(ax, v, plot)
                        g.DrawLine(pen, px, plot.Top, px, plot.Bottom)
                    Next
                End Using
            End If
            If ay.MajorGrid.Enabled Then
                Using pen As New Pen(ay.MajorGrid.LineColor)
                    For Each v As Double In ys
                        Dim py As Single = MapY(ay, v, plot)
                        g.DrawLine(pen, plot.Left, py, plot.Right, py)
                    Next
                End Using
            End If

            ' Series, clipped to the plot; a NaN or infinite value breaks the line.
            Dim state As GraphicsState = g.Save()
            g.IntersectClip(plot)
            ' Every series is drawn as a line here and no chart type is read, whereas the library
            ' draws each series by its ChartType, which defaults to columns.
            For Each s As Charting.Series In lines
                Using pen As Pen = MakePen(SeriesColor(s), s.BorderWidth, s.BorderDashStyle)
                    Dim run As New List(Of PointF)
                    For i As Integer = 0 To s.Points.Count
                        Dim ok As Boolean = False
                        If i < s.Points.Count Then
                            Dim p As DataPoint = s.Points(i)
                            Dim y As Double = p.YValues(0)
                            ok = Not (Double.IsNaN(p.XValue) OrElse Double.IsInfinity(p.XValue) OrElse Double.IsNaN(y) OrElse Double.IsInfinity(y))
                            If ok Then run.Add(New PointF(MapX(ax, p.XValue, plot), MapY(ay, y, plot)))
                        End If
                        If Not ok Then
                            If run.Count > 1 Then g.DrawLines(pen, run.ToArray())
                            run.Clear()
                        End If
                    Next
                End Using
            Next
            g.Restore(state)

            If area.BorderDashStyle <> ChartDashStyle.NotSet Then
                Using pen As Pen = MakePen(area.BorderColor, 1, area.BorderDashStyle)
                    g.DrawRectangle(pen, plot.X, plot.Y, plot.Width, plot.Height)
                End Using
            End If

            Using brush As New SolidBrush(ForeColor)
                If ax.Visible Then
                    Using pen As New Pen(ax.LineColor), tickPen As New Pen(ax.MajorTickMark.LineColor)
                        g.DrawLine(pen, plot.Left, plot.Bottom, plot.Right, plot.Bottom)
                        Dim lastRight As Single = Single.MinValue
                        For k As Integer = 0 To xs.Count - 1
                            Dim px As Single = MapX(ax, xs(k), plot)
                            If xTick > 0 Then g.DrawLine(tickPen, px, plot.Bottom, px, plot.Bottom + xTick)
                            If Not ax.LabelStyle.IsEndLabelVisible AndAlso (k = 0 OrElse k = xs.Count - 1) Then Continue For
                            Dim text As String = ax.LabelText(xs(k))
                            Dim tw As Single = g.MeasureString(text, Font).Width
                            If px - tw / 2 < lastRight Then Continue For
                            g.DrawString(text, Font, brush, px - tw / 2, plot.Bottom + xTick + 2)
                            lastRight = px + tw / 2
                        Next
                        If ax.Title <> "" Then
                            Dim tw As Single = g.MeasureString(ax.Title, Font).Width
                            g.DrawString(ax.Title, Font, brush, plot.Left + (plot.Width - tw) / 2, plot.Bottom + xTick + lineH + 4)
                        End If
                    End Using
                End If
                If ay.Visible Then
                    Using pen As New Pen(ay.LineColor), tickPen As New Pen(ay.MajorTickMark.LineColor)
                        g.DrawLine(pen, plot.Left, plot.Top, plot.Left, plot.Bottom)
                        Dim lastTop As Single = Single.MaxValue
                        For k As Integer = 0 To ys.Count - 1
                            Dim py As Single = MapY(ay, ys(k), plot)
                            If yTick > 0 Then g.DrawLine(tickPen, plot.Left - yTick, py, plot.Left, py)
                            If Not ay.LabelStyle.IsEndLabelVisible AndAlso (k = 0 OrElse k = ys.Count - 1) Then Continue For
                            If py + lineH / 2 > lastTop Then Continue For
                            Dim text As String = ay.LabelText(ys(k))
                            Dim tw As Single = g.MeasureString(text, Font).Width
                            g.DrawString(text, Font, brush, plot.Left - yTick - 2 - tw, py - lineH / 2)
                            lastTop = py - lineH / 2
                        Next
                        If ay.Title <> "" Then
                            Dim ts As SizeF = g.MeasureString(ay.Title, Font)
                            If ay.TextOrientation = TextOrientation.Horizontal Then
                                g.DrawString(ay.Title, Font, brush, rect.X, plot.Top + (plot.Height - ts.Height) / 2)
                            Else
                                Dim st As GraphicsState = g.Save()
                                g.TranslateTransform(rect.X, plot.Top + (plot.Height + ts.Width) / 2)
                                g.RotateTransform(-90)
                                g.DrawString(ay.Title, Font, brush, 0, 0)
                                g.Restore(st)
                            End If
                        End If
                    End Using
                End If
            End Using
        End Sub

        ''' <summary>
        ''' The scale of an axis for this paint: Minimum and Maximum when set, else the range of the
        ''' area's data (with zero when IsStartedFromZero) rounded out to the interval; Interval when
        ''' set, else a step of 1, 2 or 5 times a power of ten giving about five divisions.
        ''' </summary>
        Private Shared Sub SetScale(ax As Axis, lines As List(Of Charting.Series))
            Dim lo As Double = ax.Minimum, hi As Double = ax.Maximum
            Dim autoLo As Boolean = Double.IsNaN(lo), autoHi As Boolean = Double.IsNaN(hi)
            If autoLo OrElse autoHi Then
                Dim dMin As Double = Double.PositiveInfinity, dMax As Double = Double.NegativeInfinity
                For Each s As Charting.Series In lines
                    For Each p As DataPoint In s.Points
                        Dim v As Double = If(ax.IsX, p.XValue, p.YValues(0))
                        If Not (Double.IsNaN(v) OrElse Double.IsInfinity(v)) Then
                            dMin = Math.Min(dMin, v)
                            dMax = Math.Max(dMax, v)
                        End If
                    Next
                Next
                If dMin > dMax Then dMin = 0 : dMax = 1
                If ax.IsStartedFromZero Then dMin = Math.Min(dMin, 0) : dMax = Math.Max(dMax, 0)
                If autoLo Then lo = dMin
                If autoHi Then hi = dMax
            End If
            If Not (hi > lo) Then hi = lo + 1
            Dim stepV As Double = ax.Interval
            If Not (stepV > 0) OrElse (hi - lo) / stepV > 500 Then
                Dim raw As Double = (hi - lo) / 5
                Dim mag As Double = 10 ^ Math.Floor(Math.Log10(raw))
                Dim f As Double = raw / mag
                stepV = If(f <= 1, 1, If(f <= 2, 2, If(f <= 5, 5, 10))) * mag
            End If
            If autoLo Then lo = Math.Floor(lo / stepV) * stepV
            If autoHi Then hi = Math.Ceiling(hi / stepV) * stepV
            If Not (hi > lo) Then hi = lo + stepV
            ax.ViewMin = lo : ax.ViewMax = hi : ax.ViewInterval = stepV
        End Sub

        ''' <summary>Minimum, Minimum + Interval, … up to Maximum.</summary>
        Private Shared Function TickValues(ax As Axis) As List(Of Double)
            Dim values As New List(Of Double)
            Dim count As Integer = CInt(Math.Floor((ax.ViewMax - ax.ViewMin) / ax.ViewInterval + 0.000000001))
            For k As Integer = 0 To count
                values.Add(ax.ViewMin + k * ax.ViewInterval)
            Next
            Return values
        End Function

        Private Shared Function MapX(ax As Axis, v As Double, plot As RectangleF) As Single
            Return CSng(Math.Max(-100000, Math.Min(100000, plot.Left + (v - ax.ViewMin) / (ax.ViewMax - ax.ViewMin) * plot.Width)))
        End Function

        Private Shared Function MapY(ay As Axis, v As Double, plot As RectangleF) As Single
            Return CSng(Math.Max(-100000, Math.Min(100000, plot.Bottom - (v - ay.ViewMin) / (ay.ViewMax - ay.ViewMin) * plot.Height)))
        End Function

        Private Function SeriesColor(s As Charting.Series) As Color
            If Not s.Color.IsEmpty Then Return s.Color
            Dim i As Integer = Math.Max(0, Series.IndexOf(s))
            If PaletteCustomColors.Length > 0 Then Return PaletteCustomColors(i Mod PaletteCustomColors.Length)
            If Palette = ChartColorPalette.None Then Return Color.Black
            Return DefaultColors(i Mod DefaultColors.Length)
        End Function

        ''' <summary>
        ''' Only Dash and DashDot get a dash pattern here; Dot and DashDotDot give a solid line,
        ''' whereas the library draws each of them with its own pattern.
        ''' </summary>
        Private Shared Function MakePen(color As Color, width As Single, dash As ChartDashStyle) As Pen
            Dim pen As New Pen(color, width)
            If dash = ChartDashStyle.Dash Then pen.DashStyle = DashStyle.Dash
            If dash = ChartDashStyle.DashDot Then pen.DashStyle = DashStyle.DashDot
            Return pen
        End Function
    End Class

End Namespace
