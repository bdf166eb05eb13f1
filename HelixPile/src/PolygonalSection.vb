''' <summary>
''' Holds a list of polygons and an Elastic material, and derives section properties from the
''' polygons' vertex coordinates. Area, centroid and both inertias are sums over consecutive vertex
''' pairs of each polygon, in the shoelace form of Green's theorem, with each polygon's terms scaled
''' by its EtoEratio and InOut values. CalculateCentroid calls calcA, and each inertia calls both
''' before shifting its origin-based sum to the centroid. The extent functions scan raw vertices
''' starting from seed values, so they return the seed when no vertex is visited.
''' </summary>
Public Class PolygonalSection
    Public Material As Elastic
    Public polygons As List(Of polygon)

    ''' <summary>
    ''' Both fields are created here, so polygons can be added right after construction without a
    ''' null check.
    ''' </summary>
    Sub New()
        Material = New Elastic
        polygons = New List(Of polygon)
    End Sub

    ''' <summary>
    ''' Empties only the polygon list; Material is kept as it is.
    ''' </summary>
    Sub clear()
        polygons.Clear()
    End Sub

    Sub addPolygon(polygon As polygon)
        polygons.Add(polygon)
    End Sub

    ''' <summary>
    ''' Declared without As, so the result comes back as Object. With an empty list, or polygons
    ''' with no vertices, the loops never run and the seed value is returned unchanged.
    ''' </summary>
    Function getXmax()
        Dim maxx = BinaryResources.GetDouble(1734)
        For k = BinaryResources.GetInt(1) To polygons.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To polygons(k).points2d.Count - BinaryResources.GetInt(0)
                maxx = Math.Max(maxx, polygons(k).points2d(i).x)
            Next
        Next

        Return maxx
    End Function

    ''' <summary>
    ''' Same scan as getXmax but keeps the smallest x, starting from its own seed.
    ''' </summary>
    Function getXmin()
        Dim minx = BinaryResources.GetDouble(308)
        For k = BinaryResources.GetInt(1) To polygons.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To polygons(k).points2d.Count - BinaryResources.GetInt(0)
                minx = Math.Min(minx, polygons(k).points2d(i).x)
            Next
        Next

        Return minx
    End Function

    ''' <summary>
    ''' Repeats the getXmax scan on y coordinates.
    ''' </summary>
    Function getYmax()
        Dim maxx = BinaryResources.GetDouble(1734)
        For k = BinaryResources.GetInt(1) To polygons.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To polygons(k).points2d.Count - BinaryResources.GetInt(0)
                maxx = Math.Max(maxx, polygons(k).points2d(i).y)
            Next
        Next

        Return maxx
    End Function

    ''' <summary>
    ''' Repeats the getXmin scan on y coordinates.
    ''' </summary>
    Function getYmin()
        Dim minx = BinaryResources.GetDouble(308)
        For k = BinaryResources.GetInt(1) To polygons.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To polygons(k).points2d.Count - BinaryResources.GetInt(0)
                minx = Math.Min(minx, polygons(k).points2d(i).y)
            Next
        Next

        Return minx
    End Function

    ''' <summary>
    ''' Each edge adds the x difference times the y sum of its two end vertices, multiplied by the
    ''' polygon's EtoEratio and InOut, so every polygon's contribution is weighted before summing.
    ''' </summary>
    Function calcA()
        Dim NetA = BinaryResources.GetDouble(8)
        For k = BinaryResources.GetInt(1) To polygons.Count - BinaryResources.GetInt(0)
            ' Vertex i is paired with vertex i + GetInt(0), and no index wraps around. The closing
            ' edge is therefore counted only when the outline repeats its first vertex at the end.
            For i = BinaryResources.GetInt(1) To polygons(k).points2d.Count - BinaryResources.GetInt(3)
                NetA += polygons(k).EtoEratio * polygons(k).InOut * (polygons(k).points2d(i).x - polygons(k).points2d(i + BinaryResources.GetInt(0)).x) * (polygons(k).points2d(i).y + polygons(k).points2d(i + BinaryResources.GetInt(0)).y) / BinaryResources.GetDouble(11)
            Next
        Next


        Return NetA
    End Function

    ''' <summary>
    ''' Every term is divided by a factor that includes netA. If calcA returns zero, the Double
    ''' divisions give infinity or NaN rather than raising an error.
    ''' </summary>
    Function CalculateCentroid() As point2d
        Dim netA = calcA()
        Dim Ctr = New point2d(BinaryResources.GetInt(1), BinaryResources.GetInt(1))

        For k = BinaryResources.GetInt(1) To polygons.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To polygons(k).points2d.Count - BinaryResources.GetInt(3)
                ' The x coordinate takes each edge's y change times the quadratic mix of its end x
                ' values. The y coordinate on the next line mirrors this with the roles of x and y
                ' swapped.
                Ctr.x = Ctr.x + polygons(k).EtoEratio * polygons(k).InOut * (polygons(k).points2d(i + BinaryResources.GetInt(0)).y - polygons(k).points2d(i).y) * (polygons(k).points2d(i).x ^ BinaryResources.GetDouble(11) + polygons(k).points2d(i).x * polygons(k).points2d(i + BinaryResources.GetInt(0)).x + polygons(k).points2d(i + BinaryResources.GetInt(0)).x ^ BinaryResources.GetDouble(11)) / (BinaryResources.GetInt(17) * netA)
                Ctr.y = Ctr.y + polygons(k).EtoEratio * polygons(k).InOut * (-polygons(k).points2d(i + BinaryResources.GetInt(0)).x + polygons(k).points2d(i).x) * (polygons(k).points2d(i).y ^ BinaryResources.GetDouble(11) + polygons(k).points2d(i).y * polygons(k).points2d(i + BinaryResources.GetInt(0)).y + polygons(k).points2d(i + BinaryResources.GetInt(0)).y ^ BinaryResources.GetDouble(11)) / (BinaryResources.GetInt(17) * netA)
            Next
        Next

        Return Ctr
    End Function

    Function CalculateInertiaX()
        Dim Ctr = CalculateCentroid()
        Dim netA = calcA()
        Dim MoI = BinaryResources.GetDouble(8)

        For k = BinaryResources.GetInt(1) To polygons.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To polygons(k).points2d.Count - BinaryResources.GetInt(3)

                ' Adds the second moment about the origin from each edge, using cubic terms in the
                ' end y values.
                MoI += polygons(k).EtoEratio * polygons(k).InOut * (-polygons(k).points2d(i + BinaryResources.GetInt(0)).x + polygons(k).points2d(i).x) * (polygons(k).points2d(i).y ^ BinaryResources.GetDouble(43) + polygons(k).points2d(i).y ^ BinaryResources.GetDouble(11) * polygons(k).points2d(i + BinaryResources.GetInt(0)).y + polygons(k).points2d(i).y * polygons(k).points2d(i + BinaryResources.GetInt(0)).y ^ BinaryResources.GetDouble(11) + polygons(k).points2d(i + BinaryResources.GetInt(0)).y ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
            Next
        Next
        ' Parallel-axis shift: subtracting area times the centroid offset moves the origin-based
        ' moment to the centroid's axis.
        MoI = MoI - (netA * Ctr.y ^ BinaryResources.GetDouble(11))
        Return MoI
    End Function

    Function CalculateInertiaZ()
        Dim Ctr = CalculateCentroid()
        Dim netA = calcA()
        Dim MoI = BinaryResources.GetDouble(8)

        For k = BinaryResources.GetInt(1) To polygons.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To polygons(k).points2d.Count - BinaryResources.GetInt(3)

                MoI += polygons(k).EtoEratio * polygons(k).InOut * (polygons(k).points2d(i + BinaryResources.GetInt(0)).y - polygons(k).points2d(i).y) * (polygons(k).points2d(i).x ^ BinaryResources.GetDouble(43) + polygons(k).points2d(i).x ^ BinaryResources.GetDouble(11) * polygons(k).points2d(i + BinaryResources.GetInt(0)).x + polygons(k).points2d(i).x * polygons(k).points2d(i + BinaryResources.GetInt(0)).x ^ BinaryResources.GetDouble(11) + polygons(k).points2d(i + BinaryResources.GetInt(0)).x ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
            Next
        Next
        ' Same shift as CalculateInertiaX, using the centroid's x offset because this sum is built
        ' from x coordinates.
        MoI = MoI - (netA * Ctr.x ^ BinaryResources.GetDouble(11))

        Return MoI
    End Function

    Function CalculatePolarInertia()
        ' Each call recomputes the centroid and area inside both inertia functions.
        Return CalculateInertiaZ() + CalculateInertiaX()
    End Function

    ''' <summary>
    ''' Starts from its own seed and returns that seed when no polygon passes the InOut test.
    ''' </summary>
    Function getTopY()
        Dim maxy = BinaryResources.GetDouble(2812)
        For k = BinaryResources.GetInt(1) To polygons.Count - BinaryResources.GetInt(0)
            ' Only polygons whose InOut equals GetInt(0) are scanned. The vertex loop ends at the
            ' same bound as the edge sums, not the one used by getYmax.
            If polygons(k).InOut = BinaryResources.GetInt(0) Then
                For i = BinaryResources.GetInt(1) To polygons(k).points2d.Count - BinaryResources.GetInt(3)
                    maxy = Math.Max(maxy, polygons(k).points2d(i).y)
                Next
            End If
        Next
        Return maxy
    End Function

    Function getBottomY()
        ' Mirrors getTopY for the lowest y, with the same InOut filter and its own seed value.
        Dim miny = BinaryResources.GetDouble(314)
        For k = BinaryResources.GetInt(1) To polygons.Count - BinaryResources.GetInt(0)
            If polygons(k).InOut = BinaryResources.GetInt(0) Then
                For i = BinaryResources.GetInt(1) To polygons(k).points2d.Count - BinaryResources.GetInt(3)

                    miny = Math.Min(miny, polygons(k).points2d(i).y)

                Next
            End If
        Next
        Return miny
    End Function
End Class
