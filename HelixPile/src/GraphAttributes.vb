''' <summary>
''' Drawing offsets of the points of a result graph in the DXF export (DxLinkWrapperClass.Graphs.renderDiagram):
''' along the graph, the length axis's value times the horizontal scale; across it, the value axis's value
''' (or its value just after the point) times the vertical scale.
''' </summary>
Public Class GraphAttributes
    Private ReadOnly lengthAxis As DeepExLink.GraphAxisDx
    Private ReadOnly valueAxis As DeepExLink.GraphAxisDx
    Private ReadOnly horScale As Double
    Private ReadOnly verScale As Double
    Private ReadOnly renderNegative As Boolean
    Private ReadOnly direction As Double

    ''' <param name="lengthAxis">The graph's horizontal axis: the points' positions along the graph.</param>
    ''' <param name="valueAxis">The axis drawn.</param>
    ''' <param name="valueLimits">The values that the available height is fitted to; Nothing: the axis's own values.</param>
    ''' <param name="horScale">Drawing units per unit of length.</param>
    ''' <param name="availableHeight">The height that the largest value reaches when fitToHeight.</param>
    ''' <param name="refScale">Drawing units per unit of value when not fitToHeight.</param>
    ''' <param name="fitToHeight">Scale the values so that the largest magnitude reaches the available height.</param>
    ''' <param name="renderNegative">Draw negative values below the base line; else they are drawn on it.</param>
    ''' <param name="upward">Positive values are drawn upward (else downward).</param>
    Public Sub New(ByRef lengthAxis As DeepExLink.GraphAxisDx, ByRef valueAxis As DeepExLink.GraphAxisDx, ByVal valueLimits As IEnumerable(Of Double),
                   ByVal horScale As Double, ByVal availableHeight As Double, ByVal refScale As Double,
                   ByVal fitToHeight As Boolean, ByVal renderNegative As Boolean, ByVal upward As Boolean)
        Me.lengthAxis = lengthAxis
        Me.valueAxis = valueAxis
        Me.horScale = horScale
        Me.renderNegative = renderNegative
        Me.direction = If(upward, 1.0, -1.0)
        Me.verScale = refScale
        If fitToHeight Then
            Dim limits As IEnumerable(Of Double) = valueLimits
            If limits Is Nothing Then limits = valueAxis.Values.Concat(valueAxis.AfterValues)
            Dim maxAbs As Double = 0.0
            For Each v As Double In limits
                maxAbs = Math.Max(maxAbs, Math.Abs(v))
            Next
            If maxAbs > 0.0 Then Me.verScale = availableHeight / maxAbs
        End If
    End Sub

    Public Function GetXvalue(ByVal i As Integer) As Double
        Return lengthAxis.GetValue(i) * horScale
    End Function

    Public Function GetYvalue(ByVal i As Integer) As Double
        Return ScaleValue(valueAxis.GetValue(i))
    End Function

    Public Function GetYvalueAfter(ByVal i As Integer) As Double
        Return ScaleValue(valueAxis.GetAfterValue(i))
    End Function

    ''' <summary>The offset along the graph of its last point.</summary>
    Public Function GetLastXvalue() As Double
        Return GetXvalue(valueAxis.Values.Count - 1)
    End Function

    Private Function ScaleValue(ByVal v As Double) As Double
        If Not renderNegative AndAlso v < 0.0 Then v = 0.0
        Return direction * v * verScale
    End Function
End Class
