' Finds where a straight line through a point meets a polyline surface, builds a closed hit-test
' outline around a plotted polyline, and forces design, stage and wall settings into the reduced
' SPW configuration. The design-level SetUpBasicSPW drives the stage-level overload for every wall
' and stage. SPWcanPerform and UseNetWaterMethod only read settings. The intersection routine
' reports through ByRef arguments and leaves xCross and yCross untouched when it returns False.
' The structures at the end are plain value holders.
Partial Module StageArrayUtils


    ''' <summary>
    ''' The surface is given by the parallel arrays xs and ys, with at least two points. A zero
    ''' slope is solved directly by scanning segments. Any other slope first tests the start vertex,
    ''' then hands each segment to GeometryHelpers.LinesIntersect, then tests the end vertex.
    ''' Example: x0=0, y0=5, slope 0, xs={1,3}, ys={2,8} gives temp=(3-1)/(8-2)=1/3 and
    ''' xCross=1+(1/3)*(5-2)=2.
    ''' </summary>
    Public Function Find_Line_SurfaceIntersectionFromPoint(ByRef x0 As Double, ByRef y0 As Double, ByRef slope As Double, ByRef xCross As Double, ByRef yCross As Double, ByRef xs As Double(), ByRef ys As Double(), ByVal searchForward As Boolean, ByRef index1 As Integer, ByRef index2 As Integer) As Boolean
        Dim found As Boolean
        Dim foundX As Double, foundY As Double
        Dim k As Integer
        Dim upper As Integer = xs.GetUpperBound(0)
        Dim x1, y1, x2, y2, temp As Double
        ' For the horizontal line y=y0, only segments whose y range contains y0 can cross it.
        If slope = 0 Then
            Dim minY As Double
            If searchForward Then
                For k = 0 To upper - 1
                    ' The forward search accepts segments that start at or right of x0, and the
                    ' ElseIf below also catches a segment that straddles x0.
                    If xs(k) >= x0 Then
                        temp = Math.Max(ys(k), ys(k + 1))
                        minY = Math.Min(ys(k), ys(k + 1))
                        If minY <= y0 And y0 <= temp Then
                            foundY = y0
                            ' For a vertical segment the crossing is simply its x, which avoids
                            ' dividing by zero.
                            If xs(k) = xs(k + 1) Then
                                foundX = xs(k)
                            ElseIf temp <> minY Then
                                temp = (xs(k + 1) - xs(k)) / (ys(k + 1) - ys(k))
                                foundX = xs(k) + temp * (y0 - ys(k))
                            Else
                                foundX = xs(k) + temp * (y0 - ys(k))
                            End If
                            found = True
                            index1 = k
                            index2 = k + 1
                            Exit For
                        End If
                    ElseIf (xs(k) < x0 And x0 < xs(k + 1) And Not (ys(k + 1) = ys(k))) AndAlso (y0 <= Math.Max(ys(k + 1), ys(k)) And y0 >= Math.Min(ys(k + 1), ys(k))) Then
                        temp = (xs(k + 1) - xs(k)) / (ys(k + 1) - ys(k))
                        foundX = xs(k) + temp * (y0 - ys(k))
                        foundY = y0
                        found = True
                        index1 = k
                        index2 = k + 1
                        Exit For
                    End If
                Next
            Else
                ' The backward search mirrors the forward one from the last segment, accepts
                ' segments starting at or left of x0, and returns the indices in reversed order.
                For k = upper - 1 To 0 Step -1
                    If xs(k) <= x0 Then
                        temp = Math.Max(ys(k), ys(k + 1))
                        minY = Math.Min(ys(k), ys(k + 1))
                        If minY <= y0 And y0 <= temp Then
                            foundY = y0
                            If xs(k) = xs(k + 1) Then
                                foundX = xs(k)
                            ElseIf temp <> minY Then
                                temp = (xs(k + 1) - xs(k)) / (ys(k + 1) - ys(k))
                                foundX = xs(k) + temp * (y0 - ys(k))
                            Else
                                foundX = xs(k) + temp * (y0 - ys(k))
                            End If
                            index1 = k + 1
                            index2 = k
                            found = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Else
            Dim finished As Boolean = False
            ' temp is the line's height at the first surface x.
            temp = y0 + slope * (xs(0) - x0)
            ' If the surface starts above the line and the slope is negative, the line is taken to
            ' meet it at height ys(0), solved from y=y0+slope*(x-x0). For example x0=0, y0=10,
            ' slope=-2, ys(0)=9 gives x=0.5. With a positive slope nothing is recorded and the
            ' segment scan still runs.
            If ys(0) > temp Then
                If slope > 0 Then
                    found = False
                Else
                    found = True
                    foundY = ys(0)
                    foundX = (foundY - y0) / slope + x0
                    index1 = 0
                    index2 = 1
                    finished = True
                End If
            End If
            If Not finished Then
                If searchForward Then
                    x1 = xs(0)
                    y1 = ys(0)
                    For k = 1 To upper
                        x2 = xs(k)
                        y2 = ys(k)
                        ' LinesIntersect returns whether the line meets this segment and writes
                        ' the point into foundX and foundY; the first hit ends the scan.
                        found = GeometryHelpers.LinesIntersect(x0, y0, slope, x1, y1, x2, y2, foundX, foundY)
                        If found Then
                            index1 = k - 1
                            index2 = k
                            finished = True
                            Exit For
                        End If
                        x1 = x2
                        y1 = y2
                    Next
                Else
                    ' The backward scan walks segments from the last vertex toward the first,
                    ' carrying the previous vertex in x1,y1.
                    x1 = xs(upper)
                    y1 = ys(upper)
                    For k = upper - 1 To 0 Step -1
                        x2 = xs(k)
                        y2 = ys(k)
                        found = GeometryHelpers.LinesIntersect(x0, y0, slope, x1, y1, x2, y2, foundX, foundY)
                        If found Then
                            index1 = k
                            index2 = k + 1
                            finished = True
                            Exit For
                        End If
                        x1 = x2
                        y1 = y2
                    Next
                End If
            End If
            ' If no segment was hit, the end vertex is tested like the start vertex but with the
            ' slope-sign rule reversed; index1 and index2 are not set on this path.
            If Not finished Then
                temp = y0 + slope * (xs(upper) - x0)
                If ys(upper) > temp Then
                    If slope < 0 Then
                        found = False
                    Else
                        found = True
                        foundY = ys(upper)
                        foundX = (foundY - y0) / slope + x0
                    End If
                End If
            End If
        End If
        ' The outputs are written only on success, so callers keep their previous values
        ' otherwise.
        If found Then
            xCross = foundX
            yCross = foundY
        End If
        Return found
    End Function

    ''' <summary>
    ''' Builds a closed polygon around the data polyline for hit testing. Points map to pixels as
    ''' X=left+(x-Xmin)*XScale and Y=top+(Ymax-y)*YScale. The forward pass shifts each point down by
    ''' BinaryResources.GetDouble(9) and the return pass shifts it up by the same amount. The array
    ''' holds 2(n+1) points, one edge out and one edge back.
    ''' </summary>
    Public Sub GenerateDetectionPathsSurfaceLine(ByRef left As Integer, ByRef top As Integer, ByRef settings As GraphDrawing2.GraphSettings, ByRef shape As PathDetection.PathShape, ByRef gr As Graphics, ByRef points As GraphDrawing2.DataPoint())
        Dim n As Integer, k As Integer, m As Integer
        Dim scaleX As Double = settings.XScale
        Dim scaleY As Double = settings.YScale
        n = points.GetUpperBound(0)
        Dim pts(n * 2 + 1) As Point
        Dim xMin As Double = settings.Xmin
        Dim yMax As Double = settings.Ymax
        For k = 0 To n
            pts(k).X = CInt(left + (points(k).X - xMin) * scaleX)
            pts(k).Y = CInt(top + (yMax - points(k).Y) * scaleY + BinaryResources.GetDouble(9))
        Next
        m = n
        ' Walking the points in reverse brings the second edge back to the start, so CloseFigure
        ' only has to close the short gap at pts(0).
        For k = n To 0 Step -1
            m = m + 1
            pts(m).X = CInt(left + (points(k).X - xMin) * scaleX)
            pts(m).Y = CInt(top + (yMax - points(k).Y) * scaleY - BinaryResources.GetDouble(9))
        Next
        ' The label anchors at the shifted first data point.
        shape.LabelPoint.X = pts(0).X
        shape.LabelPoint.Y = pts(0).Y
        ' An existing path is reused, and Reset clears its previous figure before the new outline
        ' is added.
        If shape.Path Is Nothing Then
            shape.Path = New System.Drawing.Drawing2D.GraphicsPath()
        End If
        shape.Path.Reset()
        shape.Path.AddLines(pts)
        shape.Path.CloseFigure()
    End Sub

    ''' <summary>
    ''' Starts from the stage's own net water force flag and switches it off when a soil code or
    ''' multiple codes are in use and the code case forbids the method. It never turns the method
    ''' on.
    ''' </summary>
    Public Function UseNetWaterMethod(ByRef stage As StageListHelpers.StageSettings, ByRef codeCase As SoilCodeDefaults.SoilCodeCase) As Boolean
        Dim result As Boolean = stage.UseNetWaterForceMethod
        If (stage.SoilCode_Use Or stage.UseMultipleCodes) AndAlso codeCase.DoNotUseNetWaterMethod Then
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Turns off the right wall and springs and sets conventional mode. It then applies the stage
    ''' overload to every stage of every wall, with both loops running up to and including the
    ''' counts the design returns, and finally removes all anchors.
    ''' </summary>
    Public Sub SetUpBasicSPW(ByRef design As SummaryTableBuilder.DesignSection)
        design.UseRightWall = False
        design.UseSprings = False
        design.UseConventional = True
        For wallIndex As Integer = 0 To design.GetNumberOfWalls()
            For stageIndex As Integer = 0 To design.GetNumberOfStages()
                SetUpBasicSPW(design.Walls(wallIndex).Stages(stageIndex))
            Next
        Next
        If design.Anchors.Count <> 0 Then
            design.Anchors.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Forces free earth support, sets fp to 2, clears g, df and the listed calculation flags, and
    ''' sets EQ_Method from resource 16. The drive method is remapped from resource code 18 to 17,
    ''' and other drive methods are left alone.
    ''' </summary>
    Public Sub SetUpBasicSPW(ByRef stage As StageListHelpers.StageSettings)
        stage.FreeEarth = True
        stage.FixedEarth = False
        stage.fp = 2
        stage.g = False
        stage.Clough_Calculate = False
        stage.df = False
        stage.Calculate_BasalFS = False
        stage.EQ_Method = BinaryResources.GetInt(16)
        stage.EQ_WallIsRigid = False
        If stage.DriveMethod = BinaryResources.GetInt(18) Then
            stage.DriveMethod = BinaryResources.GetInt(17)
        End If
        ' Resets the wedge settings index to its first entry.
        stage.WedgeSettingsData.Index = 0
        stage.Calculate_AxialGEO = False
        stage.UseWallAxial = False
    End Sub

    ''' <summary>
    ''' Clamps WallType to at most 1, and a type of 0 also clears the reinforcement and plain
    ''' concrete options. Values below 0 pass through unchanged.
    ''' </summary>
    Public Sub SetUpSPWwallsProp(ByRef wall As WallDesign.Wall)
        If wall.WallType > 1 Then
            wall.WallType = 1
        End If
        If wall.WallType = 0 Then
            wall.UseReinforcement = False
            wall.UsePlainConcrete = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True unless some support has a Type other than 0 and other than the code from
    ''' BinaryResources.GetInt(15). An empty Supports2 list gives True.
    ''' </summary>
    Public Function SPWcanPerform(ByRef design As SummaryTableBuilder.DesignSection) As Boolean
        Dim result As Boolean = True
        If design.Supports2.Count - 1 >= 0 Then
            For k As Integer = 0 To design.Supports2.Count - 1
                If design.Supports2(k).Type <> 0 And Not (design.Supports2(k).Type = BinaryResources.GetInt(15)) Then
                    result = False
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

#Region "QuickCalcData"

    ''' <summary>
    ''' These are structures, so assigning one copies every field.
    ''' </summary>
    Public Structure SurfaceCrossing
        Dim MinX As Double
        Dim MinY As Double
        Dim MaxX As Double
        Dim MaxY As Double
    End Structure

    Public Structure LineState
        Dim StartX As Double
        Dim StartY As Double
        Dim EndX As Double
        Dim IsIntersected As Boolean
        Dim Slope As Double
    End Structure

    Public Structure ValueFlags
        Dim HasMin As Boolean
        Dim MinValue As Double
        Dim HasMax As Boolean
        Dim MaxValue As Double
        Dim HasStep As Boolean
        Dim StepValue As Double
        Dim HasDefault As Boolean
        Dim DefaultValue As Double
        ' Stage wedge settings read by the wedge analysis (StageSettings.WedgeSettings).
        Dim PGA As Double
        Dim MomentRedistributionPercentage As Double
        Dim OccupiedBuildingLDF As Double
        Dim UseSeismic As Boolean
        Dim UseMomentRedistribution As Boolean
        Dim ActiveColX As Boolean
    End Structure

#End Region


    Public Structure SlipSurfaceOptions
        Dim SegmentCount As Integer
        Dim UseCircularSlip As Boolean
        Dim UseBishopMethod As Boolean
        Dim CentreX As Double
        Dim CentreY As Double
        Dim Radius As Double
        Dim StartAngle As Double
        Dim EndAngle As Double
        Dim Tolerance As Double
        Dim IsClosed As Boolean
        Dim UseWedgeOptimization As Boolean
        Dim UseWedgeCheck As Boolean
        Dim THETA As Double
        Dim UseSurfaceLimit As Boolean
        Dim UseDepthLimit As Boolean
        Dim UseFixedPoint As Boolean
        Dim FixedPointValue As Double
        Dim IterationLimit As Integer
        Dim ShowResults As Boolean
    End Structure
End Module
