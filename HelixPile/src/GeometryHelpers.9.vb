Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.ColorConverter
Imports System.Drawing.Brushes
Imports System.IO
Imports System.Globalization
Imports System.Threading
Imports GMap.NET
Imports ZedGraph
Imports ZedGraph.GraphPane
Imports Word = Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop
Imports System.Data.Odbc
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Threading.Tasks
Imports ClipperLib.Clipper
Imports System.Data.OleDb
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics.LinearAlgebra.Double.Solvers

Partial Friend Module GeometryHelpers


    Public Function Find_StartPointInX(ByRef list_dX As List(Of Double), ByRef Value As Double) As Integer

        Find_StartPointInX = -1

        Dim imax As Integer = list_dX.Count - 1
        If Value < list_dX(0) Or Value > list_dX(imax) Then
            Exit Function
        End If

        For i = 0 To imax - 1
            If (Value >= list_dX(i)) = True And (Value <= list_dX(i + 1)) = True Then
                Find_StartPointInX = i
                Exit Function
            End If
        Next i

    End Function


    Public Function TimeFromStartExceedsLimit(ByRef Since As DateTime, ByRef Limit As Integer) As Boolean

        'reset calculation timer
        If Now.Subtract(Since).TotalMilliseconds >= Limit Then
            Since = Now
            Return True
        Else
            Return False
        End If

    End Function

    Public Sub Copy_Node3D(ByRef aParentNode As SlabReinforcement.SlabPoint, ByRef aChildNode As SlabReinforcement.SlabPoint)

        If aChildNode Is Nothing Then aChildNode = New SlabReinforcement.SlabPoint

        With aChildNode
            .X = aParentNode.X
            .Y = aParentNode.Y
            .Z = aParentNode.Z
        End With

    End Sub

    Public Sub Copy_Node3D(ByRef aParentNode As NodeTools.Node, ByRef aChildNode As NodeTools.Node)

        aChildNode = New NodeTools.Node With {
            .X = aParentNode.X,
            .Y = aParentNode.Y,
            .Z = aParentNode.Z
        }

    End Sub

    Public Function ReturnValBetweenLowAveHigh(ByRef Low As Double, ByRef Ave As Double, ByRef High As Double, ByVal ProbVal As Double)

        Dim dp As Double = ProbVal - 0.5
        If dp <= 0.0# Then
            ReturnValBetweenLowAveHigh = Ave + (Ave - Low) * dp / 0.5
        Else
            ReturnValBetweenLowAveHigh = Ave + (High - Ave) * dp / 0.5
        End If

    End Function

    Public Sub CloneList(ByRef ListtobeCloned As List(Of Int32), ByRef CloneList As List(Of Int32))

        CloneList = New List(Of Int32)
        CloneList.AddRange(ListtobeCloned)

    End Sub

    Public Sub AddValToList(ByRef listobject As List(Of Int32), ByRef Val As Int32)
        listobject.Add(Val)
    End Sub

    Public Sub AddValToListValues(ByRef listobject As List(Of Double), ByRef Val As Double)
        If listobject Is Nothing OrElse listobject.Count = 0 Then Exit Sub
        For i = 0 To listobject.Count - 1
            listobject(i) += Val
        Next i
    End Sub

    Public Function PointIsWithinZone(ByRef ReferenceX As Double, ByRef ReferenceY As Double, ByRef Angle As Double, ByRef LeftWidth As Double, ByRef RightWidth As Double, ByRef PointX As Double, ByRef PointY As Double) As Boolean

        'Offset relative to front

        Dim FrontLeftNode As SlabReinforcement.SlabPoint = OffSetNode(ReferenceX, ReferenceY, 0, LeftWidth, Angle + 0.8, 0)
        Dim FrontRightNode As SlabReinforcement.SlabPoint = OffSetNode(ReferenceX, ReferenceY, 0, -RightWidth, Angle + 0.8, 0)
        Dim point As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint
        point.X = PointX
        point.Y = PointY
        If PointIsWithinStrip(FrontLeftNode, FrontRightNode, ToRadians(Angle), point) Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function PointsMatch(ByRef Point1 As GraphDrawing2.DataPoint, ByRef Point2 As GraphDrawing2.DataPoint, ByRef sigdig As Int32) As Boolean

        If Math.Round(Point1.X, sigdig) <> Math.Round(Point2.X, sigdig) Then Return False
        If Math.Round(Point1.Y, sigdig) <> Math.Round(Point2.Y, sigdig) Then Return False

        Return True

    End Function

    Public Sub TransformCoordinatesXref(ByRef ptx3 As Double, ByRef pty3 As Double, ByRef rptx As Double, ByRef rpty As Double, ByRef Rot As Double, Optional ByVal Reverse As Boolean = False)

        'Note the Transformation order is CRITICAL
        'When Going in reverse
        'Move back to origin
        'Rotate back to original angle
        'Shift by node rptx,rpty
        'When Going in forward
        'Shift by node rptx,rpty
        'Rotate to angle rot
        '**********************************
        ptx3 -= rptx
        pty3 -= rpty
        Rotate_Coordinates(ptx3, pty3, 0.0#, 0.0#, -ToRadians(Rot))
        If Not Reverse Then
            ptx3 += rptx
            pty3 += rpty
        End If
    End Sub


    Public Sub TransformCoordinatesXref(ByRef ptx3() As Double, ByRef pty3() As Double, ByRef rptx As Double, ByRef rpty As Double, ByRef Rot As Double, Optional ByVal Reverse As Boolean = False)

        'Note the Transformation order is CRITICAL
        'When Going in reverse
        'Move back to origin
        'Rotate back to original angle
        'Shift by node rptx,rpty
        'When Going in forward
        'Shift by node rptx,rpty
        'Rotate to angle rot
        '**********************************
        Move_Coordinates(ptx3, pty3, -rptx, -rpty)
        Rotate_CoordinatesMult(ptx3, pty3, 0.0#, 0.0#, -ToRadians(Rot))
        If Not Reverse Then Move_Coordinates(ptx3, pty3, rptx, rpty)

    End Sub

    Public Sub TransformCoordinatesXrefNodes(ByRef ptx3 As List(Of SlabReinforcement.SlabPoint), ByRef rptx As Double, ByRef rpty As Double, ByRef Rot As Double, Optional ByVal Reverse As Boolean = False)

        'Note the Transformation order is CRITICAL
        'When Going in reverse
        'Move back to origin
        'Rotate back to original angle
        'Shift by node rptx,rpty
        'When Going in forward
        'Shift by node rptx,rpty
        'Rotate to angle rot
        '**********************************
        Move_Coordinates(ptx3, -rptx, -rpty)
        Rotate_CoordinatesMult(ptx3, 0.0#, 0.0#, -ToRadians(Rot))
        If Not Reverse Then Move_Coordinates(ptx3, rptx, rpty)

    End Sub

    Public Sub TransformCoordinatesXrefNodes(ByRef ptx3 As List(Of NodeTools.Node), ByRef rptx As Double, ByRef rpty As Double, ByRef Rot As Double, Optional ByVal Reverse As Boolean = False)

        'Note the Transformation order is CRITICAL
        'When Going in reverse
        'Move back to origin
        'Rotate back to original angle
        'Shift by node rptx,rpty
        'When Going in forward
        'Shift by node rptx,rpty
        'Rotate to angle rot
        '**********************************
        Move_Coordinates(ptx3, -rptx, -rpty)
        Rotate_CoordinatesMult(ptx3, 0.0#, 0.0#, -ToRadians(Rot))
        If Not Reverse Then Move_Coordinates(ptx3, rptx, rpty)

    End Sub

    Public Function SetCircularNodePath(ByRef rad As Double, ByRef dX As Double, ByRef dY As Double, ByVal FullCircle As Boolean) As List(Of SlabReinforcement.SlabPoint)

        Dim Path3d As New List(Of SlabReinforcement.SlabPoint)
        Dim Npoints = 291
        If Not FullCircle Then Npoints = 286
        Dim Angle As Double
        For i = 0 To Npoints
            Angle = Math.PI * 2 * i / 244
            Path3d.Add(New SlabReinforcement.SlabPoint With {.X = rad * Math.Cos(Angle) + dX, .Y = rad * Math.Sin(Angle) + dY})
        Next i

        Return Path3d

    End Function

    Public Function SetPathRect(ByRef rwidth As Double, ByRef rlength As Double, ByRef dX As Double, ByRef dY As Double, ByVal rot As Double, ByRef ClosedLoop As Boolean) As List(Of SlabReinforcement.SlabPoint)

        Dim Path3d As New List(Of SlabReinforcement.SlabPoint)

        Path3d.Add(New SlabReinforcement.SlabPoint With {.X = -rwidth / 2.0#, .Y = -rlength / 2.0#})
        Path3d.Add(New SlabReinforcement.SlabPoint With {.X = rwidth / 2.0#, .Y = -rlength / 2.0#})
        Path3d.Add(New SlabReinforcement.SlabPoint With {.X = rwidth / 2.0#, .Y = rlength / 2.0#})
        Path3d.Add(New SlabReinforcement.SlabPoint With {.X = -rwidth / 2.0#, .Y = rlength / 2.0#})
        If ClosedLoop Then Path3d.Add(New SlabReinforcement.SlabPoint With {.X = -rwidth / 2.0#, .Y = -rlength / 2.0#})
        If rot <> 0.0# Then Rotate_CoordinatesMult(Path3d, 0.0#, 0.0#, rot)
        For Each pt As SlabReinforcement.SlabPoint In Path3d

            pt.X += dX
            pt.Y += dY

        Next pt

        Return Path3d

    End Function

    Public Function tanh(ByRef z As Object) As Double

        Return (Math.E ^ (z) - Math.E ^ (-z)) / (Math.E ^ (z) + Math.E ^ (-z))

    End Function

    Public Function cot(ByRef x As Double) As Double

        Return Math.Cos(x) / Math.Sin(x)

    End Function

    Public Function coth(ByRef x As Double) As Double
        coth = (Math.Pow(Math.E, x) + Math.Pow(Math.E, -x)) / (Math.Pow(Math.E, x) - Math.Pow(Math.E, -x))
        If Double.IsNaN(coth) Then coth = 1.0#
    End Function

    Public Function sinh(ByRef x As Double) As Double
        sinh = (Math.Pow(Math.E, x) - Math.Pow(Math.E, -x)) / 2.0#
    End Function

    Public Function ThinPipeSectorIxx(ByRef halfangle1 As Double, halfangle2 As Double, ByRef t As Double, ByRef mpipe_D As Double) As Double

        Dim sin2alpha1 As Double = halfangle1 / 2.0# - Math.Sin(2.0# * halfangle1) / 4.0#
        Dim sin2alpha2 As Double = halfangle2 / 2.0# - Math.Sin(2.0# * halfangle2) / 4.0#
        Return mpipe_D * t ^ (3.0#) * Math.Abs(sin2alpha2 - sin2alpha1)

    End Function

    Public Function ThinPipeSymmetricalSectorIxx(ByRef beta As Double, ByRef t As Double, ByRef pipe_D As Double) As Double

        Dim halfangle1 As Double = Math.PI / 2.0# - beta / 2.0#
        Dim halfangle2 As Double = Math.PI / 2.0# + beta / 2.0#

        Return ThinPipeSectorIxx(halfangle1, halfangle2, t, pipe_D) * 2.0#

    End Function

    Public Function ThinPipeSymmetricalSectorIyy(ByRef beta As Double, ByRef t As Double, ByRef pipe_D As Double) As Double

        Dim halfangle1 As Double = -beta / 2.0#
        Dim halfangle2 As Double = beta / 2.0#
        Return ThinPipeSectorIxx(halfangle1, halfangle2, t, pipe_D) * 2.0#

    End Function

    Public Function RoundNumberUpToInterval(ByRef NumberToRound As Double, ByRef roundInterval As Double) As Double

        Dim Roundedvalue As Double = Int(NumberToRound / roundInterval) * roundInterval
        If Roundedvalue < NumberToRound Then Roundedvalue += roundInterval
        Return Roundedvalue

    End Function

    Public Function PolyThirdOrderValue(ByRef atx As Double, ByRef acx As Double, ByRef abx As Double, ByRef adx As Double, ByRef aex As Double)

        Return acx * atx ^ 3.0# + abx * atx ^ 2.0# + adx * atx + aex
    End Function

    ''' <summary>
    ''' Converts a 2D array into a 1D array, then solves.
    ''' </summary>
    ''' <param name="K">2D coefficient array</param>
    ''' <param name="P">Forcing vector</param>
    ''' <returns>Solution vector Q</returns>
    Public Function SolveLinearSystem(ByVal K As Double(,), ByVal P As Double()) As Double()

        Dim nCols As Integer = K.GetLength(0)
        Dim nRows As Integer = K.GetLength(1)

        Dim kArray(nCols * nRows - 1) As Double
        For CurrRow As Integer = 0 To nRows - 1
            For CurrColumn As Integer = 0 To nCols - 1

                kArray(CurrRow * nCols + CurrColumn) = K(CurrColumn, CurrRow)

            Next
        Next

        Dim kMatrix As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.OfColumnMajor(nCols, nRows, kArray)
        Dim PVector As MathNet.Numerics.LinearAlgebra.Vector(Of Double) = MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(P)

        Return kMatrix.Solve(PVector).ToArray()

    End Function

    Public Function GetDivSize(ByRef nDIV As Int32, ByRef flag2d As Int32, ByRef maxs As Double) As Int32

        Dim divScalingFactor As Double = 50.0#
        If flag2d > 1 Then divScalingFactor = 125.0#
        GetDivSize = Math.Max(CInt(divScalingFactor * nDIV / maxs), 2)


    End Function

    Public Sub SmoothFunctionAverage(ByRef xvals() As Double, ByRef fvals() As Double, ByRef avgDivSize As Int32)

        'Smooth Function
        Dim divisions As Int32 = Math.Max(Math.Min(xvals.GetUpperBound(0) / avgDivSize, avgDivSize), 2.0#)

        Dim tfvals() As Double = New Double(0 To fvals.Length - 1) {}
        Array.Copy(fvals, tfvals, fvals.Length)

        Dim Averagesteps As Int32 = divisions \ 2

        For i As Int32 = 0 To fvals.Length - 1

            Dim Average As Double = 0.0#
            Dim ncounts As Int32 = 0
            For id As Int32 = Math.Max(0, i - Averagesteps) To Math.Min(fvals.Length - 1, i + Averagesteps)

                Average += fvals(id)
                ncounts += 1

            Next id

            If ncounts > 0 Then
                tfvals(i) = Average / ncounts
            End If

        Next i

        Array.Copy(tfvals, fvals, fvals.Length)


    End Sub

    Public Sub RemoveNoise(ByRef xvals() As Double, ByRef fvals() As Double, Optional ByVal minnum As Int32 = 3)

        ' The function takes in two arrays of doubles, xvals and fvals, and a minimum number (minnum) for averaging. It smoothens the fvals values by averaging them over a certain range.
        ' It first checks if the minnum value is divisible by 2, and if so, it increments it by 1. It then creates a temporary array (tfvals) to store the smoothed fvals values.
        ' The function then loops through each value of fvals and calculates the average of the surrounding values within the averaging range. The averaged value is stored in the corresponding index of tfvals.
        ' Finally, it overwrites the original fvals array with the smoothed values from tfvals.

        If minnum Mod 2 = 0 Then minnum += 1
        Dim tfvals() As Double = New Double(0 To fvals.Length - 1) {}
        Dim Averagesteps As Int32 = minnum \ 2

        For i As Int32 = 0 To fvals.Length - 1

            Dim Average As Double = 0.0#
            Dim ncounts As Int32 = 0

            For id As Int32 = Math.Max(0, i - Averagesteps) To Math.Min(fvals.Length - 1, i + Averagesteps)
                Average += fvals(id)
                ncounts += 1
            Next id

            tfvals(i) = Average / ncounts

        Next i

        'change original
        Array.Copy(tfvals, fvals, fvals.Length)

    End Sub

    Public Function ConvertToDateUSFormat(ByVal aDateString As String) As String

        ' Get the current culture
        Dim currentCulture As CultureInfo = CultureInfo.CurrentCulture

        ' Get the short date pattern of the current culture (e.g., "dd/MM/yyyy" for en-GB)
        Dim shortDatePattern As String = currentCulture.DateTimeFormat.ShortDatePattern

        Dim parsedDate As DateTime

        ' Try parsing with the current culture's short date pattern
        If DateTime.TryParseExact(aDateString, shortDatePattern, currentCulture, DateTimeStyles.None, parsedDate) Then
            ' Format the date to the US locale format (MM/dd/yyyy)
            Return parsedDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)
        Else
            ' Handle parsing failure
            Return "Invalid date format"
        End If

    End Function

    Public Function ConvertToDateUS(ByVal aDateString As String) As DateTime

        ' Get the current culture
        Dim currentCulture As CultureInfo = CultureInfo.CurrentCulture

        ' Get the short date pattern of the current culture (e.g., "dd/MM/yyyy" for en-GB)
        Dim shortDatePattern As String = currentCulture.DateTimeFormat.ShortDatePattern

        Dim parsedDate As DateTime

        ' Try parsing with the current culture's short date pattern
        If DateTime.TryParseExact(aDateString, shortDatePattern, currentCulture, DateTimeStyles.None, parsedDate) Then
            ' Return the parsed DateTime object
            Return parsedDate
        Else
            ' Handle parsing failure
            Return DateTime.MinValue ' Return a default DateTime if parsing fails
        End If

    End Function


    Public Function ProjectPointOntoPlane(PointToProject As SlabReinforcement.SlabPoint, ByVal p As Plane3D) As SlabReinforcement.SlabPoint

        Dim pp As SlabReinforcement.SlabPoint = p.Normal

        ' Calculate the scaled distance from the point to the plane
        Dim VectorFromPointToPlane = -(pp.X * PointToProject.X + pp.Y * PointToProject.Y + pp.Z * PointToProject.Z + p.Distance) / (pp.X * pp.X + pp.Y * pp.Y + pp.Z * pp.Z)

        ' Calculate the projected point coordinates on the plane
        Dim ProjectedPointX = PointToProject.X + VectorFromPointToPlane * pp.X
        Dim ProjectedPointY = PointToProject.Y + VectorFromPointToPlane * pp.Y
        Dim ProjectedPointZ = PointToProject.Z + VectorFromPointToPlane * pp.Z

        ' Create and return the new projected point
        Return New SlabReinforcement.SlabPoint(ProjectedPointX, ProjectedPointY, ProjectedPointZ)

    End Function

    Public Function LinePlaneIntersection(Point1 As SlabReinforcement.SlabPoint, Point2 As SlabReinforcement.SlabPoint, p As Plane3D) As SlabReinforcement.SlabPoint

        'Line Point 1 is Point1
        'Line Point direction from Point1 to Point 2
        Dim dv As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint(Point2.X - Point1.X, Point2.Y - Point1.Y, Point2.Z - Point1.Z)
        Dim pp As SlabReinforcement.SlabPoint = p.Normal.Clone

        Dim d As Double = -(pp.X * Point1.X + pp.Y * Point1.Y + pp.Z * Point1.Z + p.Distance)
        Dim e As Double = (pp.X * dv.X + pp.Y * dv.Y + pp.Z * dv.Z)
        If e = 0.0# Then Return Nothing 'Line parallel to plane
        Dim F As Double = d / e
        Dim PointOnPlaneX As Double = Point1.X + F * dv.X
        Dim PointOnPlaneY As Double = Point1.Y + F * dv.Y
        Dim PointOnPlaneZ As Double = Point1.Z + F * dv.Z

        Dim ProjectedPoint As New SlabReinforcement.SlabPoint(PointOnPlaneX, PointOnPlaneY, PointOnPlaneZ)
        Return ProjectedPoint

    End Function

    Public Function SplitStringIntoArray(ByVal longString As String, ByVal delim As String) As String()

        ' Check if the delimiter is empty or null
        If String.IsNullOrEmpty(delim) Then
            ' Handle the case where the delimiter is empty or null
            ' For example, treat the entire input string as a single element array
            Dim singleElementArray(0) As String
            singleElementArray(0) = longString
            Return singleElementArray
        Else
            ' Perform the split operation with the provided delimiter
            Return longString.Split(New String() {delim}, StringSplitOptions.None)
        End If

    End Function

    ' Enhanced Function: AdjustPointPathForCutLine
    ' Purpose: Clips a point path (polyline) against a cut line (polygon boundary).
    ' This version implements a greedy algorithm:
    '   - It processes vertices from start to end.
    '   - It tracks contiguous segments outside the cut line.
    '   - When a segment transitions to the outside, it finds an intersection point.
    '   - Before starting a new outside segment, it first checks all previous vertices
    '     (those already added) for a valid intersection. If found the path is updated;
    '     if not, it searches subsequent vertices.
    '   - Finally, it also checks the segment between the last added vertex and the first outside vertex.
    Public Function AdjustPointPathForCutLine(ByVal InputPath As List(Of GraphDrawing2.DataPoint), ByVal cutLine As List(Of GraphDrawing2.DataPoint), ByVal SetLeft As Boolean) As List(Of GraphDrawing2.DataPoint)

        If InputPath Is Nothing OrElse InputPath.Count = 0 OrElse cutLine Is Nothing OrElse cutLine.Count < 2 Then
            Return InputPath
        End If

        Dim newPath As New List(Of GraphDrawing2.DataPoint)
        ' lastFullyInsideIdx tracks the index of the last vertex that is inside the cut line
        ' (or a valid intersection when transitioning from outside to inside).
        Dim lastFullyInsideIdx As Integer = -1

        ' --- Compute an inside flag for each vertex in the input path.
        Dim inside(InputPath.Count - 1) As Boolean
        For i As Integer = 0 To InputPath.Count - 1
            inside(i) = ShouldKeepPointFromCutLine(InputPath(i), cutLine, SetLeft)
        Next i

        ' --- Intersections of the path with the first cut segment
        Dim nodeinter As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)
        Path_Segment_Intersect_List_Dpoints(InputPath, cutLine(0), cutLine(1), nodeinter)

        ' --- Greedy iteration from start to end.
        For yy = 0 To InputPath.Count - 1

            If inside(yy) Then

                'It is inside so previous point should be an intersection if outside
                If lastFullyInsideIdx >= 0 Then
                    'Have already processed an inside or an insertion point
                    ' New transition from outside to inside:
                    ' --- Handle untracked vertices: check all previous points for a valid intersection.
                    'Otherwise we might have to go back further and see if any intersection exists between the points
                    Dim lookForprevIntersect As Boolean = True
                    For pp = lastFullyInsideIdx + 1 To yy - 1
                        If inside(pp) Then
                            lookForprevIntersect = False
                            Exit For
                        End If
                    Next pp

                    If lookForprevIntersect Then

                        Dim untrackedIntersection As GraphDrawing2.DataPoint = FindSegmentCutIntersection_V2(InputPath, lastFullyInsideIdx, yy, cutLine, inside)
                        If IsValidPoint(untrackedIntersection) Then
                            newPath.Add(untrackedIntersection)
                        End If

                    End If

                Else

                    ' First vertex inside and previous points have been outside!
                    If yy > 0 Then

                        For pp = yy - 1 To 0 Step -1
                            If Not inside(pp) Then
                                ' Find an intersection between the outside and this inside vertex using InputPath(pp)
                                Dim untrackedIntersection As GraphDrawing2.DataPoint = FindIntersectionWithAnyCutSegment(InputPath(pp), InputPath(yy), cutLine)
                                If IsValidPoint(untrackedIntersection) Then
                                    newPath.Add(untrackedIntersection)
                                    Exit For
                                End If
                            End If
                        Next

                    End If

                End If

                ' Add the current (inside) vertex.
                newPath.Add(InputPath(yy))
                ' Update anchor: current inside vertex now serves as our last tracked point.
                lastFullyInsideIdx = yy

            End If

        Next yy

        ' --- Final cleanup: if the last vertex(s) of the path remained outside,
        ' ensure we process the segment from the last inside point to the end.
        If lastFullyInsideIdx >= 0 AndAlso lastFullyInsideIdx < InputPath.Count - 1 Then
            ' Check all subsequent vertices for an intersection.
            For i As Integer = lastFullyInsideIdx + 1 To InputPath.Count - 1
                If Not inside(i) Then
                    Dim intersection = FindIntersectionWithAnyCutSegment(InputPath(lastFullyInsideIdx), InputPath(i), cutLine)
                    If IsValidPoint(intersection) Then
                        newPath.Add(intersection)
                        Exit For
                    End If
                End If
            Next
        End If

        ' remove the last node if it matches the node before it
        If newPath.Count > 2 Then

            Dim lastIdx As Integer = newPath.Count - 1
            If NodesMatchPlan(newPath(lastIdx), newPath(lastIdx - 1), True) Then newPath.RemoveAt(lastIdx)

        End If

        Return newPath

    End Function

    ' Helper: ShouldKeepPointFromCutLine
    ' Returns True if the given point is to the left (or right depending on SetLeft) 
    ' of every cut segment.
    Private Function ShouldKeepPointFromCutLine(ByVal p As GraphDrawing2.DataPoint, ByVal cutLine As List(Of GraphDrawing2.DataPoint), ByVal SetLeft As Boolean) As Boolean
        If SetLeft Then
            ' For left-side clipping, the point must be to the left of each cut segment.
            For j As Integer = 0 To cutLine.Count - 2
                Dim cA As GraphDrawing2.DataPoint = cutLine(j)
                Dim cB As GraphDrawing2.DataPoint = cutLine(j + 1)
                Dim dx As Double = cB.X - cA.X
                Dim dy As Double = cB.Y - cA.Y
                Dim relX As Double = p.X - cA.X
                Dim relY As Double = p.Y - cA.Y
                Dim cross As Double = dx * relY - dy * relX
                If cross < -0.0000001 Then
                    Return False
                End If
            Next
        Else
            ' For right-side clipping, the point must be to the right of each cut segment.
            For j As Integer = 0 To cutLine.Count - 2
                Dim cA As GraphDrawing2.DataPoint = cutLine(j)
                Dim cB As GraphDrawing2.DataPoint = cutLine(j + 1)
                Dim dx As Double = cB.X - cA.X
                Dim dy As Double = cB.Y - cA.Y
                Dim relX As Double = p.X - cA.X
                Dim relY As Double = p.Y - cA.Y
                Dim cross As Double = dx * relY - dy * relX
                If cross > 0.0000001 Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function

    ' FindSegmentCutIntersection_V2
    ' For an untracked vertex segment between start index 'a' and end index 'b',
    ' returns an intersection point with the cut line if one exists.
    Private Function FindSegmentCutIntersection_V2(ByVal inputPath As List(Of GraphDrawing2.DataPoint),
                                           ByVal a As Integer, ByVal b As Integer,
                                           ByVal cutLine As List(Of GraphDrawing2.DataPoint),
                                           ByVal inside() As Boolean) As GraphDrawing2.DataPoint
        For pj As Integer = a To b - 1
            If pj + 1 <= b AndAlso inside(pj) And inside(pj + 1) = False Or inside(pj) = False And inside(pj + 1) Then
                Dim ptx5 As GraphDrawing2.DataPoint = FindIntersectionWithAnyCutSegment(inputPath(pj), inputPath(pj + 1), cutLine)
                If IsValidPoint(ptx5) Then
                    Return ptx5
                End If
            End If
        Next
        Return New GraphDrawing2.DataPoint With {.X = Double.NaN, .Y = Double.NaN}
    End Function

    ' FindIntersectionWithAnyCutSegment
    ' Loops through cutLine segments and returns the first valid intersection of segment [p, p_next] with it.
    Private Function FindIntersectionWithAnyCutSegment(ByVal p As GraphDrawing2.DataPoint, ByVal p_next As GraphDrawing2.DataPoint, ByVal cutLine As List(Of GraphDrawing2.DataPoint)) As GraphDrawing2.DataPoint
        For j As Integer = 0 To cutLine.Count - 2
            Dim cA As GraphDrawing2.DataPoint = cutLine(j)
            Dim cB As GraphDrawing2.DataPoint = cutLine(j + 1)
            Dim ip As GraphDrawing2.DataPoint = FindLineSegmentIntersection(p, p_next, cA, cB)
            If IsValidPoint(ip) Then
                Return ip
            End If
        Next
        Return New GraphDrawing2.DataPoint With {.X = Double.NaN, .Y = Double.NaN}
    End Function

    ' FindLineSegmentIntersection
    ' Computes the intersection between segments A–B and C–D if it exists.
    Private Function FindLineSegmentIntersection(ByVal A As GraphDrawing2.DataPoint, ByVal B As GraphDrawing2.DataPoint, ByVal C As GraphDrawing2.DataPoint, ByVal d As GraphDrawing2.DataPoint) As GraphDrawing2.DataPoint
        ' p & p2 are start & end of original line!
        Dim x1 As Double = A.X
        Dim y1 As Double = A.Y
        Dim x2 As Double = B.X
        Dim y2 As Double = B.Y
        ' t & t2 are start & end of test line!
        Dim x3 As Double = C.X
        Dim y3 As Double = C.Y
        Dim x4 As Double = d.X
        Dim y4 As Double = d.Y

        Dim denom As Double = (x1 - x2) * (y3 - y4) - (y1 - y2) * (x3 - x4)
        ' If parallel, return an invalid node.
        If Math.Abs(denom) < 0.000000001 Then

            Return New GraphDrawing2.DataPoint With {.X = Double.NaN, .Y = Double.NaN}

        End If

        Dim uA As Double = ((x1 - x3) * (y3 - y4) - (y1 - y3) * (x3 - x4)) / denom
        Dim uB As Double = -((x1 - x2) * (y1 - y3) - (y1 - y2) * (x1 - x3)) / denom

        If uA >= 0 AndAlso uA <= 1 AndAlso uB >= 0 AndAlso uB <= 1 Then
            Dim px As Double = x1 + uA * (x2 - x1)
            Dim py As Double = y1 + uA * (y2 - y1)
            Return New GraphDrawing2.DataPoint With {.X = px, .Y = py}

        Else

            Return New GraphDrawing2.DataPoint With {.X = Double.NaN, .Y = Double.NaN}

        End If

    End Function

    ' IsValidPoint
    Private Function IsValidPoint(ByVal pt As GraphDrawing2.DataPoint) As Boolean
        Return Not Double.IsNaN(pt.X) AndAlso Not Double.IsNaN(pt.Y)
    End Function

    Public Function AdjustPathWithIntersections(ByVal InputPath As List(Of GraphDrawing2.DataPoint), ByVal cutLine As List(Of GraphDrawing2.DataPoint), ByVal SetLeft As Boolean) As List(Of GraphDrawing2.DataPoint)

        If InputPath Is Nothing OrElse InputPath.Count = 0 OrElse cutLine Is Nothing OrElse cutLine.Count < 2 Then
            Return InputPath
        End If

        Dim newIntersectionPoints As New List(Of PathIntersection)()

        ' --- Step 1: Iterate over each segment of the cut line.
        For j As Integer = 0 To cutLine.Count - 2
            Dim cutA As New GraphDrawing2.DataPoint
            cutA.X = cutLine(j).X
            cutA.Y = cutLine(j).Y
            Dim cutB As New GraphDrawing2.DataPoint
            cutB.X = cutLine(j + 1).X
            cutB.Y = cutLine(j + 1).Y
            Dim intersections As New List(Of GraphDrawing2.DataPoint)

            If Path_Segment_Intersect_List_Dpoints(InputPath, cutA, cutB, intersections) AndAlso intersections.Count > 0 Then

                For Each ip In intersections
                    ' Compute the global position along the path for this intersection.
                    Dim pathPos As Double = FindPositionAlongPath(InputPath, ip)
                    If pathPos < 0 Then
                        ' The intersection was not found along the path, skip this point.
                        Continue For
                    End If
                    ' Save the intersection using the new custom class.
                    newIntersectionPoints.Add(New PathIntersection With {.Point = ip, .ArcLength = pathPos, .SegmentIndex = j})
                Next
            End If
        Next

        ' --- Early Exit if no intersections were found ---
        If newIntersectionPoints.Count = 0 Then

            ' Decide what to do if no intersections are found.
            Return DetermineKeepEntirePath(InputPath, cutLine, SetLeft)

        End If

        ' --- Step 2: Sort the intersections in order along the path.
        ' Using the new class, the ArcLength property is accessed directly.
        newIntersectionPoints.Sort(Function(p1, p2) p1.ArcLength.CompareTo(p2.ArcLength))

        ' --- Step 3: Choose the cutting intersection based on SetLeft.
        ' Since we now have a PathIntersection class with SegmentIndex stored,
        ' we can directly access the properties without additional functions.
        Dim chosenCut As PathIntersection
        If SetLeft Then
            ' For left-side clipping, choose the first intersection.
            chosenCut = newIntersectionPoints(0)
        Else
            ' For right-side clipping, choose the last intersection.
            chosenCut = newIntersectionPoints(newIntersectionPoints.Count - 1)
        End If

        ' --- Step 4: Build and return the new cut path.
        ' Pass the chosen intersection and use the stored segment index.
        Return BuildCutPath(InputPath, chosenCut, SetLeft)

    End Function

    Private Function FindPositionAlongPath(ByVal path As List(Of GraphDrawing2.DataPoint), ByVal intersection As GraphDrawing2.DataPoint) As Double
        ' Tolerance for checking if a point is on a segment.
        Dim tol As Double = 0.000001
        ' totalLength holds the computed path length from points up to and including the target segment.
        Dim totalLength As Double = 0.0
        ' cumulative holds the total computed length from all segments processed so far.
        Dim cumulative As Double = 0.0
        ' Calculate the total length of the polyline (sum of all segment lengths).
        For i As Integer = 0 To path.Count - 2
            Dim segLen As Double = DistanceBetweenPoints(path(i), path(i + 1))
            cumulative += segLen

        Next

        ' A path of zero length has no position.
        If cumulative = 0 Then Return -1.0

        ' Reinitialize totalLength to accumulate the length of all previous segments
        totalLength = 0.0
        ' Iterate through each segment in the path.
        For i As Integer = 0 To path.Count - 2
            Dim p1 As GraphDrawing2.DataPoint = path(i)
            Dim p2 As GraphDrawing2.DataPoint = path(i + 1)
            Dim segmentLength As Double = DistanceBetweenPoints(p1, p2)
            ' Check whether the found intersection lies on this segment.
            If IsPointOnSegment(intersection, p1, p2, tol) Then
                Dim distanceToIntersection As Double = DistanceBetweenPoints(p1, intersection)
                ' Add partial distance of this segment to get the final partial path length.
                Dim fraction As Double = If(segmentLength > 0, distanceToIntersection / segmentLength, 0.0)
                Dim Interval As Double = i + fraction

                ' Return the position as segment index plus the fraction along that segment.
                Return Interval
            Else
                ' This segment does not contain the intersection, so just update totalLength.
                totalLength += segmentLength
            End If
        Next

        Return -1.0

    End Function

    ' Helper function: Check if a point lies on a given line segment
    Public Function IsPointOnSegment(ByVal p As GraphDrawing2.DataPoint, ByVal a As GraphDrawing2.DataPoint, ByVal b As GraphDrawing2.DataPoint, ByVal tol As Double) As Boolean
        Dim d1 As Double = DistanceBetweenPoints(a, p)
        Dim d2 As Double = DistanceBetweenPoints(p, b)
        Dim d3 As Double = DistanceBetweenPoints(a, b)
        Return Math.Abs(d1 + d2 - d3) <= tol
    End Function

    Public Function DistanceBetweenPoints(P1 As GraphDrawing2.DataPoint, P2 As GraphDrawing2.DataPoint) As Double

        Return Math.Sqrt((P2.X - P1.X) ^ 2.0# + (P2.Y - P1.Y) ^ 2.0#)

    End Function


End Module
