Partial Module GeometryHelpers

    ''' <summary>
    ''' Reads the table (xValues, column of yValues) at x by linear interpolation between the two
    ''' rows that bracket x, as the one-column form does: index is the search hint and returns the
    ''' segment found; False, with y untouched, when x lies outside the table.
    ''' </summary>
    Public Function Find_VALatX(ByRef xValues() As Double, ByRef yValues(,) As Double, ByVal column As Integer, ByVal x As Double, ByRef y As Double, Optional ByRef index As Integer = 0) As Boolean
        If xValues Is Nothing OrElse yValues Is Nothing Then Return False
        Dim last As Integer = Math.Min(xValues.GetUpperBound(0), yValues.GetUpperBound(0))
        If last = 0 AndAlso x = xValues(0) Then
            y = yValues(0, column) : index = 0
            Return True
        End If
        If index < 0 OrElse index >= last Then index = 0
        For pass As Integer = 0 To 1
            For i As Integer = If(pass = 0, index, 0) To last - 1
                If x >= Math.Min(xValues(i), xValues(i + 1)) AndAlso x <= Math.Max(xValues(i), xValues(i + 1)) Then
                    If xValues(i + 1) = xValues(i) Then
                        y = yValues(i, column)
                    Else
                        y = yValues(i, column) + (yValues(i + 1, column) - yValues(i, column)) * (x - xValues(i)) / (xValues(i + 1) - xValues(i))
                    End If
                    index = i
                    Return True
                End If
            Next
        Next
        Return False
    End Function

End Module
