Module PolygonUtils
    Public Function calcCroppedPolygon(ByRef lista_x As Double(), ByRef lista_y As Double(), ByVal xvalue1 As Double, ByVal yvalue1 As Double, ByVal xvalue2 As Double, ByVal yvalue2 As Double) _
                    As List(Of Double())

        Dim sp As New ObbeNia.sPolylineType

        For i As Integer = 0 To Math.Min(lista_x.Length - 1, lista_y.Length - 1)
            sp.addVertex(New ObbeNia.sVertexType(lista_x(i), lista_y(i), 0))
        Next

        sp.closed = True

        Dim sl As New ObbeNia.slineType
        sl.setFromPoints(New ObbeNia.sVertexType(xvalue1, yvalue1, 0), New ObbeNia.sVertexType(xvalue2, yvalue2, 0))

        Dim slist As New List(Of ObbeNia.sPolylineType)
        slist = sp.splitByLine(sl)

        For Each j As ObbeNia.sPolylineType In slist
            'è il vertice medio della polilinea
            Dim tmp As ObbeNia.sVertexType = j.calcVertexAverage
            Dim indexOfsplittedPolyLine As Integer = WhichSide(tmp.X, tmp.Y, xvalue1, yvalue1, xvalue2, yvalue2)
            'la richiesta è che la prima parte a sinistra della retta sia restituita
            If indexOfsplittedPolyLine = -1 Then
                Dim nSize As Integer = j.vertex.Count
                Dim xArr(nSize - 1) As Double
                Dim yArr(nSize - 1) As Double

                For z As Integer = 0 To nSize - 1
                    xArr(z) = j.vertex(z).X
                    yArr(z) = j.vertex(z).Y
                Next
                Return New List(Of Double()) From {xArr, yArr}
            End If
        Next

        Return Nothing

    End Function

    Public Function checkPointInPolygon(ByRef listx_double_array As Double(), ByRef listy_double_array As Double(), ByVal xpoint As Double, ByVal ypoint As Double) As Boolean


        Dim sp As New ObbeNia.sPolylineType

        For i As Integer = 0 To Math.Min(listx_double_array.Length - 1, listy_double_array.Length - 1)
            sp.addVertex(New ObbeNia.sVertexType(listx_double_array(i), listy_double_array(i), 0))
        Next

        sp.closed = True

        Dim checkVertice As New ObbeNia.sVertexType(xpoint, ypoint, 0)
        Return sp.containsVertex(checkVertice)

    End Function

    Friend Function WhichSide(ByVal x As Double, ByVal y As Double, ByVal xvalue1 As Double, ByVal yvalue1 As Double, ByVal xvalue2 As Double, ByVal yvalue2 As Double) As Integer
        ' Returns -1 if is at left of line through 2 given points
        ' Returns 1 if is at right
        ' Returns 0 if coincides with given line

        ' We will Use the determinant strategy, where the decisional det is
        '  x    y   1
        ' x1   y1   1       -> x(y1-y2) - y(x1-x2) + x1y2 - y1x2
        ' x2   y2   1
        ' ----------------------------------------------------------------------------------------------

        Dim det As Double = (y - yvalue1) * (xvalue2 - xvalue1) - (yvalue2 - yvalue1) * (x - xvalue1)

        If det > 0 Then
            Return -1
        ElseIf det = 0 Then
            Return 0
        Else
            Return 1
        End If
    End Function
End Module
