Imports DeepEx
Imports DeepEx.GraphicsMath
Imports GeometryLib.UT
Imports Newtonsoft.Json.Linq
Imports System.Runtime.Remoting.Contexts
Imports GeometryLib.Math

Partial Module GraphDrawing2

    ' Separators of the settings strings that this module writes and reads back itself (GraphSettingsToString/StringToGraphSetting,
    ' DataSeriesSettingToString/StringToDataSeries, PenToString/StringToPen). The readers step over ge and a.e with "index + 1"
    ' (one character) and over gf, cs.b and d with "index + 2" (two characters); the values are numbers, Booleans and titles,
    ' so a tab ends a field and a line break ends a group.
    Private Const ge As String = vbTab
    Private Const gf As String = vbCrLf
    Private Const d As String = vbCrLf
    Private Class cs
        Public Const b As String = vbCrLf
        ' PenToString writes 0 where a pen has no custom cap; StringToPen sets the cap only when the field is not this.
        Public Const l As String = "0"
    End Class
    Private Class a
        Public Const e As String = vbTab
    End Class

#Region "Graph"
    ''' <summary>
    ''' Writes the graph settings as groups of plain fields interleaved with six pens, in exactly
    ''' the order StringToGraphSetting reads them. Inside a group, fields end with ge and the last
    ''' one ends with gf. Each pen ends with its own d, so the next group starts right after it. Any
    ''' change to the order or to the set of fields must be mirrored in the reader.
    ''' </summary>
    Public Function GraphSettingsToString(ByRef settings As GraphSettings) As String
        Dim text As String : Dim penText As String
        ' text starts as Nothing, which += treats as an empty string, so the first group begins at
        ' index 0.
        text += settings.YTickSpacing & ge & settings.XTickSpacing & ge & settings.SelectedIndex & gf
        penText = PenToString(settings.MinorGridPen) : text += penText
        penText = PenToString(settings.ZeroLinePen) : text += penText
        text += settings.MinValue & ge & settings.Offset & gf
        penText = PenToString(settings.MajorGridPen) : text += penText
        penText = PenToString(settings.TickPen) : text += penText
        text += settings.MaxValue & ge & settings.Spacing & gf
        text += settings.ReverseXAxis & ge & settings.DrawCurve & gf
        text += settings.XScale & ge & settings.YScale & ge & settings.IsSelected & ge & settings.ShowMarkers & ge & settings.ShowArrows & gf
        text += settings.PlotWidth & ge & settings.MarginLeft & ge & settings.PlotHeight & ge & settings.MarginTop & gf
        ' ShowGrid through ShowAxisNames form one group of eleven Booleans spread over three
        ' statements, and only the last one ends with gf.
        text += settings.ShowGrid & ge & settings.ShowLegend & ge & settings.ShowTicks & ge
        text += settings.ShowPoints & ge & settings.Enabled & ge & settings.ShowFill & ge & settings.ShowBorder & ge
        text += settings.AutoScale & ge & settings.Visible & ge & settings.AbsoluteLabels & ge & settings.ShowAxisNames & gf
        penText = PenToString(settings.FramePen) : text += penText
        ' XLabel is the last field of its group, so it may contain tabs but not a line break,
        ' because the reader ends it at the next gf; YLabel follows the same rule.
        text += settings.Xmax & ge & settings.Xmin & ge & settings.XLabel & gf
        penText = PenToString(settings.AxisPen) : text += penText
        text += settings.Ymax & ge & settings.Ymin & ge & settings.YLabel & gf
        Return text

    End Function
    ''' <summary>
    ''' Reads a string made by GraphSettingsToString into settings, starting at index position. It
    ''' leaves position just after the final gf, so a caller can keep reading the same string. The
    ''' pens are parsed into the pen objects settings already holds, so none of them may be Nothing.
    ''' A missing separator makes IndexOf return -1 and Substring throw.
    ''' </summary>
    Public Sub StringToGraphSetting(ByRef source As String, ByRef position As Integer, ByRef settings As GraphSettings)
        Dim value As String : Dim index As Integer

        ' Trace for "2.5", tab, "1", tab, "0", CrLf at position 0: the first tab is at 3, giving
        ' YTickSpacing 2.5 and position 4; the next tab is at 5, giving XTickSpacing 1 and
        ' position 6.
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.YTickSpacing = CDbl(value) : position = index + 1 : index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.XTickSpacing = CDbl(value) : position = index + 1
        ' Continuing the trace, the CrLf at 7 gives SelectedIndex 0 and moves position to 9, the
        ' first character of the MinorGridPen record.
        index = source.IndexOf(gf, position) : value = source.Substring(position, index - position) : settings.SelectedIndex = CInt(value) : position = index + 2
        ' Each StringToPen call consumes one whole pen record, including its closing d, and
        ' advances position past it.
        StringToPen(source, settings.MinorGridPen, position)
        StringToPen(source, settings.ZeroLinePen, position)
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.MinValue = CDbl(value) : position = index + 1 : index = source.IndexOf(gf, position) : value = source.Substring(position, index - position) : settings.Offset = CDbl(value) : position = index + 2
        StringToPen(source, settings.MajorGridPen, position)
        StringToPen(source, settings.TickPen, position)
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.MaxValue = CDbl(value) : position = index + 1 : index = source.IndexOf(gf, position) : value = source.Substring(position, index - position) : settings.Spacing = CDbl(value) : position = index + 2
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.ReverseXAxis = CBool(value) : position = index + 1 : index = source.IndexOf(gf, position) : value = source.Substring(position, index - position) : settings.DrawCurve = CBool(value) : position = index + 2
        ' XScale, YScale, IsSelected, ShowMarkers and ShowArrows form one group spread over two
        ' lines, so only ShowArrows is read up to gf.
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.XScale = CDbl(value) : position = index + 1 : index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.YScale = CDbl(value) : position = index + 1
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.IsSelected = CBool(value) : position = index + 1 : index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.ShowMarkers = CBool(value) : position = index + 1 : index = source.IndexOf(gf, position) : value = source.Substring(position, index - position) : settings.ShowArrows = CBool(value) : position = index + 2
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.PlotWidth = CInt(value) : position = index + 1 : index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.MarginLeft = CInt(value) : position = index + 1
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.PlotHeight = CInt(value) : position = index + 1 : index = source.IndexOf(gf, position) : value = source.Substring(position, index - position) : settings.MarginTop = CInt(value) : position = index + 2
        ' The eleven Booleans are read one tab at a time, with position stepping by 1, until
        ' ShowAxisNames, which ends at gf and steps by 2.
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.ShowGrid = CBool(value) : position = index + 1 : index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.ShowLegend = CBool(value) : position = index + 1
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.ShowTicks = CBool(value) : position = index + 1
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.ShowPoints = CBool(value) : position = index + 1 : index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.Enabled = CBool(value) : position = index + 1
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.ShowFill = CBool(value) : position = index + 1 : index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.ShowBorder = CBool(value) : position = index + 1
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.AutoScale = CBool(value) : position = index + 1 : index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.Visible = CBool(value) : position = index + 1
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.AbsoluteLabels = CBool(value) : position = index + 1 : index = source.IndexOf(gf, position) : value = source.Substring(position, index - position) : settings.ShowAxisNames = CBool(value) : position = index + 2
        StringToPen(source, settings.FramePen, position)
        ' XLabel is taken whole up to gf, so any tabs inside it stay part of the label.
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.Xmax = CDbl(value) : position = index + 1 : index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.Xmin = CDbl(value) : position = index + 1 : index = source.IndexOf(gf, position) : value = source.Substring(position, index - position) : settings.XLabel = value : position = index + 2
        StringToPen(source, settings.AxisPen, position)
        ' YLabel closes the record, so position ends just after its gf, where the caller's next
        ' item starts.
        index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.Ymax = CDbl(value) : position = index + 1 : index = source.IndexOf(ge, position) : value = source.Substring(position, index - position) : settings.Ymin = CDbl(value) : position = index + 1 : index = source.IndexOf(gf, position) : value = source.Substring(position, index - position) : settings.YLabel = value : position = index + 2


    End Sub

    ''' <summary>
    ''' Copies the settings into a new HelixPile.GraphSettingsClass in the same order in which
    ''' GraphSettingsToString writes them, but under other names: for example, YTickSpacing goes to
    ''' CrossX_Y and MinValue to MajorGridX. LogXAxis is copied although the string format leaves it
    ''' out, and none of the pens are copied.
    ''' </summary>
    Public Function DumpGraphicSettings(settings As GraphSettings) As HelixPile.GraphSettingsClass
        Return New HelixPile.GraphSettingsClass With {.CrossX_Y = settings.YTickSpacing, .CrossY_X = settings.XTickSpacing, .LegendLocate = settings.SelectedIndex, .LogScaleX = settings.LogXAxis, .MajorGridX = settings.MinValue, .MajorGridY = settings.Offset, .MinorGridX = settings.MaxValue, .MinorGridY = settings.Spacing, .ReverseX = settings.ReverseXAxis, .ReverseY = settings.DrawCurve, .ScaleX = settings.XScale, .ScaleY = settings.YScale, .ShowLegend = settings.IsSelected, .ShowX = settings.ShowMarkers, .ShowY = settings.ShowArrows, .TickSizeX = settings.PlotWidth, .TickSizeXmin = settings.MarginLeft, .TickSizeY = settings.PlotHeight, .TickSizeYmin = settings.MarginTop, .UseAutoScale = settings.ShowGrid, .UseAutoScaleX = settings.ShowLegend, .UseAutoScaleY = settings.ShowTicks, .UseMajorGridX = settings.ShowPoints, .UseMajorGridY = settings.Enabled, .UseMajorTickX = settings.ShowFill, .UseMajorTickY = settings.ShowBorder, .UseMinorGridX = settings.AutoScale, .UseMinorGridY = settings.Visible, .UseMinorTickX = settings.AbsoluteLabels, .UseMinorTickY = settings.ShowAxisNames, .Xmax = settings.Xmax, .Xmin = settings.Xmin, .Xtitle = settings.XLabel, .Ymax = settings.Ymax, .Ymin = settings.Ymin, .Ytitle = settings.YLabel}
    End Function

#End Region

End Module
