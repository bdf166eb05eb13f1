Option Strict Off
Option Explicit On

Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' General Routine for finding elastic vertical stress and multiplying with Ka
        ''' We Find X1 and X2 of the surcharge project up to the wall
        ''' </summary>
        ''' <param name="LoadPath"></param>
        ''' <param name="i"></param>
        ''' <param name="DistributeSUR"></param>
        ''' <param name="s2D"></param>
        Public Shared Sub StripSurcharge_ElasticToVerticalThenKa(ByRef LoadPath As SurchargeCalculations.Surcharge, ByRef i As Integer,
                                    ByRef DistributeSUR As WallAnalysis.WallSolver, ByRef Wall As StageListHelpers.StageSettings, ByRef SUR As Double,
                                    ByRef StageMethod As SummaryTableBuilder.DesignSection, ByRef BoreHoleI As BoringHelpers.Boring,
                                    ByRef BoreholeList As System.Collections.Generic.List(Of EarthPressure.SoilLayer2), ByRef GeomModel As SoilCodeDefaults.SoilCodeSet, ByRef s2D As CountryLookup.ProjectModel)
            ' A zero multiplier, an inactive stage or a load acting on the wall itself adds
            ' nothing here.
            If SUR = 0 Then Exit Sub
            If LoadPath.IsActive(i) = False Then Exit Sub
            If LoadPath.IsOnWall = True Then Exit Sub

            ' Projected geometry is written into LoadPath_m only, so LoadPath keeps the surface
            ' ends that the qZ rescaling below still reads.
            Dim LoadPath_m As SurchargeCalculations.Surcharge = New SurchargeCalculations.Surcharge
            LoadPath.Copy(LoadPath_m)

            Dim iLastWI As Integer = DistributeSUR.RES.EL.GetUpperBound(0)
            ' All arrays span the whole wall elevation grid. Only indices IQSl..IBottomWall are
            ' ever filled; the rest stay zero.
            Dim qs_ldL(iLastWI) As Double, qs_ldR(iLastWI) As Double
            Dim qs_ldL_Elast(iLastWI) As Double, qs_ldR_Elast(iLastWI) As Double
            Dim SOILprofileL As EarthPressure.SoilLayer2, SOILprofileR As EarthPressure.SoilLayer2
            Dim X1_qs As Double, X2_qs As Double, Z1_qs As Double, Z2_qs As Double
            Dim Width_qs As Double
            Dim LoadLeftOfWall As Boolean = False
            Dim S_zoneL As New GraphDrawing2.DataPoint

            SOILprofileL = UnitConversions.SoilAt_XYZ(i, LoadPath.GetX(0), LoadPath.GetZ(0, i), StageMethod, BoreHoleI, BoreholeList, GeomModel, True, StageMethod.UseCustomLineMode, False, False, s2D)
            SOILprofileR = UnitConversions.SoilAt_XYZ(i, LoadPath.GetX(1), LoadPath.GetZ(1, i), StageMethod, BoreHoleI, BoreholeList, GeomModel, True, StageMethod.UseCustomLineMode, False, False, s2D)
            If LoadPath.GetX(1) <= DistributeSUR.RES.x Then
                ' The right edge is projected to the wall along a line at 45° + φ/2 from
                ' horizontal, so it falls tan(45° + φ/2) per metre of offset. With φ = 30° and a 2
                ' m gap that is 2·1.732 ≈ 3.46 below the load. FrictionAngle is used in radians
                ' here.
                Z2_qs = LoadPath.GetZ(1, i) - Math.Tan(System.Math.PI / 4 + SOILprofileR.FrictionAngle / 2.0#) * (DistributeSUR.RES.x - LoadPath.GetX(1))
                X2_qs = DistributeSUR.RES.x
                ' The left edge is then traced down to that same elevation, giving the footprint
                ' X1..X2 of the spread strip at Z2.
                X1_qs = LoadPath.GetX(0) - (LoadPath.GetZ(0, i) - Z2_qs) / Math.Tan(System.Math.PI / 4 + SOILprofileL.FrictionAngle / 2.0#)
                Z1_qs = Z2_qs
                Width_qs = X2_qs - X1_qs
                LoadLeftOfWall = True
                S_zoneL.X = DistributeSUR.RES.x
            Else
                ' Mirror of the branch above for a load right of the wall. The left edge is
                ' projected to the wall and the right edge is traced out to the same elevation.
                Z1_qs = LoadPath.GetZ(0, i) - Math.Tan(System.Math.PI / 4 + SOILprofileL.FrictionAngle / 2.0#) * (LoadPath.GetX(0) - DistributeSUR.RES.x)
                X1_qs = DistributeSUR.RES.x
                X2_qs = LoadPath.GetX(1) + (LoadPath.GetZ(1, i) - Z1_qs) / Math.Tan(System.Math.PI / 4 + SOILprofileR.FrictionAngle / 2.0#)
                Z2_qs = Z1_qs
                Width_qs = X2_qs - X1_qs
                S_zoneL.X = DistributeSUR.RES.x
            End If


            ' Elevations decrease with depth. Nothing is added when the spread strip reaches the
            ' wall at or below the active wall bottom.
            If Z1_qs > Wall.WallBottomActive Then


                LoadPath_m.X1 = X1_qs : LoadPath_m.X2 = X2_qs
                LoadPath_m.Stages(i).Z1 = Z1_qs : LoadPath_m.Stages(i).Z2 = Z2_qs
                ' The projected intensity is scaled by original width over projected width so the
                ' resultant force stays the same. Example: 10 over a 3 m strip that spreads to 6 m
                ' at the wall gives 5.
                LoadPath_m.Stages(i).qZ1 = (LoadPath.GetStageZ(0, i) * (LoadPath.GetX(1) - LoadPath.GetX(0))) / Width_qs : LoadPath_m.Stages(i).qZ2 = (LoadPath.GetStageZ(1, i) * (LoadPath.GetX(1) - LoadPath.GetX(0))) / Width_qs

                Dim IQSl As Integer = WallDesign.Find_iAtEL(DistributeSUR, Z1_qs), IBottomWall As Integer = WallDesign.Find_iAtEL(DistributeSUR, Wall.WallBottomActive)

                LoadPath_m.IsSurface = True
                Dim SURZone As New StageListHelpers.StageSettings : ReDim SURZone.LeftSurface(2)
                SURZone.LeftSurface(0).X = Wall.LeftSurface(0).X
                SURZone.LeftSurface(1).X = Wall.LeftSurface(Wall.LeftSurface.GetUpperBound(0)).X
                ' SURZone is a level surface across the wall's left-surface x range. It is set at
                ' the higher of Z1_qs and the grid elevation at IQSl, plus a fixed offset.
                SURZone.LeftSurface(0).Y = Math.Max(Z1_qs, DistributeSUR.RES.EL(IQSl)) + BinaryResources.GetDouble(480) : SURZone.LeftSurface(1).Y = SURZone.LeftSurface(0).Y

                ' Loads left of the wall go into qs_ldL/qs_ldR, which Surcharge_ApplySVE_toQ adds
                ' through the active springs. Loads right of the wall go into the _Elast arrays,
                ' which it subtracts through the passive springs. The other pair stays all zero.
                If LoadLeftOfWall Then
                    For j As Integer = IQSl To IBottomWall
                        S_zoneL.Y = DistributeSUR.RES.EL(j)
                        qs_ldL(j) = SUR * SZ_StripLoad(LoadPath_m, i, S_zoneL, DistributeSUR.PressureAv(j), True, SURZone, DistributeSUR, s2D)
                        qs_ldR(j) = SUR * SZ_StripLoad(LoadPath_m, i, S_zoneL, DistributeSUR.PressureAu(j), True, SURZone, DistributeSUR, s2D)
                    Next
                    qs_ldR(IQSl) = 0.0#

                    Surcharge_ApplySVE_toQ(DistributeSUR, i, Wall, qs_ldL, qs_ldR, qs_ldL_Elast, qs_ldR_Elast, IQSl, IBottomWall)
                Else
                    For j As Integer = IQSl To IBottomWall
                        S_zoneL.Y = DistributeSUR.RES.EL(j)
                        qs_ldL_Elast(j) = SUR * SZ_StripLoad(LoadPath_m, i, S_zoneL, DistributeSUR.PressureAv(j), True, SURZone, DistributeSUR, s2D)
                        qs_ldR_Elast(j) = SUR * SZ_StripLoad(LoadPath_m, i, S_zoneL, DistributeSUR.PressureAu(j), True, SURZone, DistributeSUR, s2D)
                    Next
                    qs_ldR_Elast(IQSl) = 0.0#
                    Surcharge_ApplySVE_toQ(DistributeSUR, i, Wall, qs_ldL, qs_ldR, qs_ldL_Elast, qs_ldR_Elast, IQSl, IBottomWall)
                End If
            End If
        End Sub

        ''' <summary>
        ''' When 2D Stage surcharge is provided and LoadInputType = 1 = "Elastic to verical and then apply ka", each stage tracks the total Surcharge load that was applied
        '''   So the additional Ko load can then be applied later in the calculation process right before horizontal force equilibirum is calculated
        ''' </summary>
        ''' <param name="iLP"></param>
        ''' <param name="DistributeSUR"></param>
        ''' <param name="Wall"></param>
        ''' <param name="qs_ldL"></param>
        ''' <param name="qs_ldR"></param>
        ''' <param name="qs_ldL_Elast"></param>
        ''' <param name="qs_ldR_Elast"></param>
        ''' <param name="IQSl"></param>
        ''' <param name="IBottomWall"></param>
        ''' <remarks></remarks>
        Public Shared Sub Surcharge_ApplySVE_toQ(ByRef DistributeSUR As WallAnalysis.WallSolver, ByRef iLP As Integer, ByRef Wall As StageListHelpers.StageSettings, ByRef qs_ldL() As Double,
                                   ByRef qs_ldR() As Double, ByRef qs_ldL_Elast() As Double, ByRef qs_ldR_Elast() As Double, ByRef IQSl As Integer, ByRef IBottomWall As Integer)
            ' Results are added to SurchargeK/SurchargeL for stage iLP, so each call stacks on the
            ' earlier loads of that stage. Only rows IQSl..IBottomWall change. AnalysisMethod
            ' picks the routine: 1 uses the Ko one, the value read from resources uses the Ka/Ko
            ' one, and anything else uses Ka.
            If Wall.AnalysisMethod = 1 Then
                For j As Integer = IQSl To IBottomWall
                    DistributeSUR.SurchargeK(j, iLP) = DistributeSUR.SurchargeK(j, iLP) + SurchargeOnSpringFromKoSV(DistributeSUR.ActiveSpringsA(j), iLP, qs_ldR(j), DistributeSUR)
                    DistributeSUR.SurchargeL(j, iLP) = DistributeSUR.SurchargeL(j, iLP) + (SurchargeOnSpringFromKoSV(DistributeSUR.ActiveSpringsB(j), iLP, qs_ldL(j), DistributeSUR))
                    ' Right-of-wall (_Elast) loads are subtracted because they act from the
                    ' opposite side of the wall.
                    DistributeSUR.SurchargeK(j, iLP) = DistributeSUR.SurchargeK(j, iLP) - (SurchargeOnSpringFromKoSV(DistributeSUR.PassiveSpringsA(j), iLP, qs_ldR_Elast(j), DistributeSUR))
                    DistributeSUR.SurchargeL(j, iLP) = DistributeSUR.SurchargeL(j, iLP) - (SurchargeOnSpringFromKoSV(DistributeSUR.PassiveSpringsB(j), iLP, qs_ldL_Elast(j), DistributeSUR))
                Next
            ElseIf Wall.AnalysisMethod = BinaryResources.GetInt(19) Then
                For j As Integer = IQSl To IBottomWall
                    DistributeSUR.SurchargeK(j, iLP) = DistributeSUR.SurchargeK(j, iLP) + SurchargeOnSpringFromKaKoSV(DistributeSUR.ActiveSpringsA(j), iLP, qs_ldR(j), DistributeSUR, Wall)
                    DistributeSUR.SurchargeL(j, iLP) = DistributeSUR.SurchargeL(j, iLP) + (SurchargeOnSpringFromKaKoSV(DistributeSUR.ActiveSpringsB(j), iLP, qs_ldL(j), DistributeSUR, Wall))
                    DistributeSUR.SurchargeK(j, iLP) = DistributeSUR.SurchargeK(j, iLP) - (SurchargeOnSpringFromKaKoSV(DistributeSUR.PassiveSpringsA(j), iLP, qs_ldR_Elast(j), DistributeSUR, Wall))
                    DistributeSUR.SurchargeL(j, iLP) = DistributeSUR.SurchargeL(j, iLP) - (SurchargeOnSpringFromKaKoSV(DistributeSUR.PassiveSpringsB(j), iLP, qs_ldL_Elast(j), DistributeSUR, Wall))
                Next
            Else
                For j As Integer = IQSl To IBottomWall
                    DistributeSUR.SurchargeK(j, iLP) = DistributeSUR.SurchargeK(j, iLP) + SurchargeOnSpringFromKaSV(DistributeSUR.ActiveSpringsA(j), iLP, qs_ldR(j), Wall)
                    DistributeSUR.SurchargeL(j, iLP) = DistributeSUR.SurchargeL(j, iLP) + (SurchargeOnSpringFromKaSV(DistributeSUR.ActiveSpringsB(j), iLP, qs_ldL(j), Wall))
                    DistributeSUR.SurchargeK(j, iLP) = DistributeSUR.SurchargeK(j, iLP) - (SurchargeOnSpringFromKaSV(DistributeSUR.PassiveSpringsA(j), iLP, qs_ldR_Elast(j), Wall))
                    DistributeSUR.SurchargeL(j, iLP) = DistributeSUR.SurchargeL(j, iLP) - (SurchargeOnSpringFromKaSV(DistributeSUR.PassiveSpringsB(j), iLP, qs_ldL_Elast(j), Wall))
                Next
            End If
        End Sub


        ''' <summary>
        ''' Determine the geometry of an Active Surcharge load projection to the wall when Active surcharge occurs to the left of the wall
        ''' </summary>
        ''' <param name="LoadPath">Input stage loadpath class</param>
        ''' <param name="i">Input current stage number</param>
        ''' <param name="X1_qs">Input Surcharge X coordinate</param>
        ''' <param name="iSurface">Input surcharge projection angle</param>
        ''' <param name="Z2_qs">Input Surcharge Z2 coordinate</param>
        ''' <param name="Z1_qs">Input Surcharge Z1 coordinate</param>
        ''' <param name="Walls_x">Output projected elevations at the wall</param>
        ''' <param name="Walls_z">Input wall elevations</param>
        ''' <param name="iQSl">Output iQSl index of wall where elevation is directly below the intersection of the surcharge projection line and the wall</param>
        ''' <param name="iQSr">Output iQSr index of wall where elevation is directly below the intersection of the surcharge projection line and the plane of the wall</param>
        ''' <remarks></remarks>
        Private Shared Sub DetermineSurchargeProjections(ByRef LoadPath As SurchargeCalculations.Surcharge, ByRef i As Integer, ByRef X1_qs As Double, ByRef iSurface As Double,
                                      ByRef Z2_qs As Double, ByRef Z1_qs As Double,
                                     ByRef Walls_x() As Double, ByRef Walls_z() As Double, ByRef iQSl As Integer, ByRef iQSr As Integer)
            ' dwdx is the change in elevation per unit x along the projection line. With iSurface
            ' = 45° it is −1, so a load end 4 m from X1_qs at elevation 0 projects to −4.
            Dim dwdx As Double = -Math.Tan(iSurface)
            Dim iLastW = Walls_z.GetUpperBound(0)

            If LoadPath.GetX(1) <= X1_qs Then
                Walls_x(1) = LoadPath.GetZ(0, i) + dwdx * (X1_qs - LoadPath.GetX(0))
                Walls_x(0) = LoadPath.GetZ(1, i) + dwdx * (X1_qs - LoadPath.GetX(1))
                If LoadPath.GetX(0) <= Z2_qs Then Walls_x(1) = Walls_z(iLastW)
            Else
                Walls_x(0) = LoadPath.GetZ(0, i) - dwdx * (X1_qs - LoadPath.GetX(0))
                Walls_x(1) = LoadPath.GetZ(1, i) - dwdx * (X1_qs - LoadPath.GetX(1))
                If LoadPath.GetX(1) >= Z1_qs Then Walls_x(1) = Walls_z(iLastW)
            End If

            ' Walls_z is taken as running from highest (index 0) to lowest (iLastW). iQSl and iQSr
            ' are only set when the top projection lies above the lowest wall elevation; otherwise
            ' the caller's values are left as they were.
            If Walls_x(0) > Walls_z(iLastW) Then
                If Walls_x(0) >= Walls_z(0) Then
                    iQSl = 0
                Else
                    iQSl = WallDesign.Find_iAtEL(Walls_z, Walls_x(0))
                End If
                If Walls_x(1) <= Walls_z(iLastW) Then
                    iQSr = iLastW
                Else
                    iQSr = WallDesign.Find_iAtEL(Walls_z, Walls_x(1))
                End If
            End If

        End Sub


        ''' <summary>
        ''' Integrate surcharge load distributions on line for one D with Active = False
        ''' </summary>
        ''' <param name="LoadPath">Input stage loadpath class</param>
        ''' <param name="i">Input current stage number</param>
        ''' <param name="X1_qs">Surcharge left most X coordinate as projected to Y=0</param>
        ''' <param name="Z1_qs">Surcharge left most Y coordinate as projected to Y=0</param>
        ''' <param name="Z2_qs">Surcharge right most Y coordinate as projected to Y=0</param>
        ''' <param name="iSurface">Surcharge projection Angle</param>
        ''' <param name="GeomModel">Input stage settings used to insert the stage surface points</param>
        ''' <param name="StageMethod">Input stage method</param>
        ''' <param name="WallsX">Input Wall Load distributions</param>
        ''' <param name="StripSurchargeQADIR">Output distribution</param>
        ''' <param name="StripSurchargeQAWalls">Output distribution</param>
        ''' <param name="DefaultFR_layer">Zero or less when the load is to the left of the excavation</param>
        ''' <param name="MuStripSurch">Multiplier upon the surcharge strip value</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IntegrateStripSurchargeDistributionOneDIR(ByRef LoadPath As SurchargeCalculations.Surcharge, ByRef i As Integer,
                           ByRef X1_qs As Double, ByRef Z1_qs As Double, ByRef Z2_qs As Double, ByRef iSurface As Double,
                           ByRef GeomModel As StageListHelpers.StageSettings, ByRef StageMethod As SummaryTableBuilder.DesignSection, ByRef WallsX() As Double, ByRef StripSurchargeQADIR() As Double,
                           ByRef StripSurchargeQAWalls() As Double, ByRef DefaultFR_layer As Integer, ByRef MuStripSurch As Double) As Double


            ' Walls_z holds x positions along the ground and Walls_x holds the matching surface
            ' elevations, starting from the two load ends.
            Dim Walls_z(2), Walls_x(2) As Double
            Walls_z(0) = LoadPath.GetX(0) : Walls_x(0) = LoadPath.GetZ(0, i)
            Walls_z(1) = LoadPath.GetX(1) : Walls_x(1) = LoadPath.GetZ(1, i)

            'Insert the edges of the stage
            InsertStageSurfacePoints(Walls_z, Walls_x, GeomModel, LoadPath.GetX(0), LoadPath.GetX(1), LoadPath.GetZ(0, i), LoadPath.GetZ(1, i))

            ' A zero-width load is skipped, which also keeps StressWalls from dividing by zero.
            ' The output arrays are then left unchanged.
            If LoadPath.GetX(1) <> LoadPath.GetX(0) Then
                ' StressWalls is the change in factored stage load per unit x. Ends of 10 at x = 0
                ' and 20 at x = 4 with MuStripSurch = 1 give 2.5 per unit x, so a point at x = 1
                ' carries 12.5.
                Dim StressWalls = MuStripSurch * (LoadPath.GetStageZ(0, i) - LoadPath.GetStageZ(1, i)) / (LoadPath.GetX(0) - LoadPath.GetX(1))

                Dim uD = StageMethod.ProjectInfo.UnitSystem

                Dim i1D As Integer
                Dim X_i As Integer
                Dim X_end1 As Integer = 0
                Dim X_end2 As Integer
                Dim iHit As Integer
                Dim Z_end1, q_end1, q_end2 As Double
                Dim q_i, Stress, Stress_end2 As Double
                Dim iB As Integer = WallsX.GetUpperBound(0)
                ' iBox is read after InsertStageSurfacePoints, so the loops span the arrays as
                ' they stand after that call.
                Dim iBox As Integer = Walls_z.GetUpperBound(0)
                Dim dwdx As Double = -Math.Tan(iSurface)

                ' DefaultFR_layer at or below zero selects the wall left of the excavation. The
                ' projection uses +dwdx there and −dwdx on the right side.
                If DefaultFR_layer <= 0 Then 'When working a distributed load on the wall at the left of the excavation

                    If GeometryHelpers.Path_Vector_Intesect(Walls_z, Walls_x, Z_end1, q_end1, -iSurface, X1_qs, WallsX(iB)) Then

                        iHit = 0
                        For ii As Integer = 0 To iBox
                            If Walls_z(ii) >= Z_end1 Then
                                iHit = ii + 1
                                Exit For
                            End If
                        Next
                        ' X_i marks the deeper end of the next span. Because the index grows with
                        ' depth, starting at iB fills from the wall bottom upward.
                        X_i = iB
                        q_i = WallsX(iB)
                        Stress = LoadPath.GetStageZ(0, i) * MuStripSurch + (Z_end1 - LoadPath.GetX(0)) * StressWalls
                        X_end2 = iHit
                        q_end2 = Walls_x(X_end2) + dwdx * (X1_qs - LoadPath.GetX(X_end2))
                        Stress_end2 = LoadPath.GetStageZ(0, i) * MuStripSurch + (Walls_z(X_end2) - LoadPath.GetX(0)) * StressWalls
                        i1D = WallDesign.Find_iAtEL(WallsX, q_end2)

                        ' Each accepted projection must land on the grid (index ≥ 0) and strictly
                        ' above the previous one (smaller index). This keeps every ApplyToSV span
                        ' non-empty and stops spans from overlapping. A miss is skipped and the
                        ' next surface point is tried.
                        If i1D >= 0 And i1D < X_i Then
                            ApplyToSV(i1D, X_i, StripSurchargeQADIR, StripSurchargeQAWalls, Stress_end2, Stress, WallsX)
                            X_end1 = X_end2
                            X_i = i1D
                            q_i = q_end2
                            Stress = Stress_end2
                        End If

                    Else

                        X_end2 = 0
                        q_i = Walls_x(X_end2) + dwdx * (X1_qs - LoadPath.GetX(X_end2))
                        X_i = WallDesign.Find_iAtEL(WallsX, q_i)
                        X_end1 = 0

                        Stress = LoadPath.GetStageZ(0, i) * MuStripSurch
                        ' When the first load point projects off the grid, the start is taken
                        ' where the reverse line from the wall bottom meets the surface. If that
                        ' also misses, X_i stays negative, the i1D < X_i test can never pass, and
                        ' nothing is applied.
                        If X_i < 0 Then
                            Dim End1 As NodeTools.Node
                            End1.X = X1_qs
                            End1.Y = WallsX(iB)
                            End1.Z = WallsX(iB)

                            Dim Walls_Wall(Walls_z.GetUpperBound(0)) As GraphDrawing2.DataPoint
                            For ii As Integer = 0 To iBox
                                Walls_Wall(ii).X = Walls_z(ii)
                                Walls_Wall(ii).Y = Walls_x(ii)
                            Next

                            Dim Angle As Double = Math.PI - iSurface
                            Dim WallinterSect = GeometryHelpers.VectorSurfaceLineIntersect(End1, Angle, Walls_Wall, False)
                            If WallinterSect.Count > 0 Then
                                X_i = iB
                                ' The stress at the hit is a linear interpolation of the factored
                                ' stage load between the two load ends.
                                Stress = LoadPath.GetStageZ(0, i) * MuStripSurch + MuStripSurch * (LoadPath.GetStageZ(1, i) - LoadPath.GetStageZ(0, i)) * (WallinterSect(0).X - LoadPath.GetX(0)) / (LoadPath.GetX(1) - LoadPath.GetX(0))
                            End If

                        End If
                    End If

                    ' The remaining surface points are walked left to right, adding one linear
                    ' span for each point whose projection rises on the wall.
                    If X_end1 < iBox Then 'If the end is less than the intersection point with the wall then go through the loop
                        For j As Integer = X_end1 To iBox - 1

                            X_end2 = j + 1
                            q_end2 = Walls_x(X_end2) + dwdx * (X1_qs - Walls_z(X_end2))
                            Stress_end2 = LoadPath.GetStageZ(0, i) * MuStripSurch + (Walls_z(X_end2) - LoadPath.GetX(0)) * StressWalls
                            i1D = WallDesign.Find_iAtEL(WallsX, q_end2)
                            If i1D >= 0 And i1D < X_i Then
                                ApplyToSV(i1D, X_i, StripSurchargeQADIR, StripSurchargeQAWalls, Stress_end2, Stress, WallsX)
                                X_i = i1D
                                q_i = q_end2

                                Stress = Stress_end2
                            End If
                        Next
                    End If
                Else 'When working a distributed load on the wall at the right of the excavation

                    If GeometryHelpers.Path_Vector_Intesect(Walls_z, Walls_x, Z_end1, q_end1, -iSurface, X1_qs, WallsX(iB)) Then

                        iHit = 0
                        For ii As Integer = 0 To iBox
                            If Walls_z(ii) >= Z_end1 Then
                                iHit = ii + 1
                                Exit For
                            End If
                        Next
                        X_i = iB
                        q_i = WallsX(iB)
                        Stress = LoadPath.GetStageZ(0, i) * MuStripSurch + (Z_end1 - LoadPath.GetX(0)) * StressWalls
                        X_end2 = iHit - 1
                        q_end2 = Walls_x(X_end2) - dwdx * (X1_qs - LoadPath.GetX(X_end2))
                        Stress_end2 = LoadPath.GetStageZ(0, i) * MuStripSurch + (Walls_z(X_end2) - LoadPath.GetX(0)) * StressWalls
                        i1D = WallDesign.Find_iAtEL(WallsX, q_end2)


                        If i1D >= 0 And i1D < X_i Then
                            ApplyToSV(i1D, X_i, StripSurchargeQADIR, StripSurchargeQAWalls, Stress_end2, Stress, WallsX)
                            X_end1 = X_end2
                            X_i = i1D

                            Stress = Stress_end2
                        End If

                    Else

                        X_end2 = 0
                        q_i = Walls_x(X_end2) - dwdx * (X1_qs - LoadPath.GetX(X_end2))
                        X_i = WallDesign.Find_iAtEL(WallsX, q_i)
                        X_end1 = 0

                        Stress = LoadPath.GetStageZ(0, i) * MuStripSurch
                        If X_i < 0 Then
                            Dim End1 As NodeTools.Node
                            End1.X = X1_qs
                            End1.Y = WallsX(iB)
                            End1.Z = WallsX(iB)


                            Dim Walls_Wall(Walls_z.GetUpperBound(0)) As GraphDrawing2.DataPoint
                            For ii As Integer = 0 To iBox
                                Walls_Wall(ii).X = Walls_z(ii)
                                Walls_Wall(ii).Y = Walls_x(ii)
                            Next

                            ' This is the same search as on the left side, with the line direction
                            ' mirrored.
                            Dim WallinterSect = GeometryHelpers.VectorSurfaceLineIntersect(End1, iSurface, Walls_Wall, True)
                            If WallinterSect.Count > 0 Then
                                X_i = iB
                                Stress = LoadPath.GetStageZ(0, i) * MuStripSurch + MuStripSurch * (LoadPath.GetStageZ(1, i) - LoadPath.GetStageZ(0, i)) * (WallinterSect(0).X - LoadPath.GetX(0)) / (LoadPath.GetX(1) - LoadPath.GetX(0))
                            End If

                        End If


                    End If


                    ' The right side walks the surface points right to left, mirroring the loop on
                    ' the left side.
                    If X_end1 > 0 Then 'If the end is less than the intersection point with the wall then go through the loop
                        For j As Integer = X_end1 To 1 Step -1

                            X_end2 = j - 1
                            q_end2 = Walls_x(X_end2) - dwdx * (X1_qs - LoadPath.GetX(X_end2))
                            i1D = WallDesign.Find_iAtEL(WallsX, q_end2)
                            Stress_end2 = LoadPath.GetStageZ(0, i) * MuStripSurch + (Walls_z(X_end2) - LoadPath.GetX(0)) * StressWalls

                            If i1D >= 0 And i1D < X_i Then
                                ApplyToSV(i1D, X_i, StripSurchargeQADIR, StripSurchargeQAWalls, Stress_end2, Stress, WallsX)
                                X_end1 = X_end2
                                X_i = i1D
                                Stress = Stress_end2
                            End If

                        Next

                    End If
                End If

            End If
        End Function


        ''' <summary>
        ''' Apply to DistributeSUR grid.-> .SurchargeK() ,SurchargeL()  the linear distribution between an initial zero reference line
        ''' </summary>
        ''' <param name="iSTART"></param>
        ''' <param name="iEND"></param>
        ''' <param name="DistributeSUR_L"></param>
        ''' <param name="DistributeSUR_R"></param>
        ''' <param name="SUR_start">Line Load value to add at iSTART the start</param>
        ''' <param name="SUR_end">Line Load value to add at iEND, the end</param>
        ''' <param name="WallsX">array of wall x coordinates</param>
        ''' <remarks></remarks>
        Public Shared Sub ApplyToSV(ByRef iSTART As Integer, ByRef iEND As Integer, ByRef DistributeSUR_L() As Double,
                      ByRef DistributeSUR_R() As Double, ByRef SUR_start As Double, ByRef SUR_end As Double, ByRef WallsX() As Double)


            ' The start node goes only into the R array and the end node only into the L array,
            ' while interior nodes go into both. Where two spans meet at a node, each array
            ' receives that node's value once.
            DistributeSUR_R(iSTART) += SUR_start
            Dim slope As Double
            ' WallsX(iEND) must differ from WallsX(iSTART). Example: 10 at WallsX −2 and 16 at −5
            ' give a slope of −2, so the nodes at −3 and −4 get 12 and 14.
            slope = (SUR_end - SUR_start) / (WallsX(iEND) - WallsX(iSTART))
            For i2D As Integer = iSTART + 1 To iEND - 1
                DistributeSUR_L(i2D) += SUR_start + slope * (WallsX(i2D) - WallsX(iSTART))
                DistributeSUR_R(i2D) += SUR_start + slope * (WallsX(i2D) - WallsX(iSTART))
            Next
            DistributeSUR_L(iEND) += SUR_end
        End Sub


        ''' <summary>
        ''' Apply to DistributeSUR grid.-> .SurchargeK() ,SurchargeL()  the constant distribution between an initial zero reference line
        ''' </summary>
        ''' <param name="iSTART"></param>
        ''' <param name="iEND"></param>
        ''' <param name="DistributeSUR_L"></param>
        ''' <param name="DistributeSUR_R"></param>
        ''' <param name="SUR_start"></param>
        ''' <remarks></remarks>
        Public Shared Sub ApplyToSV(ByRef iSTART As Integer, ByRef iEND As Integer, ByRef DistributeSUR_L() As Double,
                      ByRef DistributeSUR_R() As Double, ByRef SUR_start As Double)

            ' This uses the same split as the linear overload: the start node goes to R only and
            ' the end node to L only.
            DistributeSUR_R(iSTART) += SUR_start

            For i2D As Integer = iSTART + 1 To iEND - 1
                DistributeSUR_L(i2D) += SUR_start
                DistributeSUR_R(i2D) += SUR_start
            Next
            DistributeSUR_L(iEND) += SUR_start
        End Sub


        ''' <summary>
        ''' Calculate the effects of Uniformly distributed line loads with Triangular Distribution as defined in Short Column Method (May 20 2018)
        ''' </summary>
        ''' <param name="uniformLoad_Ln">Input uniform Line load</param>
        ''' <param name="DistributeSUR">Input depth distribution array from surcharge based on Default FR layer of stage</param>
        ''' <param name="Wall">Input Wall class of loading data</param>
        ''' <param name="StageMethod">Input stage method</param>
        ''' <param name="iZ">Input Stage Number</param>
        ''' <param name="EL_Bot">Input bottom elevation</param>
        ''' <param name="MuSpring">Input spring multiplier</param>
        ''' <param name="AtRest">Nonzero when the friction angle is taken from the soil at the load</param>
        Public Shared Sub LineLoad_ApplyToWallWithTriangularDistribution(ByRef uniformLoad_Ln As LineLoads.LineLoad, ByRef DistributeSUR As WallAnalysis.WallSolver, ByRef Wall As StageListHelpers.StageSettings,
                                                                ByRef StageMethod As SummaryTableBuilder.DesignSection, ByRef iZ As Integer, ByVal EL_Bot As Double, ByRef MuSpring As Double,
                                                                ByRef AtRest As Double, ByRef GeomModel As SoilCodeDefaults.SoilCodeSet, ByRef LoadPath As WallAnalysis.RetainingWall, ByRef s2D As CountryLookup.ProjectModel)


            Dim wFRz As Double = BinaryResources.GetDouble(198)
            ' The default spread angle is a fixed angle less STRIP_BETA of the first stage,
            ' converted from degrees to radians.
            Dim fric As Double = (wFRz - StageMethod.Stages(0).STRIP_BETA) * Math.PI / 180.0#

            Dim Direction As Double = 1.0#

            ' With AtRest nonzero, the angle comes from the soil just below the load instead, and
            ' its FrictionAngle is used in radians.
            If AtRest <> 0.0# Then
                fric = UnitConversions.SoilAt_XYZ(iZ, uniformLoad_Ln.XPosition, uniformLoad_Ln.ZPositions(iZ) - BinaryResources.GetDouble(241), StageMethod, s2D.Borings(StageMethod.BoringIndex), s2D.Sleeves, GeomModel, True, StageMethod.UseCustomLineMode, False, False, s2D).FrictionAngle
            End If

            ' Two lines spread from the load. dw, at the friction angle, marks the top of the
            ' loaded band at the wall, and dwb, at 45° + φ/2, marks the bottom. With φ = 30° and
            ' the load 2 m from the wall at elevation 0, the top is −1.15 and the bottom −3.46.
            Dim dw As Double = -Math.Tan(fric)
            Dim dwb As Double = -Math.Tan(Math.PI / 4.0# + fric / 2.0#)
            Dim Ka_top As Double, Ka_bot As Double

            ' A load exactly at the wall x applies nothing.
            If uniformLoad_Ln.XPosition < DistributeSUR.RES.x Then
                Ka_top = uniformLoad_Ln.ZPositions(iZ) + dw * (DistributeSUR.RES.x - uniformLoad_Ln.XPosition)           'The elevation at wall from line load that considers load spread
                Ka_bot = uniformLoad_Ln.ZPositions(iZ) + dwb * (DistributeSUR.RES.x - uniformLoad_Ln.XPosition)
                Direction = -1.0#                                                                                          'left side
            ElseIf uniformLoad_Ln.XPosition > DistributeSUR.RES.x Then
                Ka_top = uniformLoad_Ln.ZPositions(iZ) - dw * (DistributeSUR.RES.x - uniformLoad_Ln.XPosition)
                Ka_bot = uniformLoad_Ln.ZPositions(iZ) - dwb * (DistributeSUR.RES.x - uniformLoad_Ln.XPosition)
                Direction = 1.0#                                                                                           'Right side
            Else
                Exit Sub
            End If

            If Ka_top > Wall.WallBottomActive Then

                Dim EL_Surface As Double = SurfaceCalculations.Y_SurfaceNoWalls(DistributeSUR.XCoordinate(), Wall)
                Dim Ka_height As Double = Ka_top - Ka_bot
                ' The band top is clipped to the ground surface at the wall.
                Ka_top = Math.Min(Ka_top, EL_Surface)
                If Ka_bot >= Ka_top Then
                    Ka_bot = Ka_top - Ka_height
                End If

                If Ka_height > 0.0# Then
                    Dim iTopQ As Integer = WallDesign.Find_iAtEL(DistributeSUR, Ka_top)
                    Dim iBotQ As Integer

                    ' The bottom index is clamped to the active wall bottom, so pressure below it
                    ' is dropped rather than moved up.
                    If Ka_bot >= Wall.WallBottomActive Then
                        iBotQ = WallDesign.Find_iAtEL(DistributeSUR, Ka_bot)
                    Else
                        iBotQ = WallDesign.Find_iAtEL(DistributeSUR, Wall.WallBottomActive)
                    End If

                    ' Left loads push through the active springs with +MuSpring. Right loads are
                    ' subtracted through the passive springs, since −Direction is −1 there. Values
                    ' accumulate into stage iZ.
                    If Direction < 0.0# Then 'Left Side
                        For iZ1 As Integer = iTopQ To iBotQ
                            DistributeSUR.SurchargeK(iZ1, iZ) += -Direction * MuSpring * LineLoad_TrigPressSpring(uniformLoad_Ln.PzLoads(iZ), Ka_top, Ka_bot, DistributeSUR.RES.EL(iZ1), DistributeSUR.ActiveSpringsA(iZ1), iZ, DistributeSUR, Wall)
                            DistributeSUR.SurchargeL(iZ1, iZ) += -Direction * MuSpring * LineLoad_TrigPressSpring(uniformLoad_Ln.PzLoads(iZ), Ka_top, Ka_bot, DistributeSUR.RES.EL(iZ1), DistributeSUR.ActiveSpringsB(iZ1), iZ, DistributeSUR, Wall)
                        Next
                    Else
                        For iZ1 As Integer = iTopQ To iBotQ
                            DistributeSUR.SurchargeK(iZ1, iZ) += -Direction * MuSpring * LineLoad_TrigPressSpring(uniformLoad_Ln.PzLoads(iZ), Ka_top, Ka_bot, DistributeSUR.RES.EL(iZ1), DistributeSUR.PassiveSpringsA(iZ1), iZ, DistributeSUR, Wall)
                            DistributeSUR.SurchargeL(iZ1, iZ) += -Direction * MuSpring * LineLoad_TrigPressSpring(uniformLoad_Ln.PzLoads(iZ), Ka_top, Ka_bot, DistributeSUR.RES.EL(iZ1), DistributeSUR.PassiveSpringsB(iZ1), iZ, DistributeSUR, Wall)
                        Next
                    End If
                End If
            End If


        End Sub


        ''' <summary>
        ''' Spring effect of Line Triangular Load
        ''' </summary>
        ''' <param name="uniformLoad">Inut value of uniformLoad</param>
        ''' <param name="Ka_top">Input top elevation of load at wall</param>
        ''' <param name="Ka_bot">Input bottom eleelvation of load at walload</param>
        ''' <param name="Elevation">Input elevationw to determine spring pressure</param>
        ''' <param name="BarretteStage">Input BarretteStage Class</param>
        ''' <param name="iZ">input stage number</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function LineLoad_TrigPressSpring(ByRef uniformLoad As Double, ByRef Ka_top As Double, ByRef Ka_bot As Double,
                                       ByRef Elevation As Double, ByRef BarretteStage As SoilMath.SoilData2, ByRef iZ As Integer,
                                        ByRef DistributeSUR As WallAnalysis.WallSolver, ByRef Wall As StageListHelpers.StageSettings) As Double
            Dim Pq As Double, wFR As Double = 0.0#
            LineLoad_TrigPressSpring = 0.0#

            ' The band is open at both ends, so elevations exactly at Ka_top or Ka_bot give zero.
            ' When Ka_top equals Ka_bot every elevation returns here, which keeps the division
            ' below from seeing a zero height.
            If Elevation >= Ka_top OrElse Elevation <= Ka_bot Then
                Return LineLoad_TrigPressSpring
            End If

            wFR = Wall.Return_ActiveWallFrictionDeltaRAD(BarretteStage.VoidRatio(iZ))
            Dim Ka As Double
            If wFR <> 0.0# Then
                ' Coulomb Ka is used when the active wall friction is nonzero, and Rankine Ka
                ' otherwise.
                Ka = EarthPressure.Coulomb_Ka(BarretteStage.VoidRatio(iZ), BinaryResources.GetDouble(12), 0.0#, wFR, True, True)
            Else
                Ka = EarthPressure.Rankine_Ka(BarretteStage.VoidRatio(iZ), True)
            End If

            ' The peak Pq sits at mid-height, so the triangle's area, 0.5·H·Pq, equals
            ' uniformLoad·√Ka. Example: 50 per m with Ka = 1/3 over H = 2 m gives Pq =
            ' 2·50·0.577/2 ≈ 28.9, and 0.5·2·28.9 ≈ 28.9 = 50·0.577.
            Pq = 2.0# * uniformLoad * Math.Sqrt(Ka) / (Ka_top - Ka_bot)
            Dim Ka_mid As Double = 0.5# * (Ka_top + Ka_bot)
            If Elevation >= Ka_mid Then
                LineLoad_TrigPressSpring = (2.0# * (Ka_top - Elevation) / (Ka_top - Ka_bot)) * Pq
            Else
                LineLoad_TrigPressSpring = (2.0# * (Elevation - Ka_bot) / (Ka_top - Ka_bot)) * Pq
            End If

        End Function

    End Class

End Module
