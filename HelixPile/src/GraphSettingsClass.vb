''' <summary>
''' Holds the settings for drawing a two-axis graph as public fields with no logic of their own. The
''' fields cover axis limits, crossing points, scale, reversal and auto-scaling, tick marks and grid
''' spacing with their on/off flags, the pens for the axes and grids, axis titles, and legend
''' display and position. The X and Y axes each have their own parallel set of fields. The pen
''' fields start as Nothing until a caller assigns them.
''' </summary>
Public Class GraphSettingsClass
    Public Xmax As Double
    Public Xmin As Double
    Public Ymax As Double
    Public Ymin As Double 

    Public XaxisPen As System.Drawing.Pen
    Public YaxisPen As System.Drawing.Pen
    Public CrossY_X As Double
    Public CrossX_Y As Double
    Public ReverseX As Boolean
    Public ReverseY As Boolean
    Public UseAutoScale As Boolean
    Public UseAutoScaleX As Boolean
    Public UseAutoScaleY As Boolean
    Public ScaleX As Double
    Public ScaleY As Double
    Public ShowX As Boolean
    Public ShowY As Boolean
    Public UseMajorTickX As Boolean
    Public UseMinorTickX As Boolean
    Public UseMajorTickY As Boolean
    Public UseMinorTickY As Boolean
    Public TickSizeX As Integer
    Public TickSizeY As Integer
    Public TickSizeXmin As Integer
    Public TickSizeYmin As Integer
    Public MajorGridX As Double
    Public MinorGridX As Double
    Public UseMinorGridX As Boolean
    Public UseMajorGridX As Boolean
    Public MajorGridY As Double
    Public MinorGridY As Double
    Public UseMinorGridY As Boolean
    Public UseMajorGridY As Boolean
    Public MinorGridPenX As System.Drawing.Pen
    Public MajorGridPenX As System.Drawing.Pen
    Public MinorGridPenY As System.Drawing.Pen
    Public MajorGridPenY As System.Drawing.Pen
    Public Xtitle As String
    Public Ytitle As String
    Public ShowLegend As Boolean
    Public LegendLocate As Integer
    ''' <summary>
    ''' Set logarithmic scale on X axis if TRUE
    ''' </summary>
    Public LogScaleX As Boolean
End Class
