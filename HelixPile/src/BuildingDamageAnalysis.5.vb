Option Strict Off
Option Explicit On
Partial Module BuildingDamageAnalysis
    Partial Public Class Building


        ''' <summary>
        ''' Returns the counter values of the buildings in BuildingList whose IsDetected test passes
        ''' for the point (ix, iy) in the given PixelMode. An empty list means no building was hit.
        ''' The values are only meaningful against the same list in the same order.
        ''' </summary>
        Public Shared Function DetectListAtPoint(ByRef ix As Integer, ByRef iy As Integer, ByRef BuildingList As List(Of Building), ByRef PixelMode As Boolean) As List(Of Integer)
            Dim mylist As New List(Of Integer)
            ' The counter starts at -1 and is advanced by a stored step before each building is
            ' tested. The value recorded for a building therefore depends on its position in
            ' BuildingList and on that step.
            Dim i As Integer = -1
            For Each bdg In BuildingList
                i += BinaryResources.GetInt(0)
                If bdg.IsDetected(ix, iy, PixelMode) Then
                    mylist.Add(i)
                End If
            Next
            Return mylist
        End Function


        ''' <summary>
        ''' For each TYPE 0 triangle, builds the uniform area surcharge from the elevation points
        ''' and zBase, folds its load into qMax, moves its application level to the footprint base
        ''' and then colours it from the colour table.
        ''' </summary>
        Public Sub SetUniformSurchargesForNonWallTriangles(ByRef ColorTable As ProjectInfoHelper.ProjectInfo2)
            ' zBase is the base elevation minus the basement height, the lowest level of the
            ' footprint; for BaseEL 100 and BasementH 12 it is 88.
            Dim zBase As Double = Me.BaseEL - Me.BasementH
            For Each tri In Triangles
                If tri.TYPE = 0 Then
                    tri.SetUniformAreaSurcharge(Me.ElevationPoints, zBase)
                    ' qMax is a class-level value: the Shared SetQmax assigns it without an
                    ' instance, so the triangles of every building raise the same running maximum.
                    ' It is not reset here, so repeated calls only raise it until SetQmax runs
                    ' again.
                    qMax = Math.Max(qMax, tri.Surcharge.LoadValues(BinaryResources.GetInt(1)))
                    tri.Surcharge.Z(BinaryResources.GetInt(1)) = BaseEL - BasementH ' change the uniform surcharge to act at the base of the footprint to comply with the standard practice to account for more area.
                    tri.SetUniformAreaSurchargeColorFromMaxLimit(ColorTable)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Recomputes qMax from scratch across all buildings in Footings. It starts from a stored
        ''' initial value and takes the largest load value read from each triangle's surcharge.
        ''' </summary>
        Public Shared Sub SetQmax(ByRef Footings As List(Of Building))
            qMax = BinaryResources.GetDouble(8)
            For Each Bldg In Footings
                For Each tri In Bldg.Triangles
                    ' A triangle whose load cannot be read is skipped instead of aborting the
                    ' scan. For example, one whose Surcharge is Nothing raises a
                    ' NullReferenceException that is caught here.
                    Try
                        qMax = Math.Max(qMax, tri.Surcharge.LoadValues(BinaryResources.GetInt(1)))
                    Catch ex As Exception

                    End Try
                Next
            Next
        End Sub

        ''' <summary>
        ''' Applies SetColoringAllTriangles to each building in turn with the same colour table.
        ''' </summary>
        Public Shared Sub SetColoringAllTrianglesForAll(ByRef Footings As List(Of Building), ByRef ColorTable As ProjectInfoHelper.ProjectInfo2)
            For Each Bldg In Footings

                Bldg.SetColoringAllTriangles(ColorTable)
            Next
        End Sub
        ''' <summary>
        ''' Recolours only TYPE 0 triangles that already carry a surcharge. Unlike
        ''' SetUniformSurchargesForNonWallTriangles, it neither rebuilds the surcharge nor touches
        ''' qMax.
        ''' </summary>
        Public Sub SetColoringAllTriangles(ByRef ColorTable As ProjectInfoHelper.ProjectInfo2)
            For Each tri In Triangles
                If tri.TYPE = 0 Then
                    If tri.Surcharge Is Nothing = False Then
                        tri.SetUniformAreaSurchargeColorFromMaxLimit(ColorTable)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sets AveLocation to a footing-area-weighted mean of the wall footing centres. It then
        ''' sets Radius so that the circle about that point covers each footing centre and each
        ''' footing plan node. IntersectsWithCrossSection and IntersectsWithCrossSectionLine test
        ''' section lines against this circle.
        ''' </summary>
        Public Sub SetAverageLocationAndRadius()
            ' With no walls the method returns early, leaving AveLocation and Radius as they were.
            If Walls.Count = 0 Then
                Exit Sub
            End If

            ' Both coordinates restart from a stored initial value before the weighted sums are
            ' added.
            Me.AveLocation.X = BinaryResources.GetDouble(8)
            Me.AveLocation.Y = BinaryResources.GetDouble(8)
            Dim DB As Double = 0

            ' Each footing is weighted by BaseWidthX times BaseWidthY. For example, a 2 x 2
            ' footing at X 0 and a 1 x 1 footing at X 10 give 4*0 + 1*10 = 10 over DB = 5. Before
            ' the stored factor below, the mean is 2, pulled towards the larger footing.
            For Each wl In Walls
                Dim A As Double = wl.Foot.BaseWidthX * wl.Foot.BaseWidthY
                DB += A
                Me.AveLocation.X += wl.Foot.CenterX * A
                Me.AveLocation.Y += wl.Foot.CenterY * A
            Next
            ' The weighted sums are divided by the total area DB and multiplied by a stored
            ' factor. DB must be non-zero for a finite result.
            Me.AveLocation.X *= BinaryResources.GetDouble(9) / DB
            Me.AveLocation.Y *= BinaryResources.GetDouble(9) / DB
            ' Radius restarts from a stored initial value and the loop only ever raises it. It
            ' ends as the largest root expression measured from AveLocation to any footing centre
            ' or plan node.
            Radius = BinaryResources.GetDouble(8)
            For Each wl In Walls
                Radius = Math.Max(Radius, Math.Sqrt((AveLocation.X - wl.Foot.CenterX) ^ BinaryResources.GetDouble(11) + (AveLocation.Y - wl.Foot.CenterY) ^ BinaryResources.GetDouble(11)))
                Dim ptlist As New List(Of SlabReinforcement.SlabPoint)
                ' The plan nodes from ReturnPlanNodeList make the radius account for the extent of
                ' each footing, not only its centre.
                ptlist = wl.Foot.ReturnPlanNodeList(BinaryResources.GetInt(1))
                For Each ptn In ptlist
                    Radius = Math.Max(Radius, Math.Sqrt((ptn.X - AveLocation.X) ^ BinaryResources.GetDouble(11) + (ptn.Y - AveLocation.Y) ^ BinaryResources.GetDouble(11)))
                Next
            Next
        End Sub


        ''' <summary>
        ''' Tests whether the section line through (x, y) at angle gamma crosses this building's
        ''' circle (AveLocation, Radius). If it does, the crossing must also lie along the section
        ''' between ColumnMnX and ColumnMxX, each widened by Radius.
        ''' </summary>
        Public Function IntersectsWithCrossSection(ByRef x As Double, ByRef y As Double, ByRef gamma As Double, ByRef ColumnMnX As Double, ByRef ColumnMxX As Double) As Boolean
            Dim Xint(BinaryResources.GetInt(0) - 1) As Double, Yint(BinaryResources.GetInt(0) - 1) As Double
            ' LineCircleIntersect writes the crossing points into Xint and Yint and returns how
            ' many it found. A count of zero ends the test at once with the stored result.
            If GeometryHelpers.LineCircleIntersect(x, y, gamma, Me.AveLocation.X, Me.AveLocation.Y, Me.Radius, Xint(BinaryResources.GetInt(1)), Yint(BinaryResources.GetInt(1))) = 0 Then
                Return BinaryResources.GetInt(1)
            Else
                ' For an angle that differs from a stored value, the crossings are transformed
                ' into the section frame. They are moved so (x, y) is the origin, rotated by
                ' -gamma about (x0, y0), then moved back by x along X. The first crossing's X is
                ' then a station measured in the same frame as ColumnMnX and ColumnMxX.
                If gamma <> BinaryResources.GetDouble(8) Then
                    Dim m_x As Double = -x
                    Dim m_y As Double = -y
                    GeometryHelpers.Move_Coordinates(Xint, Yint, m_x, m_y)
                    Dim x0 As Double = BinaryResources.GetDouble(8)
                    Dim y0 As Double = BinaryResources.GetDouble(8)
                    GeometryHelpers.Rotate_CoordinatesMult(Xint, Yint, x0, y0, -gamma)
                    Dim m2_y As Double = BinaryResources.GetDouble(8)
                    GeometryHelpers.Move_Coordinates(Xint, Yint, x, m2_y)
                End If

                ' The range is widened by Radius on each side, so a circle that grazes the section
                ' near its ends still counts. With ColumnMnX 0, ColumnMxX 50 and Radius 5, a
                ' station of 53 passes while 56 does not.
                If (Xint(BinaryResources.GetInt(1)) >= ColumnMnX - Me.Radius) And (Xint(BinaryResources.GetInt(1)) <= ColumnMxX + Me.Radius) Then
                    Return BinaryResources.GetInt(0)
                Else
                    Return BinaryResources.GetInt(1)
                End If
            End If
        End Function
        ''' <summary>
        ''' Segment version of IntersectsWithCrossSection. The line angle comes from Start_d and
        ''' Fin_d, and the first crossing is accepted only if it lies between those two points.
        ''' </summary>
        Public Function IntersectsWithCrossSectionLine(ByRef Start_d As SlabReinforcement.SlabPoint, ByRef Fin_d As SlabReinforcement.SlabPoint) As Boolean
            Dim Xint(BinaryResources.GetInt(0) - 1) As Double, Yint(BinaryResources.GetInt(0) - 1) As Double
            Dim gamma As Double = GeometryHelpers.FindAnglefromX(Start_d, Fin_d)
            If GeometryHelpers.LineCircleIntersect(Start_d.X, Start_d.Y, gamma, Me.AveLocation.X, Me.AveLocation.Y, Me.Radius, Xint(BinaryResources.GetInt(1)), Yint(BinaryResources.GetInt(1))) = 0 Then
                Return BinaryResources.GetInt(1)
            Else
                Dim Start_interx = New SlabReinforcement.SlabPoint With {.X = Xint(BinaryResources.GetInt(1)), .Y = Yint(BinaryResources.GetInt(1))} ' Lines length between the Start_d and the intersection points
                Dim L_Start_InterX As Double = GeometryHelpers.Node_DistancePlan(Start_d, Fin_d)
                Dim L_Start_InterX1 As Double = GeometryHelpers.Node_DistancePlan(Start_d, Start_interx)
                Dim L_Start_InterX2 As Double = GeometryHelpers.Node_DistancePlan(Start_interx, Fin_d)
                ' A point on the segment splits it, so its two partial lengths add up to the full
                ' length. With endpoints 10 apart, a crossing 4 along gives 4 + 6 = 10, while a
                ' crossing 2 beyond Fin_d gives 12 + 2 = 14. Lengths are rounded to stored digits,
                ' and the full length is scaled by a stored factor to absorb round-off.
                If System.Math.Round(L_Start_InterX1 + L_Start_InterX2, BinaryResources.GetInt(2)) > BinaryResources.GetDouble(1689) * System.Math.Round(L_Start_InterX, BinaryResources.GetInt(2)) Then
                    Return BinaryResources.GetInt(1)
                Else

                    If gamma <> BinaryResources.GetDouble(8) Then
                        Dim m_x As Double = -Start_d.X
                        Dim m_y As Double = -Start_d.Y
                        GeometryHelpers.Move_Coordinates(Xint, Yint, m_x, m_y)
                        Dim x0 As Double = BinaryResources.GetDouble(8)
                        Dim y0 As Double = BinaryResources.GetDouble(8)
                        GeometryHelpers.Rotate_CoordinatesMult(Xint, Yint, x0, y0, -gamma)
                        Dim m2_y As Double = BinaryResources.GetDouble(8)
                        GeometryHelpers.Move_Coordinates(Xint, Yint, Start_d.X, m2_y)
                    End If
                    Return BinaryResources.GetInt(0)
                End If
            End If
        End Function
        ''' <summary>
        ''' Draws the building onto a section view in up to three parts. The contents are the
        ''' surcharge triangles with their cut outlines. The building is the footings of walls
        ''' crossed by the section ray. Labels show Name and GoogleID above it. StageCount,
        ''' Deactivate and KeepExternalWalls decide which parts appear.
        ''' </summary>
        Public Sub DrawOnSection(ByRef StageCount As Integer, ByRef e As Graphics, ByRef gx As GraphDrawing2.GraphSettings, ByRef ZoneFrmRowsCount As Integer, ByRef ZoneFrmColCount As Integer, ByRef ColorTable As ProjectInfoHelper.ProjectInfo2, ByRef PixelW As Double, ByRef AX As Double, ByRef Ay As Double, ByRef GAMMA As Double, GoogleIDs As Boolean)
            Dim aaNode As New NodeTools.Node(BinaryResources.GetInt(1)) With {.X = AX, .Y = Ay}
            ' Orange pen used for the outline of each cut triangle.
            Dim DarkWall As New Pen(Color.Orange, BinaryResources.GetFloat(2))
            ' With Option Strict Off, these stored integers convert to Boolean: zero gives False
            ' and any other value gives True. The same holds for each flag set this way below.
            Dim DrawContents As Boolean = BinaryResources.GetInt(0)
            Dim DrawBuilding As Boolean = BinaryResources.GetInt(0)
            ' Same Deactivate test as IsActive. Below the stored threshold, both flags take the
            ' stored value. Otherwise, once StageCount reaches Deactivate, contents take the
            ' second stored value and the building follows KeepExternalWalls. Earlier stages keep
            ' the initial values.
            If Me.Deactivate < BinaryResources.GetInt(1) Then
                DrawBuilding = BinaryResources.GetInt(0)
                DrawContents = BinaryResources.GetInt(0)
            Else
                If StageCount >= Me.Deactivate Then
                    DrawContents = BinaryResources.GetInt(1)
                    DrawBuilding = Me.KeepExternalWalls
                End If
            End If
            ' PL_Print takes its alternate value only when XScale is below a threshold. The
            ' threshold depends on whether the unit system equals the stored code.
            Dim PL_Print As Boolean = BinaryResources.GetInt(0)
            If ColorTable.UnitSystem = BinaryResources.GetInt(0) Then
                If gx.XScale < BinaryResources.GetDouble(11) Then
                    PL_Print = BinaryResources.GetInt(1)
                End If
            Else
                If gx.XScale < BinaryResources.GetDouble(92) Then
                    PL_Print = BinaryResources.GetInt(1)
                End If
            End If

            ' Draws the surchages that pertain to the building
            If DrawContents Then
                ' Tag_Print follows the same zoom rule as PL_Print, but with its own pair of
                ' thresholds.
                Dim Tag_Print As Boolean = BinaryResources.GetInt(0)
                If ColorTable.UnitSystem = BinaryResources.GetInt(0) Then
                    If gx.XScale < BinaryResources.GetDouble(43) Then
                        Tag_Print = BinaryResources.GetInt(1)
                    End If
                Else
                    If gx.XScale < BinaryResources.GetDouble(690) Then
                        Tag_Print = BinaryResources.GetInt(1)
                    End If
                End If
                For Each tri In Triangles
                    ' Only triangles that have a surcharge and the stored TYPE code are drawn. The
                    ' cut outline is added only when UniformSurcharge_Draw returns True for that
                    ' surcharge.
                    If tri.Surcharge IsNot Nothing And tri.TYPE = BinaryResources.GetInt(1) Then
                        If UniformSurchargeTools.UniformSurcharge_Draw(StageCount, e, tri.Surcharge, Ay, ZoneFrmRowsCount, ZoneFrmColCount, gx, ColorTable, PixelW, UnitConversions.TitleFont, GAMMA, AX, Tag_Print) Then
                            tri.DrawIntersectedTriangleSection(e, aaNode, GAMMA, Me.ElevationPoints, ZoneFrmRowsCount, ZoneFrmColCount, gx, DarkWall)

                        End If
                    End If
                Next
            End If

            ' BaseNode is the section origin (AX, Ay) from which the section ray is cast for each
            ' wall.
            Dim BaseNode As New NodeTools.Node(BinaryResources.GetInt(1)) With {.X = AX, .Y = Ay}
            Dim MyAverageLocation As New NodeTools.Node(BinaryResources.GetInt(1))
            If DrawBuilding Then
                For Each WL In Walls
                    ' A wall's footing is drawn only if the section ray from (AX, Ay) at GAMMA
                    ' crosses the segment from StartNode to EndNode and the wall has a footing.
                    If GeometryHelpers.VectorLineSegmentIntersect(BaseNode, GAMMA, WL.StartNode, WL.EndNode, MyAverageLocation, BinaryResources.GetInt(1)) Then
                        If WL.Foot IsNot Nothing Then
                            WL.Foot.DrawOnRotatedAxis(e, gx.XScale, gx.YScale, gx, StageCount, ZoneFrmRowsCount, ZoneFrmColCount, ColorTable, BinaryResources.GetInt(1), PL_Print, GeometryHelpers.DEG(GAMMA), AX, Ay)
                        End If
                    End If
                Next
            End If
            If DrawBuilding And GoogleIDs Then
                ' The node returned by AveLocation.Clone is rotated by -GAMMA about (AX, Ay) to
                ' place the label in section coordinates.
                Dim tri As NodeTools.Node = Me.AveLocation.Clone(BinaryResources.GetInt(0))
                GeometryHelpers.Rotate_Coordinates(tri, AX, Ay, -GAMMA)
                ' Pixel X is the frame offset plus the rotated X past gx.Xmin, times XScale. Pixel
                ' Y is the offset plus the drop from gx.Ymax to TopEL, times YScale, less a stored
                ' pixel amount.
                Dim aix As Integer = ZoneFrmRowsCount + (tri.X - gx.Xmin) * gx.XScale
                Dim aiPt As Integer = ZoneFrmColCount + (gx.Ymax - Me.TopEL) * gx.YScale - BinaryResources.GetDouble(195)
                Dim Sz As SizeF = e.MeasureString(Me.GoogleID, UnitConversions.TitleFont)
                Dim Len As Integer = Sz.Width
                ' If the GoogleID's width fits within a stored multiple of the radius in pixels,
                ' Name and GoogleID are stacked on two lines. Otherwise they are joined into one
                ' string, drawn with a stored rotation only if its height is below Radius times
                ' XScale.
                If Len <= BinaryResources.GetDouble(102) * gx.XScale * Me.Radius Then
                    GraphDrawing2.RotateStringCentered(e, Me.Name, BinaryResources.GetInt(1), aix, aiPt, UnitConversions.LabelFont, BinaryResources.GetInt(1))
                    aiPt += BinaryResources.GetInt(26)
                    GraphDrawing2.RotateStringCentered(e, Me.GoogleID, BinaryResources.GetInt(1), aix, aiPt, UnitConversions.TitleFont, BinaryResources.GetInt(1))
                Else
                    ' Name and GoogleID are joined with a separator from TextDecoder, then the
                    ' combined string is measured again.
                    Dim txt As String = Name & TextDecoder.Decode("", 62660) & GoogleID
                    Sz = e.MeasureString(txt, UnitConversions.TitleFont)
                    If Sz.Height < gx.XScale * Me.Radius Then
                        aiPt += (BinaryResources.GetInt(1) - Len) / BinaryResources.GetDouble(11)
                        GraphDrawing2.RotateStringCentered(e, txt, BinaryResources.GetInt(362), aix, aiPt, UnitConversions.TitleFont, BinaryResources.GetInt(1))
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Draws each building in Footings whose circle crosses the section within gx.Xmin to
        ''' gx.Xmax. The section origin and angle are passed through to DrawOnSection.
        ''' </summary>
        Public Shared Sub DrawExtrudedBuildingsOnSection(ByRef StageCount As Integer, ByRef Footings As List(Of Building), ByRef e As Graphics, ByRef Gx As GraphDrawing2.GraphSettings, ByRef ZoneFrmRowsCount As Integer, ByRef ZoneFrmColCount As Integer, ByRef ColorTable As ProjectInfoHelper.ProjectInfo2, ByRef PixelW As Double, ByRef AX As Double, ByRef Ay As Double, ByRef GAMMA As Double, ByVal GoogleIDs As String)

            For Each bldg In Footings
                If bldg.IntersectsWithCrossSection(AX, Ay, GAMMA, Gx.Xmin, Gx.Xmax) Then
                    bldg.DrawOnSection(StageCount, e, Gx, ZoneFrmRowsCount, ZoneFrmColCount, ColorTable, PixelW, AX, Ay, GAMMA, GoogleIDs)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Mirrors the DrawBuilding flag of DrawOnSection. Below the stored Deactivate threshold it
        ''' returns the stored value. From stage Deactivate onward it returns KeepExternalWalls, and
        ''' before that stage the stored value.
        ''' </summary>
        Public Function IsActive(ByRef Stage As Integer) As Boolean
            If Me.Deactivate < BinaryResources.GetInt(1) Then
                IsActive = BinaryResources.GetInt(0)
            Else
                If Stage >= Me.Deactivate Then
                    IsActive = Me.KeepExternalWalls
                Else
                    IsActive = BinaryResources.GetInt(0)
                End If
            End If
        End Function
        ''' <summary>
        ''' Places the surcharge triangles that fall inside the wall zone onto the wall solver for
        ''' this stage, through UniformSurcharge_PlaceToWall. The stage flags follow the same
        ''' Deactivate rule as DrawOnSection.
        ''' </summary>
        Public Sub CalculateSurchargeOnWall(ByRef StageCount As Integer, ByRef DispTable As StageListHelpers.StageSettings, ByRef ZoneArray As WallAnalysis.WallSolver, ByRef ZoneCount As Integer, ByRef ColCount As Integer, ByRef DiagramType As SoilCodeDefaults.SoilCodeSet, ByRef SpringOrDampIter As Integer, ByRef wDLN As SummaryTableBuilder.DesignSection, ByRef suppZoneIndex As Integer, ByRef logline As String, ByRef calcSlope As Boolean, ByRef calcThres As Double, ByRef PCoefList As List(Of EarthPressure.SoilLayer2), ByRef uzd As FileUtilities.LogFile, ByRef uzdmin As CountryLookup.ProjectModel)
            Dim DrawContents As Boolean = BinaryResources.GetInt(0)
            Dim DrawBuilding As Boolean = BinaryResources.GetInt(0)
            If Me.Deactivate >= BinaryResources.GetInt(1) Then
                If StageCount >= Me.Deactivate Then
                    DrawContents = BinaryResources.GetInt(1)
                    DrawBuilding = Me.KeepExternalWalls
                End If
            End If
            ' When both flags equal the stored value, the method returns without placing anything.
            If DrawContents = BinaryResources.GetInt(1) And DrawBuilding = BinaryResources.GetInt(1) Then
                Exit Sub
            End If
            ' Section azimuth in radians from wDLN.AngleFromY. The distance and angle allowances
            ' used by IsWithinZone switch to a second stored pair when the unit system code is
            ' above the stored value.
            Dim BuildingAzimuth As Double = GeometryHelpers.ToRadians(wDLN.AngleFromY)
            Dim BuildingDistAllow As Double = BinaryResources.GetDouble(96)
            Dim BuildingAngleAllow As Double = BinaryResources.GetDouble(96)
            If wDLN.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                BuildingDistAllow = BinaryResources.GetDouble(60)
                BuildingAngleAllow = BinaryResources.GetDouble(60)
            End If
            ' The zone is bounded by the left surface X and the right X limit of the stage at the
            ' stored index of wall ZoneCount. IsWithinZone uses these to accept or reject each
            ' triangle.
            Dim ZoneCenterX As Double = wDLN.Walls(ZoneCount).Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X
            Dim ZoneRadius As Double = wDLN.Walls(ZoneCount).Stages(BinaryResources.GetInt(1)).GetRightXLimit
            If DrawContents Then
                For Each TRN In Me.Triangles
                    If TRN.Surcharge IsNot Nothing And TRN.TYPE = BinaryResources.GetInt(1) Then
                        If TRN.IsWithinZone(wDLN.Walls(BinaryResources.GetInt(1)).MyWall.X, wDLN.Walls(BinaryResources.GetInt(1)).MyWall.Y, BuildingAzimuth, BuildingDistAllow, BuildingAngleAllow, Me.ElevationPoints, ZoneCenterX, ZoneRadius) Then
                            ' Windex is set to -1 on each surcharge just before it is passed on,
                            ' so no wall index from an earlier placement carries into this one.
                            TRN.Surcharge.Windex = -1
                            UniformSurchargeTools.UniformSurcharge_PlaceToWall(StageCount, TRN.Surcharge, DispTable, ZoneArray, ZoneCount, wDLN.ProjectInfo.UnitSystem, DiagramType, SpringOrDampIter, -1, wDLN, suppZoneIndex, logline, calcSlope, calcThres,
                                                      uzdmin)
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Converts building surcharges into wall loads for one stage. The section origin is the
        ''' stored wall's MyWall position and the angle is wDLN.AngleFromY. Each building whose
        ''' circle crosses the zone range and that IsActive for the stage gets a header in logline,
        ''' then CalculateSurchargeOnWall.
        ''' </summary>
        Public Shared Sub CalculateLoadsOnSection(ByRef StageCount As Integer, ByRef Footings As List(Of Building), ByRef DispTable As StageListHelpers.StageSettings, ByRef z As WallAnalysis.WallSolver, ByRef ZoneCount As Integer, ByRef DiagramType As SoilCodeDefaults.SoilCodeSet, ByRef SpringOrDampIter As Integer, ByRef wDLN As SummaryTableBuilder.DesignSection, ByRef suppZoneIndex As Integer, ByRef logline As String, ByRef calcSlope As Boolean, ByRef calcThres As Double, ByRef PCoefList As List(Of EarthPressure.SoilLayer2), ByRef uzd As FileUtilities.LogFile, ByRef uzdmin As CountryLookup.ProjectModel)
            Dim AX As Double = wDLN.Walls(BinaryResources.GetInt(1)).MyWall.X
            Dim Ay As Double = wDLN.Walls(BinaryResources.GetInt(1)).MyWall.Y
            Dim gamma As Double = GeometryHelpers.ToRadians(wDLN.AngleFromY)
            Dim ZoneCenterX As Double = DispTable.LeftSurface(BinaryResources.GetInt(1)).X
            Dim ZoneRadius As Double = DispTable.GetRightXLimit
            For Each BuildingFt In Footings
                ' The zone's left surface X and right limit serve as the ColumnMnX and ColumnMxX
                ' range of IntersectsWithCrossSection.
                If BuildingFt.IntersectsWithCrossSection(AX, Ay, gamma, ZoneCenterX, ZoneRadius) Then
                    If BuildingFt.IsActive(StageCount) Then
                        logline &= vbNewLine & vbNewLine & "Surcharge on the triangles of " & BuildingFt.Name & " that are within the zone are converted into loads:" & vbNewLine & vbNewLine
                        ' logline is passed ByRef down the chain, so text appended by the callees
                        ' stays in the caller's string.
                        BuildingFt.CalculateSurchargeOnWall(StageCount, DispTable, z, ZoneCount, wDLN.ProjectInfo.UnitSystem, DiagramType, SpringOrDampIter, wDLN, suppZoneIndex, logline, calcSlope, calcThres, PCoefList, uzd, uzdmin)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Sums the Qx value at (xp, yp, ZP) from two sources. Each surcharge triangle inside the
        ''' zone contributes through CALC_UniformAreaSurchargeQx, and each wall footing through
        ''' Calc_SX3D_Footing_AtPoint with its load factor. The stage flags decide which sources
        ''' count; when both equal the stored value, a stored constant is returned instead.
        ''' </summary>
        Public Function CalculateSurchargeOnPoint(ByRef StageCount As Integer, ByRef DispTable As StageListHelpers.StageSettings, ByRef ZoneArray As Integer, ByRef ZoneCount As Integer, ByRef DiagramType As SoilCodeDefaults.SoilCodeSet, ByRef SpringOrDampIter As Integer, ByRef wDLN As SummaryTableBuilder.DesignSection, ByRef suppZoneIndex As Integer, ByRef logline As String, ByRef calcSlope As Boolean, ByRef calcThres As Double, ByRef PCoefList As List(Of EarthPressure.SoilLayer2), ByRef uzd As FileUtilities.LogFile, ByRef uzdmin As CountryLookup.ProjectModel, ByRef xp As Double, ByRef yp As Double, ByRef ZP As Double, ByRef VerticalDistributionFromTop As Boolean, ByRef Layerloc As Double) As Double
            Dim DrawContents As Boolean = BinaryResources.GetInt(0)
            Dim DrawBuilding As Boolean = BinaryResources.GetInt(0)
            If Me.Deactivate >= BinaryResources.GetInt(1) Then
                If StageCount >= Me.Deactivate Then
                    DrawContents = BinaryResources.GetInt(1)
                    DrawBuilding = Me.KeepExternalWalls
                End If
            End If
            If DrawContents = BinaryResources.GetInt(1) And DrawBuilding = BinaryResources.GetInt(1) Then
                CalculateSurchargeOnPoint = BinaryResources.GetDouble(8)
                Exit Function
            End If

            Dim Qx As Double
            Dim BuildingAzimuth As Double = GeometryHelpers.ToRadians(wDLN.AngleFromY)
            Dim BuildingDistAllow As Double = BinaryResources.GetDouble(96)
            Dim BuildingAngleAllow As Double = BinaryResources.GetDouble(96)
            If wDLN.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                BuildingDistAllow = BinaryResources.GetDouble(60)
                BuildingAngleAllow = BinaryResources.GetDouble(60)
            End If
            ' The zone bounds come from the stage at the stored index of wall ZoneArray, the same
            ' way as in CalculateSurchargeOnWall.
            Dim ZoneCenterX As Double = wDLN.Walls(ZoneArray).Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X
            Dim ZoneRadius As Double = wDLN.Walls(ZoneArray).Stages(BinaryResources.GetInt(1)).GetRightXLimit

            If DrawContents Then
                ' Single-element arrays feed the array-based calculator. XSch carries xp, ZX
                ' carries ZP, GammaX carries yp and qnet carries Layerloc. QxPoint returns the
                ' result at the same index.
                Dim QxPoint(BinaryResources.GetInt(0) - 1), XSch(BinaryResources.GetInt(0) - 1), qnet(BinaryResources.GetInt(0) - 1), ZX(BinaryResources.GetInt(0) - 1), GammaX(BinaryResources.GetInt(0) - 1) As Double
                XSch(BinaryResources.GetInt(1)) = xp
                ZX(BinaryResources.GetInt(1)) = ZP
                GammaX(BinaryResources.GetInt(1)) = yp
                qnet(BinaryResources.GetInt(1)) = Layerloc
                Dim Lexpander As Double = BinaryResources.GetDouble(9)  ' To ensure that the integration goes all the way to the end of the triangles
                Dim Pix As Integer = BinaryResources.GetInt(16)
                ' For a zone count at or above a stored threshold, Lexpander is replaced by a
                ' stored factor times the ratio of the L values of two MaterialTable rows.
                If ZoneCount >= BinaryResources.GetInt(3) Then
                    Lexpander = BinaryResources.GetDouble(1) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(ZoneCount - BinaryResources.GetInt(0)).L
                End If

                ' Qx accumulates across the loop. Three qualifying triangles giving 2, 3 and 1.5
                ' yield Qx = 6.5 before the footing terms are added.
                For Each TRN In Me.Triangles
                    If TRN.Surcharge IsNot Nothing And TRN.TYPE = BinaryResources.GetInt(1) Then
                        If TRN.IsWithinZone(wDLN.Walls(BinaryResources.GetInt(1)).MyWall.X, wDLN.Walls(BinaryResources.GetInt(1)).MyWall.Y, BuildingAzimuth, BuildingDistAllow, BuildingAngleAllow, Me.ElevationPoints, ZoneCenterX, ZoneRadius) Then
                            TRN.Surcharge.Windex = -1
                            UniformSurchargeTools.CALC_UniformAreaSurchargeQx(StageCount, QxPoint, XSch, GammaX, ZX, qnet, TRN.Surcharge, Lexpander, Pix, DiagramType.Cases(BinaryResources.GetInt(1)).F_LP, BuildingAzimuth)
                            Qx += QxPoint(BinaryResources.GetInt(1))
                        End If
                    End If
                Next
            End If
            If DrawBuilding Then
                For Each AWall In Me.Walls
                    ' The footing centre is transformed into the frame of the stored wall using
                    ' AngleFromY and the stage. Its X positions the footing for
                    ' LoadFactor_Footing.
                    Dim AllowanceAtPoint_NotWhiteOut As SlabReinforcement.SlabPoint = AWall.Foot.ReturnTransformedCenterCoord(wDLN.MyWall(BinaryResources.GetInt(1)).X, wDLN.MyWall(BinaryResources.GetInt(1)).Y, wDLN.AngleFromY, StageCount)
                    Dim LF1 As Double = FootingLoadFactors.LoadFactor_Footing(StageCount, AWall.Foot, -1, wDLN, DispTable, DiagramType, SpringOrDampIter, logline, suppZoneIndex, calcSlope, calcThres, AllowanceAtPoint_NotWhiteOut.X)
                    ' Calc_SX3D_Footing_AtPoint receives LF1, the section azimuth and Layerloc.
                    ' Its result is added to the triangle total, so the return value mixes both
                    ' sources at the same point.
                    Dim BuildingQX As Double = SummaryTableBuilder.Calc_SX3D_Footing_AtPoint(StageCount, AWall.Foot, DispTable, xp, yp, ZP, BinaryResources.GetInt(1), BuildingAzimuth, wDLN.Walls(BinaryResources.GetInt(1)).MyWall, Layerloc, LF1, BinaryResources.GetInt(1), wDLN, uzdmin)
                    Qx += BuildingQX
                Next
            End If
            CalculateSurchargeOnPoint = Qx
        End Function
        ''' <summary>
        ''' Vertical counterpart of CalculateSurchargeOnPoint with the same flags, zone and triangle
        ''' selection. Triangles use CALC_UniformAreaSurchargeQz, footings use
        ''' Calculate_SZ_Footing_AtPoint, and both are summed into Qz.
        ''' </summary>
        Public Function CalculateSurchargeOnPointVertical(ByRef StageCount As Integer, ByRef DispTable As StageListHelpers.StageSettings, ByRef ZoneArray As Integer, ByRef ZoneCount As Integer, ByRef DiagramType As SoilCodeDefaults.SoilCodeSet, ByRef SpringOrDampIter As Integer, ByRef wDLN As SummaryTableBuilder.DesignSection, ByRef suppZoneIndex As Integer, ByRef logline As String, ByRef calcSlope As Boolean, ByRef calcThres As Double, ByRef PCoefList As List(Of EarthPressure.SoilLayer2), ByRef uzd As FileUtilities.LogFile, ByRef uzdmin As CountryLookup.ProjectModel, ByRef xp As Double, ByRef yp As Double, ByRef ZP As Double, ByRef VerticalDistributionFromTop As Boolean, ByRef Layerloc As Double) As Double
            Dim DrawContents As Boolean = BinaryResources.GetInt(0)
            Dim DrawBuilding As Boolean = BinaryResources.GetInt(0)
            If Me.Deactivate >= BinaryResources.GetInt(1) Then
                If StageCount >= Me.Deactivate Then
                    DrawContents = BinaryResources.GetInt(1)
                    DrawBuilding = Me.KeepExternalWalls
                End If
            End If
            If DrawContents = BinaryResources.GetInt(1) And DrawBuilding = BinaryResources.GetInt(1) Then
                CalculateSurchargeOnPointVertical = BinaryResources.GetDouble(8)
                Exit Function
            End If

            Dim Qz As Double
            Dim BuildingAzimuth As Double = GeometryHelpers.ToRadians(wDLN.AngleFromY)
            Dim BuildingDistAllow As Double = BinaryResources.GetDouble(96)
            Dim BuildingAngleAllow As Double = BinaryResources.GetDouble(96)
            If wDLN.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                BuildingDistAllow = BinaryResources.GetDouble(60)
                BuildingAngleAllow = BinaryResources.GetDouble(60)
            End If
            Dim ZoneCenterX As Double = wDLN.Walls(ZoneArray).Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X
            Dim ZoneRadius As Double = wDLN.Walls(ZoneArray).Stages(BinaryResources.GetInt(1)).GetRightXLimit

            If DrawContents Then
                Dim QzPoint(BinaryResources.GetInt(0) - 1), XSch(BinaryResources.GetInt(0) - 1), qnet(BinaryResources.GetInt(0) - 1), ZX(BinaryResources.GetInt(0) - 1), GammaX(BinaryResources.GetInt(0) - 1) As Double
                XSch(BinaryResources.GetInt(1)) = xp
                ZX(BinaryResources.GetInt(1)) = ZP
                GammaX(BinaryResources.GetInt(1)) = yp
                qnet(BinaryResources.GetInt(1)) = Layerloc
                Dim Lexpander As Double = BinaryResources.GetDouble(9)  ' To ensure that the integration goes all the way to the end of the triangles
                Dim Pix As Integer = BinaryResources.GetInt(16)
                If ZoneCount >= BinaryResources.GetInt(3) Then
                    Lexpander = BinaryResources.GetDouble(1) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(ZoneCount - BinaryResources.GetInt(0)).L
                End If

                For Each TRN In Me.Triangles
                    If TRN.Surcharge IsNot Nothing And TRN.TYPE = BinaryResources.GetInt(1) Then
                        If TRN.IsWithinZone(wDLN.Walls(BinaryResources.GetInt(1)).MyWall.X, wDLN.Walls(BinaryResources.GetInt(1)).MyWall.Y, BuildingAzimuth, BuildingDistAllow, BuildingAngleAllow, Me.ElevationPoints, ZoneCenterX, ZoneRadius) Then
                            TRN.Surcharge.Windex = -1
                            UniformSurchargeTools.CALC_UniformAreaSurchargeQz(StageCount, QzPoint, XSch, GammaX, ZX, qnet, TRN.Surcharge, Lexpander, Pix, DiagramType.Cases(BinaryResources.GetInt(1)).F_LP)
                            Qz += QzPoint(BinaryResources.GetInt(1))
                        End If
                    End If
                Next
            End If
            If DrawBuilding Then
                Dim SurchargeSX As Double
                ' The stage index is capped at wDLN's stage count, so Stages is never read past
                ' that count. StageCount 7 with 5 stages reads stage 5.
                Dim MaxStageCount As Integer = Math.Min(StageCount, wDLN.GetNumberOfStages())
                For Each AWall In Me.Walls
                    Dim AllowanceAtPoint_NotWhiteOut As SlabReinforcement.SlabPoint = AWall.Foot.ReturnTransformedCenterCoord(wDLN.MyWall(BinaryResources.GetInt(1)).X, wDLN.MyWall(BinaryResources.GetInt(1)).Y, wDLN.AngleFromY, StageCount)
                    Dim LF1 As Double = FootingLoadFactors.LoadFactor_Footing(StageCount, AWall.Foot, -1, wDLN, DispTable, DiagramType, SpringOrDampIter, logline, suppZoneIndex, calcSlope, calcThres, AllowanceAtPoint_NotWhiteOut.X)
                    ' Each footing's vertical value uses the capped stage of the stored wall and
                    ' is added to Qz.
                    SurchargeSX = FootingModule.Calculate_SZ_Footing_AtPoint(StageCount, AWall.Foot, xp, yp, ZP, Layerloc, wDLN.Walls(BinaryResources.GetInt(1)).Stages(MaxStageCount), wDLN.Walls(BinaryResources.GetInt(1)).MyWall, wDLN,
                                                                    uzdmin)
                    Qz += SurchargeSX
                Next
            End If
            CalculateSurchargeOnPointVertical = Qz
        End Function
    End Class

End Module
