Partial Module GeometryHelpers

    ''' <summary>
    ''' Area of the triangle that a ground line at angle (radians) above the horizontal closes over a
    ''' horizontal length B on a unit height, over the area with a horizontal ground: 1 + B tan(angle)
    ''' (1 for a horizontal ground). The earth pressure routines take it as the coefficient where no
    ''' friction angle and no wall friction act.
    ''' </summary>
    Public Function TriangleAreaRatioWithBhorizontal(ByVal B As Double, ByVal Angle As Double) As Double
        Return 1.0 + B * Math.Tan(Angle)
    End Function

    ''' <summary>
    ''' Value at x on the straight line through (x1, y1) and (x2, y2). Equal x1 and x2 give y1.
    ''' </summary>
    Public Function Find_VALinBetweenX(ByVal x As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        If x2 = x1 Then Return y1
        Return y1 + (x - x1) * (y2 - y1) / (x2 - x1)
    End Function

    ''' <summary>
    ''' Y at x on the straight line through two points.
    ''' </summary>
    Public Function Find_VALinBetweenX(ByVal x As Double, ByVal p1 As GraphDrawing2.DataPoint, ByVal p2 As GraphDrawing2.DataPoint) As Double
        Return Find_VALinBetweenX(x, p1.X, p1.Y, p2.X, p2.Y)
    End Function

    ''' <summary>
    ''' X at y on the straight line through two points.
    ''' </summary>
    Public Function Find_xVALinBetweenY(ByVal y As Double, ByVal p1 As GraphDrawing2.DataPoint, ByVal p2 As GraphDrawing2.DataPoint) As Double
        Return Find_VALinBetweenX(y, p1.Y, p1.X, p2.Y, p2.X)
    End Function

    ''' <summary>
    ''' Reads the table (xValues, yValues) at x by linear interpolation between the two rows that
    ''' bracket x. index is a hint: the search starts at that segment, then from the first, and
    ''' index returns the segment found. False, with y untouched, when x lies outside the table.
    ''' </summary>
    Public Function Find_VALatX(ByRef xValues() As Double, ByRef yValues() As Double, ByVal x As Double, ByRef y As Double, Optional ByRef index As Integer = 0) As Boolean
        If xValues Is Nothing OrElse yValues Is Nothing Then Return False
        Dim last As Integer = Math.Min(xValues.GetUpperBound(0), yValues.GetUpperBound(0))
        If last = 0 AndAlso x = xValues(0) Then
            y = yValues(0) : index = 0
            Return True
        End If
        If index < 0 OrElse index >= last Then index = 0
        For pass As Integer = 0 To 1
            For i As Integer = If(pass = 0, index, 0) To last - 1
                If x >= Math.Min(xValues(i), xValues(i + 1)) AndAlso x <= Math.Max(xValues(i), xValues(i + 1)) Then
                    y = Find_VALinBetweenX(x, xValues(i), yValues(i), xValues(i + 1), yValues(i + 1))
                    index = i
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reads a list of points (X, Y) at x as the array form does.
    ''' </summary>
    Public Function Find_VALatX(ByRef points As List(Of GraphDrawing2.DataPoint), ByVal x As Double, ByRef y As Double, Optional ByRef index As Integer = 0) As Boolean
        If points Is Nothing Then Return False
        Return Find_VALatX(points.ToArray(), x, y, index)
    End Function

    ''' <summary>
    ''' Reads an array of points (X, Y) at x as the array form does.
    ''' </summary>
    Public Function Find_VALatX(ByRef points() As GraphDrawing2.DataPoint, ByVal x As Double, ByRef y As Double, Optional ByRef index As Integer = 0) As Boolean
        If points Is Nothing Then Return False
        Dim xs As Double() = points.Select(Function(p) p.X).ToArray()
        Dim ys As Double() = points.Select(Function(p) p.Y).ToArray()
        Return Find_VALatX(xs, ys, x, y, index)
    End Function

    ''' <summary>
    ''' Exchanges two values.
    ''' </summary>
    Public Sub SwapValues(Of T)(ByRef a As T, ByRef b As T)
        Dim temp As T = a
        a = b
        b = temp
    End Sub

    ''' <summary>
    ''' True when a and b differ by no more than tolerance.
    ''' </summary>
    Public Function VAL_IsWithinTolerance(ByVal a As Double, ByVal b As Double, ByVal tolerance As Double) As Boolean
        Return Math.Abs(a - b) <= tolerance
    End Function

End Module
