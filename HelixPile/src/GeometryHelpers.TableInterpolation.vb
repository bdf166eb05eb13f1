Partial Module GeometryHelpers

    ''' <summary>
    ''' Reads the table (xValues, column of yValues) at x by linear interpolation between the two
    ''' rows that bracket x, as the one-column form does: index is the search hint and returns the
    ''' segment found; False, with y untouched, when x lies outside the table.
    ''' </summary>
    Public Function Find_VALatX(ByRef xValues() As Double, ByRef yValues(,) As Double, ByVal column As Integer, ByVal x As Double, ByRef y As Double, Optional ByRef index As Integer = 0) As Boolean
        If xValues Is Nothing OrElse yValues Is Nothing Then Return False
        Dim columnValues(yValues.GetUpperBound(0)) As Double
        For i As Integer = 0 To columnValues.GetUpperBound(0)
            columnValues(i) = yValues(i, column)
        Next
        Return Find_VALatX(xValues, columnValues, x, y, index)
    End Function

End Module
