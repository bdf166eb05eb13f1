''' <summary>
''' Builds and draws segmental block walls in a 2-D section view. Each wall is a Wall2 holding rows
''' of four-cornered WallBlock outlines and a per-stage activity list. Callers add a wall to a
''' design section's Anchorages2 array with Create_New_MSEWall, then pass two, three or four picked
''' points to GenerateBlockWallFromUserPoints. That routine stacks rows of blocks upward from the
''' lowest point along the picked face, then sizes the stage list to the section's stage count.
''' Drawing walks the walls, rows and blocks and converts world coordinates to screen pixels using
''' the origin and scales from GraphSettings, while the two line helpers supply slopes and
''' intersections for the four-point layout.
''' </summary>
Module WallGeometry
    ''' <summary>
    ''' Appends one new Wall2 to the section's Anchorages2 array, growing it by one element with
    ''' ReDim Preserve so existing walls keep their positions; the new wall gets default template
    ''' block sizes for the project's unit system.
    ''' </summary>
    Public Sub Create_New_MSEWall(ByRef section As SummaryTableBuilder.DesignSection, ByRef points() As GraphDrawing2.DataPoint)
        Dim upper As Integer
        ' With no array yet, upper = -1 makes the ReDim below create a one-element array (index
        ' 0); otherwise the new wall lands at the old upper bound + 1.
        If section.Anchorages2 Is Nothing Then
            upper = -1
        Else
            upper = section.Anchorages2.GetUpperBound(0)
        End If
        ReDim Preserve section.Anchorages2(upper + 1)
        section.Anchorages2(upper + 1) = New WallGeometry.Wall2(section.ProjectInfo.UnitSystem)
    End Sub

    ''' <summary>
    ''' Draws the section's walls in array order by delegating to Wall2.Draw with the same graphics,
    ''' scale settings and layer. An exception raised while drawing any wall ends the loop for the
    ''' remaining walls and is not reported, so a drawing error shows up only as missing walls.
    ''' </summary>
    Public Sub DrawMSEWalls(ByRef section As SummaryTableBuilder.DesignSection, ByRef LayerIndex As Integer, ByRef gr As Graphics, ByVal x0 As Integer, ByVal y0 As Integer, ByRef P As GraphDrawing2.GraphSettings, ByVal Pr As ProjectInfoHelper.ProjectInfo2, ByRef Selected As Boolean, ByRef LineSize As Integer, ByRef DrawCrCn As Boolean, ByRef FontUsedInDrawings As Font)
        Dim i As Integer
        If section.Anchorages2 Is Nothing Then Exit Sub
        Try
            For i = 0 To section.Anchorages2.GetUpperBound(0)
                section.Anchorages2(i).Draw(gr, LayerIndex, x0, y0, P, Pr, Selected, LineSize, DrawCrCn, FontUsedInDrawings)
            Next i
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the slope dy/dx of the line from Pt1 to Pt2, e.g. (0,0) to (2,4) gives 2. When both
    ''' X values are equal the division would be by zero, so the fixed value Math.PI / 2.002 is
    ''' returned instead, and callers treat a vertical line as having that finite slope.
    ''' </summary>
    Public Function Calculate_Line_Direction(ByRef Pt1 As GraphDrawing2.DataPoint, ByRef Pt2 As GraphDrawing2.DataPoint) As Double
        Dim m As Double
        If Pt2.X = Pt1.X Then
            m = Math.PI / 2.002
        Else
            m = (Pt2.Y - Pt1.Y) / (Pt2.X - Pt1.X)
        End If
        Return m
    End Function

    Public Sub Find_two_lines_intersection(ByRef direction1 As Double, ByRef direction2 As Double, ByRef x0 As Double, ByRef y0 As Double, ByRef px As Double, ByRef py As Double, ByRef ParLine As Boolean, ByRef XX As Double, ByRef YY As Double)
        ' Only exactly equal slopes count as parallel; ParLine is then True and XX and YY keep
        ' whatever values they had. Nearly equal slopes pass this test and produce a very distant
        ' point.
        If direction1 = direction2 Then
            ParLine = True
            Exit Sub
        Else
            ParLine = False
        End If
        XX = (direction1 * x0 - y0 - direction2 * px + py) / (direction1 - direction2)
        YY = direction1 * (XX - x0) + y0
    End Sub

    ''' <summary>
    ''' One wall: its rows of block outlines, the template block giving default sizes, per-stage
    ''' flags, and summary geometry (StartPoint, EndPoint, BlockCount, Beta, Inclination,
    ''' IsAscending) that the layout routines write after building the rows.
    ''' </summary>
    Public Class Wall2
        Public Name As String
        Public WallType As Integer
        Public Ratio As Double
        Public NodeCount As Integer
        Public Y As Double
        Public EndPoint As GraphDrawing2.DataPoint
        Public StartPoint As GraphDrawing2.DataPoint
        Public Beta As Double
        Public IsAscending As Boolean
        ''' <summary>
        ''' Three-element array (indices 0 to 2); Copy transfers exactly these three values.
        ''' </summary>
        Public Coordinates(2) As Double
        Public BlockCount As Integer
        Public IsFixed As Boolean
        Public Thickness As Double
        Public FootT As Double
        Public Inclination As Double
        Public SlabIndex As Integer
        Public IsMirrored As Boolean
        Public Priority As Integer
        ''' <summary>
        ''' Template block whose Height and Width drive the two- and three-point layouts; the
        ''' constructor creates it and gives it unit-system defaults.
        ''' </summary>
        Public Template As WallGeometry.WallBlock
        ''' <summary>
        ''' Each row built by the layout routines holds one block. Its corner 0 is the row's start
        ''' point, corner 1 lies along the block's base direction, and corners 2 and 3 are corners 1
        ''' and 0 offset by the block height perpendicular to that base.
        ''' </summary>
        Public Rows As New List(Of WallGeometry.BlockRow)
        Public Supports As New List(Of AnchorModule.SoilReinforcement)
        ''' <summary>
        ''' One entry per stage index; RedimInputParameters keeps its size at the requested count
        ''' plus one.
        ''' </summary>
        Public Stages As New List(Of WallGeometry.WallStage)
        Public Material As PathDetection.PathShape
        Public Sub New(ByRef unitSystem As Integer)
            Me.Name = ""
            Me.Template = New WallGeometry.WallBlock
            Me.Template.SetDefault(unitSystem)
        End Sub
        Public Function ToString(ByRef S As String, ByRef value As Double) As String
        End Function
        ''' <summary>
        ''' Lays out the wall from picked points, using the upper bound of X to choose the two-,
        ''' three- or four-point builder; any other point count builds no rows. Y must have at least
        ''' as many elements as X. The stage list is then resized and stages from StageID through
        ''' the count are set active. Example: GetNumberOfStages returns 3 and StageID is 1, so
        ''' Stages gets indices 0 to 3 and entries 1 to 3 are set active.
        ''' </summary>
        Public Sub GenerateBlockWallFromUserPoints(ByRef X() As Double, ByRef Y() As Double, ByRef section As SummaryTableBuilder.DesignSection, ByRef StageID As Integer)
            Dim upper As Integer
            Dim stageCount As Integer
            Dim p1 As GraphDrawing2.DataPoint
            Dim p2 As GraphDrawing2.DataPoint
            Dim p3 As GraphDrawing2.DataPoint
            Dim p4 As GraphDrawing2.DataPoint
            Dim p5 As GraphDrawing2.DataPoint
            Dim p6 As GraphDrawing2.DataPoint
            Dim p7 As GraphDrawing2.DataPoint
            Dim p8 As GraphDrawing2.DataPoint
            Dim p9 As GraphDrawing2.DataPoint
            upper = X.GetUpperBound(0)
            Select Case upper
                Case 1
                    p1 = New GraphDrawing2.DataPoint
                    p2 = New GraphDrawing2.DataPoint
                    p1.X = X(0)
                    p2.X = X(1)
                    p1.Y = Y(0)
                    p2.Y = Y(1)
                    Me.GenerateBlockWallFromTwoPoints(p1, p2)
                Case 2
                    p3 = New GraphDrawing2.DataPoint
                    p4 = New GraphDrawing2.DataPoint
                    p5 = New GraphDrawing2.DataPoint
                    p3.X = X(0)
                    p4.X = X(1)
                    p5.X = X(2)
                    p3.Y = Y(0)
                    p4.Y = Y(1)
                    p5.Y = Y(2)
                    Me.GenerateBlockWallFromThreePoints(p3, p4, p5)
                Case 3
                    p6 = New GraphDrawing2.DataPoint
                    p7 = New GraphDrawing2.DataPoint
                    p8 = New GraphDrawing2.DataPoint
                    p9 = New GraphDrawing2.DataPoint
                    p6.X = X(0)
                    p7.X = X(1)
                    p8.X = X(2)
                    p9.X = X(3)
                    p6.Y = Y(0)
                    p7.Y = Y(1)
                    p8.Y = Y(2)
                    p9.Y = Y(3)
                    ' The four-point builder also takes the project info, because its block height
                    ' depends on the unit system.
                    Me.GenerateBlockWallFromFourPoints(p6, p7, p8, p9, section.ProjectInfo)
            End Select

            stageCount = section.GetNumberOfStages()

            ' Stage sizing runs after the geometry whichever case ran, including when no case
            ' matched.
            Me.RedimInputParameters(stageCount)
            Me.SetActiveFrom(StageID, stageCount, True, False)
        End Sub
        ''' <summary>
        ''' The two-point path always sizes its blocks from the wall's own template.
        ''' </summary>
        Public Sub GenerateBlockWallFromTwoPoints(ByRef p1 As GraphDrawing2.DataPoint, ByRef p2 As GraphDrawing2.DataPoint)
            Me.Pass_coordinates_to_blocks(p1, p2, Me.Template)
        End Sub
        ''' <summary>
        ''' Passes onerow = True, so the three-point layout takes its onerow branch.
        ''' </summary>
        Public Sub GenerateBlockWallFromThreePoints(ByRef p1 As GraphDrawing2.DataPoint, ByRef p2 As GraphDrawing2.DataPoint, ByRef p3 As GraphDrawing2.DataPoint)
            Me.Pass_coordinates_to_blocks_ThreePTs(p1, p2, p3, Me.Template, True)

        End Sub
        ''' <summary>
        ''' Passes onerow = True, so each row's width is rounded up to a whole multiple of the block
        ''' height before the rows are stored.
        ''' </summary>
        Public Sub GenerateBlockWallFromFourPoints(ByRef p1 As GraphDrawing2.DataPoint, ByRef p2 As GraphDrawing2.DataPoint, ByRef p3 As GraphDrawing2.DataPoint, ByRef p4 As GraphDrawing2.DataPoint, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Me.Pass_coordinates_to_blocks_FourPTs(p1, p2, p3, p4, info, True)

        End Sub
        ''' <summary>
        ''' Two-point layout. The picked points are the two ends of the wall face, and block rows
        ''' are stacked from the lower point upward at a fixed 35-degree tilt, each block sized from
        ''' the template ne. The row count is the face length divided by the slanted block height,
        ''' rounded down but at least 1, and Nt + 1 rows (indices 0 to Nt) are built.
        ''' </summary>
        Public Sub Pass_coordinates_to_blocks(ByVal p1 As GraphDrawing2.DataPoint, ByVal p2 As GraphDrawing2.DataPoint, ByRef ne As WallGeometry.WallBlock)

            Dim i As Integer
            Dim Dx1 As Double
            Dim Dy1 As Double
            Dim SegmentLength As Double
            Dim Angle As Double
            Dim angle2 As Double
            Dim DiagAngle As Double
            Dim BlockDiagLength As Double
            Dim StepX As Double
            Dim StepY As Double
            Dim xk As Double
            Dim Nt As Integer
            Dim P1X() As Double
            Dim P1Y() As Double
            Dim P2X() As Double
            Dim P2Y() As Double
            Dim P3X() As Double
            Dim P3Y() As Double
            Dim P4X() As Double
            Dim P4Y() As Double

            ' The swap makes p1 the higher point and p2 the lower, so Dy1 is never negative and
            ' the layout always starts at p2.
            If p1.Y < p2.Y Then
                GeometryHelpers.SwapValues(p1.Y, p2.Y)
                GeometryHelpers.SwapValues(p1.X, p2.X)
            End If
            ' IsAscending is True only when the upper point lies to the right of the lower one;
            ' equal X (a vertical face) counts as not ascending.
            If p1.X <= p2.X Then
                Me.IsAscending = False
            Else
                Me.IsAscending = True
            End If

            Dx1 = p2.X - p1.X
            Dy1 = p1.Y - p2.Y
            SegmentLength = Math.Sqrt(Dx1 ^ 2 + Dy1 ^ 2)

            ' Angle is the face direction measured from the X axis. angle2 fixes the block tilt at
            ' 35 degrees, which is also stored as Inclination.
            Angle = GeometryHelpers.FindAnglefromX(p1.X, p1.Y, p2.X, p2.Y)
            angle2 = 35 * Math.PI / 180
            DiagAngle = Angle - angle2 - Math.PI * 2.5
            Me.Inclination = 35
            ' BlockDiagLength is the template height divided by |cos(DiagAngle)|, the distance
            ' along the face that one tilted block occupies. The Abs keeps it positive in any
            ' quadrant.
            BlockDiagLength = Math.Abs((ne.Height / Math.Cos(DiagAngle)))

            ' Each row start moves along the face by one BlockDiagLength. StepY is forced positive
            ' so rows always climb from the lower point, while StepX keeps the sign of cos(Angle).
            StepX = Math.Cos(Angle) * BlockDiagLength
            StepY = Math.Abs(Math.Sin(Angle) * BlockDiagLength)

            ' Example: a 300-unit face with BlockDiagLength 43.18 gives Int(6.947) = 6, so Nt = 6
            ' and seven rows are built. A face shorter than one block still gets Nt = 1, which
            ' means two rows.
            Nt = Int(SegmentLength / Math.Abs(BlockDiagLength))
            Nt = Math.Max(Nt, 1)

            ReDim P1X(Nt)
            ReDim P1Y(Nt)
            ReDim P2X(Nt)
            ReDim P2Y(Nt)
            ReDim P3X(Nt)
            ReDim P3Y(Nt)
            ReDim P4X(Nt)
            ReDim P4Y(Nt)

            ' Row 0 starts at the lower picked point; the loop fills in the remaining row starts.
            P1X(0) = p2.X
            P1Y(0) = p2.Y

            For i = 1 To Nt
                P1X(i) = P1X(i - 1) + StepX
                P1Y(i) = P1Y(i - 1) + StepY
            Next i

            For i = 0 To Nt
                ' Fills corners 1 to 3 of each row from its start corner, using the template width
                ' as block length and the 35-degree tilt; the ByRef array elements receive the
                ' results directly.
                Pass_coordinates_to_One_block_ReinLeft(p1, p2, P1X(i), P2X(i), P3X(i), P4X(i), P1Y(i), P2Y(i), P3Y(i), P4Y(i), ne.Height, ne.Width, angle2)
            Next i

            ' Trims the top row: xk is the vertical gap between the upper picked point and the top
            ' row's corner 3, and both top corners are lowered by it. Example: an upper point at Y
            ' = 300 and corner 3 at Y = 310 give xk = 10, which puts corner 3 at Y = 300.
            xk = Math.Abs(p1.Y - P4Y(Nt))

            P3Y(Nt) = P3Y(Nt) - xk
            P4Y(Nt) = P4Y(Nt) - xk

            ' Existing rows are discarded only here, after all corners have been computed.
            Me.Rows.Clear()

            ' Non-ascending walls store the corners as computed and take the row origin from
            ' corner 0. Ascending walls shift every corner left by the template width and take the
            ' origin from the unshifted corner 1.
            If Me.IsAscending = False Then
                For i = 0 To Nt
                    Me.Rows.Add(New WallGeometry.BlockRow)
                    Me.Rows(i).Blocks.Add(New WallGeometry.WallBlock)

                    Me.Rows(i).Blocks(0).X(0) = P1X(i)
                    Me.Rows(i).Blocks(0).Y(0) = P1Y(i)
                    Me.Rows(i).Blocks(0).X(1) = P2X(i)
                    Me.Rows(i).Blocks(0).Y(1) = P2Y(i)
                    Me.Rows(i).Blocks(0).X(2) = P3X(i)
                    Me.Rows(i).Blocks(0).Y(2) = P3Y(i)
                    Me.Rows(i).Blocks(0).X(3) = P4X(i)
                    Me.Rows(i).Blocks(0).Y(3) = P4Y(i)
                    Me.Rows(i).Blocks(0).Width = ne.Width
                    Me.Rows(i).Blocks(0).Height = ne.Height

                    Me.Rows(i).Origin.X = P1X(i)
                    Me.Rows(i).Origin.Y = P1Y(i)
                Next

            Else
                For i = 0 To Nt
                    Me.Rows.Add(New WallGeometry.BlockRow)
                    Me.Rows(i).Blocks.Add(New WallGeometry.WallBlock)

                    Me.Rows(i).Blocks(0).X(0) = P1X(i) - ne.Width
                    Me.Rows(i).Blocks(0).Y(0) = P1Y(i)
                    Me.Rows(i).Blocks(0).X(1) = P2X(i) - ne.Width
                    Me.Rows(i).Blocks(0).Y(1) = P2Y(i)
                    Me.Rows(i).Blocks(0).X(2) = P3X(i) - ne.Width
                    Me.Rows(i).Blocks(0).Y(2) = P3Y(i)
                    Me.Rows(i).Blocks(0).X(3) = P4X(i) - ne.Width
                    Me.Rows(i).Blocks(0).Y(3) = P4Y(i)

                    Me.Rows(i).Origin.X = P2X(i)
                    Me.Rows(i).Origin.Y = P2Y(i)
                Next

            End If

            ' The top row's height is recomputed as the distance from corner 0 to corner 3, so it
            ' reflects the trim above rather than the template height.
            Me.Rows(Nt).Blocks(0).Height = Math.Sqrt((P4X(Nt) - P1X(Nt)) ^ 2 + (P4Y(Nt) - P1Y(Nt)) ^ 2)

            ' StartPoint is corner 0 of the bottom row and EndPoint is corner 3 of the top row.
            ' BlockCount stores Nt, one less than the number of rows.
            Me.StartPoint.X = Me.Rows(0).Blocks(0).X(0)
            Me.StartPoint.Y = Me.Rows(0).Blocks(0).Y(0)
            Me.EndPoint.X = Me.Rows(Nt).Blocks(0).X(3)
            Me.EndPoint.Y = Me.Rows(Nt).Blocks(0).Y(3)

            Me.BlockCount = Nt
            ' Beta records DiagAngle converted to degrees.
            Me.Beta = DiagAngle * 180 / Math.PI

        End Sub
        ''' <summary>
        ''' Three-point layout. p1 and p2 are the upper and lower ends of the face, and p3 sets the
        ''' block base: its distance from p2 gives the block width W1 and its direction from p2
        ''' gives the inclination alpha. Rows are stacked from p2 as in the two-point layout, with
        ''' the corner builder chosen by IsAscending and the top row slid along the inclination
        ''' rather than only lowered.
        ''' </summary>
        Public Sub Pass_coordinates_to_blocks_ThreePTs(ByRef p1 As GraphDrawing2.DataPoint, ByRef p2 As GraphDrawing2.DataPoint, ByRef p3 As GraphDrawing2.DataPoint, ByRef ne As WallGeometry.WallBlock, Optional ByVal onerow As Boolean = False)

            Dim i As Integer
            Dim Dx1 As Double
            Dim Dy1 As Double
            Dim SegmentLength As Double
            Dim alpha As Double
            Dim Angle As Double
            Dim angle2 As Double
            Dim StepX As Double
            Dim StepY As Double
            Dim x1 As Double
            Dim W1 As Double
            Dim xk As Double
            Dim dx As Double
            Dim Nt As Integer
            Dim P1X() As Double
            Dim P1Y() As Double
            Dim P2X() As Double
            Dim P2Y() As Double
            Dim P3X() As Double
            Dim P3Y() As Double
            Dim P4X() As Double
            Dim P4Y() As Double

            If p1.Y < p2.Y Then
                GeometryHelpers.SwapValues(p1.Y, p2.Y)
                GeometryHelpers.SwapValues(p1.X, p2.X)
            End If
            If p1.X <= p2.X Then
                Me.IsAscending = False
            Else
                Me.IsAscending = True
            End If

            Dx1 = p2.X - p1.X
            Dy1 = p1.Y - p2.Y
            SegmentLength = Math.Sqrt(Dx1 ^ 2 + Dy1 ^ 2)

            Angle = GeometryHelpers.FindAnglefromX(p1.X, p1.Y, p2.X, p2.Y)
            ' alpha is the angle of the p2-to-p3 line from the X axis; for ascending walls it is
            ' replaced by PI - alpha, its mirror about the vertical.
            alpha = GeometryHelpers.FindAnglefromX(p3.X, p3.Y, p2.X, p2.Y)
            If Me.IsAscending = True Then alpha = Math.PI - alpha

            ' angle2 combines the face direction and alpha. Only its cosine (for the slanted row
            ' height) and its degree value in Beta are used.
            If Me.IsAscending = True Then
                angle2 = Math.PI * 2.5 - Angle - alpha
            Else
                angle2 = Angle - alpha - Math.PI * 2.5

            End If
            W1 = Math.Sqrt((p3.Y - p2.Y) ^ 2 + (p3.X - p2.X) ^ 2)
            Me.Inclination = alpha * 180 / Math.PI

            ' x1 is the face distance per row: the template height divided by |cos(angle2)|.
            x1 = Math.Abs((ne.Height / Math.Cos(angle2)))

            StepX = Math.Cos(Angle) * x1
            StepY = Math.Abs(Math.Sin(Angle) * x1)

            Nt = Int(SegmentLength / Math.Abs(x1))
            Nt = Math.Max(Nt, 1)

            ReDim P1X(Nt)
            ReDim P1Y(Nt)
            ReDim P2X(Nt)
            ReDim P2Y(Nt)
            ReDim P3X(Nt)
            ReDim P3Y(Nt)
            ReDim P4X(Nt)
            ReDim P4Y(Nt)

            P1X(0) = p2.X
            P1Y(0) = p2.Y

            For i = 1 To Nt
                P1X(i) = P1X(i - 1) + StepX
                P1Y(i) = P1Y(i - 1) + StepY
            Next i

            ' ReinRight mirrors ReinLeft in X, so ascending walls build their blocks toward the
            ' opposite side from non-ascending ones.
            If Me.IsAscending = False Then
                For i = 0 To Nt
                    Pass_coordinates_to_One_block_ReinLeft(p1, p2, P1X(i), P2X(i), P3X(i), P4X(i), P1Y(i), P2Y(i), P3Y(i), P4Y(i), ne.Height, W1, alpha)

                Next i
            Else
                For i = 0 To Nt
                    Pass_coordinates_to_One_block_ReinRight(p1, p2, P1X(i), P2X(i), P3X(i), P4X(i), P1Y(i), P2Y(i), P3Y(i), P4Y(i), ne.Height, W1, alpha)
                Next i
            End If

            ' The top row's corners 2 and 3 are lowered by xk, the gap between the upper point and
            ' corner 3. They are also shifted sideways by xk * tan(alpha), right for non-ascending
            ' walls and left for ascending, so they stay on the inclined block sides. Example: xk
            ' = 10 and alpha = 45 degrees give dx = 10.
            If Me.IsAscending = False Then
                xk = Math.Abs(p1.Y - P4Y(Nt))
                dx = Math.Abs(xk * Math.Tan(alpha))

                P3X(Nt) = P3X(Nt) + dx
                P4X(Nt) = P4X(Nt) + dx

                P3Y(Nt) = P3Y(Nt) - xk
                P4Y(Nt) = P4Y(Nt) - xk
            Else
                xk = Math.Abs(p1.Y - P4Y(Nt))
                dx = Math.Abs(xk * Math.Tan(alpha))

                P3X(Nt) = P3X(Nt) - dx
                P4X(Nt) = P4X(Nt) - dx

                P3Y(Nt) = P3Y(Nt) - xk
                P4Y(Nt) = P4Y(Nt) - xk
            End If

            Me.Rows.Clear()

            ' Both branches fill the rows the same way: one block per row with width W1 and the
            ' template height, and an origin at corner 0 for non-ascending walls or corner 1 for
            ' ascending ones.
            If onerow = False Then
                For i = 0 To Nt
                    Me.Rows.Add(New WallGeometry.BlockRow)
                    Me.Rows(i).Blocks.Add(New WallGeometry.WallBlock)

                    Me.Rows(i).Blocks(0).X(0) = P1X(i)
                    Me.Rows(i).Blocks(0).Y(0) = P1Y(i)
                    Me.Rows(i).Blocks(0).X(1) = P2X(i)
                    Me.Rows(i).Blocks(0).Y(1) = P2Y(i)
                    Me.Rows(i).Blocks(0).X(2) = P3X(i)
                    Me.Rows(i).Blocks(0).Y(2) = P3Y(i)
                    Me.Rows(i).Blocks(0).X(3) = P4X(i)
                    Me.Rows(i).Blocks(0).Y(3) = P4Y(i)
                    Me.Rows(i).Blocks(0).Width = W1
                    Me.Rows(i).Blocks(0).Height = ne.Height

                    If Me.IsAscending = False Then
                        Me.Rows(i).Origin.X = P1X(i)
                        Me.Rows(i).Origin.Y = P1Y(i)
                    Else
                        Me.Rows(i).Origin.X = P2X(i)
                        Me.Rows(i).Origin.Y = P2Y(i)
                    End If
                Next
            Else
                Select Case CountryLookup.Project3D.GeneralInfo.UnitSystem
                    Case 1
                End Select

                For i = 0 To Nt
                    Me.Rows.Add(New WallGeometry.BlockRow)
                    Me.Rows(i).Blocks.Add(New WallGeometry.WallBlock)

                    Me.Rows(i).Blocks(0).X(0) = P1X(i)
                    Me.Rows(i).Blocks(0).Y(0) = P1Y(i)
                    Me.Rows(i).Blocks(0).X(1) = P2X(i)
                    Me.Rows(i).Blocks(0).Y(1) = P2Y(i)
                    Me.Rows(i).Blocks(0).X(2) = P3X(i)
                    Me.Rows(i).Blocks(0).Y(2) = P3Y(i)
                    Me.Rows(i).Blocks(0).X(3) = P4X(i)
                    Me.Rows(i).Blocks(0).Y(3) = P4Y(i)
                    Me.Rows(i).Blocks(0).Width = W1
                    Me.Rows(i).Blocks(0).Height = ne.Height

                    If Me.IsAscending = False Then
                        Me.Rows(i).Origin.X = P1X(i)
                        Me.Rows(i).Origin.Y = P1Y(i)
                    Else
                        Me.Rows(i).Origin.X = P2X(i)
                        Me.Rows(i).Origin.Y = P2Y(i)
                    End If
                Next

            End If
            ' As in the two-point layout, the trimmed top row's height becomes the distance from
            ' corner 0 to corner 3.
            Me.Rows(Nt).Blocks(0).Height = Math.Sqrt((P4X(Nt) - P1X(Nt)) ^ 2 + (P4Y(Nt) - P1Y(Nt)) ^ 2)

            Me.StartPoint.X = Me.Rows(0).Blocks(0).X(0)
            Me.StartPoint.Y = Me.Rows(0).Blocks(0).Y(0)
            Me.EndPoint.X = Me.Rows(Nt).Blocks(0).X(3)
            Me.EndPoint.Y = Me.Rows(Nt).Blocks(0).Y(3)

            Me.BlockCount = Nt
            ' BlockCount stores Nt and Beta stores angle2 in degrees.
            Me.Beta = angle2 * 180 / Math.PI

        End Sub
        ''' <summary>
        ''' Four-point layout. p1 and p2 are the upper and lower ends of the face, p3 is the far end
        ''' of the bottom row's base from p2, and p4 lies on a second bounding line through p3. Row
        ''' 0 is the p2-p3 base, and each later row's base lies on a line parallel to p2-p3 through
        ''' the previous row's corner 3, cut by the face line and the p4-p3 line. Block height
        ''' depends on the unit system, not on the template.
        ''' </summary>
        Public Sub Pass_coordinates_to_blocks_FourPTs(ByRef p1 As GraphDrawing2.DataPoint, ByRef p2 As GraphDrawing2.DataPoint, ByRef p3 As GraphDrawing2.DataPoint, ByRef p4 As GraphDrawing2.DataPoint, ByRef info As ProjectInfoHelper.ProjectInfo2, Optional ByVal onerow As Boolean = False)
            Dim i As Integer
            Dim j As Integer
            Dim Dx1 As Double
            Dim Dy1 As Double
            Dim SegmentLength As Double
            Dim alpha As Double
            Dim Angle As Double
            Dim angle2 As Double
            Dim BlockDiagLength As Double
            Dim dy As Double
            Dim dx As Double
            Dim Nt As Integer
            Dim P1X() As Double
            Dim P1Y() As Double
            Dim P2X() As Double
            Dim P2Y() As Double
            Dim P3X() As Double
            Dim P3Y() As Double
            Dim P4X() As Double
            Dim P4Y() As Double
            Dim Si() As Double
            Dim g1 As Double
            Dim g2 As Double
            Dim g3 As Double
            Dim g4 As Double
            Dim RoundedWidth As Double
            Dim m4 As Double
            Dim m2 As Double
            Dim m1 As Double
            Dim H_in As Double

            If p1.Y < p2.Y Then
                GeometryHelpers.SwapValues(p1.Y, p2.Y)
                GeometryHelpers.SwapValues(p1.X, p2.X)
            End If
            If p1.X <= p2.X Then
                Me.IsAscending = False
            Else
                Me.IsAscending = True
            End If

            Dx1 = p2.X - p1.X
            Dy1 = p1.Y - p2.Y
            SegmentLength = Math.Sqrt(Dx1 ^ 2 + Dy1 ^ 2)


            Angle = GeometryHelpers.FindAnglefromX(p1.X, p1.Y, p2.X, p2.Y)
            alpha = GeometryHelpers.FindAnglefromX(p3.X, p3.Y, p2.X, p2.Y)
            If Me.IsAscending = True Then alpha = Math.PI - alpha

            If Me.IsAscending = True Then
                angle2 = Math.PI * 2.5 - Angle - alpha
            Else
                angle2 = Angle - alpha - Math.PI * 2.5
            End If
            Me.Inclination = alpha * 180 / Math.PI

            ' H_in is 17 * 2.54 when UnitSystem is 1 and 61 * 2.54 otherwise, the same heights
            ' SetDefault gives the template for those unit systems.
            If info.UnitSystem = 1 Then
                H_in = 17 * 2.54
            Else
                H_in = 61 * 2.54
            End If

            ' The row count works as in the other layouts: face length divided by H_in /
            ' |cos(angle2)|, rounded down, and at least 1.
            BlockDiagLength = Math.Abs(H_in / Math.Cos(angle2))

            Nt = Int(SegmentLength / Math.Abs(BlockDiagLength))
            Nt = Math.Max(Nt, 1)

            ReDim P1X(Nt)
            ReDim P1Y(Nt)
            ReDim P2X(Nt)
            ReDim P2Y(Nt)
            ReDim P3X(Nt)
            ReDim P3Y(Nt)
            ReDim P4X(Nt)
            ReDim P4Y(Nt)
            ReDim Si(Nt)

            ' Row 0 is set directly from the picked points, with corner 0 at p2 and corner 1 at
            ' p3. Corners 2 and 3 are raised by H_in perpendicular to the inclination, mirrored in
            ' X for ascending walls.
            P1X(0) = p2.X
            P1Y(0) = p2.Y

            P2X(0) = p3.X
            P2Y(0) = p3.Y

            If Me.IsAscending = False Then
                P3X(0) = P2X(0) - H_in * Math.Sin(alpha)
                P3Y(0) = P2Y(0) + H_in * Math.Cos(alpha)
                P4X(0) = P1X(0) - H_in * Math.Sin(alpha)
                P4Y(0) = P1Y(0) + H_in * Math.Cos(alpha)
            Else
                P3X(0) = P2X(0) + H_in * Math.Sin(alpha)
                P3Y(0) = P2Y(0) + H_in * Math.Cos(alpha)
                P4X(0) = P1X(0) + H_in * Math.Sin(alpha)
                P4Y(0) = P1Y(0) + H_in * Math.Cos(alpha)
            End If

            ' Si holds each row's base length from corner 0 to corner 1; it becomes the stored
            ' block width.
            Si(0) = Math.Sqrt((p3.X - p2.X) ^ 2 + (p3.Y - p2.Y) ^ 2)

            ' With onerow, a width that is not a whole multiple of H_in is rounded up to the next
            ' one, and comparing at three decimals keeps exact multiples from being bumped by
            ' floating-point noise. Example: Si = 100 and H_in = 43.18 give Int(2.316) * 43.18 =
            ' 86.36, which is below 100, so the width becomes 129.54.
            If onerow = True Then
                RoundedWidth = Int(Si(0) / H_in) * H_in
                If Math.Round(RoundedWidth, 3) < Math.Round(Si(0), 3) Then
                    RoundedWidth = RoundedWidth + H_in
                    Si(0) = RoundedWidth
                End If
            End If

            ' m1 is the slope of the bottom base p2-p3 and is reused for every row's base; m2 is
            ' the face p1-p2 and m4 is the p4-p3 line. Vertical lines get the fixed slope from
            ' Calculate_Line_Direction.
            m1 = WallGeometry.Calculate_Line_Direction(p2, p3)
            m2 = WallGeometry.Calculate_Line_Direction(p1, p2)
            m4 = WallGeometry.Calculate_Line_Direction(p4, p3)

            For i = 1 To Nt
                Dim ParLine As Boolean = False
                ' Corner 0 of row i is where a line of slope m1 through the previous row's corner
                ' 3 meets the face line through p1.
                WallGeometry.Find_two_lines_intersection(m1, m2, P4X(i - 1), P4Y(i - 1), p1.X, p1.Y, ParLine, g1, g2)
                ' A parallel pair ends the routine at once, before Rows is cleared. The wall then
                ' keeps its previous rows, StartPoint, EndPoint, BlockCount and Beta, and only
                ' IsAscending and Inclination have been updated.
                If ParLine Then Exit Sub
                P1X(i) = g1
                P1Y(i) = g2

                Dim ParLine2 As Boolean = False
                ' Corner 1 of row i is where the same line meets the p4-p3 line, so row widths
                ' follow that line instead of staying constant.
                WallGeometry.Find_two_lines_intersection(m1, m4, P4X(i - 1), P4Y(i - 1), p4.X, p4.Y, ParLine2, g3, g4)
                If ParLine2 Then Exit Sub
                P2X(i) = g3
                P2Y(i) = g4

                ' Corners 2 and 3 are raised by H_in perpendicular to the inclination, as for row
                ' 0.
                If Me.IsAscending = False Then
                    P3X(i) = P2X(i) - H_in * Math.Sin(alpha)
                    P3Y(i) = P2Y(i) + H_in * Math.Cos(alpha)

                    P4X(i) = P1X(i) - H_in * Math.Sin(alpha)
                    P4Y(i) = P1Y(i) + H_in * Math.Cos(alpha)
                Else
                    P3X(i) = P2X(i) + H_in * Math.Sin(alpha)
                    P3Y(i) = P2Y(i) + H_in * Math.Cos(alpha)

                    P4X(i) = P1X(i) + H_in * Math.Sin(alpha)
                    P4Y(i) = P1Y(i) + H_in * Math.Cos(alpha)
                End If

                ' Row i's width is rounded up to a multiple of H_in under onerow, exactly as for
                ' row 0.
                Si(i) = Math.Sqrt((P2X(i) - P1X(i)) ^ 2 + (P2Y(i) - P1Y(i)) ^ 2)

                If onerow = True Then
                    Dim kkk As Double = Int(Si(i) / H_in) * H_in

                    If Math.Round(kkk, 3) < Math.Round(Si(i), 3) Then
                        kkk = kkk + H_in
                        Si(i) = kkk
                    End If
                End If
            Next

            ' The top row is trimmed to the upper point's height and slid by dy * tan(alpha) along
            ' the inclined sides, as in the three-point layout; only corners 2 and 3 move.
            If Me.IsAscending = False Then
                dy = Math.Abs(p1.Y - P4Y(Nt))
                dx = Math.Abs(dy * Math.Tan(alpha))

                P3X(Nt) = P3X(Nt) + dx
                P4X(Nt) = P4X(Nt) + dx

                P3Y(Nt) = P3Y(Nt) - dy
                P4Y(Nt) = P4Y(Nt) - dy
            Else
                dy = Math.Abs(p1.Y - P4Y(Nt))
                dx = Math.Abs(dy * Math.Tan(alpha))

                P3X(Nt) = P3X(Nt) - dx
                P4X(Nt) = P4X(Nt) - dx

                P3Y(Nt) = P3Y(Nt) - dy
                P4Y(Nt) = P4Y(Nt) - dy
            End If
            Me.Rows.Clear()

            ' Each row stores one block with width Si(i) and height H_in; the origin is corner 0
            ' for non-ascending walls and corner 1 for ascending ones.
            If onerow = False Then

                For i = 0 To Nt
                    Me.Rows.Add(New WallGeometry.BlockRow)
                    Me.Rows(i).Blocks.Add(New WallGeometry.WallBlock)

                    Me.Rows(i).Blocks(0).X(0) = P1X(i)
                    Me.Rows(i).Blocks(0).Y(0) = P1Y(i)
                    Me.Rows(i).Blocks(0).X(1) = P2X(i)
                    Me.Rows(i).Blocks(0).Y(1) = P2Y(i)
                    Me.Rows(i).Blocks(0).X(2) = P3X(i)
                    Me.Rows(i).Blocks(0).Y(2) = P3Y(i)
                    Me.Rows(i).Blocks(0).X(3) = P4X(i)
                    Me.Rows(i).Blocks(0).Y(3) = P4Y(i)
                    Me.Rows(i).Blocks(0).Width = Si(i)
                    Me.Rows(i).Blocks(0).Height = H_in

                    If Me.IsAscending = False Then
                        Me.Rows(i).Origin.X = P1X(i)
                        Me.Rows(i).Origin.Y = P1Y(i)
                    Else
                        Me.Rows(i).Origin.X = P2X(i)
                        Me.Rows(i).Origin.Y = P2Y(i)
                    End If
                Next
            Else

                For i = 0 To Nt
                    Me.Rows.Add(New WallGeometry.BlockRow)
                    Me.Rows(i).Blocks.Add(New WallGeometry.WallBlock)
                    For j = 0 To CInt(Math.Round(Si(i) / H_in, 0)) - 1
                        Me.Rows(i).Blocks(0).X(0) = P1X(i)
                        Me.Rows(i).Blocks(0).Y(0) = P1Y(i)
                        Me.Rows(i).Blocks(0).X(1) = P2X(i)
                        Me.Rows(i).Blocks(0).Y(1) = P2Y(i)
                        Me.Rows(i).Blocks(0).X(2) = P3X(i)
                        Me.Rows(i).Blocks(0).Y(2) = P3Y(i)
                        Me.Rows(i).Blocks(0).X(3) = P4X(i)
                        Me.Rows(i).Blocks(0).Y(3) = P4Y(i)
                        Me.Rows(i).Blocks(0).Width = Si(i)
                        Me.Rows(i).Blocks(0).Height = H_in
                    Next
                    If Me.IsAscending = False Then
                        Me.Rows(i).Origin.X = P1X(i)
                        Me.Rows(i).Origin.Y = P1Y(i)
                    Else
                        Me.Rows(i).Origin.X = P2X(i)
                        Me.Rows(i).Origin.Y = P2Y(i)
                    End If
                Next

            End If

            ' Unlike the other layouts, the top row's stored height stays H_in after trimming.
            Me.StartPoint.X = Me.Rows(0).Blocks(0).X(0)
            Me.StartPoint.Y = Me.Rows(0).Blocks(0).Y(0)
            Me.EndPoint.X = Me.Rows(Nt).Blocks(0).X(3)
            Me.EndPoint.Y = Me.Rows(Nt).Blocks(0).Y(3)

            Me.BlockCount = Nt
            ' BlockCount is Nt, one less than the row count, and Beta is angle2 in degrees.
            Me.Beta = angle2 * 180 / Math.PI
        End Sub
        ''' <summary>
        ''' Computes a block's other three corners from its start corner (p1x, p1y). Corner 1 lies
        ''' BlockLength along direction Angle, and corners 2 and 3 are corners 1 and 0 moved
        ''' BlockHeight along the perpendicular rotated 90 degrees counter-clockwise. Example: start
        ''' (0,0), Angle 0, length 10 and height 5 give (10,0), (10,5) and (0,5).
        ''' </summary>
        Public Sub Pass_coordinates_to_One_block_ReinLeft(ByRef po1 As GraphDrawing2.DataPoint, ByRef po2 As GraphDrawing2.DataPoint, ByRef p1x As Double, ByRef p2X As Double, ByRef p3X As Double, ByRef p4x As Double, ByRef p1y As Double, ByRef p2Y As Double, ByRef p3Y As Double, ByRef p4y As Double, ByRef BlockHeight As Double, ByRef BlockLength As Double, ByRef Angle As Double)

            p2X = p1x + BlockLength * Math.Cos(Angle)
            p2Y = p1y + BlockLength * Math.Sin(Angle)
            p3X = p2X - BlockHeight * Math.Sin(Angle)
            p3Y = p2Y + BlockHeight * Math.Cos(Angle)
            p4x = p1x - BlockHeight * Math.Sin(Angle)
            p4y = p1y + BlockHeight * Math.Cos(Angle)

        End Sub
        ''' <summary>
        ''' Mirror of ReinLeft in X: start (0,0), Angle 0, length 10 and height 5 give corners
        ''' (-10,0), (-10,5) and (0,5).
        ''' </summary>
        Public Sub Pass_coordinates_to_One_block_ReinRight(ByRef po1 As GraphDrawing2.DataPoint, ByRef po2 As GraphDrawing2.DataPoint, ByRef p1x As Double, ByRef p2X As Double, ByRef p3X As Double, ByRef p4x As Double, ByRef p1y As Double, ByRef p2Y As Double, ByRef p3Y As Double, ByRef p4y As Double, ByRef BlockHeight As Double, ByRef BlockLength As Double, ByRef Angle As Double)

            p2X = p1x - BlockLength * Math.Cos(Angle)
            p2Y = p1y + BlockLength * Math.Sin(Angle)
            p3X = p2X + BlockHeight * Math.Sin(Angle)
            p3Y = p2Y + BlockHeight * Math.Cos(Angle)
            p4x = p1x + BlockHeight * Math.Sin(Angle)
            p4y = p1y + BlockHeight * Math.Cos(Angle)

        End Sub

        ''' <summary>
        ''' Draws the wall's blocks as filled, outlined quadrilaterals, with WallType choosing the
        ''' fill. Type 1 uses a black-on-orange wide upward diagonal hatch, type 2 a black-on-gray
        ''' backward diagonal hatch, and any other type draws nothing. XScale and YScale are passed
        ''' to every block as the per-axis scale factors.
        ''' </summary>
        Public Sub Draw(ByRef gr As Graphics, ByVal LayerIndex As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByRef P As GraphDrawing2.GraphSettings, ByVal Pr As ProjectInfoHelper.ProjectInfo2, ByRef Selected As Boolean, ByRef LineSize As Integer, ByRef DrawCrCn As Boolean, ByRef FontUsedInDrawings As Font)
            Dim i As Integer
            Dim KD As Double, KD2 As Double
            Dim brcl As Color
            Dim IndexCount As Integer

            KD = P.XScale
            KD2 = P.YScale

            Select Case Me.WallType
                Case 1
                    Dim WBa As New SolidBrush(Color.Black)
                    Dim WBY As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.WideUpwardDiagonal, Color.Black, Color.Orange)
                    IndexCount = Me.Rows.Count - 1

                    For i = 0 To IndexCount
                        ' Blocks are drawn row by row, so later rows paint over earlier ones where
                        ' they overlap.
                        For Each block As WallGeometry.WallBlock In Me.Rows(i).Blocks
                            brcl = Color.Black
                            block.Draw_Blockbox(gr, P, x0, y0, KD, KD2, brcl, WBa, WBY, Pr)

                        Next
                    Next

                Case 2
                    Dim WBb As New SolidBrush(Color.Black)
                    Dim WBR As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.Black, Color.Gray)
                    IndexCount = Me.Rows.Count - 1

                    For i = 0 To IndexCount
                        For Each block As WallGeometry.WallBlock In Me.Rows(i).Blocks
                            brcl = Color.Black
                            block.Draw_Blockbox(gr, P, x0, y0, KD, KD2, brcl, WBb, WBR, Pr)
                        Next
                    Next

            End Select

        End Sub

        ''' <summary>
        ''' Resizes Stages so its last index equals count, giving count + 1 entries. An empty list
        ''' is filled with new active stages, a shorter list is extended with clones of its last
        ''' stage, and a longer one is trimmed from the end. Example: 2 stages and count = 4 add
        ''' three clones of stage 1; 6 stages and count = 2 remove indices 5, 4 and 3.
        ''' </summary>
        Public Sub RedimInputParameters(ByVal count As Integer)

            Dim i As Integer
            Dim j As Integer
            j = Me.Stages.Count - 1

            If Me.Stages.Count = 0 Then
                For i = 0 To count
                    Me.Stages.Add(New WallGeometry.WallStage With {.IsActive = True})
                Next

            Else
                If Me.Stages.Count - 1 < count Then
                    For i = Me.Stages.Count To count
                        Me.Stages.Add(Me.Stages(j).Clone)
                    Next

                ElseIf Me.Stages.Count - 1 > count Then
                    ' Removing from the highest index downward keeps the remaining indices valid
                    ' during the loop.
                    For i = j To count + 1 Step -1
                        Me.Stages.RemoveAt(i)
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets IsActive on stages fromStage through toStage inclusive, or on all stages when
        ''' allStages is True. An index outside the list throws and is caught, so stages set before
        ''' it stay changed and the rest of the range is skipped.
        ''' </summary>
        Public Sub SetActiveFrom(ByVal fromStage As Integer, ByVal toStage As Integer, ByRef active As Boolean, ByVal allStages As Boolean)
            If allStages = True Then
                fromStage = 0
                toStage = Me.Stages.Count - 1
            End If

            Try
                Dim i As Integer
                For i = fromStage To toStage
                    Me.Stages(i).IsActive = active
                Next
            Catch ex As Exception
            End Try

        End Sub

        Public Sub AddStage()
            Dim stageIndex As Integer
            Me.RedimInputParameters(stageIndex)
            Me.CopyStageInput(stageIndex - 1, stageIndex)

        End Sub
        ''' <summary>
        ''' Removing a stage shifts every later stage down by one index.
        ''' </summary>
        Public Sub DeleteStage(ByRef index As Integer)
            Me.Stages.RemoveAt(index)

        End Sub
        ''' <summary>
        ''' Inserts a clone of the stage at index in front of it, so the copy takes that index and
        ''' the original moves to index + 1.
        ''' </summary>
        Public Sub InsertStage(ByRef index As Object)
            Dim newStage As WallGeometry.WallStage = Me.Stages(index).Clone()
            Me.Stages.Insert(CInt(index), newStage)

        End Sub
        ''' <summary>
        ''' Replaces the target entry with a clone, so later edits to either stage do not affect the
        ''' other; both indices must already exist.
        ''' </summary>
        Public Sub CopyStageInput(ByRef source As Integer, ByRef target As Integer)
            Me.Stages(target) = Me.Stages(source).Clone
        End Sub
        ''' <summary>
        ''' Deep-copies W1 into W2, which must already have a Template. Scalars and points are
        ''' copied, the template and rows are copied block by block, and stages are cloned.
        ''' NodeCount, Priority, Supports and Material are not copied and keep W2's values.
        ''' </summary>
        Public Sub Copy(ByRef W1 As WallGeometry.Wall2, ByRef W2 As WallGeometry.Wall2)
            Dim i As Integer
            Dim j As Integer

            If W1.Name = "" = True Then W1.Name = ""
            W2.Name = W1.Name
            W2.WallType = W1.WallType
            W2.Ratio = W1.Ratio
            W2.Y = W1.Y
            W2.EndPoint.X = W1.EndPoint.X
            W2.EndPoint.Y = W1.EndPoint.Y
            W2.StartPoint.X = W1.StartPoint.X
            W2.StartPoint.Y = W1.StartPoint.Y
            W2.Beta = W1.Beta
            W2.IsAscending = W1.IsAscending
            ReDim W2.Coordinates(2)
            For i = 0 To 2
                W2.Coordinates(i) = W1.Coordinates(i)
            Next
            W2.BlockCount = W1.BlockCount
            W2.IsFixed = W1.IsFixed
            W2.Thickness = W1.Thickness
            W2.FootT = W1.FootT
            W2.Inclination = W1.Inclination
            W2.SlabIndex = W1.SlabIndex
            W2.IsMirrored = W1.IsMirrored
            W2.IsMirrored = W1.IsMirrored

            W1.Template.Copy_Blockbox(W1.Template, W2.Template)

            j = W1.Rows.Count - 1
            ' W2 gets a fresh Rows list, so Copy_Blockrow appends into empty rows rather than
            ' after old blocks.
            W2.Rows = New List(Of WallGeometry.BlockRow)
            For i = 0 To j
                W2.Rows.Add(New WallGeometry.BlockRow)
                W1.Rows(i).Copy_Blockrow(W1.Rows(i), W2.Rows(i))
            Next
            j = W1.Stages.Count - 1
            W2.Stages.Clear()
            For i = 0 To j
                ' Stages are cloned rather than shared, so editing W2's stages leaves W1's
                ' untouched.
                W2.Stages.Add(W1.Stages(i).Clone)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Per-stage settings of a wall; Clone copies all three fields into a new instance.
    ''' </summary>
    Public Class WallStage
        Public IsActive As Boolean
        Public IsOpen As Boolean
        Public Energy As Double
        Public Function Clone() As WallGeometry.WallStage
            Return New WallGeometry.WallStage With {.IsActive = Me.IsActive, .IsOpen = Me.IsOpen, .Energy = Me.Energy}
        End Function
    End Class
    Public Class BlockSize
        Public Name As String
        Public Width As Double
        Public Height As Double
        Public Length As Double
    End Class
    ''' <summary>
    ''' A block outline with its sizes. X and Y have 15 slots each, but drawing, path building and
    ''' copying use only indices 0 to 3, the four corners filled by the layout routines.
    ''' </summary>
    Public Class WallBlock
        Public Name As String
        Public Width As Double
        Public Height As Double
        Public Length As Double
        Public Depth As Double
        Public Area As Double
        Public X(14) As Double
        Public Y(14) As Double
        Public Properties As PathDetection.PathShape

        ''' <summary>
        ''' Unit system 1 gets 17, 17 and 36 times 2.54 for width, height and length; any other
        ''' value gets 97, 61 and 32.5 times 2.54.
        ''' </summary>
        Public Sub SetDefault(ByRef unitSystem As Integer)
            If unitSystem = 1 Then
                Me.Width = 17 * 2.54
                Me.Height = 17 * 2.54
                Me.Length = 36 * 2.54
            Else
                Me.Width = 97 * 2.54
                Me.Height = 61 * 2.54
                Me.Length = 32.5 * 2.54
            End If
        End Sub

        ''' <summary>
        ''' Converts the four corners to screen pixels with screen X = x0 + (X - Xmin) * KD and
        ''' screen Y = y0 + (Ymax - Y) * KD2, so Y is flipped and higher points draw nearer the top.
        ''' Example: x0 = 10, Xmin = 0, KD = 2 and X = 5 give 20; y0 = 10, Ymax = 100, KD2 = 2 and Y
        ''' = 90 give 30. The closed outline is filled with Brush2 and drawn with a black pen.
        ''' </summary>
        Public Sub Draw_Blockbox(ByRef gr As Graphics, ByRef P As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer, ByRef KD As Double, ByRef KD2 As Double, ByRef BrCl As Color, ByRef Brush1 As SolidBrush, ByRef Brush2 As Drawing2D.HatchBrush, ByRef pr As ProjectInfoHelper.ProjectInfo2)
            Dim K As Integer, xp As Integer, yp As Integer
            Dim Kom(14) As Integer
            Dim Ypom(14) As Integer
            Dim Pen1 As New Pen(Color.Black)
            Dim poligon As New Drawing2D.GraphicsPath

            K = 0
            ' Assigning to Integer rounds each pixel value to the nearest whole number, with ties
            ' going to the even number.
            Kom(K) = x0 + (Me.X(K) - P.Xmin) * KD
            Ypom(K) = y0 + (P.Ymax - Me.Y(K)) * KD2
            xp = Kom(K) : yp = Ypom(K)
            For K = 1 To 3
                Kom(K) = x0 + (Me.X(K) - P.Xmin) * KD
                Ypom(K) = y0 + (P.Ymax - Me.Y(K)) * KD2
                poligon.AddLine(xp, yp, Kom(K), Ypom(K))
                xp = Kom(K) : yp = Ypom(K)
            Next K

            ' Closing segment from corner 3 back to corner 0.
            poligon.AddLine(xp, yp, Kom(0), Ypom(0))

            gr.FillPath(Brush2, poligon)
            gr.DrawPath(Pen1, poligon)

        End Sub
        ''' <summary>
        ''' Adds the same four-corner outline to the caller's path instead of drawing it, so the
        ''' caller can fill or outline many blocks in one call.
        ''' </summary>
        Public Sub AddToPath(ByRef path As Drawing2D.GraphicsPath, ByRef P As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer, ByRef KD As Double, ByRef KD2 As Double)
            Dim K As Integer, xp As Integer, yp As Integer
            Dim Kom(14) As Integer
            Dim Ypom(14) As Integer
            K = 0
            Kom(K) = x0 + (Me.X(K) - P.Xmin) * KD
            Ypom(K) = y0 + (P.Ymax - Me.Y(K)) * KD2
            xp = Kom(K) : yp = Ypom(K)
            For K = 1 To 3
                Kom(K) = x0 + (Me.X(K) - P.Xmin) * KD
                Ypom(K) = y0 + (P.Ymax - Me.Y(K)) * KD2
                path.AddLine(xp, yp, Kom(K), Ypom(K))
                xp = Kom(K) : yp = Ypom(K)
            Next K
            path.AddLine(xp, yp, Kom(0), Ypom(0))

        End Sub
        ''' <summary>
        ''' Copies the sizes and the four corners. The destination arrays are re-created at the
        ''' source's size, so slots 4 and above end up zero, and the source must have at least four
        ''' corner slots.
        ''' </summary>
        Public Sub Copy_Blockbox(ByRef BlockCopy As WallGeometry.WallBlock, ByRef BlockPaste As WallGeometry.WallBlock)
            BlockPaste.Name = BlockCopy.Name
            BlockPaste.Width = BlockCopy.Width
            BlockPaste.Height = BlockCopy.Height
            BlockPaste.Length = BlockCopy.Length
            BlockPaste.Depth = BlockCopy.Depth
            BlockPaste.Area = BlockCopy.Area
            Dim SB As Integer = BlockCopy.X.GetUpperBound(0)
            ReDim BlockPaste.X(0 To SB)
            ReDim BlockPaste.Y(0 To SB)
            Dim i As Integer
            For i = 0 To 3
                BlockPaste.X(i) = BlockCopy.X(i)
                BlockPaste.Y(i) = BlockCopy.Y(i)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' One course of blocks; the layout routines store a single block per row and set Origin to the
    ''' row's reference corner.
    ''' </summary>
    Public Class BlockRow
        Public Blocks As New List(Of WallGeometry.WallBlock)
        Public ReferenceRight As Boolean
        Public Origin As GraphDrawing2.DataPoint
        ''' <summary>
        ''' Appends copies of the source blocks to the destination's existing list, so the
        ''' destination should start empty, as it does in Wall2.Copy. A source with no block list
        ''' clears the destination's blocks instead.
        ''' </summary>
        Public Sub Copy_Blockrow(ByRef BlockRowCopy As WallGeometry.BlockRow, ByRef BlockRowPaste As WallGeometry.BlockRow)
            Dim i As Integer
            If IsNothing(BlockRowCopy.Blocks) Then
                BlockRowPaste.Blocks.Clear()
            Else

                For i = 0 To BlockRowCopy.Blocks.Count - 1

                    BlockRowPaste.Blocks.Add(New WallGeometry.WallBlock)
                    BlockRowCopy.Blocks(i).Copy_Blockbox(BlockRowCopy.Blocks(i), BlockRowPaste.Blocks(i))
                Next

            End If

            BlockRowPaste.ReferenceRight = BlockRowCopy.ReferenceRight
            BlockRowPaste.Origin.X = BlockRowCopy.Origin.X
            BlockRowPaste.Origin.Y = BlockRowCopy.Origin.Y

        End Sub
    End Class

End Module
