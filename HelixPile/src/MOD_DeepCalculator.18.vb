' Spreads vertical surface loads over a wall's elevation grid. A strip surcharge is projected
' along inclined rays from its edges to the vertical at x. A level, uniform strip on horizontal
' ground adds a constant value over the band that DetermineSurchargeProjections finds. Any other
' strip goes to IntegrateStripSurchargeDistributionOneDIR, which adds linearly varying pieces
' through the two-value ApplyToSV overload. EL is read top-down, with EL(0) highest and EL(UBE)
' lowest, and the SV arrays are only added to. Line loads add a triangular pressure band straight
' to the wall solver's SurchargeK and SurchargeL, and LineLoad_TrigPressSpring gives the value at
' each node.
Partial Module MOD_DeepCalculator

    Partial Public Class DeepCalculatorSimple

        ''' <summary>
        ''' The ray angle is THETAxRad1 unless OptConsiderSoilPHI is nonzero and a point 0.1 below
        ''' the near edge lies under the ground surface. In that case it becomes 45 degrees plus
        ''' half the friction angle of the soil at that point.
        ''' </summary>
        Public Shared Sub StripSurcharge_ApplyToVerticalOneDirection(ByRef S1 As SurchargeCalculations.Surcharge, ByRef MyN As Integer, ByRef x As Double, ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef XlimL As Double, ByRef XlimR As Double, ByRef THETAxRad1 As Double, ByRef EL() As Double, ByRef SVLI() As Double, ByRef SVLJ() As Double, ByRef SVRI() As Double, ByRef SVRJ() As Double, ByRef LF As Double, ByRef OptConsiderSoilPHI As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef P3 As CountryLookup.ProjectModel)

            Dim i1, i2 As Integer
            Dim TTT As Double = THETAxRad1
            Dim M As Double = -System.Math.Tan(TTT)
            Dim zint(1) As Double
            Dim UBE As Integer
            Dim tempMYSIDE As Integer = 1
            UBE = EL.GetUpperBound(0)
            ' Side is set from end 1: when it is at or left of x the whole strip is treated as
            ' left of the vertical (-1), and the left arrays SVLI/SVLJ receive the load; otherwise
            ' the right arrays do.
            If S1.GetX(1) <= x Then tempMYSIDE = -1
            Dim ElY As Double
            Dim tempX As Double
            If OptConsiderSoilPHI <> 0.0# Then
                If tempMYSIDE <= 0 Then
                    ElY = ModMain.Y_SurfaceGeneral(MyN, S1.GetX(1), DS)
                    If S1.GetZ(1, MyN) - 0.1 < ElY Then
                        TTT = 45.0# * Math.PI / 180.0# + ModMain.SoilAt_XYZ(MyN, S1.GetX(1), S1.GetZ(1, MyN) - 0.1, DS, P3.Borings(DS.BoringIndex), P3.Sleeves, tempUserCode, True, DS.UseCustomLineMode, False, False, P3).FrictionAngle / 2.0#
                    End If
                Else
                    ElY = ModMain.Y_SurfaceGeneral(MyN, S1.GetX(0), DS)
                    If S1.GetZ(0, MyN) - 0.1 < ElY Then
                        TTT = 45.0# * Math.PI / 180.0# + ModMain.SoilAt_XYZ(MyN, S1.GetX(0), S1.GetZ(0, MyN) - 0.1, DS, P3.Borings(DS.BoringIndex), P3.Sleeves, tempUserCode, True, DS.UseCustomLineMode, False, False, P3).FrictionAngle / 2.0#
                    End If
                End If
            End If
            ' The shortcut needs equal elevations and equal stage loads at both ends, so the load
            ' is uniform. The strip must also be flagged as surface or have nonzero width.
            If (S1.IsSurface = True OrElse S1.GetX(0) <> S1.GetX(1)) AndAlso _
          S1.GetZ(0, MyN) = S1.GetZ(1, MyN) AndAlso S1.GetStageZ(0, MyN) = S1.GetStageZ(1, MyN) Then
                If tempMYSIDE <= 0 Then
                    ' tempX is where the ray from the near edge meets the vertical at x. With the
                    ' edge at x=2, z=10, x=0 and 45 degrees, M is -1 and tempX = 10 - 2 = 8; a
                    ' value below EL(UBE) means the load never reaches the grid.
                    tempX = S1.GetZ(1, MyN) + M * (x - S1.GetX(1))
                Else : tempX = S1.GetZ(0, MyN) - M * (x - S1.GetX(0))
                End If
                If tempX < EL(UBE) Then Exit Sub
                ' Uniform loads on sloping or broken ground still fall through to the
                ' point-by-point integration below.
                If StageSurfacePointsAreHorizontal(ST.LeftSurface, S1.GetX(0), S1.GetX(1), S1.GetZ(0, MyN)) = True Then
                    DetermineSurchargeProjections(S1, MyN, x, TTT, XlimL, XlimR, zint, EL, i1, i2)
                    If tempMYSIDE <= 0 Then
                        ApplyToSV(i1, i2, SVLI, SVLJ, S1.GetStageZ(0, MyN) * LF)

                    Else : ApplyToSV(i1, i2, SVRI, SVRJ, S1.GetStageZ(0, MyN) * LF)
                    End If
                    ' Leaving here keeps the integration from adding the same load a second time.
                    Exit Sub
                End If
            End If
            If tempMYSIDE <= 0 Then
                IntegrateStripSurchargeDistributionOneDIR(S1, MyN, x, XlimL, XlimR, TTT, ST, DS, EL, SVLI, SVLJ, tempMYSIDE, LF)
            Else : IntegrateStripSurchargeDistributionOneDIR(S1, MyN, x, XlimL, XlimR, TTT, ST, DS, EL, SVRI, SVRJ, tempMYSIDE, LF)
            End If

        End Sub

        ''' <summary>
        ''' Zint(0) is the elevation reached by the near edge's ray and Zint(1) that of the far
        ''' edge. Both are turned into grid indices i1 and i2. For edges at x=2 and 5, z=10, x=0 and
        ''' 45 degrees, Zint is 8 and 5. If Zint(0) is not above EL(UBE), i1 and i2 keep whatever
        ''' the caller passed in.
        ''' </summary>
        Private Shared Sub DetermineSurchargeProjections(ByRef S1 As SurchargeCalculations.Surcharge, ByRef MyN As Integer, ByRef x As Double, ByRef THETAxRad As Double, ByRef XlimL As Double, ByRef XlimR As Double, ByRef Zint() As Double, ByRef EL() As Double, ByRef i1 As Integer, ByRef i2 As Integer)

            Dim M As Double = -System.Math.Tan(THETAxRad)
            Dim UBE As Integer
            UBE = EL.GetUpperBound(0)
            If S1.GetX(1) <= x Then
                Zint(0) = S1.GetZ(1, MyN) + M * (x - S1.GetX(1))
                Zint(1) = S1.GetZ(0, MyN) + M * (x - S1.GetX(0))
                ' When the far edge lies past the limit, the band is carried down to the bottom of
                ' the grid.
                If S1.GetX(0) <= XlimL Then Zint(1) = EL(UBE) ' only if the surcharge drops down lower than the extraction point
            Else : Zint(0) = S1.GetZ(0, MyN) - M * (x - S1.GetX(0)) ' side B  should be lower than side C (may/may not be the case)
                Zint(1) = S1.GetZ(1, MyN) - M * (x - S1.GetX(1))
                If S1.GetX(1) >= XlimR Then Zint(1) = EL(UBE)
            End If
            If Zint(0) > EL(UBE) Then '        get EL level first higher than Zint() levels  ... answer is i1 & i2
                ' Elevations above the top of the grid clamp to node 0, and those at or below the
                ' bottom clamp to UBE.
                If Zint(0) >= EL(0) Then i1 = 0 Else i1 = Find_iAtEL(EL, Zint(0))
                If Zint(1) <= EL(UBE) Then i2 = UBE Else i2 = Find_iAtEL(EL, Zint(1))
            End If

        End Sub

        ''' <summary>
        ''' Node i1 gets q only in SVJ, node i2 only in SVI, and the nodes between get it in both.
        ''' For i1=2 and i2=4 that is SVJ(2), SVI(3), SVJ(3), SVI(4). When i1 = i2, that node gets q
        ''' once in each array.
        ''' </summary>
        Public Shared Sub ApplyToSV(ByRef i1 As Integer, ByRef i2 As Integer, ByRef SVI() As Double, ByRef SVJ() As Double, ByRef q As Double)

            SVJ(i1) += q
            For i = i1 + 1 To i2 - 1
                SVI(i) += q
                SVJ(i) += q
            Next
            SVI(i2) += q

        End Sub

        ''' <summary>
        ''' Interpolates linearly in elevation from q1 at EL(i1) to q2 at EL(i2). With q1=10 at EL 8
        ''' and q2=20 at EL 4, a node at EL 6 gets 15. EL(i2) must differ from EL(i1), and every
        ''' caller here passes i1 &lt; i2.
        ''' </summary>
        Public Shared Sub ApplyToSV(ByRef i1 As Integer, ByRef i2 As Integer, ByRef SVI() As Double, ByRef SVJ() As Double, ByRef q1 As Double, ByRef q2 As Double, ByRef EL() As Double)

            SVJ(i1) += q1
            Dim Slope As Double = 0.0#
            Slope = (q2 - q1) / (EL(i2) - EL(i1))

            For i = i1 + 1 To i2 - 1
                SVI(i) += (q1 + Slope * (EL(i) - EL(i1)))
                SVJ(i) += (q1 + Slope * (EL(i) - EL(i1)))
            Next
            SVI(i2) += q2
        End Sub

        ''' <summary>
        ''' Builds the ground path under the strip, then projects each path point down to the
        ''' vertical at x along the ray. The load value at each point is tied to the elevation it
        ''' reaches, and ApplyToSV fills the grid between successive projections. The filling runs
        ''' from the bottom (tempJindex) upward, so each new piece must land strictly above the
        ''' last.
        ''' </summary>
        Public Shared Function IntegrateStripSurchargeDistributionOneDIR(ByRef S1 As SurchargeCalculations.Surcharge, ByRef MyN As Integer, ByRef x As Double, ByRef xLimL As Double, ByRef xLimR As Double, ByRef THETArad As Double, ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef EL() As Double, ByRef SVI() As Double, ByRef SVJ() As Double, ByRef MySide As Integer, ByRef LF As Double) As Double
            Dim xInt(1) As Double
            Dim zInt(1) As Double
            xInt(0) = S1.GetX(0)
            zInt(0) = S1.GetZ(0, MyN)
            xInt(1) = S1.GetX(1)
            zInt(1) = S1.GetZ(1, MyN)
            ' The path starts as the two ends and gets the stage surface points between them. The
            ' loops below therefore use the path's upper bound rather than 1.
            InsertStageSurfacePoints(xInt, zInt, ST, S1.GetX(0), S1.GetX(1), S1.GetZ(0, MyN), S1.GetZ(1, MyN))

            Dim VisibleDistributionSlope As Double
            ' A zero-width strip adds nothing.
            If S1.GetX(0) <> S1.GetX(1) Then
                ' Factored load change per unit of horizontal distance. Stage loads of 10 and 20
                ' over x from 0 to 5 with LF 1 give 2.
                VisibleDistributionSlope = LF * (S1.GetStageZ(1, MyN) - S1.GetStageZ(0, MyN)) / (S1.GetX(1) - S1.GetX(0))
                Dim UnitSystem As Integer = DS.ProjectInfo.UnitSystem
                Dim UBE As Integer = EL.GetUpperBound(0)
                Dim M As Double = -System.Math.Tan(THETArad)
                Dim tempxintJ As Double
                Dim tempzintJ As Double
                Dim tempxintI As Double
                Dim tempzintI As Double
                Dim tempKindex As Integer
                Dim tempJindex As Integer
                Dim i1, i2 As Integer

                Dim sidePointIndex, firstIndex As Integer
                Dim xVertical, zVertical As Double
                Dim NODE3A As New NodeTools.Node(False)
                Dim Vpath() As GraphDrawing2.DataPoint
                Dim SI As List(Of NodeTools.Node)
                Dim iP As Integer
                ' Left side: point 0 is farthest from x and projects deepest, so the walk goes
                ' toward higher indices.
                If MySide <= 0 Then
                    i2 = xInt.GetUpperBound(0)
                    ' A ray is cast back up from the bottom of the grid at x. If it meets the path
                    ' at xVertical, the load there is pinned to node UBE, and the walk starts from
                    ' the path point after it.
                    If GeometryHelpers.Path_Vector_Intesect(xInt, zInt, xVertical, zVertical, -THETArad, x, EL(UBE)) Then
                        firstIndex = 0
                        For i = 0 To i2
                            If xInt(i) >= xVertical Then
                                firstIndex = i + 1
                                Exit For
                            End If
                        Next
                        tempJindex = UBE
                        tempzintJ = EL(UBE)
                        tempxintJ = S1.GetStageZ(0, MyN) * LF + (xVertical - S1.GetX(0)) * VisibleDistributionSlope
                        sidePointIndex = firstIndex
                        tempzintI = zInt(sidePointIndex) + M * (x - S1.GetX(sidePointIndex))
                        tempxintI = S1.GetStageZ(0, MyN) * LF + (xInt(sidePointIndex) - S1.GetX(0)) * VisibleDistributionSlope
                        tempKindex = Find_iAtEL(EL, tempzintI)
                        ' Only a projection strictly above the current lower node forms a segment
                        ' of positive height. This also keeps the division in ApplyToSV away from
                        ' zero.
                        If tempKindex >= 0 And tempKindex < tempJindex Then
                            ApplyToSV(tempKindex, tempJindex, SVI, SVJ, tempxintI, tempxintJ, EL)
                            i1 = sidePointIndex
                            tempJindex = tempKindex
                            tempzintJ = tempzintI
                            tempxintJ = tempxintI
                        End If
                    Else : sidePointIndex = 0
                        tempzintJ = zInt(sidePointIndex) + M * (x - S1.GetX(sidePointIndex))
                        tempJindex = Find_iAtEL(EL, tempzintJ)
                        i1 = 0
                        tempxintJ = S1.GetStageZ(0, MyN) * LF
                        ' If the far end's projection gives no usable index, the bottom node is
                        ' tied to the load interpolated at the x where the inverted ray meets the
                        ' path. If there is no such point, tempJindex stays negative and no later
                        ' segment passes the test.
                        If tempJindex < 0 Then
                            NODE3A.X = x
                            NODE3A.Y = EL(UBE)
                            NODE3A.Z = EL(UBE)
                            ReDim Vpath(xInt.GetUpperBound(0))
                            For i = 0 To i2
                                Vpath(i).X = xInt(i)
                                Vpath(i).Y = zInt(i)
                            Next
                            SI = GeometryHelpers.VectorSurfaceLineIntersect(NODE3A, Math.PI - THETArad, Vpath, False)
                            If SI.Count > 0 Then
                                tempJindex = UBE
                                tempxintJ = S1.GetStageZ(0, MyN) * LF + LF * (S1.GetStageZ(1, MyN) - S1.GetStageZ(0, MyN)) * (SI(0).X - S1.GetX(0)) / (S1.GetX(1) - S1.GetX(0))
                            End If

                        End If

                    End If
                    ' Each step projects the next point toward the wall and adds the segment
                    ' between it and the previous lower end. That point then becomes the new lower
                    ' end.
                    If i1 < i2 Then
                        For iP = i1 To i2 - 1
                            sidePointIndex = iP + 1
                            tempzintI = zInt(sidePointIndex) + M * (x - xInt(sidePointIndex))
                            tempxintI = S1.GetStageZ(0, MyN) * LF + (xInt(sidePointIndex) - S1.GetX(0)) * VisibleDistributionSlope
                            tempKindex = Find_iAtEL(EL, tempzintI)
                            If tempKindex >= 0 And tempKindex < tempJindex Then
                                ApplyToSV(tempKindex, tempJindex, SVI, SVJ, tempxintI, tempxintJ, EL)
                                tempJindex = tempKindex
                                tempzintJ = tempzintI
                                tempxintJ = tempxintI
                            End If
                        Next

                    End If

                Else
                    ' Right side mirrors the left. Point 1 is the far end, the ray term changes
                    ' sign, and the walk goes down in index toward 0.
                    i2 = xInt.GetUpperBound(0)
                    If GeometryHelpers.Path_Vector_Intesect(xInt, zInt, xVertical, zVertical, -THETArad, x, EL(UBE)) Then
                        firstIndex = 0
                        For i = 0 To i2
                            If xInt(i) >= xVertical Then
                                firstIndex = i + 1
                                Exit For
                            End If
                        Next
                        tempJindex = firstIndex
                        tempzintJ = EL(UBE)
                        tempxintJ = S1.GetStageZ(0, MyN) * LF + (xVertical - S1.GetX(0)) * VisibleDistributionSlope
                        sidePointIndex = firstIndex - 1
                        tempzintI = zInt(sidePointIndex) - M * (x - S1.GetX(sidePointIndex))
                        tempxintI = S1.GetStageZ(0, MyN) * LF + (xInt(sidePointIndex) - S1.GetX(0)) * VisibleDistributionSlope
                        tempKindex = Find_iAtEL(EL, tempzintI)
                        If tempKindex >= 0 And tempKindex < tempJindex Then
                            ApplyToSV(tempKindex, tempJindex, SVI, SVJ, tempxintI, tempxintJ, EL)
                            i1 = sidePointIndex
                            tempJindex = tempKindex
                            tempzintJ = tempzintJ
                            tempxintJ = tempxintI
                        End If
                    Else
                        ' With no hit, the walk starts at point 1, the far end on this side.
                        sidePointIndex = 1
                        tempzintJ = zInt(sidePointIndex) - M * (x - S1.GetX(sidePointIndex))
                        tempJindex = Find_iAtEL(EL, tempzintJ)
                        i1 = 1
                        tempxintJ = S1.GetStageZ(1, MyN)
                        If tempJindex < 0 Then
                            NODE3A.X = x
                            NODE3A.Y = EL(UBE)
                            NODE3A.Z = EL(UBE)
                            ReDim Vpath(xInt.GetUpperBound(0))
                            For i = 0 To i2
                                Vpath(i).X = xInt(i)
                                Vpath(i).Y = zInt(i)
                            Next
                            ' The search ray uses THETArad directly with the opposite direction
                            ' flag.
                            SI = GeometryHelpers.VectorSurfaceLineIntersect(NODE3A, THETArad, Vpath, True)
                            If SI.Count > 0 Then
                                tempJindex = UBE
                                tempxintJ = S1.GetStageZ(0, MyN) * LF + LF * (S1.GetStageZ(1, MyN) - S1.GetStageZ(0, MyN)) * (SI(0).X - S1.GetX(0)) / (S1.GetX(1) - S1.GetX(0))
                            End If
                        End If
                    End If
                    ' Walks down to point 0, adding a segment each time a projection lands above
                    ' the current lower node.
                    If i1 > 0 Then
                        For iP = i1 To 1 Step -1
                            sidePointIndex = iP - 1
                            tempzintI = zInt(sidePointIndex) - M * (x - S1.GetX(sidePointIndex))
                            tempKindex = Find_iAtEL(EL, tempzintI)
                            tempxintI = S1.GetStageZ(0, MyN) * LF + (xInt(sidePointIndex) - S1.GetX(0)) * VisibleDistributionSlope
                            If tempKindex >= 0 And tempKindex < tempJindex Then
                                ApplyToSV(tempKindex, tempJindex, SVI, SVJ, tempxintI, tempxintJ, EL)
                                i1 = sidePointIndex
                                tempJindex = tempKindex
                                tempzintJ = tempzintJ
                                tempxintJ = tempxintI
                            End If
                        Next

                    End If
                End If

            End If

        End Function

#Region "Line Loads - Vertical"

        ''' <summary>
        ''' Adds a line load to the wall as a triangular pressure band. The band lies between two
        ''' rays from the load that cross the wall's x, and it is clipped by the ground surface and
        ''' the active wall bottom. Each node in the band gets the factored pressure from
        ''' LineLoad_TrigPressSpring for both spring sets.
        ''' </summary>
        Public Shared Sub LineLoad_ApplyToWallWithTriangularDistribution(ByRef L As LineLoads.LineLoad, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByVal THETAdegV As Double, ByRef MyLF As Double, ByRef OptConsiderSoilPHI As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyWi As MOD_WallResults.WallInstance, ByRef P3 As CountryLookup.ProjectModel)

            ' THETArad holds radians, 90 minus STRIP_BETA converted. When soil friction is used it
            ' is replaced by FR of the soil 0.01 below the load.
            Dim THETArad As Double = (90.0 - DS.Stages(0).STRIP_BETA) * Math.PI / 180.0#
            Dim TRIG As Double = 1.0#
            Dim tempELw As Double
            Dim tempELv As Double

            Dim M1, M2 As Double
            If OptConsiderSoilPHI <> 0.0# Then
                THETArad = ModMain.SoilAt_XYZ(MyN, L.XPosition, L.ZPositions(MyN) - 0.01, DS, P3.Borings(DS.BoringIndex), P3.Sleeves, tempUserCode, True, DS.UseCustomLineMode, False, False, P3).FrictionAngle
            End If
            M1 = -System.Math.Tan(THETArad)
            ' The pressure band lies between two rays from the load: the upper at THETArad, the
            ' lower at 45 degrees plus half of it. With THETArad = 30 degrees and the load 2 from
            ' the wall, the band runs from 1.15 to 3.46 below the load elevation.
            M2 = -System.Math.Tan(Math.PI / 4 + (THETArad / 2.0#))

            ' A load left of the wall uses the active springs with a positive sign, and one to the
            ' right uses the passive springs with a negative sign. A load exactly at the wall's x
            ' adds nothing.
            If L.XPosition < MyW.RES.x Then
                tempELw = L.ZPositions(MyN) + M1 * (MyW.RES.x - L.XPosition)
                tempELv = L.ZPositions(MyN) + M2 * (MyW.RES.x - L.XPosition)
                TRIG = -1.0#
            ElseIf L.XPosition > MyW.RES.x Then
                tempELw = L.ZPositions(MyN) - M1 * (MyW.RES.x - L.XPosition)
                tempELv = L.ZPositions(MyN) - M2 * (MyW.RES.x - L.XPosition)
                TRIG = 1.0#
            Else
                Exit Sub

            End If

            ' If even the upper ray reaches the wall below the active bottom, the load does not
            ' act on the wall.
            If tempELw <= ST.WallBottomActive Then Return


            Dim ZSurf As Double = ModMain.Y_Surface(MyW.XCoordinate(), ST)
            ' The span is measured before clipping. When the surface cuts the band, the whole band
            ' slides down under the surface, so its height is kept.
            Dim SPANO As Double = tempELw - tempELv
            tempELw = Math.Min(tempELw, ZSurf)
            If tempELv >= tempELw Then tempELv = tempELw - SPANO
            ' A zero or inverted span would divide by zero in the pressure formula.
            If SPANO <= 0.0# Then Exit Sub

            Dim j1 As Integer
            Dim j2, jj As Integer
            Dim Zmid As Double
            j1 = Find_iAtEL(MyW, tempELw)
            ' The lower index is taken at the band bottom, or at the active wall bottom if the
            ' band extends below it.
            If tempELv >= ST.WallBottomActive Then
                j2 = Find_iAtEL(MyW, tempELv)
            Else : j2 = Find_iAtEL(MyW, ST.WallBottomActive)

            End If
            Zmid = 0.5 * (tempELw + tempELv)
            ' SurchargeK takes the A springs and SurchargeL the B springs of the same side.
            If TRIG < 0.0# Then
                For jj = j1 To j2 'pressure is applied in the uninterrupted length and only above surface
                    MyW.SurchargeK(jj, MyN) += -TRIG * MyLF * LineLoad_TrigPressSpring(L.PzLoads(MyN), tempELw, tempELv, MyW.RES.EL(jj), MyW.ActiveSpringsA(jj), MyN, MyW, ST)
                    MyW.SurchargeL(jj, MyN) += -TRIG * MyLF * LineLoad_TrigPressSpring(L.PzLoads(MyN), tempELw, tempELv, MyW.RES.EL(jj), MyW.ActiveSpringsB(jj), MyN, MyW, ST)
                Next
            Else
                For jj = j1 To j2 'pressure is applied in the uninterrupted length and only above surface
                    MyW.SurchargeK(jj, MyN) += -TRIG * MyLF * LineLoad_TrigPressSpring(L.PzLoads(MyN), tempELw, tempELv, MyW.RES.EL(jj), MyW.PassiveSpringsA(jj), MyN, MyW, ST)
                    MyW.SurchargeL(jj, MyN) += -TRIG * MyLF * LineLoad_TrigPressSpring(L.PzLoads(MyN), tempELw, tempELv, MyW.RES.EL(jj), MyW.PassiveSpringsB(jj), MyN, MyW, ST)
                Next

            End If
        End Sub
        ''' <summary>
        ''' Gives the pressure at MyEL in a triangle that is zero at Z1 and Z2 and peaks at their
        ''' midpoint. The peak is 2·P·sqrt(K)/(Z1−Z2), so the triangle's area is P·sqrt(K). For
        ''' P=10, K=0.25 and a band from 4 to 0, the peak is 2.5 at EL 2 and the value is 1.25 at EL
        ''' 3.
        ''' </summary>
        Private Shared Function LineLoad_TrigPressSpring(ByRef P As Double, ByRef Z1 As Double, ByRef Z2 As Double, ByRef MyEL As Double, ByRef SL As SoilMath.SoilData2, ByRef MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings) As Double
            If MyEL >= Z1 OrElse MyEL <= Z2 Then Return 0.0#
            Dim TempDeltaRad As Double = ST.Return_ActiveWallFrictionDeltaRAD(SL.Fr(MyN))
            Dim temp1, temp2 As Double
            ' Coulomb's coefficient is used when the stage gives a nonzero wall friction for this
            ' soil, and Rankine's otherwise.
            If TempDeltaRad <> 0.0# Then
                temp2 = MODsoils.Coulomb_Ka(SL.Fr(MyN), Math.PI / 2.0#, 0.0#, TempDeltaRad, True, True)
            Else : temp2 = MODsoils.Rankine_Ka(SL.Fr(MyN), True)
            End If
            temp1 = (2.0# * P * Math.Sqrt(temp2) / (Z1 - Z2))
            Dim Zav As Double
            Zav = (Z1 + Z2) * 0.5#
            If MyEL >= Zav Then
                Return 2.0# * (Z1 - MyEL) / (Z1 - Z2) * temp1
            Else : Return 2.0# * (MyEL - Z2) / (Z1 - Z2) * temp1
            End If

        End Function
#End Region

    End Class

End Module
