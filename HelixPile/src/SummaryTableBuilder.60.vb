Imports System.Runtime.InteropServices
Imports Clipper2Lib

Partial Module SummaryTableBuilder

    Partial Public Class DesignSection

        'Joint two profile paths.
        Public Function JointDpointPaths(ByRef pp As List(Of GraphDrawing2.DataPoint), ByRef pp2 As List(Of GraphDrawing2.DataPoint)) As List(Of GraphDrawing2.DataPoint)

            Dim pps As New List(Of GraphDrawing2.DataPoint) 'join points

            'Create copy of ground surface
            pps = GraphDrawing2.DpointListCopy(pp)

            'Add points of bottom profile to ground surface
            For ii As Integer = 0 To pp2.Count - 1
                pps.Add(New GraphDrawing2.DataPoint With {.X = pp2(ii).X, .Y = pp2(ii).Y})
            Next

            Return pps
        End Function
        'Join top and bottom line and remove point joints if the horizontal coordimates are identical
        Private Function BreakwaterZoneJoinTopBottomLines(ByRef yr9 As List(Of GraphDrawing2.DataPoint), ByRef yr11 As List(Of GraphDrawing2.DataPoint)) As List(Of GraphDrawing2.DataPoint)
            Dim bp As New List(Of GraphDrawing2.DataPoint)
            bp = GraphDrawing2.DpointListCopy(yr9)

            'Add the bottom points
            Dim iiw As Integer = bp.Count - 1
            For ii As Integer = yr11.Count - 1 To 0 Step -1
                bp.Add(New GraphDrawing2.DataPoint With {.X = yr11(ii).X, .Y = yr11(ii).Y})
            Next

            'Remove duplicate joint points on ground and deep.
            If GeometryHelpers.PointsMatch(bp(0), bp(bp.Count - 1), 15) Then bp.RemoveAt(bp.Count - 1)
            'Remove duplicate joint points on deep and ground.
            If iiw >= 0 AndAlso bp.Count - 1 > iiw Then
                If GeometryHelpers.PointsMatch(bp(iiw), bp(iiw + 1), 15) Then bp.RemoveAt(iiw + 1)
            End If

            Return bp
        End Function
        'Breakwater  -generate soil properties of structure
        Private Function BreakwaterGenerateSoilTypeIndex(ByRef myFoundation As CountryLookup.ProjectModel, ByRef TagSearch As String)
            'returs -1 if no match 
            Dim temp = EarthPressure.SoilLayer2.ReturnSoilIndexFromTag(myFoundation.Sleeves, TagSearch)

            If temp < 0 Then

                Dim soil1 As New EarthPressure.SoilLayer2(False)
                soil1.SetDefaultToeBermBreakWaterSoil(myFoundation.GeneralInfo)

                For I3 As Integer = 1 To myFoundation.Sleeves.Count - 1
                    If myFoundation.Sleeves(I3).MatchesSoil(soil1, False) = True Then
                        temp = I3
                        Exit For
                    End If
                Next

                If temp < 0 Then

                    soil1.TAG = EarthPressure.SoilLayer2.GetNextTag()
                    myFoundation.Sleeves.Add(soil1)
                    temp = myFoundation.Sleeves.Count - 1

                End If

            End If

            Return temp
        End Function
        'Breakwater  -generate soil properties of structure
        Private Function BreakwaterGenerateArmorTypeIndex(ByRef myFoundation As CountryLookup.ProjectModel, ByRef TagSearch As String, ByRef ArmorNumber As Integer)
            'returs -1 if no match 
            Dim temp = EarthPressure.SoilLayer2.ReturnSoilIndexFromTag(myFoundation.Sleeves, TagSearch)

            If temp < 0 Then

                Dim soil1 As New EarthPressure.SoilLayer2(False)
                soil1.SetArmorSoilParameters(myFoundation.GeneralInfo, ArmorNumber)

                For I3 As Integer = 1 To myFoundation.Sleeves.Count - 1
                    If myFoundation.Sleeves(I3).MatchesSoil(soil1, False) = True Then
                        temp = I3
                        Exit For
                    End If
                Next

                If temp < 0 Then

                    soil1.TAG = EarthPressure.SoilLayer2.GetNextTag()
                    myFoundation.Sleeves.Add(soil1)
                    temp = myFoundation.Sleeves.Count - 1

                End If

            End If

            Return temp
        End Function
        Private Function BreakWaterDS_SetFEMmethods()

            Me.FemIterations = 15 'large deflection method top points
            Me.ActiveWallIndex = 3 'large deflection method bottom points

            'Large strain settings:
            Dim a1 As Integer
            Dim a2 As Integer
            For a1 = 0 To GetNumberOfWalls()
                For a2 = 0 To GetNumberOfStages()
                    With Walls(a1).Stages(a2)
                        .FeSubStepValue = 134 'PLS
                        .FE_InitialSubStepIncrement = 25000
                        .substepMethod = 1
                    End With
                Next
            Next a1

        End Function
        'Movable structures
        '----------------------------------------------------------------------------------------

        '----------------------------------------------------------------------------------------
        'Soil zones


        Public Function CreateBackfillZones(ByVal pa As StageListHelpers.StageSettings, ByVal ab As StageListHelpers.StageSettings, ByRef ip As Integer, ByRef wp As Integer, ByVal pko As Integer, ByVal za As List(Of SoilModel.SoilZone), ByVal SetXLimit As Boolean, ByRef MyProjectInfo As ProjectInfoHelper.ProjectInfo2, Optional ByRef TagName As String = "Backfill", Optional OffsetPtiles As Double = 0, Optional MinHeight As Double = 0.1) As List(Of SoilModel.SoilZone)
            'Create the list of soil zones. Then create the maximum extent of a polygon and boolean the intersection with the other soils.
            'pa = Ground surface
            'ab = wall (bottom points)

            Dim returnzones As New List(Of SoilModel.SoilZone)

            'Create soil polygon
            Dim SoilBottomY As Double = ProjectInfo.Bottom
            Dim Precision As Integer = 2

            'Create the union of the polygons - Used instead of ZedGraph.PolygonTools

            Dim UnionAreaPaths = CreateSurfacePolygon(ab, SoilBottomY)

            If UnionAreaPaths Is Nothing OrElse UnionAreaPaths.Count = 0 Then Return returnzones


            Dim SoilPolygon = CreateSurfacePolygonWithExtensions(pa, SoilBottomY, OffsetPtiles)

            If SoilPolygon Is Nothing OrElse SoilPolygon.Count = 0 Then
                Return returnzones
            End If

            ' Perform the Boolean NOT operation. 
            Dim ResultPaths = Clipper.Difference(UnionAreaPaths, SoilPolygon, FillRule.NonZero, Precision)

            'Boolean NOT the wall from the resultPaths
            If SetXLimit = True Then
                If Me.Walls(0).MyWall.UseRT_Wall = True Then
                    Dim WallPath = CreateWallPolygon(Me.Walls(0).TieRods.NodeX, Me.Walls(0).TieRods.NodeY)
                    If WallPath IsNot Nothing AndAlso WallPath.Count > 0 Then

                        Dim WallPaths = New PathsD(0) From {WallPath}
                        ResultPaths = Clipper.Difference(ResultPaths, WallPaths, FillRule.NonZero, Precision)
                    End If
                End If
            End If


            'Bounday union to remove soil zones
            'Boolean NOT all the existing soils from the resultPaths
            '------------------------------------------
            'foreach sp.SoilZones
            '------------------------------------------
            For Each wx In za
                wx.SetMinMaxXY()
                If wx.Points Is Nothing OrElse wx.Points.Count < 4 Then Continue For

                ' Convert the soil PT to a PathD
                Dim SoilPath = ConvertDpointListToPathD(wx.Points)

                If SoilPath Is Nothing OrElse SoilPath.Count < 1 Then Continue For

                ' Perform the Boolean NOT operation.
                Dim SoilPaths = New PathsD(0) From {SoilPath}
                ResultPaths = Clipper.Difference(ResultPaths, SoilPaths, FillRule.NonZero, Precision)
            Next
            '------------------------------------------
            'next
            '------------------------------------------

            'Bounday union to remove surface coordinates at the top
            'Create the maximum surface coordinate as the top
            If SetXLimit = True Then
                If Me.Walls(0).MyWall.UseRT_Wall = True Then

                    'Alternative is for the top of the zone to be the lowest part of the Element line not the maximum surface level.
                    Dim MaxXbackfill = Me.Walls(0).Stages(ip).GetSurfaceELleftX()
                    Dim MinXbackfill = Me.Walls(0).Stages(ip).RightSurface(0).X
                    Dim MaxYbackfill = ProjectInfo.Top
                    Dim MinYbackfill = Math.Min(Me.Walls(0).Stages(ip).GetSurfaceELleft, Me.Walls(0).Stages(ip).GetSurfaceELright)


                    If MaxXbackfill > MinXbackfill Then
                        ' Swap if Xmin is greater than Xmax
                        Dim temp As Double = MaxXbackfill
                        MaxXbackfill = MinXbackfill
                        MinXbackfill = temp
                    End If

                    'Offset 24 inches so the excav zones intereacts with the wall
                    MaxXbackfill = MaxXbackfill - 24
                    MinXbackfill = MinXbackfill + 24

                    If MinXbackfill > MaxXbackfill And MaxYbackfill > MinYbackfill Then

                        ' Create a polygon. Should not intersect as the shape should be a rectangle.
                        Dim polygon As New PathD(0)
                        polygon.Add(New PointD(MaxXbackfill, MinYbackfill))
                        polygon.Add(New PointD(MinXbackfill, MinYbackfill))
                        polygon.Add(New PointD(MinXbackfill, MaxYbackfill))
                        polygon.Add(New PointD(MaxXbackfill, MaxYbackfill))

                        ' Check the polygon is the correct orientation. Remove it wrong
                        If Clipper.Area(polygon) > 0.00000001 Then polygon = Clipper.ReversePath(polygon)

                        Dim excavPaths As New PathsD(0) From {polygon}
                        ResultPaths = Clipper.Difference(ResultPaths, excavPaths, FillRule.NonZero, Precision)


                    End If

                End If
            End If


            'Input the points to create the surface
            Call SetGroundSurfaceArray(0, Nothing, Nothing, True)

            '-----------------------------------------------
            'for polygons
            '-----------------------------------------------
            'Check min dimensions and create the new soil zones
            For i3 As Integer = 0 To ResultPaths.Count - 1


                If GetPolygonHeight(ResultPaths(i3)) < MinHeight Then Continue For

                If Math.Abs(Clipper.Area(ResultPaths(i3))) < 0.0001 Then Continue For


                'ConvertPathDToDpointList
                Dim TempDpointResultPath = ConvertPathDToDpointList(ResultPaths(i3))

                'Set CG of the polygon
                Dim CGx As Double
                Dim CGy As Double
                GeometryHelpers.PolygonCentroid(TempDpointResultPath, CGx, CGy)

                'Not intended to be a area within a defined area.

                Dim UseDefinedSoilZone As Boolean = False
                For Each wx In za
                    If wx Is Nothing Then Continue For
                    If wx.PointIsWithin(CGx, CGy) Then
                        UseDefinedSoilZone = True
                        Exit For
                    End If
                Next
                If UseDefinedSoilZone Then Continue For

                Dim newSoilZone As New SoilModel.SoilZone
                newSoilZone.Name = TagName & " " & (i3 + 1)

                newSoilZone.SetFromDpointPath(TempDpointResultPath, ip, wp, pko)
                newSoilZone.UseCustomFEmesh = True
                newSoilZone.MeshDensity = If(MyProjectInfo.UnitSystem = 0, 24, 800 / 3.281) 'Units works out the same



                'Check mesh density for the height for small zones
                Dim MaxHeightSoil = GetMaxHeight(TempDpointResultPath)

                If MaxHeightSoil < newSoilZone.MeshDensity * 25 Then
                    newSoilZone.MeshDensity = Math.Max(MaxHeightSoil / 25, 0.01)
                End If

                'Add the soil zone to the list
                If newSoilZone.Points.Count > 3 Then
                    'Add to the surface 
                    returnzones.Add(newSoilZone)
                End If

            Next i3

            Return returnzones
        End Function
        Private Function CreateSurfacePolygon(ByVal ab As StageListHelpers.StageSettings, ByVal Bottom As Double) As PathsD
            'Used instead of ZedGraph.PolygonTools
            ' Start Simple Polygon (Clipper)
            Dim GeoSurfacePath As New PathD(0)

            'Important this is a single contours. First add the ground surface
            'This is done so that the polygon is correctly orientated
            'Top left corner. First add the ground surface
            Dim MinX As Double = ab.LeftSurface(0).X

            Dim MaxX As Double = ab.RightSurface(ab.RightSurface.GetUpperBound(0)).X

            For Each p In ab.LeftSurface
                AddPointIfNotDuplicate(GeoSurfacePath, p.X, p.Y)
            Next

            For i = 0 To ab.RightSurface.GetUpperBound(0)
                AddPointIfNotDuplicate(GeoSurfacePath, ab.RightSurface(i).X, ab.RightSurface(i).Y)
            Next

            AddPointIfNotDuplicate(GeoSurfacePath, MaxX, Bottom)
            AddPointIfNotDuplicate(GeoSurfacePath, MinX, Bottom)

            'Then boolean remove 
            Dim ReturnPpolygonPaths = New PathsD(0)

            If GeoSurfacePath.Count >= 2 Then
                ReturnPpolygonPaths.Add(GeoSurfacePath)
            End If

            Return ReturnPpolygonPaths

        End Function
        Private Function CreateSurfacePolygonWithExtensions(ByVal ab As StageListHelpers.StageSettings, ByVal Bottom As Double, ByRef Xexceedance As Double) As PathsD
            'Used instead of ZedGraph.PolygonTools
            ' Start Simple Polygon (Clipper)
            Dim GeoSurfacePath As New PathD(0)

            'Important this is a single contours. First add the ground surface
            'This is done so that the polygon is correctly orientated
            'Top left corner. First add the ground surface
            Dim MinX As Double = ab.LeftSurface(0).X

            Dim MaxX As Double = ab.RightSurface(ab.RightSurface.GetUpperBound(0)).X

            AddPointIfNotDuplicate(GeoSurfacePath, MinX - Xexceedance, ab.LeftSurface(0).Y)

            For Each p In ab.LeftSurface
                AddPointIfNotDuplicate(GeoSurfacePath, p.X, p.Y)
            Next

            For i = 0 To ab.RightSurface.GetUpperBound(0)
                AddPointIfNotDuplicate(GeoSurfacePath, ab.RightSurface(i).X, ab.RightSurface(i).Y)
            Next

            AddPointIfNotDuplicate(GeoSurfacePath, MaxX + Xexceedance, ab.RightSurface(ab.RightSurface.GetUpperBound(0)).Y)
            AddPointIfNotDuplicate(GeoSurfacePath, MaxX + Xexceedance, Bottom)
            AddPointIfNotDuplicate(GeoSurfacePath, MinX - Xexceedance, Bottom)

            'Then boolean remove 
            Dim ReturnPpolygonPaths = New PathsD(0)

            If GeoSurfacePath.Count >= 2 Then
                ReturnPpolygonPaths.Add(GeoSurfacePath)
            End If

            Return ReturnPpolygonPaths

        End Function
        Private Function CreateWallPolygon(ByVal a() As Double, ByVal b() As Double) As PathD
            If a Is Nothing OrElse b Is Nothing Then Return Nothing
            If a.Length <> b.Length OrElse a.Length < 2 Then Return Nothing

            'Create the polygon
            Dim tempPathD As New PathD(0)
            'PathD Class:      A collection of PointD vertices. Used to define a path comprising lines, closed polygons or open polylines.
            For i As Integer = 0 To a.GetUpperBound(0)
                AddPointIfNotDuplicate(tempPathD, a(i), b(i))
            Next

            Return tempPathD
        End Function
        Private Sub AddPointIfNotDuplicate(ByRef path As PathD, ByVal x As Double, ByVal y As Double)
            Dim Point15 = 15 * GeometryHelpers.Epsilon
            Dim newPoint As New PointD(x, y)
            If path.Count = 0 Then
                path.Add(newPoint)
            Else
                Dim lastPoint As PointD = path(path.Count - 1)
                If Math.Abs(newPoint.x - lastPoint.x) > Point15 OrElse Math.Abs(newPoint.y - lastPoint.y) > Point15 Then
                    path.Add(newPoint)
                End If
            End If
        End Sub
        Private Function ConvertDpointListToPathD(ByVal path1 As List(Of GraphDrawing2.DataPoint)) As PathD

            ' Convert the soil PT to a PathD and remove duplicate coordinates
            Dim returnpoly As New PathD(0)
            For Each p In path1
                AddPointIfNotDuplicate(returnpoly, p.X, p.Y)
            Next

            Return returnpoly
        End Function
        Private Function ConvertPathDToDpointList(ByVal path1 As PathD) As List(Of GraphDrawing2.DataPoint)

            Dim returnlist As New List(Of GraphDrawing2.DataPoint)
            For Each c In path1
                returnlist.Add(New GraphDrawing2.DataPoint With {.X = c.x, .Y = c.y})
            Next

            Return returnlist
        End Function
        Private Function GetPolygonHeight(path As PathD) As Double

            If path Is Nothing OrElse path.Count = 0 Then Return GeometryHelpers.Epsilon


            Dim minY = path(0).y
            Dim maxY = path(0).y

            For Each point In path
                If point.y < minY Then minY = point.y
                If point.y > maxY Then maxY = point.y
            Next

            Return maxY - minY
        End Function
        Private Function GetMaxHeight(ByVal a As List(Of GraphDrawing2.DataPoint)) As Double
            Dim miny As Double = a(0).Y
            Dim maxy As Double = a(0).Y

            For Each p In a
                If p.Y < miny Then miny = p.Y
                If maxy < p.Y Then maxy = p.Y
            Next
            Return maxy - miny
        End Function
        'Backfill insert another surface coordinate between the wall
        '-------------------------------------------------------------------------------------
        'This result in the soil dissapearing.
        Public Sub CleanStageGeometryForSoilZones(ByRef ip As Integer, ByRef tw As CountryLookup.ProjectModel, ByRef g As Integer)
            If Me.SoilZones Is Nothing Then Exit Sub

            For Each sp In Me.SoilZones
                CleanStageGeometryForSoilZone(sp, ip, tw, g)
            Next

            'And then the soil zone
            For Each sp In Me.SoilZones
                SoilZoneInsertSurfacePointBetweenStartsEnd(sp, ip, tw, g)
            Next

        End Sub
        'Soils.
        '-------------------------------------------------------------------------------------
        Public Sub CleanStageGeometryForSoilZone(ByRef sp As SoilModel.SoilZone, ByRef ip As Integer, ByRef tw As CountryLookup.ProjectModel, ByRef g As Integer)

            If sp.Points Is Nothing OrElse sp.Points.Count = 0 Then Exit Sub

            For iPoint As Integer = 0 To sp.Points.Count - 1
                If Math.Round(SurfaceCalculations.Y_SurfaceGeneral(ip, sp.Points(iPoint).X, Me, tw), g) = Math.Round(sp.Points(iPoint).Y, g) Then

                    For i3 As Integer = 0 To GetNumberOfWalls()
                        Me.Walls(i3).Stages(ip).InsertPointIfUnique(sp.Points(iPoint))
                    Next i3

                End If
            Next iPoint

        End Sub
        Public Sub SoilZoneInsertSurfacePointBetweenStartsEnd(ByRef sp As SoilModel.SoilZone, ByRef ip As Integer, ByRef tw As CountryLookup.ProjectModel, ByRef g As Integer)

            If sp.Points Is Nothing OrElse sp.Points.Count = 0 Then Exit Sub

            Dim iiEnd = sp.Points.Count - 1


            If iiEnd <= 3 Then Exit Sub


            Dim DY As Double = SurfaceCalculations.Y_SurfaceGeneral(ip, sp.Points(0).X, Me, tw)
            Dim DY2 As Double = SurfaceCalculations.Y_SurfaceGeneral(ip, sp.Points(iiEnd).X, Me, tw)
            'Only where y coordinates are the same the two points are on the surface
            'it is not due to only one corordinate being the same 
            If (GeometryHelpers.PointsMatch(sp.Points(0), sp.Points(iiEnd), g) = True) Then Exit Sub
            If Math.Round(DY, g) <> Math.Round(sp.Points(0).Y, g) Then Exit Sub
            If Math.Round(DY2, g) <> Math.Round(sp.Points(iiEnd).Y, g) Then Exit Sub

            'Update all surface within the x coordinate of the zone.

            If sp.Points(iiEnd).X > sp.Points(0).X Then

                '---------------------------------------------------
                For i5q = 0 To GetNumberOfWalls()
                    'Add new point
                    With Me.Walls(i5q).Stages(ip)

                        For i6 As Integer = .RightSurface.GetUpperBound(0) To 0 Step -1

                            If .RightSurface(i6).X < sp.Points(iiEnd).X And .RightSurface(i6).X > sp.Points(0).X Then
                                'Add point between
                                If GeometryHelpers.PointsMatch(.RightSurface(i6), sp.Points(iiEnd), g) = False Then
                                    sp.Points.Add(New GraphDrawing2.DataPoint With {.X = Me.Walls(i5q).Stages(ip).RightSurface(i6).X, .Y = Me.Walls(i5q).Stages(ip).RightSurface(i6).Y})
                                    iiEnd = sp.Points.Count - 1
                                End If
                            End If

                        Next

                        'And for LeftSurface
                        For i6 As Integer = .LeftSurface.GetUpperBound(0) To 0 Step -1

                            If .LeftSurface(i6).X < sp.Points(iiEnd).X And .LeftSurface(i6).X > sp.Points(0).X Then
                                'Add point between
                                If GeometryHelpers.PointsMatch(.LeftSurface(i6), sp.Points(iiEnd), g) = False Then
                                    sp.Points.Add(New GraphDrawing2.DataPoint With {.X = Me.Walls(i5q).Stages(ip).LeftSurface(i6).X, .Y = Me.Walls(i5q).Stages(ip).LeftSurface(i6).Y})
                                    iiEnd = sp.Points.Count - 1
                                End If

                            End If

                        Next

                    End With
                Next
                '---------------------------------------------------

            Else

                '---------------------------------------------------
                For i5q = 0 To GetNumberOfWalls()
                    'Add new point
                    With Me.Walls(i5q).Stages(ip)

                        For i6 As Integer = 0 To .RightSurface.GetUpperBound(0)

                            If .RightSurface(i6).X < sp.Points(0).X And .RightSurface(i6).X > sp.Points(iiEnd).X Then
                                'Add point between
                                If GeometryHelpers.PointsMatch(.RightSurface(i6), sp.Points(iiEnd), g) = False Then
                                    sp.Points.Add(New GraphDrawing2.DataPoint With {.X = Me.Walls(i5q).Stages(ip).RightSurface(i6).X, .Y = Me.Walls(i5q).Stages(ip).RightSurface(i6).Y})
                                    iiEnd = sp.Points.Count - 1
                                End If
                            End If

                        Next

                        'And for LeftSurface
                        For i6 As Integer = 0 To .LeftSurface.GetUpperBound(0)

                            If .LeftSurface(i6).X < sp.Points(0).X And .LeftSurface(i6).X > sp.Points(iiEnd).X Then
                                'Add point between
                                If GeometryHelpers.PointsMatch(.LeftSurface(i6), sp.Points(iiEnd), g) = False Then
                                    sp.Points.Add(New GraphDrawing2.DataPoint With {.X = Me.Walls(i5q).Stages(ip).LeftSurface(i6).X, .Y = Me.Walls(i5q).Stages(ip).LeftSurface(i6).Y})
                                    iiEnd = sp.Points.Count - 1
                                End If

                            End If

                        Next

                    End With
                Next i5q
                '---------------------------------------------------

            End If

        End Sub
        'Sets coordinates based on a specified numbers of digits 
        Public Sub RoundCoordinates(ByRef RoundDigit As Integer, ByRef MyProject2D As CountryLookup.ProjectModel)

            ProjectInfo.Left = Math.Round(ProjectInfo.Left, RoundDigit)
            ProjectInfo.Right = Math.Round(ProjectInfo.Right, RoundDigit)

            For Each MyWall As StageHelpers.WallModel In Me.Walls
                MyWall.MyWall.Top = Math.Round(MyWall.MyWall.Top, RoundDigit)
                MyWall.MyWall.X = Math.Round(MyWall.MyWall.X, RoundDigit)

                For Each cx In MyWall.Stages
                    cx.RoundCoordinates(RoundDigit)
                Next

                'Round the RT coordinates
                If MyWall.MyWall.UseRT_Wall = True Then
                    WallStressCalculator.Set_RT_WallPath(MyWall.TieRods, MyWall.MyWall, ProjectInfo, MyProject2D)


                    'Round bp location
                    For Each w In MyWall.TieRods.FootingPiles
                        If w.Element.IsHelical() Then
                            w.Element.MyPile.GeneratePlatePositions(True, MyProject2D.ExtraSettings)
                        End If
                    Next

                End If

            Next

            If Me.SurfaceLines IsNot Nothing Then
                For Each sp In Me.SurfaceLines
                    GeometryHelpers.RoundCoordinatesDpoint(sp.Points, RoundDigit)
                Next
            End If

            'Round the soil zones
            For Each x In SoilZones
                GeometryHelpers.RoundCoordinatesDpoint(x.Points, RoundDigit)
            Next

            For i As Integer = 0 To GetNumberOfWalls()
                Call StageArrayUtils.Recheck_StagesAndItems(Me, i, CountryLookup.Project3D)
            Next i

        End Sub
        'SPT carching 
        Public Function LimitSPTClaggingCheckElevation() As Boolean
            If (Me.DesignMode > 0) = True Then Return True Else Return False
        End Function
        Public Function LimitSPTClaggingCheckReturnElevation(ByRef bs As StageListHelpers.StageSettings) As Double
            Select Case Me.DesignMode
                Case 0 : Return bs.WallBottomActive
                Case 1 : Return bs.GetExcavationLevel()
                Case 2 : Return bs.GetExcavationLevel() - Me.ExcavationOffset
                Case Else : Return bs.WallBottomActive
            End Select
        End Function
        Public Function SPTCarchingStructuralFS(ByRef dh5 As Double, ByRef Ff As Double) As Double


            Select Case Me.DesignStage
                Case 0 : Return dh5
                Case 1
                    If Me.Walls(0).Stages(Ff).EQ_Use = True Then Return Me.PressureLimit
                    Select Case Me.Walls(0).Stages(Ff).SlopeCharacterize
                        Case 15, 16 : Return Me.PressureLimit
                        Case Else : Return Me.PressureFactor
                    End Select
                Case Else : Return dh5

            End Select


        End Function

    End Class
End Module
