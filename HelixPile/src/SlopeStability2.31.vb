' Builds and queries the geometry of a trial slip surface in a slope stability analysis. The
' ground profile is put together as parallel Y/Z arrays, a slip surface is generated over it, and
' that surface is split into the class-level Slices array. The slices are then interpolated to
' find the base or top height at a horizontal position, so GenerateSlidingSurface must run before
' Y_SlidingSurfaceBase or Y_SlidingSurfaceTop. SetOutOfPlane3Dlimits works out an out-of-plane
' band around the wall that covers footings, building elements and surface loads, and stores it in
' BottomElevation and CenterY. Qy_Slice and the Qy_LineLoads overloads gather the surcharge
' contributions for one slice by computing a load factor for each active load and passing it to
' the matching Qy_ routine, with most load groups wrapped in their own Try blocks.
Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

#Region "General Subs"

        ''' <summary>
        ''' Replaces the class-level Slices array with the slices of a slip surface through the
        ''' given center and Rad. Stage surfaces always come from Walls(0), while the wall geometry
        ''' comes from Walls(WallNumber).
        ''' </summary>
        Public Sub GenerateSlidingSurface(ByRef SegmentNumber As Integer, ByRef Direction As Integer,
                                          ByRef myData As SummaryTableBuilder.DesignSection, ByRef mySlope As SlopeSearchSettings,
                                          ByRef X_center As Double, ByRef Y_center As Double, ByRef Rad As Double, ByRef WallNumber As Integer,
                                          ByRef bUseBoringPoints As Boolean, ByRef myOptimization As CountryLookup.ProjectModel)

            Dim i, LastSlice As Integer
            'Get the slip surface
            Dim SINTH(), COSTH(), th1(), Y_Ground(), Z_Ground() As Double
            Dim SlidingSurface As SurfaceLineModule.SurfaceLine
            SlidingSurface = New SurfaceLineModule.SurfaceLine
            Dim aPt_active As SlipPoint
            Dim A_Pt_act, A_pt_pass As Double

            ' These local copies of the active and passive areas are passed ByRef to
            ' GenerateSlipSurface, so any change it makes stays in the locals and never reaches
            ' mySlope.
            A_Pt_act = mySlope.A_act
            A_pt_pass = mySlope.PassiveArea

            aPt_active.X = X_center
            aPt_active.Y = Y_center

            ' True adds ground points 5% beyond the project's left and right limits, so the
            ' surface generator sees level ground past both ends of the profile.
            SetGroundSurfaceArray(SegmentNumber, myData, Y_Ground, Z_Ground, True)

            GenerateSlipSurface(SegmentNumber, SINTH, COSTH, th1, mySlope, myData.Walls(0).Stages(SegmentNumber),
                                aPt_active.X, aPt_active.Y, Rad, Direction, myData.Walls(WallNumber).MyWall, myData, Y_Ground, Z_Ground, SoilCodeDefaults.Columns(0), myOptimization.Borings(myData.BoringIndex), myOptimization.Sleeves, myData.UseCustomLineMode, mySlope.BlockPointStart, mySlope.BlockPointEnd, A_Pt_act, A_pt_pass, SlidingSurface, bUseBoringPoints, False, myOptimization)

            'redim arrays
            LastSlice = SINTH.GetUpperBound(0) - 1
            ' n entries give n - 1 slices because slice i is built from entries i and i + 1 of
            ' SINTH and COSTH; with an upper bound of 10 there are 10 slices, indexed 0 to 9.
            ' ReDim discards the slices of any previous trial surface.
            ReDim Slices(LastSlice)

            For i = 0 To LastSlice
                Slices(i) = New Slice(i, SINTH(i), SINTH(i + 1), COSTH(i), COSTH(i + 1), myData, SegmentNumber, myOptimization)
            Next

            ' The outer edges are closed by dropping the first slice's left head to its bottom
            ' left height and the last slice's right head to its bottom level, so the top line
            ' meets the slip surface at both ends when Y_SlidingSurfaceTop interpolates it.
            Slices(0).LeftHead = Slices(0).BottomLeftY
            Slices(LastSlice).RightHead = Slices(LastSlice).BottomLevel
        End Sub

        ''' <summary>
        ''' Finds the out-of-plane band of loaded ground around the wall for the given stage, then
        ''' stores its lower limit in BottomElevation and its upper limit in CenterY.
        ''' </summary>
        Public Sub SetOutOfPlane3Dlimits(ByRef SegmentNumber As Integer, ByRef Wall As WallAnalysis.RetainingWall, ByRef myData As SummaryTableBuilder.DesignSection, ByRef mySlope As SlopeSearchSettings, ByRef myOptimization As CountryLookup.ProjectModel)
            Dim i, LastFoot As Integer
            Dim Y_min, Y_max, Y_BuildMin, Y_BuildMax As Double

            Try
                ' When there are no footings, or the footing search throws, the band is Wall.Y ±
                ' WallSpacing/11; for Wall.Y = 10 and a spacing of 22 that gives 8 to 12.
                If myOptimization.Footings.Count > 0 Then
                    FootingModule.Find_Ylimits_Footings(SegmentNumber, Wall, myData.Supports2, myOptimization.Footings, Y_min, Y_max, mySlope)
                Else
                    Y_min = Wall.Y - Wall.WallSpacing() / 11.0#
                    Y_max = Wall.Y + Wall.WallSpacing() / 11.0#
                End If
            Catch ex As Exception
                Y_min = Wall.Y - Wall.WallSpacing() / 11.0#
                Y_max = Wall.Y + Wall.WallSpacing() / 11.0#
            End Try

            ' Each active building element can only widen the band, through Math.Min and Math.Max.
            ' A failure on one element is swallowed and the loop moves on to the next one.
            LastFoot = myOptimization.FoundationElements.Count - 1
            Try
                For i = 0 To LastFoot
                    ' Stages past the end of IsActive reuse its last entry, as in the load
                    ' routine. Any other exception goes to the outer Catch and ends the loop for
                    ' the remaining elements.
                    If myOptimization.FoundationElements(i).IsActive(Math.Min(SegmentNumber, myOptimization.FoundationElements(i).IsActive.GetUpperBound(0))) Then
                        Try
                            BuildingModel.Find_Ylimits_BuildingFootings(SegmentNumber, Wall, myData.Supports2, myOptimization.FoundationElements(i).Foot, Y_BuildMin, Y_BuildMax, mySlope, True)
                            Y_min = Math.Min(Y_min, Y_BuildMin)
                            Y_max = Math.Max(Y_max, Y_BuildMax)
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Point loads, vehicles and uniform surcharges each receive the current limits by
            ' reference and run in separate Try blocks. An exception in one group keeps whatever
            ' limits that call had reached, and the later groups still run.
            Try
                If myOptimization.PointLoads Is Nothing Then
                Else
                    Find_Ylimits_PointLoads(SegmentNumber, Wall, myData.Supports2, myOptimization.PointLoads, Y_min, Y_max, mySlope)
                End If
            Catch ex As Exception

            End Try
            Try
                If myOptimization.Vehicles Is Nothing Then
                Else
                    Find_Ylimits_VehicleLoads(SegmentNumber, Wall, myData.Supports2, myOptimization.Vehicles, Y_min, Y_max, mySlope)
                End If
            Catch ex As Exception

            End Try
            Try
                If myOptimization.UniformSurcharges Is Nothing Then
                Else
                    Find_Ylimits_UniformAreaSurcharges(SegmentNumber, Wall, myData.Supports2, myOptimization.UniformSurcharges, Y_min, Y_max, mySlope)
                End If
            Catch ex As Exception

            End Try


            ' After this call the two fields hold the band limits: BottomElevation holds Y_min and
            ' CenterY holds Y_max.
            BottomElevation = Y_min
            CenterY = Y_max

        End Sub

        ''' <summary>
        ''' Define if the Slope y coordinate is at the Bottom of the Slinding Surface
        ''' </summary>
        ''' <param name="Slope">The Slope instance</param>
        ''' <param name="Y">The Y coordinate</param>
        ''' <param name="Z">The z (height) coordinate that is "below" the slide surface at the same x as the input y coordinate</param>
        Public Function Y_SlidingSurfaceBase(ByRef Slope As SlopeAnalysis, ByRef Y As Double, ByRef Z As Double) As Boolean
            Dim k, LastIndex As Integer
            Dim mySlope As Double
            Dim cY, cZ, zValue As Double
            Dim bInRange As Boolean
            Y_SlidingSurfaceBase = False
            ' The extent runs from the first slice's LeftX to the last slice's RightX, in either
            ' order, with both ends inclusive. Because (a > b = False) reads as ((a > b) = False),
            ' each test means b >= a.
            LastIndex = Slope.Slices.GetUpperBound(0)
            cY = Slope.Slices(0).LeftX
            cZ = Slope.Slices(LastIndex).RightX

            If cY <= cZ Then
                bInRange = (cY > Y = False) And (Y > cZ = False)
            Else
                bInRange = (cZ > Y = False) And (Y > cY = False)
            End If

            If bInRange Then
                ' Inside the extent the result starts as False only when the first slice's
                ' BottomLeftY equals 90. It becomes True once a slice containing Y is found.
                Y_SlidingSurfaceBase = (Slope.Slices(0).BottomLeftY = 90.0#) = False
                For k = 0 To LastIndex
                    ' The first slice with LeftX <= Y <= RightX is used, so a Y on a shared edge
                    ' takes the left slice. This test matches only slices whose LeftX is not above
                    ' their RightX.
                    If (Y < Slope.Slices(k).LeftX = False) And (Y > Slope.Slices(k).RightX = False) Then

                        ' The base is interpolated linearly: a slice with LeftX 2, DeltaX 4,
                        ' BottomLeftY 10 and BottomLevel 6 has a gradient of -1, so Y = 3 gives Z
                        ' = 9.
                        mySlope = (Slope.Slices(k).BottomLevel - Slope.Slices(k).BottomLeftY) / Slope.Slices(k).DeltaX
                        zValue = Slope.Slices(k).BottomLeftY + mySlope * (Y - Slope.Slices(k).LeftX)
                        Y_SlidingSurfaceBase = True
                        Exit For
                    End If
                Next
            End If
            ' Z is 0 when Y lies outside the extent or no slice contains it; in the second case
            ' the result can still be True.
            Z = zValue

        End Function
        ''' <summary>
        ''' Define if the Slope y coordinate is at the Top of the Slinding Surface
        ''' </summary>
        ''' <param name="Slope">The Slope instance</param>
        ''' <param name="Y">The Y coordinate</param>
        ''' <param name="Z">The z (height) coordinate that is "below" the slide surface at the same x as the input y coordinate</param>
        Public Function Y_SlidingSurfaceTop(ByRef Slope As SlopeAnalysis, ByRef Y As Double, ByRef Z As Double) As Boolean
            Dim k, LastIndex As Integer
            Dim mySlope As Double
            Dim cY, cZ, zValue As Double
            Dim bInRange As Boolean
            Y_SlidingSurfaceTop = False
            LastIndex = Slope.Slices.GetUpperBound(0)
            cY = Slope.Slices(0).LeftX
            cZ = Slope.Slices(LastIndex).RightX

            If cY <= cZ Then
                bInRange = (cY > Y = False) And (Y > cZ = False)
            Else
                bInRange = (cZ > Y = False) And (Y > cY = False)
            End If

            If bInRange Then
                ' The search is the same as in Y_SlidingSurfaceBase, but the top line is
                ' interpolated from LeftHead to RightHead. At the two outer slices those heads
                ' equal the base heights set in GenerateSlidingSurface.
                Y_SlidingSurfaceTop = (Slope.Slices(0).BottomLeftY = 90.0#) = False
                For k = 0 To LastIndex
                    If (Y < Slope.Slices(k).LeftX = False) And (Y > Slope.Slices(k).RightX = False) Then

                        mySlope = (Slope.Slices(k).RightHead - Slope.Slices(k).LeftHead) / Slope.Slices(k).DeltaX
                        zValue = Slope.Slices(k).LeftHead + mySlope * (Y - Slope.Slices(k).LeftX)
                        Y_SlidingSurfaceTop = True
                        Exit For
                    End If
                Next
            End If
            ' As in Y_SlidingSurfaceBase, Z stays 0 when no slice holds Y.
            Z = zValue

        End Function

        ''' <summary>
        ''' Define the y and z coordinate arrays for a sliding surface.  This method includes the wall top (if applicable), and x_dir "ended" boring points 
        ''' </summary>
        ''' <param name="SegmentNumber">The stage number.</param>
        ''' <param name="myData">The project data.</param>
        ''' <param name="Y">The y coordinate array that comprises the slide's ground surface.  Passed ByRef.</param>
        ''' <param name="Z">The z coordinate array that comprises the slide's ground surface.  Passed ByRef.</param>
        Public Shared Sub SetGroundSurfaceArray(ByRef SegmentNumber As Integer, ByRef myData As SummaryTableBuilder.DesignSection, ByRef Y() As Double, ByRef Z() As Double, ByRef AddXEndedLine As Boolean)
            Dim i, LastIndex_GroundSurface, LastIndex_Boring, LastIndex_Wall, iStart, iZ, iY, ii As Integer
            LastIndex_GroundSurface = myData.Walls(0).Stages(SegmentNumber).LeftSurface.GetUpperBound(0)
            LastIndex_Boring = myData.Walls(0).Stages(SegmentNumber).RightSurface.GetUpperBound(0)
            ' With AddXEndedLine the arrays carry one extra leading point, so left-surface point k
            ' is stored at index k + 1.
            If AddXEndedLine = True Then iStart = 1
            ReDim Y(LastIndex_GroundSurface + iStart)
            ReDim Z(LastIndex_GroundSurface + iStart)

            If AddXEndedLine = True Then
                ' The leading point lies 5% of the project width left of Left, at the height of
                ' the first left-surface point; for Left 0 and Right 100 it sits at Y = -5.
                Y(0) = myData.ProjectInfo.Left - 0.05 * (myData.ProjectInfo.Right - myData.ProjectInfo.Left)
                Z(0) = myData.Walls(0).Stages(SegmentNumber).LeftSurface(0).Y
            End If

            For i = iStart To LastIndex_GroundSurface + iStart
                Y(i) = myData.Walls(0).Stages(SegmentNumber).LeftSurface(i - iStart).X
                Z(i) = myData.Walls(0).Stages(SegmentNumber).LeftSurface(i - iStart).Y
            Next
            ' From here LastIndex_Wall tracks the last filled index. Every appended point grows
            ' both arrays together with ReDim Preserve, so Y and Z always keep the same length.
            LastIndex_Wall = LastIndex_GroundSurface + iStart
            If myData.Walls(0).MyWall.WallType() <> eWallType.NoWallOpenCut Then
                Dim Wall_Top As Double = myData.Walls(0).MyWall.Top
                ' With anchors present, the wall top used is the higher of the wall's Top and its
                ' active top for this stage.
                If myData.Anchors.Count > 0 Then Wall_Top = Math.Max(Wall_Top, myData.ReturnActiveWallTop(myData.Walls(0).MyWall, SegmentNumber, 0, False))
                ' A point at the wall's X and top height is added only when the top is above the
                ' last point appended, so a wall flush with the ground adds no point here.
                If Wall_Top > Z(LastIndex_Wall) Then
                    LastIndex_Wall += 1
                    ReDim Preserve Y(LastIndex_Wall)
                    ReDim Preserve Z(LastIndex_Wall)
                    Y(LastIndex_Wall) = myData.Walls(0).MyWall.X
                    Z(LastIndex_Wall) = Wall_Top
                End If
                ' For a wall that is not inclined, a second top point at the first right-surface X
                ' closes the wall's width when the top is above that surface. An inclined wall
                ' with BetaWall 90 adds that point whatever the heights.
                If myData.Walls(0).MyWall.WallIsInclined = False Then
                    If Wall_Top > myData.Walls(0).Stages(SegmentNumber).RightSurface(0).Y Then
                        LastIndex_Wall += 1
                        ReDim Preserve Y(LastIndex_Wall)
                        ReDim Preserve Z(LastIndex_Wall)
                        Y(LastIndex_Wall) = myData.Walls(0).Stages(SegmentNumber).RightSurface(0).X
                        Z(LastIndex_Wall) = Wall_Top
                    End If
                Else
                    If myData.Walls(0).MyWall.BetaWall = 90 Then
                        LastIndex_Wall += 1
                        ReDim Preserve Y(LastIndex_Wall)
                        ReDim Preserve Z(LastIndex_Wall)
                        Y(LastIndex_Wall) = myData.Walls(0).Stages(SegmentNumber).RightSurface(0).X
                        Z(LastIndex_Wall) = Wall_Top
                    Else
                        LastIndex_Wall += 1
                        ReDim Preserve Y(LastIndex_Wall)
                        ReDim Preserve Z(LastIndex_Wall)
                        ' Otherwise the wall face runs down at BetaWall from the previous point to
                        ' the first right-surface height. With the previous point at Z 10, that
                        ' height at 4 and BetaWall 30, Y moves 6 × tan 30° ≈ 3.46 past the
                        ' previous Y.
                        Y(LastIndex_Wall) = Y(LastIndex_Wall - 1) + (Z(LastIndex_Wall - 1) - myData.Walls(0).Stages(SegmentNumber).RightSurface(0).Y) * Math.Tan(GeometryHelpers.ToRadians(myData.Walls(0).MyWall.BetaWall))
                        Z(LastIndex_Wall) = myData.Walls(0).Stages(SegmentNumber).RightSurface(0).Y
                    End If

                End If
            End If

            ' All right-surface points follow the wall points, starting at iZ, the first free
            ' index.
            iZ = LastIndex_Wall + 1
            LastIndex_Wall += 1 + LastIndex_Boring

            ReDim Preserve Y(LastIndex_Wall)
            ReDim Preserve Z(LastIndex_Wall)

            For i = 0 To LastIndex_Boring
                ii = iZ + i
                Y(ii) = myData.Walls(0).Stages(SegmentNumber).RightSurface(i).X
                Z(ii) = myData.Walls(0).Stages(SegmentNumber).RightSurface(i).Y
            Next

            ' Walls 1 through GetNumberOfWalls each add their top points, checked against their
            ' own left and right surfaces, followed by their right-surface points. Their
            ' left-surface points are not appended.
            If myData.GetNumberOfWalls > 0 Then

                For i = 1 To myData.GetNumberOfWalls


                    LastIndex_GroundSurface = myData.Walls(i).Stages(SegmentNumber).LeftSurface.GetUpperBound(0)
                    If myData.Walls(i).MyWall.WallType() <> eWallType.NoWallOpenCut Then
                        Dim Wall_Top As Double = myData.Walls(i).MyWall.Top
                        If myData.Anchors.Count > 0 Then Wall_Top = Math.Max(Wall_Top, myData.ReturnActiveWallTop(myData.Walls(i).MyWall, SegmentNumber, i, False))
                        If Wall_Top > myData.Walls(i).Stages(SegmentNumber).LeftSurface(LastIndex_GroundSurface).Y Then
                            LastIndex_Wall += 1
                            ReDim Preserve Y(LastIndex_Wall)
                            ReDim Preserve Z(LastIndex_Wall)
                            Y(LastIndex_Wall) = myData.Walls(i).MyWall.X
                            Z(LastIndex_Wall) = Wall_Top
                        End If
                        If Wall_Top > myData.Walls(i).Stages(SegmentNumber).RightSurface(0).Y Then
                            LastIndex_Wall += 1
                            ReDim Preserve Y(LastIndex_Wall)
                            ReDim Preserve Z(LastIndex_Wall)
                            Y(LastIndex_Wall) = myData.Walls(i).Stages(SegmentNumber).RightSurface(0).X
                            Z(LastIndex_Wall) = Wall_Top
                        End If
                    End If

                    LastIndex_Boring = myData.Walls(i).Stages(SegmentNumber).RightSurface.GetUpperBound(0)

                    ' iStart is recomputed from the array length, which at this point equals
                    ' LastIndex_Wall + 1.
                    iStart = Y.GetUpperBound(0) + 1
                    LastIndex_Wall = iStart + LastIndex_Boring

                    ReDim Preserve Y(LastIndex_Wall)
                    ReDim Preserve Z(LastIndex_Wall)

                    For ii = 0 To LastIndex_Boring
                        iY = iStart + ii
                        Y(iY) = myData.Walls(i).Stages(SegmentNumber).RightSurface(ii).X
                        Z(iY) = myData.Walls(i).Stages(SegmentNumber).RightSurface(ii).Y
                    Next

                Next
            End If

            ' The closing point lies 5% of the width beyond Right at the height of the last point,
            ' so the profile ends level; for Left 0 and Right 100 it sits at Y = 105.
            If AddXEndedLine = True Then
                LastIndex_Wall += 1
                ReDim Preserve Y(LastIndex_Wall)
                ReDim Preserve Z(LastIndex_Wall)
                ii = LastIndex_Wall
                Y(ii) = myData.ProjectInfo.Right + 0.05 * (myData.ProjectInfo.Right - myData.ProjectInfo.Left)
                Z(ii) = Z(ii - 1)
            End If

        End Sub
        ''' <summary>
        ''' Builds the same profile as SetGroundSurfaceArray from one stage's surfaces and a single
        ''' wall, using Wall.Top directly with no anchor, inclination or extra-wall handling. The
        ''' profile comes back only through Y and Z.
        ''' </summary>
        Public Function SetGroundSurfaceArrayStage(ByRef SegmentNumber As Integer, ByRef myBoring As StageListHelpers.StageSettings, ByRef Wall As WallAnalysis.RetainingWall, ByRef Y() As Double, ByRef Z() As Double, ByRef AddXEndedLine As Boolean, ByRef mySoilProfile As ProjectInfoHelper.ProjectInfo2) As Object
            Dim i, LastIndex_GroundSurface, LastIndex_Boring, LastIndex_Wall, iStart, iZ, ii As Integer
            LastIndex_GroundSurface = myBoring.LeftSurface.GetUpperBound(0)
            LastIndex_Boring = myBoring.RightSurface.GetUpperBound(0)
            If AddXEndedLine = True Then iStart = 1
            ReDim Y(LastIndex_GroundSurface + iStart)
            ReDim Z(LastIndex_GroundSurface + iStart)

            If AddXEndedLine = True Then
                ' The project limits for the end points come from mySoilProfile rather than from
                ' project info.
                Y(0) = mySoilProfile.Left - 0.05 * (mySoilProfile.Right - mySoilProfile.Left)
                Z(0) = myBoring.LeftSurface(0).Y
            End If

            For i = iStart To LastIndex_GroundSurface + iStart
                Y(i) = myBoring.LeftSurface(i - iStart).X
                Z(i) = myBoring.LeftSurface(i - iStart).Y
            Next
            LastIndex_Wall = LastIndex_GroundSurface + iStart
            If Wall.WallType() <> eWallType.NoWallOpenCut Then

                If Wall.Top > Z(LastIndex_Wall) Then
                    LastIndex_Wall += 1
                    ReDim Preserve Y(LastIndex_Wall)
                    ReDim Preserve Z(LastIndex_Wall)
                    Y(LastIndex_Wall) = Wall.X
                    Z(LastIndex_Wall) = Wall.Top
                End If
                ' Here the second top point depends only on the heights: it is added for any wall
                ' type other than open cut, with no check for an inclined wall.
                If Wall.Top > myBoring.RightSurface(0).Y Then
                    LastIndex_Wall += 1
                    ReDim Preserve Y(LastIndex_Wall)
                    ReDim Preserve Z(LastIndex_Wall)
                    Y(LastIndex_Wall) = myBoring.RightSurface(0).X
                    Z(LastIndex_Wall) = Wall.Top
                End If

            End If

            iZ = LastIndex_Wall + 1
            LastIndex_Wall += 1 + LastIndex_Boring

            ReDim Preserve Y(LastIndex_Wall)
            ReDim Preserve Z(LastIndex_Wall)

            For i = 0 To LastIndex_Boring
                ii = iZ + i
                Y(ii) = myBoring.RightSurface(i).X
                Z(ii) = myBoring.RightSurface(i).Y
            Next
            If AddXEndedLine = True Then
                LastIndex_Wall += 1
                ReDim Preserve Y(LastIndex_Wall)
                ReDim Preserve Z(LastIndex_Wall)
                ii = LastIndex_Wall
                Y(ii) = mySoilProfile.Right + 0.05 * (mySoilProfile.Right - mySoilProfile.Left)
                Z(ii) = Z(ii - 1)
            End If


        End Function

        ''' <summary>
        ''' Used to get the factor of Sigma_Y for Qy=Ky*(Sigma_y+U_Line+Us+P)
        ''' </summary>
        Public Sub Qy_Slice(ByVal SegmentNumber As Integer, ByVal X As Double, ByVal Y_Distance As Double,
                            ByRef mySlope As SlopeAnalysis, ByRef mySlopeSettings As SlopeSearchSettings,
                            ByRef myData As SummaryTableBuilder.DesignSection, ByRef mySoilLayer As SoilCodeDefaults.SoilCodeSet, ByRef mySliceNumber As Integer, ByRef SlideRad As Integer, ByRef SurchargeOnSurfaceWithinCrack As Boolean,
                            ByRef pLoad As Double, ByRef Is_PassiveSlope As Boolean, ByRef tmpSlicePointB As SlipPoint, ByRef myOptimization As CountryLookup.ProjectModel)

            ' F_LP of the layer's first case is the value handed to the building-footing and
            ' base-slab routines below.
            Dim myWater_Bottom As Double = mySoilLayer.Cases(0).F_LV
            Dim myWater_Pore As Double = mySoilLayer.Cases(0).F_LP

            ' Line loads and strip loads are applied every time. Everything below depends on
            ' trains being present or on L3D_Type being above 0.
            Qy_LineLoads(SegmentNumber, mySlope, myData, mySoilLayer, SlideRad, mySliceNumber, SurchargeOnSurfaceWithinCrack, pLoad, Is_PassiveSlope, tmpSlicePointB, myOptimization)
            Qy_StripLoads(SegmentNumber, mySlope, myData, mySoilLayer, SlideRad, mySliceNumber, SurchargeOnSurfaceWithinCrack, pLoad, Is_PassiveSlope, tmpSlicePointB, myOptimization)


            If myData.Trains.Count > 0 Then

                ' Embankment strips and train-only strips are merged into one list so that a
                ' single Qy_StripLoads call handles both. A new list is created only when the
                ' embankment call returned Nothing.
                Dim lStrips_Trains, lStrips_Commercial As List(Of SurchargeCalculations.Surcharge)

                lStrips_Trains = TrainTrackLoadModule.TrainLoadCalculator.ReturnSurchargeLoadsEmbankments(myData.Trains, SegmentNumber, myData, 0, 0)

                lStrips_Commercial = TrainTrackLoadModule.TrainLoadCalculator.returnSurchargeLoadsForTrainsOnly(myData.Trains, SegmentNumber, myData, 0, 0, myOptimization)

                If lStrips_Commercial IsNot Nothing Then
                    If lStrips_Trains Is Nothing Then lStrips_Trains = New List(Of SurchargeCalculations.Surcharge)
                    lStrips_Trains.AddRange(lStrips_Commercial)
                End If

                If lStrips_Trains IsNot Nothing AndAlso lStrips_Trains.Count > 0 Then
                    ' The input are correct so proceed with Trains
                    Qy_StripLoads(SegmentNumber, mySlope, myData, mySoilLayer, SlideRad, mySliceNumber, SurchargeOnSurfaceWithinCrack, pLoad, Is_PassiveSlope, tmpSlicePointB, myOptimization, lStrips_Trains)
                End If

            End If


            ' Footings, like every load group in the next block, count only when L3D_Type is above
            ' 0.
            If mySlopeSettings.L3D_Type > 0 Then

                Qy_footings(SegmentNumber, mySlope, myData, myOptimization.Footings, X, Y_Distance, True, mySliceNumber, mySoilLayer, SlideRad, SurchargeOnSurfaceWithinCrack, pLoad, Is_PassiveSlope, tmpSlicePointB, myOptimization)


            End If

            If mySlopeSettings.L3D_Type > 0 Then
                'Building footings
                If myOptimization.FoundationElements IsNot Nothing Then
                    Dim i, BuildFootIndex As Integer
                    ' Each load group below runs in its own Try, so an exception stops the rest of
                    ' that group but not the groups that follow.
                    Try
                        For i = 0 To myOptimization.FoundationElements.Count - 1

                            ' The stage index is clamped to the last IsActive entry, and that
                            ' clamped index, not SegmentNumber, is what the building routines
                            ' receive.
                            BuildFootIndex = Math.Min(SegmentNumber, myOptimization.FoundationElements(i).IsActive.GetUpperBound(0))

                            If myOptimization.FoundationElements(i).IsActive(BuildFootIndex) Then
                                ' An element with a base slab is applied as a uniform area
                                ' surcharge over its BaseArea instead of as individual footings.
                                If myOptimization.FoundationElements(i).UseBaseSlab = False Then
                                    Qy_Buildingfootings(BuildFootIndex, mySlope, myData, myOptimization.FoundationElements(i).Foot, X, Y_Distance, True, myWater_Pore, myOptimization)
                                Else
                                    Qy_UniformAreaSurcharge(BuildFootIndex, myOptimization.FoundationElements(i).BaseArea, mySlope, myWater_Pore, X, Y_Distance)
                                End If

                            End If

                        Next
                    Catch ex As Exception

                    End Try

                End If

                If myOptimization.PointLoads IsNot Nothing Then

                    Dim j As Integer
                    Dim sFlag_LoadFactor As String
                    Dim msLoadFactor As Double
                    Try
                        For j = 0 To myOptimization.PointLoads.GetUpperBound(0)
                            sFlag_LoadFactor = ""
                            ' sFlag_LoadFactor is reset before each call so that no flag carries
                            ' over from the previous load. The factor returned scales that load in
                            ' Qy_PointLoad.
                            msLoadFactor = LoadFactorSlope_PointLoad(SegmentNumber, myOptimization.PointLoads(j), j, myData, Is_PassiveSlope, mySoilLayer, SlideRad, sFlag_LoadFactor, mySliceNumber, SurchargeOnSurfaceWithinCrack, pLoad, tmpSlicePointB.X)
                            Qy_PointLoad(SegmentNumber, myOptimization.PointLoads(j), mySlope, myData, msLoadFactor, X, Y_Distance, myOptimization)
                        Next
                    Catch ex As Exception

                    End Try

                End If

                If myOptimization.Vehicles IsNot Nothing Then

                    Dim j As Integer
                    Dim sFlag_LoadFactor As String
                    Dim msLoadFactor As Double
                    Try
                        For j = 0 To myOptimization.Vehicles.GetUpperBound(0)
                            sFlag_LoadFactor = ""
                            ' Vehicles follow the same pattern, each with its own load factor
                            ' passed on to Qy_Vehicle.
                            msLoadFactor = LoadFactorSlope_Vehicle(SegmentNumber, myOptimization.Vehicles(j), j, myData, Is_PassiveSlope, mySoilLayer, SlideRad, sFlag_LoadFactor, mySliceNumber, SurchargeOnSurfaceWithinCrack, pLoad, tmpSlicePointB.X)
                            Qy_Vehicle(SegmentNumber, myOptimization.Vehicles(j), mySlope, myData, msLoadFactor, X, Y_Distance, myOptimization)
                        Next
                    Catch ex As Exception

                    End Try

                End If

                If myOptimization.UniformSurcharges IsNot Nothing Then

                    Dim j As Integer
                    Dim sFlag_LoadFactor As String
                    Dim msLoadFactor As Double
                    Try
                        For j = 0 To myOptimization.UniformSurcharges.Count - 1
                            sFlag_LoadFactor = ""
                            ' Each uniform surcharge is scaled by its own factor in
                            ' Qy_UniformAreaSurcharge, which takes no pore-water value, unlike the
                            ' base-slab call above.
                            msLoadFactor = LoadFactorSlope_UniformAreaSurcharge(SegmentNumber, myOptimization.UniformSurcharges(j), j, myData, Is_PassiveSlope, mySoilLayer, SlideRad, sFlag_LoadFactor, mySliceNumber, SurchargeOnSurfaceWithinCrack, pLoad, tmpSlicePointB.X)
                            Qy_UniformAreaSurcharge(SegmentNumber, myOptimization.UniformSurcharges(j), mySlope, msLoadFactor, X, Y_Distance)
                        Next
                    Catch ex As Exception

                    End Try

                End If
            End If

        End Sub
#End Region

#Region "Line Loads"

        ''' <summary>
        ''' Applies each line load that is active in the stage. A load factor is computed from the
        ''' slice context and the slip point tmpSlicePointB, and then Qy_LineLoad adds the load with
        ''' that factor. An exception on any load ends the loop for all the loads after it.
        ''' </summary>
        Public Sub Qy_LineLoads(ByRef SegmentNumber As Integer, ByRef mySlope As SlopeAnalysis,
                                ByRef myData As SummaryTableBuilder.DesignSection, ByRef mySoilLayer As SoilCodeDefaults.SoilCodeSet, ByRef SlideRad As Integer, ByRef mySliceNumber As Integer, ByRef SurchargeOnSurfaceWithinCrack As Boolean,
                                ByRef pLoad As Double, ByRef Is_PassiveSlope As Boolean, ByRef tmpSlicePointB As SlipPoint, ByRef myOptimization As CountryLookup.ProjectModel)

            If myData.LineLoads.Count = 0 Then Exit Sub
            Dim j As Integer
            Dim msLoadFactor As Double
            Dim sFlag_LoadFactor As String
            Try
                Dim myWater_Bottom As Double = mySoilLayer.Cases(0).F_LV

                For j = 0 To myData.LineLoads.Count - 1
                    ' IsActive is indexed by SegmentNumber directly, without the clamping used for
                    ' foundation elements.
                    If myData.LineLoads(j).IsActive(SegmentNumber) Then
                        sFlag_LoadFactor = ""
                        msLoadFactor = LoadFactorSlope_LineLoad(SegmentNumber, myData.LineLoads(j), j, myData, Is_PassiveSlope, mySoilLayer, SlideRad, sFlag_LoadFactor, mySliceNumber, SurchargeOnSurfaceWithinCrack, pLoad, tmpSlicePointB.X, tmpSlicePointB.Y)
                        Qy_LineLoad(SegmentNumber, myData.LineLoads(j), myData, mySlope, msLoadFactor, myOptimization)

                    End If
                Next
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' This overload works on an explicit list. The j passed to LoadFactorSlope_LineLoad is the
        ''' index within aLineLoad, not within myData.LineLoads.
        ''' </summary>
        Public Sub Qy_LineLoads(ByRef SegmentNumber As Integer, ByRef mySlope As SlopeAnalysis,
                        ByRef myData As SummaryTableBuilder.DesignSection, ByRef mySoilLayer As SoilCodeDefaults.SoilCodeSet, ByRef SlideRad As Integer, ByRef mySliceNumber As Integer, ByRef SurchargeOnSurfaceWithinCrack As Boolean,
                        ByRef pLoad As Double, ByRef Is_PassiveSlope As Boolean, ByRef tmpSlicePointB As SlipPoint, ByRef myOptimization As CountryLookup.ProjectModel, ByRef aLineLoad As List(Of LineLoads.LineLoad))

            If aLineLoad.Count = 0 Then Exit Sub
            Dim j As Integer
            Dim msLoadFactor As Double
            Dim sFlag_LoadFactor As String
            Try
                Dim myWater_Bottom As Double = mySoilLayer.Cases(0).F_LV

                For j = 0 To aLineLoad.Count - 1
                    If aLineLoad(j).IsActive(SegmentNumber) Then
                        sFlag_LoadFactor = ""
                        msLoadFactor = LoadFactorSlope_LineLoad(SegmentNumber, aLineLoad(j), j, myData, Is_PassiveSlope, mySoilLayer, SlideRad, sFlag_LoadFactor, mySliceNumber, SurchargeOnSurfaceWithinCrack, pLoad, tmpSlicePointB.X, tmpSlicePointB.Y)
                        Qy_LineLoad(SegmentNumber, aLineLoad(j), myData, mySlope, msLoadFactor, myOptimization)

                    End If
                Next
            Catch ex As Exception

            End Try

        End Sub

#End Region

    End Class

    ' WallDesign.Wall.WallType of a section with no wall (an open cut), the type the slope search skips
    ' when it clears ground points inside walls.
    Public Enum eWallType
        ''' <summary>
        ''' Any wall type other than this member makes both ground-profile builders consider adding
        ''' wall top points.
        ''' </summary>
        NoWallOpenCut = 18
    End Enum
End Module
