' Stand-in for Mono's unimplemented System.Windows.Forms.DataVisualization.Charting:
' the enumerations that the SASID callers name, with only the values they use.
Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Line
    End Enum

    Public Enum ChartDashStyle
        NotSet
        Dash
        DashDot
        Solid
    End Enum

    Public Enum ChartColorPalette
        None
        BrightPastel
    End Enum

    ''' <summary>Where a legend sits; only the bottom of the chart is drawn.</summary>
    Public Enum Docking
        Bottom
    End Enum

    Public Enum LegendItemOrder
        Auto
        ReversedSeriesOrder
        SameAsSeriesOrder
    End Enum

    ''' <summary>Orientation of an axis title: Auto turns the Y title upright, Horizontal keeps it flat.</summary>
    Public Enum TextOrientation
        Auto
        Horizontal
    End Enum

    Public Enum AxisEnabled
        Auto
        [True]
        [False]
    End Enum

    Public Enum AreaAlignmentOrientations
        None
        All = 3
    End Enum

End Namespace
