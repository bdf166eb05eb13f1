' Builds filled and outline geometry for a band along a polyline. Each routine turns the point
' arrays x, y and z into a GraphicsObjectInt holding two vertex rows: a baseline shifted by y0,
' and a copy displaced by x0 times a per-point value read from g. Segment indices join the two
' rows into four-entry cells, and a separate wire path runs from the first baseline point through
' the displaced row to the last baseline point. RenderPlotQx displaces along x and RenderPlotQy
' along y; otherwise both follow the same steps, coloring via SetGraphicsIntColor before indexing
' and calling the two opacity methods last.
Imports OpenTK
Imports System.Windows.Forms.DataVisualization.Charting

Imports ZedGraph
Imports MathNet.Numerics
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop

Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Imports DeepEx
Imports DeepExLinkCsharp
Imports Triangle
Imports netDxf.Tables
Partial Module PlotRenderer



#Region "Rendering Components"

    Friend Sub RenderPlotQx(ByVal x As Object,
                                         ByVal y As Object,
                                         ByVal z As Object,
                                         ByVal g As Object,
                                         ByVal x0 As Object,
                                         ByVal y0 As Object,
                                         ByVal gr As Object)
        'Index interpolation
        Dim nxLength As Integer = CallByName(x, TextDecoder.Decode("", 62929), CallType.Get, 0) + 1

        ' nxLength is the point count, taken as one more than a member of x read with argument 0.
        ' colors and vertices hold two rows of nxLength points at three values each, so nxLength 3
        ' gives 18 entries.
        Dim graphicTmp As New HelixPile.GraphicsObjectInt
        ReDim graphicTmp.colors(3 * nxLength * 2 - 1)
        ReDim graphicTmp.vertices(3 * nxLength * 2 - 1)
        ' One index block per segment between neighbouring points, its size given by
        ' BinaryResources.GetInt(15); with nxLength 1 the array is empty and the index loop below
        ' does not run.
        ReDim graphicTmp.indices(BinaryResources.GetInt(15) * (nxLength - 1) - 1)
        graphicTmp.renderingStyle = 0

        Dim nx0 As Integer = 0

        ' First row: point i displaced along x by x0 times the member of g(i), plus y0; it
        ' occupies vertex numbers 0 to nxLength - 1.
        For i As Integer = 0 To nxLength - 1
            graphicTmp.vertices(nx0) = x(i) + x0 * CallByName(g(i), TextDecoder.Decode("", 59936), CallType.Get) + y0
            graphicTmp.vertices(nx0 + 1) = y(i)
            graphicTmp.vertices(nx0 + 2) = z(i)
            nx0 += 3
        Next

        ' Second row is the baseline, shifted by y0 only, so its vertex numbers start at nxLength.
        For i As Integer = 0 To nxLength - 1
            graphicTmp.vertices(nx0) = x(i) + y0
            graphicTmp.vertices(nx0 + 1) = y(i)
            graphicTmp.vertices(nx0 + 2) = z(i)
            nx0 += 3
        Next

        SetGraphicsIntColor(graphicTmp, nxLength, gr)
        'Index array assignment
        nx0 = 0
        ' Each segment writes four indices, i, i + 1 and their baseline partners, going round the
        ' cell; for nxLength 3, segment 0 gives 0, 1, 4, 3. The write position advances by the
        ' same stride used to size the array.
        For i As Integer = 0 To nxLength - 2
            graphicTmp.indices(nx0) = i
            graphicTmp.indices(nx0 + 1) = i + 1
            graphicTmp.indices(nx0 + 2) = nxLength + i + 1
            graphicTmp.indices(nx0 + 3) = nxLength + i
            nx0 += BinaryResources.GetInt(15)
        Next

        'VERTICES, COLORS, AND INDICES FOR WIRE OBJECT
        ReDim graphicTmp.Wirevertices(3 * (nxLength + 2) - 1)
        ReDim graphicTmp.Wirecolors(3 * (nxLength + 2) - 1)
        ReDim graphicTmp.Wireindices(2 * (nxLength + 2 - 1) - 1)

        ' The wire path holds nxLength + 2 points: the first baseline point, the whole displaced
        ' row, then the last baseline point.
        nx0 = 0
        graphicTmp.Wirevertices(nx0) = x(0) + y0
        graphicTmp.Wirevertices(nx0 + 1) = y(0)
        graphicTmp.Wirevertices(nx0 + 2) = z(0)
        nx0 += 3

        For i = 0 To nxLength - 1
            graphicTmp.Wirevertices(nx0) = x(i) + x0 * CallByName(g(i), TextDecoder.Decode("", 59936), CallType.Get) + y0
            graphicTmp.Wirevertices(nx0 + 1) = y(i)
            graphicTmp.Wirevertices(nx0 + 2) = z(i)
            nx0 += 3
        Next

        graphicTmp.Wirevertices(nx0) = x(nxLength - 1) + y0
        graphicTmp.Wirevertices(nx0 + 1) = y(nxLength - 1)
        graphicTmp.Wirevertices(nx0 + 2) = z(nxLength - 1)

        ' Consecutive pairs link each wire point to the next; nxLength + 1 pairs exactly fill the
        ' array, so nxLength 3 gives (0,1) through (3,4).
        nx0 = 0
        For i = 0 To nxLength
            graphicTmp.Wireindices(nx0) = i
            graphicTmp.Wireindices(nx0 + 1) = i + 1

            nx0 += 2
        Next

        ' Both opacity calls use the same value and come after every array is filled.
        graphicTmp.drawWireOpacity(BinaryResources.GetDouble(17))
        graphicTmp.drawGraphicsOpacity(BinaryResources.GetDouble(17))
    End Sub

    ''' <summary>
    ''' Same construction as RenderPlotQx, but the g displacement is added to the y coordinate and
    ''' y0 shifts y, leaving x unchanged.
    ''' </summary>
    Friend Sub RenderPlotQy(ByVal x As Object,
                                         ByVal y As Object,
                                         ByVal z As Object,
                                         ByVal g As Object,
                                         ByVal x0 As Object,
                                         ByVal y0 As Object,
                                         ByVal gr As Object)
        'Index interpolation
        Dim nxLength As Integer = CallByName(x, TextDecoder.Decode("", 62166), CallType.Get, 0) + 1

        Dim graphicTmp As New HelixPile.GraphicsObjectInt
        ReDim graphicTmp.colors(3 * nxLength * 2 - 1)
        ReDim graphicTmp.vertices(3 * nxLength * 2 - 1)
        ReDim graphicTmp.indices(BinaryResources.GetInt(15) * (nxLength - 1) - 1)
        graphicTmp.renderingStyle = 0

        Dim nx0 As Integer = 0

        ' Displaced row: y(i) plus x0 times the member of g(i), plus y0.
        For i As Integer = 0 To nxLength - 1
            graphicTmp.vertices(nx0) = x(i)
            graphicTmp.vertices(nx0 + 1) = y(i) + x0 * CallByName(g(i), TextDecoder.Decode("", 59079), CallType.Get) + y0
            graphicTmp.vertices(nx0 + 2) = z(i)
            nx0 += 3
        Next

        For i As Integer = 0 To nxLength - 1
            graphicTmp.vertices(nx0) = x(i)
            graphicTmp.vertices(nx0 + 1) = y(i) + y0
            graphicTmp.vertices(nx0 + 2) = z(i)
            nx0 += 3
        Next

        SetGraphicsIntColor(graphicTmp, nxLength, gr)
        'Index array assignment
        nx0 = 0
        ' Same four-index cells as RenderPlotQx, offset by nxLength to reach the baseline row.
        For i As Integer = 0 To nxLength - 2
            graphicTmp.indices(nx0) = i
            graphicTmp.indices(nx0 + 1) = i + 1
            graphicTmp.indices(nx0 + 2) = nxLength + i + 1
            graphicTmp.indices(nx0 + 3) = nxLength + i
            nx0 += BinaryResources.GetInt(15)
        Next

        'VERTICES, COLORS, AND INDICES FOR WIRE OBJECT
        ReDim graphicTmp.Wirevertices(3 * (nxLength + 2) - 1)
        ReDim graphicTmp.Wirecolors(3 * (nxLength + 2) - 1)
        ReDim graphicTmp.Wireindices(2 * (nxLength + 2 - 1) - 1)

        nx0 = 0
        graphicTmp.Wirevertices(nx0) = x(0)
        graphicTmp.Wirevertices(nx0 + 1) = y(0) + y0
        graphicTmp.Wirevertices(nx0 + 2) = z(0)
        nx0 += 3

        ' The wire path wraps the displaced row between the first and last baseline points, giving
        ' nxLength + 2 points.
        For i = 0 To nxLength - 1
            graphicTmp.Wirevertices(nx0) = x(i)
            graphicTmp.Wirevertices(nx0 + 1) = y(i) + x0 * CallByName(g(i), TextDecoder.Decode("", 59079), CallType.Get) + y0
            graphicTmp.Wirevertices(nx0 + 2) = z(i)
            nx0 += 3
        Next

        graphicTmp.Wirevertices(nx0) = x(nxLength - 1)
        graphicTmp.Wirevertices(nx0 + 1) = y(nxLength - 1) + y0
        graphicTmp.Wirevertices(nx0 + 2) = z(nxLength - 1)

        nx0 = 0
        For i = 0 To nxLength
            graphicTmp.Wireindices(nx0) = i
            graphicTmp.Wireindices(nx0 + 1) = i + 1

            nx0 += 2
        Next

        graphicTmp.drawWireOpacity(BinaryResources.GetDouble(17))
        graphicTmp.drawGraphicsOpacity(BinaryResources.GetDouble(17))
    End Sub


#End Region

End Module
