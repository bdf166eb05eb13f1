Partial Module GeometryHelpers

#Region "  Node Distance  "
    Public Function Node_DistancePlan(ByRef A As GraphDrawing2.DataPoint, ByRef B As GraphDrawing2.DataPoint) As Double

        '0 , 2 Cycles
        '2 Additions/Subtractions
        '1 Function Calls: sqrt
        '5 Multiplications
        '2 Subroutine Calls: pow
        Return Math.Sqrt((B.X - A.X) ^ 2 + (B.Y - A.Y) ^ 2)

    End Function
#End Region

    Public Function FindNodeAtElevationForLine(ByVal pt1 As NodeTools.Node, ByVal pt2 As NodeTools.Node, ByVal Elevation As Double) As NodeTools.Node

        If (pt1.Z = pt2.Z) Then Throw New ArgumentException("Line: does not have a slope.")
        Dim u As Double = (Elevation - pt1.Z) / (pt2.Z - pt1.Z)
        Dim x As Double = pt1.X + u * (pt2.X - pt1.X)
        Dim y As Double = pt1.Y + u * (pt2.Y - pt1.Y)

        Return New NodeTools.Node(False) With {.X = x, .Y = y, .Z = Elevation}
    End Function

#Region "  Mid Vector  "

    Public Function FindMidPoint(ByRef A As NodeTools.Node, ByRef b As NodeTools.Node) As NodeTools.Node

        Return New NodeTools.Node(False) With {.X = 0.5 * (A.X + b.X), .Y = 0.5 * (A.Y + b.Y), .Z = 0.5 * (A.Z + b.Z)}

    End Function
    Public Function FindMidPoint(ByRef A As SlabReinforcement.SlabPoint, ByRef b As SlabReinforcement.SlabPoint) As SlabReinforcement.SlabPoint

        Return New SlabReinforcement.SlabPoint With {.X = 0.5 * (A.X + b.X), .Y = 0.5 * (A.Y + b.Y), .Z = 0.5 * (A.Z + b.Z)}

    End Function
    Public Function FindUnitVector(ByRef A As SlabReinforcement.SlabPoint, ByRef b As SlabReinforcement.SlabPoint) As SlabReinforcement.SlabPoint

        Dim r As New SlabReinforcement.SlabPoint()
        Dim d As Double = Node_Distance(A, b)

        r.X = (b.X - A.X) / d
        r.Y = (b.Y - A.Y) / d
        r.Z = (b.Z - A.Z) / d

        Return r
    End Function

#End Region
#Region "Find Centroid of a polygon"

    Public Function Find_Centroid_TrapezoidVals(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double, ByRef e As Double, ByRef f As Double, ByRef g As Double, ByRef h As Double) As Boolean

        Try

            'Explicit variables
            Dim nh, dh, nw, Aw, dist As Double


            'Find Xgl
            If (a <> c) Then

                dist = c - a  'Length of the segment
                nh = d * dist  'Primary Polygon
                dh = (f - d) * dist / 2  'Triangle
                Aw = nh + dh
                If (Aw <> 0) Then

                    nw = nh * (a + dist / 2.0) + dh * (a + dist * 2.0 / 3.0)

                    g = nw / Aw
                Else

                    g = (a + c) / 2

                End If

            Else
                g = a
            End If

            'Find Ygl
            If (b <> e) Then

                dist = e - b  'Length of the segment
                nh = d * dist  'Primary Polygon
                dh = (f - d) * dist / 2  'Triangle
                Aw = nh + dh
                If (Aw <> 0) Then
                    nw = nh * (b + dist / 2.0) + dh * (b + dist * 2.0 / 3.0)
                    h = nw / Aw

                Else
                    h = (b + e) / 2
                End If

            Else
                h = b
            End If

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Calculates the area of a polygon.
    ''' </summary>
    Public Function Region_Area(ByRef x() As Double, ByRef y() As Double, ByRef Abso As Boolean) As Double

        'Number of points of the polygon
        Dim n As Integer = x.GetUpperBound(0)

        Dim tArea As Double = 0.0, I As Integer, tSum As Double = 0.0
        Dim tSum2 As Double = 0.0
        For I = 0 To n - 1
            tSum = tSum + (x(I) * y(I + 1))
            tSum2 = tSum2 + (x(I + 1) * y(I))
        Next I
        tSum = tSum + (x(n) * y(0))
        tSum2 = tSum2 + (x(0) * y(n))
        If (Abso = True) Then
            tArea = Math.Abs(tSum - tSum2) / 2
        Else
            tArea = (tSum - tSum2) / 2
        End If
        Return tArea

    End Function

    ''' <summary>
    ''' Calculates the area of a polygon.
    ''' </summary>
    Public Function Region_Area(ByRef List_Nodes As List(Of GraphDrawing2.DataPoint), ByRef Abso As Boolean) As Double


        'Number of points of the polygon
        Dim n As Integer = (List_Nodes.Count - 1)

        Dim tArea As Double = 0.0, I As Integer, tSum As Double = 0.0
        Dim tSum2 As Double = 0.0
        For I = 0 To n - 1
            tSum = tSum + (List_Nodes(I).X * List_Nodes(I + 1).Y)
            tSum2 = tSum2 + (List_Nodes(I + 1).X * List_Nodes(I).Y)
        Next I
        tSum = tSum + (List_Nodes(n).X * List_Nodes(0).Y)
        tSum2 = tSum2 + (List_Nodes(0).X * List_Nodes(n).Y)
        If (Abso = True) Then
            tArea = Math.Abs(tSum - tSum2) / 2
        Else
            tArea = (tSum - tSum2) / 2
        End If
        Return tArea


    End Function

    ''' <summary>
    ''' Calculates the area of a polygon.
    ''' </summary>
    Public Function Region_Area(ByRef List_Nodes() As GraphDrawing2.DataPoint, ByRef Abso As Boolean) As Double


        'Number of points of the polygon
        Dim n As Integer = List_Nodes.GetUpperBound(0)

        Dim tArea As Double = 0.0, I As Integer, tSum As Double = 0.0
        Dim tSum2 As Double = 0.0
        For I = 0 To n - 1
            tSum = tSum + (List_Nodes(I).X * List_Nodes(I + 1).Y)
            tSum2 = tSum2 + (List_Nodes(I + 1).X * List_Nodes(I).Y)
        Next I
        tSum = tSum + (List_Nodes(n).X * List_Nodes(0).Y)
        tSum2 = tSum2 + (List_Nodes(0).X * List_Nodes(n).Y)
        If (Abso = True) Then
            tArea = Math.Abs(tSum - tSum2) / 2
        Else
            tArea = (tSum - tSum2) / 2
        End If
        Return tArea


    End Function

    ''' <summary>
    ''' Calculates the area of a polygon.
    ''' </summary>
    Public Function Region_Area(ByRef List_Nodes As List(Of NodeTools.Node), ByRef Abso As Boolean) As Double


        'Number of points of the polygon
        Dim n As Integer = (List_Nodes.Count - 1)

        Dim tArea As Double = 0.0, I As Integer, tSum As Double = 0.0
        Dim tSum2 As Double = 0.0
        For I = 0 To n - 1
            tSum = tSum + (List_Nodes(I).X * List_Nodes(I + 1).Y)
            tSum2 = tSum2 + (List_Nodes(I + 1).X * List_Nodes(I).Y)
        Next I
        tSum = tSum + (List_Nodes(n).X * List_Nodes(0).Y)
        tSum2 = tSum2 + (List_Nodes(0).X * List_Nodes(n).Y)
        If (Abso = True) Then
            tArea = Math.Abs(tSum - tSum2) / 2
        Else
            tArea = (tSum - tSum2) / 2
        End If
        Return tArea


    End Function

    ''' <summary>
    ''' Calculates the area of a polygon.
    ''' </summary>
    Public Function Region_Area(ByRef List_Nodes As List(Of SlabReinforcement.SlabPoint), ByRef Abso As Boolean) As Double


        'Number of points of the polygon
        Dim n As Integer = (List_Nodes.Count - 1)

        Dim tArea As Double = 0.0, I As Integer, tSum As Double = 0.0
        Dim tSum2 As Double = 0.0
        For I = 0 To n - 1
            tSum = tSum + (List_Nodes(I).X * List_Nodes(I + 1).Y)
            tSum2 = tSum2 + (List_Nodes(I + 1).X * List_Nodes(I).Y)
        Next I
        tSum = tSum + (List_Nodes(n).X * List_Nodes(0).Y)
        tSum2 = tSum2 + (List_Nodes(0).X * List_Nodes(n).Y)
        If (Abso = True) Then
            tArea = Math.Abs(tSum - tSum2) / 2
        Else
            tArea = (tSum - tSum2) / 2
        End If
        Return tArea

    End Function

    ''' <summary>
    ''' Calculates the area of a polygon taking into account values XZ
    ''' </summary>
    Public Function Region_AreaXZ(ByRef List_Nodes As List(Of SlabReinforcement.SlabPoint), ByRef Abso As Boolean) As Double

        'Number of points of the polygon
        Dim n As Integer = (List_Nodes.Count - 1)

        Dim tArea As Double = 0.0, I As Integer, tSum As Double = 0.0
        Dim tSum2 As Double = 0.0
        For I = 0 To n - 1
            tSum = tSum + (List_Nodes(I).X * List_Nodes(I + 1).Z)
            tSum2 = tSum2 + (List_Nodes(I + 1).X * List_Nodes(I).Z)
        Next I
        tSum = tSum + (List_Nodes(n).X * List_Nodes(0).Z)
        tSum2 = tSum2 + (List_Nodes(0).X * List_Nodes(n).Z)
        If (Abso = True) Then
            tArea = Math.Abs(tSum - tSum2) / 2
        Else
            tArea = (tSum - tSum2) / 2
        End If
        Return tArea

    End Function

    ''' <summary>
    ''' Calculates the area of a polygon.
    ''' </summary>
    Public Sub Region_Area_Centroid(ByRef x() As Double, ByRef y() As Double, ByRef TotArea As Double, ByRef CentroidX As Double, ByRef CentroidY As Double)

        'Number of points of the polygon
        Dim n As Integer = x.GetUpperBound(0)
        Dim I As Integer, tSum As Double, Jplus As Integer
        Dim tCX As Double = 0.0, tCY As Double = 0.0
        Dim minY As Double = y(0)

        For I = 0 To n - 1
            Jplus = I + 1
            tSum = x(I) * y(Jplus) - x(Jplus) * y(I)
            tCX = tCX + (x(I) + x(Jplus)) * tSum
            tCY = tCY + (y(I) + y(Jplus)) * tSum
            minY = Math.Min(minY, y(I))
        Next I
        I = n
        Jplus = 0
        tSum = x(I) * y(Jplus) - x(Jplus) * y(I)
        tCX = tCX + tSum * (x(I) + x(Jplus))
        tCY = tCY + tSum * (y(I) + y(Jplus))
        minY = Math.Min(minY, y(I))
        'Centroid
        If (TotArea >= 0) Then
            Dim mag As Double = 1
            If (Math.Round(tCY / (6.0# * TotArea), 15) < Math.Round(minY, 15)) Then mag = -1
            CentroidX = mag * tCX / (6.0# * TotArea)
            CentroidY = mag * tCY / (6.0# * TotArea)
        End If

    End Sub

    ''' <summary>
    ''' Calculates the area of a polygon.
    ''' </summary>
    Public Function Region_Area_Centroid(ByRef List_Nodes As List(Of GraphDrawing2.DataPoint), ByRef CentroidX As Double, ByRef CentroidY As Double) As Double


        Dim TotArea As Double = Region_Area(List_Nodes, True)
        'Number of points of the polygon
        Dim n As Integer = (List_Nodes.Count - 1)
        Dim I As Integer, tSum As Double, Jplus As Integer
        Dim tCX As Double = 0.0, tCY As Double = 0.0
        Dim minY As Double = List_Nodes(0).Y

        For I = 0 To n - 1
            Jplus = I + 1
            tSum = List_Nodes(I).X * List_Nodes(Jplus).Y - List_Nodes(Jplus).X * List_Nodes(I).Y
            tCX = tCX + (List_Nodes(I).X + List_Nodes(Jplus).X) * tSum
            tCY = tCY + (List_Nodes(I).Y + List_Nodes(Jplus).Y) * tSum
            minY = Math.Min(minY, List_Nodes(I).Y)
        Next I
        I = n
        Jplus = 0
        tSum = List_Nodes(I).X * List_Nodes(Jplus).Y - List_Nodes(Jplus).X * List_Nodes(I).Y
        tCX = tCX + tSum * (List_Nodes(I).X + List_Nodes(Jplus).X)
        tCY = tCY + tSum * (List_Nodes(I).Y + List_Nodes(Jplus).Y)
        minY = Math.Min(minY, List_Nodes(I).Y)
        'Centroid
        If (TotArea <> 0) Then
            Dim mag As Double = 1
            If (Math.Round(tCY / (6.0# * TotArea), 15) < Math.Round(minY, 15)) Then mag = -1
            CentroidX = mag * tCX / (6.0# * TotArea)
            CentroidY = mag * tCY / (6.0# * TotArea)
        End If

        Return Math.Abs(TotArea)

    End Function

    ''' <summary>
    ''' Calculates the area of a polygon.
    ''' </summary>
    Public Function Region_Area_Centroid(ByRef List_Nodes As List(Of NodeTools.Node), ByRef CentroidX As Double, ByRef CentroidY As Double) As Double


        Dim TotArea As Double = Region_Area(List_Nodes, True)
        'Number of points of the polygon
        Dim n As Integer = (List_Nodes.Count - 1)
        Dim I As Integer, tSum As Double, Jplus As Integer
        Dim tCX As Double = 0.0, tCY As Double = 0.0
        Dim minY As Double = List_Nodes(0).Y

        For I = 0 To n - 1
            Jplus = I + 1
            tSum = List_Nodes(I).X * List_Nodes(Jplus).Y - List_Nodes(Jplus).X * List_Nodes(I).Y
            tCX = tCX + (List_Nodes(I).X + List_Nodes(Jplus).X) * tSum
            tCY = tCY + (List_Nodes(I).Y + List_Nodes(Jplus).Y) * tSum
            minY = Math.Min(minY, List_Nodes(I).Y)
        Next I
        I = n
        Jplus = 0
        tSum = List_Nodes(I).X * List_Nodes(Jplus).Y - List_Nodes(Jplus).X * List_Nodes(I).Y
        tCX = tCX + tSum * (List_Nodes(I).X + List_Nodes(Jplus).X)
        tCY = tCY + tSum * (List_Nodes(I).Y + List_Nodes(Jplus).Y)
        minY = Math.Min(minY, List_Nodes(I).Y)
        'Centroid
        If (TotArea <> 0) Then
            Dim mag As Double = 1
            If (Math.Round(tCY / (6.0# * TotArea), 15) < Math.Round(minY, 15)) Then mag = -1
            CentroidX = mag * tCX / (6.0# * TotArea)
            CentroidY = mag * tCY / (6.0# * TotArea)
        End If

        Return Math.Abs(TotArea)

    End Function

    ''' <summary>
    ''' Calculates the area of a polygon.
    ''' </summary>
    Public Function Region_Area_Centroid_XZ(ByRef List_Nodes As List(Of SlabReinforcement.SlabPoint), ByRef CentroidX As Double, ByRef CentroidY As Double) As Double


        Dim TotArea As Double = Region_AreaXZ(List_Nodes, True)
        'Number of points of the polygon
        Dim n As Integer = (List_Nodes.Count - 1)
        Dim I As Integer, tSum As Double, Jplus As Integer
        Dim tCX As Double = 0.0, tCY As Double = 0.0
        Dim minY As Double = List_Nodes(0).Z

        For I = 0 To n - 1
            Jplus = I + 1
            tSum = List_Nodes(I).X * List_Nodes(Jplus).Z - List_Nodes(Jplus).X * List_Nodes(I).Z
            tCX = tCX + (List_Nodes(I).X + List_Nodes(Jplus).X) * tSum
            tCY = tCY + (List_Nodes(I).Z + List_Nodes(Jplus).Z) * tSum
            minY = Math.Min(minY, List_Nodes(I).Z)
        Next I
        I = n
        Jplus = 0
        tSum = List_Nodes(I).X * List_Nodes(Jplus).Z - List_Nodes(Jplus).X * List_Nodes(I).Z
        tCX = tCX + tSum * (List_Nodes(I).X + List_Nodes(Jplus).X)
        tCY = tCY + tSum * (List_Nodes(I).Z + List_Nodes(Jplus).Z)
        minY = Math.Min(minY, List_Nodes(I).Z)
        'Centroid
        If (TotArea <> 0) Then
            Dim mag As Double = 1
            If (Math.Round(tCY / (6.0# * TotArea), 15) < Math.Round(minY, 15)) Then mag = -1
            CentroidX = mag * tCX / (6.0# * TotArea)
            CentroidY = mag * tCY / (6.0# * TotArea)
        End If

        Return Math.Abs(TotArea)

    End Function


    ''' <summary>
    ''' Calculates the Perimeter of a polygon.
    ''' </summary>
    ''' <param name="x">Coordinates X</param>
    ''' <param name="y">Coordinates Y</param>
    ''' <param name="closed">Determines if the polygon is closed</param>
    Public Function Region_Perimeter(ByRef x() As Double, ByRef y() As Double, ByRef closed As Boolean) As Double

        Dim xcount As Integer
        Dim k As Integer = 0
        Dim tot As Double = 0.0
        Try
            'Number of angles
            xcount = x.GetUpperBound(0)
            'Circumference
            For k = 1 To xcount
                tot += Math.Sqrt((x(k) - x(k - 1)) ^ 2 + (y(k) - y(k - 1)) ^ 2)
            Next

            'Last segment
            If closed = True Then
                tot += Math.Sqrt((x(xcount) - x(0)) ^ 2 + (y(xcount) - y(0)) ^ 2)
            End If

            Return tot
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Calculates the Perimeter of a polygon.
    ''' </summary>
    ''' <param name="x">Coordinates X</param>
    ''' <param name="y">Coordinates Y</param>
    ''' <param name="closed">Determines if the polygon is closed</param>
    Public Function Region_Perimeter(ByRef x() As Double, ByRef y() As Double, ByRef closed As Boolean, ByRef IsOpeneded() As Boolean) As Double

        Dim xcount As Integer
        Dim k As Integer = 0
        Dim tot As Double = 0.0
        Try
            'Number of angles
            xcount = x.GetUpperBound(0)
            'Circumference
            For k = 1 To xcount
                If IsOpeneded(k - 1) = True Then
                    tot += Math.Sqrt((x(k) - x(k - 1)) ^ 2 + (y(k) - y(k - 1)) ^ 2)
                End If
            Next

            'Last segment
            If (closed = True) Then
                tot += Math.Sqrt((x(xcount) - x(0)) ^ 2 + (y(xcount) - y(0)) ^ 2)
            End If

            Return tot
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Calculates the average of a group in function of a weight
    ''' </summary>
    ''' <param name="X">Coordinates</param>
    ''' <param name="A">Weight</param>
    ''' <param name="Average">Average of the function</param>
    Public Function AverageXA(ByRef X() As Double, ByRef A() As Double, ByRef Average As Double) As Boolean

        Try
            Dim tAverage As Double = Nothing, tSumXA As Double = 0.0, tSumA As Double = 0.0

            'Steps to calculate average
            Dim I As Integer
            For I = 0 To X.GetUpperBound(0)
                tSumXA += X(I) * A(I)
                tSumA += X(I)
            Next I

            'Average
            tAverage = tSumXA / tSumA
            Average = tAverage
            Return True

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Calculates the average of a group in function of a weight
    ''' </summary>
    ''' <param name="X">Coordinates</param>
    ''' <param name="A">Weight</param>
    ''' <param name="Average">Average of the function</param>
    Public Function AverageXA(ByRef X() As Double, ByRef A() As Double, ByRef Average As Double, ByRef Propiedad() As Double) As Boolean

        Try
            Dim tAverage As Double = Nothing, tSumXA As Double = 0.0


            'Steps to calculate average
            Dim k As Integer
            For k = 0 To X.GetUpperBound(0)
                tSumXA += Propiedad(k) * X(k) * A(k)

            Next k

            'Average
            tAverage = tSumXA / (X.GetUpperBound(0) + 1)
            Average = tAverage
            Return True

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Calculates the moment of inertia according to a pole.
    ''' </summary>
    Public Function MomentInertia_Agroup(ByRef A() As Double, ByRef X() As Double, ByRef MC As Double) As Double

        Try

            Dim MomentI As Double = Nothing, sumNum As Double = 0.0

            Dim I As Integer
            For I = 0 To A.GetUpperBound(0)
                sumNum += A(I) * (X(I) - MC) ^ 2
            Next I

            MomentI = sumNum

            Return MomentI

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Calculates the moment of inertia according to a pole.
    ''' </summary>
    Public Function MomentInertia_Agroup(ByRef A() As Double, ByRef X() As Double, ByRef MC As Double, ByRef Propiedad() As Double) As Double

        Try

            Dim MomentI As Double = Nothing, sumNum As Double = 0.0

            Dim I As Integer
            For I = 0 To A.GetUpperBound(0)
                sumNum += Propiedad(I) * A(I) * (X(I) - MC) ^ 2
            Next I

            MomentI = sumNum

            Return MomentI

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Secant of circles of radius = 1: Area, Modulus of elasticity, Moment about x in terms of the secant radius
    ''' </summary>
    ''' <remarks>
    ''' 16 , 2 Cycles
    ''' 5 Additions/Subtractions
    ''' 1 Function Calls: acos
    ''' 28 Multiplications
    ''' 7 Divisions
    ''' 3 Subroutine Calls: pow.
    ''' </remarks>
    Public Sub SecantCirclesProperties(ByRef R As Double, ByRef DistanceCenter As Double, ByRef tArea As Double, ByRef tModEst As Double, ByRef tMOrigin_x As Double)

        Dim rstat As Double = R / 2.0

        'Steps for the determination of the area and module statistics
        If (R <= DistanceCenter / 2.0) Then
            tArea = Math.PI * R ^ 2 / 4.0
            tModEst = Math.PI * R ^ 3 / BinaryResources.GetDouble(135)
            tMOrigin_x = Math.PI * R ^ 4 / BinaryResources.GetDouble(244)
        Else

            Dim tTwo As Double, tThree As Double

            tArea = Math.PI * R ^ 2 / 4.0
            tModEst = Math.PI * R ^ 3 / BinaryResources.GetDouble(135)
            tMOrigin_x = Math.PI * R ^ 4 / BinaryResources.GetDouble(244)

            Dim rd As Double = Math.Acos(DistanceCenter * 0.5 / R)

            tTwo = rd * rstat ^ 2
            tThree = (BinaryResources.GetDouble(1) * rstat ^ 4) * (rd - 0.5 * Math.Sin(2 * rd))

            tArea -= 2 * tTwo
            tMOrigin_x -= 2 * tThree

            tModEst = tMOrigin_x / rstat
        End If

    End Sub

#End Region

#Region "  Rotate Coordinates  "

    Public Sub Rotate_Coordinates(ByRef X As Double, ByRef Y As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef u As Double)

        '22 , 1 Cycle
        '5 Additions/Subtractions
        '2 Function Calls: sqrt, atan2
        '7 Multiplications
        '1 Division
        '0 Subroutine Calls
        '1 External Operator...Atan and Cos(or Sin)

        'Local variables
        Dim tDistRotation As Double = System.Math.Sqrt((X - Xc) ^ 2 + (Y - Yc) ^ 2)


        'Verify if the angle is different than 0 in order to rotate the coordinates
        If (tDistRotation > 0) Then

            Dim tAngRot As Double = FindAnglefromX(X, Y, Xc, Yc)

            tAngRot = tAngRot + u


            X = Xc + (tDistRotation * Math.Cos(tAngRot))
            Y = Yc + (tDistRotation * Math.Sin(tAngRot))

        End If

    End Sub

    Public Sub Rotate_Coordinates(ByRef Node As GraphDrawing2.DataPoint, ByRef Xc As Double, ByRef Yc As Double, ByRef Angle As Double)

        If (Angle <> 0) Then

            'Local variables
            Dim tDistRotation As Double = Math.Sqrt((Node.X - Xc) ^ 2 + (Node.Y - Yc) ^ 2)


            'Verify if the angle is different than 0 in order to rotate the coordinates
            If (tDistRotation > 0) Then

                Dim tAngRot As Double = FindAnglefromX(Node.X, Node.Y, Xc, Yc)

                tAngRot = tAngRot + Angle


                Node.X = Xc + (tDistRotation * Math.Cos(tAngRot))
                Node.Y = Yc + (tDistRotation * Math.Sin(tAngRot))

            End If

        End If

    End Sub


    Public Sub Rotate_Coordinates(ByRef Node As NodeTools.Node, ByRef Xc As Double, ByRef Yc As Double, ByRef Angle As Double)

        'Local variables
        Dim tDistRotation As Double = Math.Sqrt((Node.X - Xc) ^ 2 + (Node.Y - Yc) ^ 2)


        'Verify if the angle is different than 0 in order to rotate the coordinates
        If (tDistRotation > 0) Then

            Dim tAngRot As Double = FindAnglefromX(Node.X, Node.Y, Xc, Yc)

            tAngRot = tAngRot + Angle


            Node.X = Xc + (tDistRotation * Math.Cos(tAngRot))
            Node.Y = Yc + (tDistRotation * Math.Sin(tAngRot))

        End If

    End Sub


    Public Sub Rotate_Coordinates(ByRef Node As SlabReinforcement.SlabPoint, ByRef Xc As Double, ByRef Yc As Double, ByRef Angle As Double)

        'Local variables
        Dim tDistRotation As Double = Math.Sqrt((Node.X - Xc) ^ 2 + (Node.Y - Yc) ^ 2)


        'Verify if the angle is different than 0 in order to rotate the coordinates
        If (tDistRotation > 0) Then

            Dim tAngRot As Double = FindAnglefromX(Node.X, Node.Y, Xc, Yc)

            tAngRot = tAngRot + Angle


            Node.X = Xc + (tDistRotation * Math.Cos(tAngRot))
            Node.Y = Yc + (tDistRotation * Math.Sin(tAngRot))

        End If

    End Sub

    Public Sub Rotate_Coordinates(ByRef MList As List(Of GraphDrawing2.DataPoint), ByRef Xc As Double, ByRef Yc As Double, ByRef Angle As Double)

        If Not MList Is Nothing Then

            For jStr = 0 To MList.Count - 1
                Rotate_Coordinates(MList.Item(jStr), Xc, Yc, Angle)
            Next
        End If

    End Sub


    Public Sub Rotate_CoordinatesMult(ByRef X() As Double, ByRef Y() As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef Angle As Double)

        If (Angle <> 0) Then

            'Local variables
            Dim tDistRotation As Double, tAngRot As Double, k As Integer


            For k = 0 To X.GetUpperBound(0)


                tDistRotation = Math.Sqrt((X(k) - Xc) ^ 2 + (Y(k) - Yc) ^ 2)


                'Verify if the angle is different than 0 in order to rotate the coordinates
                If (tDistRotation > 0) Then

                    tAngRot = FindAnglefromX(X(k), Y(k), Xc, Yc)

                    tAngRot = tAngRot + Angle


                    X(k) = Xc + (tDistRotation * Math.Cos(tAngRot))
                    Y(k) = Yc + (tDistRotation * Math.Sin(tAngRot))

                End If

            Next k
        End If

    End Sub

    Public Sub Rotate_CoordinatesMult(ByRef List_Nodes As List(Of SlabReinforcement.SlabPoint), ByRef Xc As Double, ByRef Yc As Double, ByRef Angle As Double)

        If (Angle <> 0) Then

            'Local variables
            Dim tDistRotation As Double, tAngRot As Double, k As Integer


            For k = 0 To List_Nodes.Count - 1


                tDistRotation = Math.Sqrt((List_Nodes(k).X - Xc) ^ 2 + (List_Nodes(k).Y - Yc) ^ 2)


                'Verify if the angle is different than 0 in order to rotate the coordinates
                If (tDistRotation > 0) Then

                    tAngRot = FindAnglefromX(List_Nodes(k).X, List_Nodes(k).Y, Xc, Yc)

                    tAngRot = tAngRot + Angle


                    List_Nodes(k).X = Xc + (tDistRotation * Math.Cos(tAngRot))
                    List_Nodes(k).Y = Yc + (tDistRotation * Math.Sin(tAngRot))

                End If

            Next k
        End If

    End Sub

    Public Sub Rotate_CoordinatesMult(ByRef MList() As GraphDrawing2.DataPoint, ByRef Xc As Double, ByRef Yc As Double, ByRef Angle As Double)

        If (Angle <> 0) Then

            'Local variables
            Dim tDistRotation As Double, tAngRot As Double, k As Integer


            For k = 0 To MList.Count - 1


                tDistRotation = Math.Sqrt((MList(k).X - Xc) ^ 2 + (MList(k).Y - Yc) ^ 2)


                'Verify if the angle is different than 0 in order to rotate the coordinates
                If (tDistRotation > 0) Then

                    tAngRot = FindAnglefromX(MList(k).X, MList(k).Y, Xc, Yc)

                    tAngRot = tAngRot + Angle


                    MList(k).X = Xc + (tDistRotation * Math.Cos(tAngRot))
                    MList(k).Y = Yc + (tDistRotation * Math.Sin(tAngRot))

                End If

            Next k
        End If

    End Sub

    Public Sub Rotate_CoordinatesMult(ByRef MList As List(Of NodeTools.Node), ByRef Xc As Double, ByRef Yc As Double, ByRef Angle As Double)

        If (Angle <> 0) Then

            For jStr = 0 To MList.Count - 1
                Rotate_Coordinates(MList(jStr), Xc, Yc, Angle)
            Next


        End If

    End Sub


#End Region


#Region "  Move Coordinates  "


    Public Sub Move_Coordinates(ByRef X() As Double, ByRef Y() As Double, ByRef Xc As Double, ByRef Yc As Double)

        Try

            'Local variables
            Dim k As Integer

            For k = 0 To X.GetUpperBound(0)
                X(k) += Xc
                Y(k) += Yc
            Next k
        Catch

        End Try

    End Sub

    Public Sub Move_Coordinates(ByRef List_Nodes As List(Of SlabReinforcement.SlabPoint), ByRef Xc As Double, ByRef Yc As Double)

        For Each MNode As SlabReinforcement.SlabPoint In List_Nodes
            MNode.X += Xc
            MNode.Y += Yc
        Next


    End Sub


    Public Sub Move_Coordinates(ByRef List_Nodes As List(Of NodeTools.Node), ByRef Xc As Double, ByRef Yc As Double)

        For Each MNode As NodeTools.Node In List_Nodes
            MoveNode(MNode, Xc, Yc)
        Next


    End Sub


    Public Sub Move_Coordinates(ByRef List_Nodes As List(Of GraphDrawing2.DataPoint), ByRef Xc As Double, ByRef Yc As Double)

        If (List_Nodes.Count <> 0) Then 'there are nodes to move


            'Local variables
            Dim k As Integer

            'Move nodes through the delta coordinate
            For k = 0 To List_Nodes.Count - 1
                List_Nodes(k) = New GraphDrawing2.DataPoint With {
                        .X = List_Nodes(k).X + Xc,
                        .Y = List_Nodes(k).Y + Yc
                    }
            Next k
        End If

    End Sub

    Public Sub Move_Coordinates(ByRef List_Nodes() As GraphDrawing2.DataPoint, ByRef Xc As Double, ByRef Yc As Double)

        If (List_Nodes.Count <> 0) Then 'there are nodes to move


            'Local variables
            Dim k As Integer

            'Move nodes through the delta coordinate
            For k = 0 To List_Nodes.Count - 1
                List_Nodes(k) = New GraphDrawing2.DataPoint With {
                        .X = List_Nodes(k).X + Xc,
                        .Y = List_Nodes(k).Y + Yc
                    }
            Next k
        End If

    End Sub
#End Region

    Public Sub SwapDpoints(ByRef a As GraphDrawing2.DataPoint, ByRef b As GraphDrawing2.DataPoint)
        Dim t As GraphDrawing2.DataPoint = a
        a = b
        b = t
    End Sub

    ''' <summary>
    ''' Drops each point that has the same X and Y as the one before it.
    ''' </summary>
    Public Sub RemoveDuplicateConsecutiveDPoints(ByRef points As List(Of GraphDrawing2.DataPoint))
        For i As Integer = points.Count - 1 To 1 Step -1
            If points(i).X = points(i - 1).X AndAlso points(i).Y = points(i - 1).Y Then points.RemoveAt(i)
        Next
    End Sub

    ''' <summary>
    ''' Point at the plan distance dist from n1 towards n2, Z taken along the line. With limited,
    ''' a distance beyond the two nodes gives False and leaves the point unchanged.
    ''' </summary>
    Public Function Find_NodeBetweenNodes(ByRef n1 As NodeTools.Node, ByRef n2 As NodeTools.Node, ByVal dist As Double,
                                          ByRef result As NodeTools.Node, ByVal limited As Boolean) As Boolean
        Dim L As Double = Math.Sqrt((n2.X - n1.X) ^ 2 + (n2.Y - n1.Y) ^ 2)
        If L = 0 Then Return False
        If limited AndAlso (dist < 0 OrElse dist > L) Then Return False
        Dim t As Double = dist / L
        result.X = n1.X + t * (n2.X - n1.X)
        result.Y = n1.Y + t * (n2.Y - n1.Y)
        result.Z = n1.Z + t * (n2.Z - n1.Z)
        Return True
    End Function

    ''' <summary>
    ''' Point at the 3D distance dist from p1 towards p2. With limited, a distance beyond the two
    ''' points gives False. A result that is Nothing is created.
    ''' </summary>
    Public Function Find_NodeBetweenNodes3D(ByRef p1 As SlabReinforcement.SlabPoint, ByRef p2 As SlabReinforcement.SlabPoint, ByVal dist As Double,
                                            ByRef result As SlabReinforcement.SlabPoint, ByVal limited As Boolean) As Boolean
        Dim L As Double = Math.Sqrt((p2.X - p1.X) ^ 2 + (p2.Y - p1.Y) ^ 2 + (p2.Z - p1.Z) ^ 2)
        If L = 0 Then Return False
        If limited AndAlso (dist < 0 OrElse dist > L) Then Return False
        Dim t As Double = dist / L
        If result Is Nothing Then result = New SlabReinforcement.SlabPoint
        result.X = p1.X + t * (p2.X - p1.X)
        result.Y = p1.Y + t * (p2.Y - p1.Y)
        result.Z = p1.Z + t * (p2.Z - p1.Z)
        Return True
    End Function

    Public Function Find_NodeBetweenNodes3DFull(ByRef p1 As SlabReinforcement.SlabPoint, ByRef p2 As SlabReinforcement.SlabPoint, ByVal dist As Double,
                                                ByRef result As SlabReinforcement.SlabPoint, ByVal limited As Boolean) As Boolean
        Return Find_NodeBetweenNodes3D(p1, p2, dist, result, limited)
    End Function

End Module
