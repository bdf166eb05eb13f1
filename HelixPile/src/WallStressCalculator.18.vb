Imports System.Math

Partial Module WallStressCalculator

    ''' <summary>
    ''' Sums the horizontal and vertical force and moment contributions of every non-pile support
    ''' attached to wall WallIndex at the given Stage. Each support's force is resolved along its
    ''' inclined axis and scaled to UnitWidth. The result is written into the ByRef outputs: force
    ''' pairs (A/P), vertical pairs, net vertical, capacity-based axial forces and their moments. kj
    ''' controls the sign convention used to route each contribution into the A or P sums.
    ''' </summary>
    Public Sub Calc_RT_Wall_M_F_OverSupports(ByRef Stage As Integer, ByRef RefSection As WallData, ByRef Supports As List(Of SoilReinforcement.Support), ByRef kj As Integer,
                                             ByRef MomentNegative As Double, ByRef MomentPositive As Double, ByRef ForceA As Double, ByRef ForceP As Double,
                                             ByRef VerticalP As Double, ByRef VerticalA As Double, ByRef VerticalNet As Double, ByVal WallIndex As Integer,
                                             ByRef UnitWidth As Double, ByRef WallX As Double, ByRef WallBY As Double, ByRef SlabCase As Integer,
                                             ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef AxialForcesActive As Double, ByRef AxialForcesPastive As Double,
                                             ByRef Project As CountryLookup.ProjectModel, ByRef MomentAxialPastive As Double, ByRef MomentAxialActive As Double)

        ' VB initialises these local Doubles to 0, so every accumulator starts empty on each call
        ' without explicit resets.
        Dim SumForceA As Double, SumForceP As Double, SumVerticalA As Double, HormSupport As Double, Wx As Double, WxA As Double
        Dim SumVerticalP As Double, SumMomentP As Double, SumMomentA As Double, MomentWstabilizingS As Double, MomentWoverturningS As Double
        Dim k As Integer
        Dim SupportForce As Double, Fx_ST As Double, Fx_END As Double, Vslice As Double, WxP As Double, Lenght As Double
        Dim FxSupportP As Double, FxSupport As Double, SumFxP As Double, SumFx As Double
        Dim MomentLIWStabilizing As Double, MomentLIWoverturning As Double, MomentLIWStabilizingP As Double, MomentLIWoverturningP As Double
        Dim SumMomentAxialP As Double, SumMomentAxialA As Double
        Dim RightSide As Boolean
        Dim kapparad As Double, X0 As Double, SupportAngle As Double
        Dim SupportTypeS As Integer

        ' With no support list, none of the ByRef outputs is assigned, so callers see whatever
        ' values they passed in.
        If Supports IsNot Nothing Then
            For k = BinaryResources.GetInt(1) To Supports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' A support counts if it is active at this stage and either its start or its end
                ' is attached to this wall, so one support can load two walls.
                If Supports(k).IsActive(Stage) AndAlso (Supports(k).WallIndex = WallIndex Or Supports(k).WallIndexEnd = WallIndex) Then
                    ' Supports classified as piles by SupportIsPile are excluded entirely; only
                    ' anchors, struts, slabs and similar members contribute here.
                    Dim IsPile As Boolean = SupportIsPile(Stage, RefSection, WallIndex, Supports(k), BinaryResources.GetInt(0) <> 0)
                    If Not IsPile Then
                        SupportForce = BinaryResources.GetDouble(8)
                        RightSide = BinaryResources.GetInt(0) <> 0
                        ' A prestress value, when present for the stage, takes precedence over the
                        ' computed axial force and over the FxST/FxEND fallback below.
                        If Supports(k).IsPrestressed(Stage) Then
                            SupportForce = Supports(k).Prestress(Stage)
                        Else
                            SupportForce = Supports(k).AxialForces(Stage)
                            Fx_ST = Supports(k).FxST(Stage)
                            Fx_END = Supports(k).FxEND(Stage)
                            ' When no axial force is stored (it equals the GetDouble(8) value),
                            ' the end force is used instead: FxST if this wall holds the start,
                            ' FxEND if it holds the end, scaled by (GetInt(1) - kj).
                            If SupportForce = BinaryResources.GetDouble(8) Then
                                If WallIndex = Supports(k).WallIndex Then
                                    SupportForce = Fx_ST * (BinaryResources.GetInt(1) - kj)
                                Else
                                    SupportForce = Fx_END * (BinaryResources.GetInt(1) - kj)
                                End If
                            End If
                        End If
                        ' Slab dead and live load terms are cleared for every support, so only
                        ' type 3 (slabs) adds Vslice and WxP to the vertical components below.
                        Vslice = BinaryResources.GetDouble(8)
                        WxP = BinaryResources.GetDouble(8)
                        kapparad = BinaryResources.GetDouble(8)
                        ' X0 is the horizontal reference for the overturning lever arm (WallX -
                        ' X0); slabs attached by their far end shift it by Lfree further down.
                        X0 = Supports(k).BaseOffset
                        'verificar el tipo de apuntalamiento
                        SupportTypeS = Supports(k).Type
                        ' The support type decides how the design force is capped by capacities
                        ' and which capacity pair (ultimate FxSupport, allowable FxSupportP) feeds
                        ' the axial-moment sums.
                        Select Case SupportTypeS
                            Case 0, 8, 9, 10
                                ' The force is capped by both geotechnical and structural ultimate
                                ' capacity: e.g. SupportForce 120, PultGEO 100, PultSTR 150 gives
                                ' 100, and FxSupport becomes the smaller capacity, 100.
                                SupportForce = Min(SupportForce, Supports(k).PultGEO(Stage))
                                SupportForce = Min(SupportForce, Supports(k).PultSTR(Stage))
                                FxSupport = Min(Supports(k).PultSTR(Stage), Supports(k).PultGEO(Stage))
                                FxSupportP = Min(Supports(k).PallSTR(Stage), Supports(k).PallGEO(Stage))
                                ' Being attached by its end means the support reaches this wall
                                ' from the other direction, so RightSide is set and the later
                                ' half-turn of the angle is skipped.
                                If Supports(k).WallIndexEnd = WallIndex Then
                                    RightSide = BinaryResources.GetInt(1) <> 0
                                End If
                            Case 1
                                SupportForce = Min(SupportForce, Supports(k).PultSTR(Stage))
                                ' Types 1, 2 and 3 add the same fixed kapparad offset to the
                                ' support angle, while types 0, 8, 9 and 10 keep it at the
                                ' GetDouble(8) value.
                                kapparad = BinaryResources.GetDouble(466)
                                FxSupport = Supports(k).PultSTR(Stage)
                                FxSupportP = Supports(k).PallSTR(Stage)
                                If Supports(k).WallIndexEnd = WallIndex Then
                                    RightSide = BinaryResources.GetInt(1) <> 0
                                End If
                            Case 2
                                SupportForce = Min(SupportForce, Supports(k).PultSTR(Stage))
                                ' gg is read but not used in any later calculation.
                                Dim gg As Boolean = Supports(k).IsPrestressed(Stage)
                                FxSupport = Supports(k).PultSTR(Stage)
                                FxSupportP = Supports(k).PallSTR(Stage)
                                kapparad = BinaryResources.GetDouble(466)
                            Case 3
                                'Losas
                                SupportForce = Min(SupportForce, Supports(k).PultSTR(Stage))
                                If Supports(k).WallIndexEnd = WallIndex Then
                                    RightSide = BinaryResources.GetInt(1) <> 0
                                    X0 = Supports(k).BaseOffset + Supports(k).Lfree
                                End If
                                ' The slab's loaded length comes from its free length, or from LuV
                                ' when a custom unbraced length is set; both are divided by the
                                ' same stored constant.
                                Lenght = Supports(k).Lfree / BinaryResources.GetDouble(11)
                                If Supports(k).UseCustomUnbraced Then
                                    Lenght = Supports(k).LuV / BinaryResources.GetDouble(11)
                                End If
                                ' Slab self-weight for the load case SlabCase, using the slab's
                                ' concrete unit weight, is spread per Spacing; WxP does the same
                                ' for the stage live load.
                                Vslice = Lenght * SlabDesign.W_Slab(Project.Slabs(Supports(k).Index), SlabCase, ProjectInfo, Project.Concrete(Project.Slabs(Supports(k).Index).ConcMatIndex).g) / Supports(k).Spacing
                                WxP = Lenght * Supports(k).LiveLoads(Stage) / Supports(k).Spacing
                                FxSupport = Supports(k).PultSTR(Stage)
                                FxSupportP = Supports(k).PallSTR(Stage)
                                kapparad = BinaryResources.GetDouble(466)
                            ' Types 4 and 5 are not capped: the capacity values used for the
                            ' axial-moment sums are simply the support force itself.
                            Case 4
                                FxSupport = SupportForce
                                FxSupportP = SupportForce
                            Case 5
                                FxSupport = SupportForce
                                FxSupportP = SupportForce
                        End Select

                        ' The support's own angle is offset by a fixed amount plus kapparad and
                        ' converted to radians before being resolved into components.
                        SupportAngle = GeometryHelpers.ToRadians(Supports(k).Angle + BinaryResources.GetDouble(90) + kapparad)
                        ' Supports attached at their start (RightSide False) get an extra angular
                        ' offset so their components point the opposite way from end-attached
                        ' ones.
                        If Not RightSide Then
                            SupportAngle = SupportAngle + BinaryResources.GetDouble(10)
                        End If

                        ' Wx is the horizontal component of the support force; HormSupport is the
                        ' vertical component, plus any slab dead and live load.
                        Wx = SupportForce * Cos(SupportAngle)
                        HormSupport = SupportForce * Sin(SupportAngle) + WxP + Vslice
                        ' WxA and AxialFD repeat the vertical resolution using the ultimate and
                        ' allowable capacities instead of the actual force, for the capacity-based
                        ' moment sums.
                        WxA = FxSupport * Sin(SupportAngle) + WxP + Vslice
                        ' Capacity horizontals take Abs(Cos), so they are never negative
                        ' regardless of which side the support points to, unlike Wx which keeps
                        ' its sign.
                        FxSupport = FxSupport * Abs(Cos(SupportAngle))
                        Dim AxialFD As Double = FxSupportP * Sin(SupportAngle) + WxP + Vslice
                        FxSupportP = FxSupportP * Abs(Cos(SupportAngle))
                        ' Per-support values are per spacing and are converted to the analysis
                        ' width: UnitWidth 1 and Spacing 2.5 turn a 100 force into 40.
                        SumFxP = SumFxP + FxSupportP * UnitWidth / Supports(k).Spacing
                        SumFx = SumFx + FxSupport * UnitWidth / Supports(k).Spacing

                        ' For kj above the GetInt(1) threshold a positive Wx counts as P and a
                        ' negative one as A; otherwise the rule is reversed. Both sums store
                        ' magnitudes only.
                        If kj > BinaryResources.GetInt(1) Then
                            If Wx > BinaryResources.GetDouble(8) Then
                                SumForceP = SumForceP + Abs(Wx) * UnitWidth / Supports(k).Spacing
                            Else
                                SumForceA = SumForceA + Abs(Wx) * UnitWidth / Supports(k).Spacing
                            End If
                        ElseIf Wx < BinaryResources.GetDouble(8) Then
                            SumForceP = SumForceP + Abs(Wx) * UnitWidth / Supports(k).Spacing
                        Else
                            SumForceA = SumForceA + Abs(Wx) * UnitWidth / Supports(k).Spacing
                        End If

                        ' Vertical components are split by sign into A (below the GetDouble(8)
                        ' value) and P, again as magnitudes, so VerticalNet can be formed as their
                        ' difference.
                        If HormSupport < BinaryResources.GetDouble(8) Then
                            SumVerticalA = SumVerticalA + Abs(HormSupport) * UnitWidth / Supports(k).Spacing
                        Else
                            SumVerticalP = SumVerticalP + Abs(HormSupport) * UnitWidth / Supports(k).Spacing
                        End If

                        'momento
                        MomentWstabilizingS = Wx * (Supports(k).Elevation - WallBY)
                        ' Lever arms: horizontal components act at the support elevation above
                        ' WallBY, vertical components at the horizontal distance from X0 to WallX.
                        MomentWoverturningS = HormSupport * (WallX - X0)
                        ' Capacity moments are already scaled to UnitWidth here, so they are added
                        ' to the axial sums below without a further width factor.
                        MomentLIWStabilizing = FxSupport * (Supports(k).Elevation - WallBY) * UnitWidth / Supports(k).Spacing
                        MomentLIWoverturning = WxA * (WallX - X0) * UnitWidth / Supports(k).Spacing
                        MomentLIWStabilizingP = FxSupportP * (Supports(k).Elevation - WallBY) * UnitWidth / Supports(k).Spacing
                        MomentLIWoverturningP = AxialFD * (WallX - X0) * UnitWidth / Supports(k).Spacing

                        ' The sign that counts as P flips with kj, matching the force routing
                        ' above. The capacity moments follow the actual moment's classification
                        ' and are only accumulated when that moment is P.
                        If kj <= BinaryResources.GetInt(1) Then
                            If MomentWstabilizingS <= BinaryResources.GetDouble(8) Then
                                SumMomentP = SumMomentP + Abs(MomentWstabilizingS) * UnitWidth / Supports(k).Spacing
                                SumMomentAxialA = SumMomentAxialA + MomentLIWStabilizing
                                SumMomentAxialP = SumMomentAxialP + MomentLIWStabilizingP
                            Else
                                SumMomentA = SumMomentA + Abs(MomentWstabilizingS) * UnitWidth / Supports(k).Spacing
                            End If
                        ElseIf MomentWstabilizingS >= BinaryResources.GetDouble(8) Then
                            SumMomentP = SumMomentP + MomentWstabilizingS * UnitWidth / Supports(k).Spacing
                            SumMomentAxialA = SumMomentAxialA + MomentLIWStabilizing
                            SumMomentAxialP = SumMomentAxialP + MomentLIWStabilizingP
                        Else
                            SumMomentA = SumMomentA + Abs(MomentWstabilizingS) * UnitWidth / Supports(k).Spacing
                        End If

                        ' Overturning moments from vertical components use one fixed sign rule
                        ' regardless of kj; the capacity overturning moments follow it into the
                        ' axial sums.
                        If MomentWoverturningS >= BinaryResources.GetDouble(8) Then
                            SumMomentP = SumMomentP + MomentWoverturningS * UnitWidth / Supports(k).Spacing
                            SumMomentAxialA = SumMomentAxialA + MomentLIWoverturning
                            SumMomentAxialP = SumMomentAxialP + MomentLIWoverturningP
                        Else
                            SumMomentA = SumMomentA + Abs(MomentWoverturningS) * UnitWidth / Supports(k).Spacing
                        End If
                    End If
                End If
            Next

            ' Outputs are written once after the loop; VerticalNet is A minus P, e.g. A 30 and P
            ' 12 gives 18.
            MomentNegative = SumMomentA
            MomentPositive = SumMomentP
            ForceP = SumForceP
            ForceA = SumForceA
            VerticalP = SumVerticalP
            VerticalA = SumVerticalA
            VerticalNet = SumVerticalA - SumVerticalP
            AxialForcesPastive = SumFxP
            AxialForcesActive = SumFx
            MomentAxialPastive = SumMomentAxialP
            MomentAxialActive = SumMomentAxialA
        End If
    End Sub


    ''' <summary>
    ''' Computes the horizontal earth force on a vertical line at X0 between Y0 and YF, divided into
    ''' nSlices. It also returns ResultantY, VerticalFriction, the water force over the wall height
    ''' and per-point surcharge stresses in Vertical.qx. When ground-surface slopes are available
    ''' (UseSlices), the soil force is integrated slice by slice; otherwise an equivalent wedge
    ''' solution plus integrated surcharge is used.
    ''' </summary>
    Public Function Fhorizontal_VSliceSoil(ByRef Method As Integer, ByRef RefSection As StageListHelpers.StageSettings, ByVal WallIndex As Integer,
                                           ByRef X0 As Double, ByRef YF As Double, ByRef Y0 As Double, ByRef nSlices As Integer,
                                           ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByVal Boring As BoringHelpers.Boring,
                                           ByRef _2DPxSection As WallAnalysis.RetainingWall, ByRef ksv As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2),
                                           ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef Ordered As SummaryTableBuilder.DesignSection, ByRef RefWall As WallData,
                                           ByVal UseUWB As Boolean, ByRef ResultantY As Double, ByVal Side As Integer, ByRef VerticalFriction As Double,
                                           ByRef LimitDepth As Double, ByRef UseTension As Integer, ByRef FullSurcharge As Boolean, ByRef FI_Fav As Double,
                                           ByRef NO_Disp As Boolean, ByRef WaterForce As Double, ByRef WaterForceY As Double, ByRef Vertical As SectionGeometry.RtLine,
                                           ByRef Solver As WallAnalysis.WallSolver, ByRef Project As CountryLookup.ProjectModel) As Double

        Dim SideSign As Integer
        Dim TotalForce As Double, FrictionSum As Double
        Dim SurchargeFlag As Boolean
        Dim alphaD As Double, ForceMoment As Double, SecondMomentP As Double, AdditionalF As Double
        Dim nBaseVertical As Double(), kibeaseVertical As Double(), TetasupForce As Double()
        Dim AdditionalM As Double

        ' With NO_Disp set, an equivalent boring at X0 is generated into Boring and SoilLayers
        ' first, so later soil lookups at this position use it.
        If NO_Disp Then
            Ordered.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(WallIndex, X0, Ordered, Boring, SoilLayers, Project)
        End If

        ' All per-depth arrays share one size, so index i refers to the same depth Y(i) in Phi,
        ' Cohesion, SigmaV, Ka, WallFriction, Pore and Poisson.
        Dim Y As Double() = New Double(nSlices + BinaryResources.GetInt(0) - 1) {}
        Dim Phi As Double() = New Double(nSlices + BinaryResources.GetInt(0) - 1) {}
        Dim Cohesion As Double() = New Double(nSlices + BinaryResources.GetInt(0) - 1) {}
        Dim SigmaV As Double() = New Double(nSlices + BinaryResources.GetInt(0) - 1) {}
        Dim i As Integer, iNext As Integer
        Dim Ct As Double, VWater As Double
        Dim Ka As Double() = New Double(nSlices + BinaryResources.GetInt(0) - 1) {}
        Dim WallFriction As Double() = New Double(nSlices + BinaryResources.GetInt(0) - 1) {}
        Dim LayerN As Integer
        Dim Pore As Double() = New Double(nSlices + BinaryResources.GetInt(0) - 1) {}
        Dim Poisson As Double() = New Double(nSlices + BinaryResources.GetInt(0) - 1) {}
        Dim S1 As Double, S2 As Double
        Dim DeltaWaterANG As Double = BinaryResources.GetDouble(8)
        Dim CoeffShear As Double = BinaryResources.GetDouble(86)
        Dim ValToDriveEarth As Integer
        Dim DE As Double
        Dim Soil As EarthPressure.SoilLayer2
        Dim DeltaVertical As Double, SecondMoment As Double, Vsurcharge As Double, VsliceTot As Double, Degree As Double
        Dim UseRT_equivalentKa As Boolean
        Dim probstr As String
        Dim SurchargeForce As Double, SurchargeMoment As Double
        Dim SigmaNcurrent As Double()
        Dim TopY As Double

        ' ksv picks the divisor for cohesion: the default for GetInt(0), a unit-width-based value
        ' for GetInt(3) and above; other values keep the initial default.
        Select Case ksv
            Case BinaryResources.GetInt(0)
                CoeffShear = BinaryResources.GetDouble(86)
            Case Is >= BinaryResources.GetInt(3)
                CoeffShear = BinaryResources.GetDouble(9) / Ordered.ProjectInfo.w
        End Select

        ' Slice thickness: Y0 10, YF 4, nSlices 6 gives Ct 1, so the slice boundaries are evenly
        ' spaced from Y0 downward.
        Ct = (Y0 - YF) / nSlices

        ' VWater is the water level at X0 for this stage; it is passed to SVE so effective
        ' vertical stress accounts for the water table.
        VWater = FlowBoundaryHelpers.Water_EL(WallIndex, Options, X0, _2DPxSection.X, Ordered.Walls(BinaryResources.GetInt(1)).Stages(WallIndex))

        ' The Vertical line is resized to one point per slice boundary, so its qx entries line up
        ' with Y(i) filled below.
        Vertical.np = nSlices
        Redim_RT_Line(Vertical, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0)
        ReDim Vertical.xDir(nSlices + BinaryResources.GetInt(0) - 1)
        ReDim Vertical.yDir(nSlices + BinaryResources.GetInt(0) - 1)
        ReDim Vertical.xp(nSlices + BinaryResources.GetInt(0) - 1)
        ReDim Vertical.yp(nSlices + BinaryResources.GetInt(0) - 1)
        ReDim Vertical.an(nSlices + BinaryResources.GetInt(0) - 1)

        Y(BinaryResources.GetInt(1)) = Y0
        ' With the Ct example above, Y(i) = 10 - i; every point sits at X0 with a direction set by
        ' Side.
        For i = BinaryResources.GetInt(1) To nSlices Step BinaryResources.GetInt(0)
            Y(i) = Y0 - Ct * i
            Vertical.xDir(i) = BinaryResources.GetInt(1) - Side
            Vertical.xp(i) = X0
            Vertical.yp(i) = Y(i)
        Next

        ' ValToDriveEarth starts at -1 and is changed only by Method 2. It flips the sign of the
        ' cohesion term and of the surcharge stresses in both branches.
        ValToDriveEarth = -1
        DE = BinaryResources.GetDouble(9)
        ' The drive-earth factor comes from the first code case; a custom active factor, when
        ' enabled, replaces it. DE scales only the soil part of each slice.
        DE = Codes.Cases(BinaryResources.GetInt(1)).F_DriveEarth
        Dim fM = Codes.Cases(BinaryResources.GetInt(1)).F_LPfavor
        If Codes.Cases(BinaryResources.GetInt(1)).UseCustomFS_DriveActive Then
            DE = Codes.Cases(BinaryResources.GetInt(1)).FS_DriveActive
        End If

        Dim UseSlices As Boolean
        ' UseSlices stays False under NO_Disp, so that case always takes the wedge branch;
        ' otherwise it depends on whether a single surface angle can be found on the chosen side.
        If Not NO_Disp Then
            If Side <= BinaryResources.GetInt(1) Then
                UseSlices = SoilSpringSetup.SingleStageSurfaceAlpha(alphaD, RefSection, BinaryResources.GetInt(0) <> 0, X0)
            Else
                UseSlices = SoilSpringSetup.SingleStageSurfaceAlpha(alphaD, RefSection, BinaryResources.GetInt(1) <> 0, X0)
            End If
        End If

        ' Slice branch: first sample soil, pore pressure, vertical stress and a coefficient at
        ' every boundary, then integrate between neighbouring boundaries.
        If UseSlices Then
            For i = BinaryResources.GetInt(1) To nSlices Step BinaryResources.GetInt(0)
                Soil = UnitConversions.SoilAt_XYZ(WallIndex, X0, Y(i), RefSection, Boring, _2DPxSection, SoilLayers, Codes, BinaryResources.GetInt(1) <> 0, Ordered,
                                                  BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Project.Slabs, Project, BinaryResources.GetDouble(8))
                ' The stored friction angle is rescaled by a ratio of stored constants before
                ' being passed to Sin and Coulomb_Ka.
                Phi(i) = Soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                ' Dividing by CoeffShear lets the ksv setting reduce the cohesion used in the
                ' cohesion term.
                Cohesion(i) = Soil.Cohesion / CoeffShear
                Poisson(i) = Soil.PoissonRatio
                Pore(i) = FlowBoundaryHelpers.Water_UatXYZ(WallIndex, Options, _2DPxSection, RefSection, RefSection, X0, Y(i), BinaryResources.GetDouble(8), ksv, Ordered.ProjectInfo, Ordered, Solver, Project)
                ' SigmaV takes Pore(i) and VWater, so the vertical stress used with Ka already
                ' reflects the water computed on the line above.
                SigmaV(i) = SurfaceCalculations.SVE(Project.Slabs, WallIndex, X0, Y(i), VWater, Pore(i), RefSection, Boring, _2DPxSection, BinaryResources.GetInt(0) <> 0, ksv,
                                                    SoilLayers, Ordered, RefWall, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(1) <> 0, Project)

                DeltaWaterANG = BinaryResources.GetDouble(8)
                ' Wall friction is used only when the section enables it; otherwise WallFriction
                ' stays at the GetDouble(8) value and FrictionSum gets nothing from Tan of it.
                If RefSection.UseWallFRA Then
                    DeltaWaterANG = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(_2DPxSection, Phi(i))
                End If
                WallFriction(i) = DeltaWaterANG

                alphaD = BinaryResources.GetDouble(8)
                If Side <= BinaryResources.GetInt(1) Then
                    ' The surface slope is measured from X0 over a horizontal distance that grows
                    ' with depth below Y0, toward the retained side chosen by Side.
                    alphaD = SurfaceCalculations.SurfaceAngle_X1X2(WallIndex, X0, X0 - (Y0 - Y(i)) / BinaryResources.GetDouble(43), RefSection, _2DPxSection, Project)
                    SideSign = BinaryResources.GetInt(0)
                Else
                    alphaD = SurfaceCalculations.SurfaceAngle_X1X2(WallIndex, X0, X0 + (Y0 - Y(i)) / BinaryResources.GetDouble(43), RefSection, _2DPxSection, Project)
                    SideSign = -1
                End If

                ' A vertical or undefined surface segment would give an infinite or NaN slope; it
                ' is replaced so the Sin and Coulomb_Ka calls stay finite.
                If Double.IsNegativeInfinity(alphaD) Or Double.IsPositiveInfinity(alphaD) Then
                    alphaD = BinaryResources.GetDouble(8)
                End If
                If Double.IsNaN(alphaD) Then
                    alphaD = BinaryResources.GetDouble(8)
                End If

                ' Method selects the coefficient: 0 uses the layer's Ko with a surface-slope term
                ' and drops cohesion, 1 uses Coulomb_Ka, 2 uses a Sin(Phi) ratio and flips
                ' ValToDriveEarth.
                Select Case Method
                    Case 0
                        LayerN = UnitConversions.LayerAt_XYZ(WallIndex, X0, Y(i), RefSection, Boring, _2DPxSection, Ordered, BinaryResources.GetInt(1) <> 0, Project.Sleeves, Project)
                        ' If the layer index is not above GetInt(1), Ka(i) is left at its initial
                        ' value for that boundary.
                        If LayerN > BinaryResources.GetInt(1) Then
                            Ka(i) = Boring.Layers(LayerN).Ko * (BinaryResources.GetDouble(9) + Sin(alphaD))
                        End If
                        Cohesion(i) = BinaryResources.GetDouble(8)
                    Case 1
                        Ka(i) = EarthPressure.Coulomb_Ka(Phi(i), BinaryResources.GetDouble(12), alphaD, DeltaWaterANG, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                        i = i
                    Case 2
                        Ka(i) = (BinaryResources.GetDouble(9) + Sin(Phi(i))) / (BinaryResources.GetDouble(9) - Sin(Phi(i)))
                        ValToDriveEarth = BinaryResources.GetInt(0)
                End Select
            Next

            ' The surcharge stress at the top boundary is computed once before the loop, so each
            ' iteration only evaluates the lower boundary.
            i = BinaryResources.GetInt(1)
            SecondMoment = SummaryTableBuilder.Calculate_SX3D_AtPoint(WallIndex, Project.FoundationElements, Project.Footings, Ordered.LineLoads, Ordered.Surcharges,
                                                                      X0, _2DPxSection.Y, Y(i), Poisson(i), RefSection, _2DPxSection, Ordered, SideSign, LimitDepth, Codes, Side,
                                                                      UseTension, FullSurcharge, FI_Fav, BinaryResources.GetInt(1) <> 0, SurchargeFlag, Project, BinaryResources.GetInt(1))
            ' Multiplying by -ValToDriveEarth sets the sign for the current method; Max then
            ' floors the stress at the GetDouble(8) value so surcharge never reduces the force.
            SecondMoment = Max(-SecondMoment * ValToDriveEarth, BinaryResources.GetDouble(8))

            ' Each pass integrates one slice between boundary i and iNext, so the loop runs one
            ' fewer time than there are boundaries.
            For i = BinaryResources.GetInt(1) To nSlices - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                iNext = i + BinaryResources.GetInt(0)
                ' Soil stress at each boundary is Ka times SigmaV plus the signed cohesion term,
                ' floored by Max so tension zones add no force.
                S1 = Max(Ka(i) * SigmaV(i) + (ValToDriveEarth * BinaryResources.GetInt(3)) * Cohesion(i) * Sqrt(Ka(i)), BinaryResources.GetDouble(8))
                S2 = Max(Ka(iNext) * SigmaV(iNext) + (ValToDriveEarth * BinaryResources.GetInt(3)) * Cohesion(i) * Sqrt(Ka(i)), BinaryResources.GetDouble(8))

                ' With UseUWB the pore pressure is added to the soil stress, so water is included
                ' in the slice force rather than handled separately.
                If UseUWB Then
                    S1 = S1 + Pore(i)
                    S2 = S2 + Pore(iNext)
                End If

                ' TotalS is the soil force of the slice, taken from the stresses at its two
                ' boundaries over thickness Ct.
                Dim TotalS As Double = Ct * (S1 + S2) / BinaryResources.GetDouble(11)

                SecondMomentP = SummaryTableBuilder.Calculate_SX3D_AtPoint(WallIndex, Project.FoundationElements, Project.Footings, Ordered.LineLoads, Ordered.Surcharges,
                                                                           X0, _2DPxSection.Y, Y(i + BinaryResources.GetInt(0)), Poisson(i + BinaryResources.GetInt(0)), RefSection, _2DPxSection, Ordered, SideSign, LimitDepth, Codes, Side,
                                                                           UseTension, FullSurcharge, FI_Fav, BinaryResources.GetInt(1) <> 0, SurchargeFlag, Project, BinaryResources.GetInt(1))
                SecondMomentP = Max(-SecondMomentP * ValToDriveEarth, BinaryResources.GetDouble(8))
                Vertical.qx(i, BinaryResources.GetInt(1)) = SecondMomentP

                ' Friction is summed from soil stresses only, before surcharge is added to S1 and
                ' S2, so surcharge does not contribute to VerticalFriction.
                FrictionSum = FrictionSum + (S1 * Tan(WallFriction(i)) + S2 * Tan(WallFriction(iNext))) * Ct / BinaryResources.GetDouble(11)
                Vsurcharge = Ct * (SecondMoment + SecondMomentP) / BinaryResources.GetDouble(11)
                ' DE factors only the soil part; the surcharge part Vsurcharge is added
                ' unfactored.
                VsliceTot = TotalS * DE + Vsurcharge

                ' Surcharge is added to the boundary stresses here only for locating the slice
                ' centroid, after the force and friction have been taken.
                S1 = S1 + SecondMoment
                S2 = S2 + SecondMomentP

                DeltaVertical = BinaryResources.GetDouble(8)
                ' The centroid offset from Y(i) is found only when the soil part is non-zero;
                ' slices with only surcharge add force but no moment.
                If TotalS <> BinaryResources.GetDouble(8) Then
                    DeltaVertical = GeometryHelpers.TrapezoidRight_Center(Ct, S1, S2)
                    ForceMoment = ForceMoment + VsliceTot * (Y(i) - DeltaVertical)
                End If

                TotalForce = TotalForce + VsliceTot
                ' The lower boundary's surcharge becomes the next slice's upper value, so each
                ' boundary is evaluated once.
                SecondMoment = SecondMomentP
            Next

            ' ResultantY is the force-weighted mean of the slice centroids; with no force a
            ' position derived from Y0 and the height is used instead.
            If TotalForce <> BinaryResources.GetDouble(8) Then
                ResultantY = ForceMoment / TotalForce
            Else
                ResultantY = Y0 + (Y0 - YF) / BinaryResources.GetDouble(11)
            End If

            VerticalFriction = FrictionSum
        Else
            ' Wedge branch: an equivalent force comes from GenerateEquivalentKa_wedge, and
            ' surcharge is integrated separately along the same slice boundaries.
            UseRT_equivalentKa = BinaryResources.GetInt(0) <> 0
            probstr = ""
            Degree = BinaryResources.GetDouble(8)

            ' If the wedge calculation throws, AdditionalF and AdditionalM keep their earlier
            ' values and ResultantY is not changed here, so the surcharge step below still runs.
            Try
                Dim WedgeKey As String = TextDecoder.Decode("", 60008)
                AdditionalF = GenerateEquivalentKa_wedge(WallIndex, Ordered, Degree, nBaseVertical, kibeaseVertical, TetasupForce, X0, YF, nSlices, Boring, SoilLayers, Codes, Side,
                                                         VerticalFriction, UseTension, FullSurcharge, FI_Fav, NO_Disp, WaterForce, WaterForceY, UseRT_equivalentKa, probstr, WedgeKey, Project)
                AdditionalM = RT_FxCalculateMoments(YF, kibeaseVertical, TetasupForce)
                ResultantY = YF
                ' The wedge resultant is raised above YF only when both moment and force are
                ' positive; otherwise it stays at YF.
                If AdditionalM > BinaryResources.GetDouble(8) And AdditionalF > BinaryResources.GetDouble(8) Then
                    ResultantY = YF + AdditionalM / AdditionalF
                End If
            Catch ex As Exception
                i = i
            End Try

            TotalForce = AdditionalF

            SurchargeForce = BinaryResources.GetDouble(8)
            SurchargeMoment = BinaryResources.GetDouble(8)
            SigmaNcurrent = New Double(nSlices + BinaryResources.GetInt(0) - 1) {}

            ' As in the slice branch, the top-boundary surcharge stress is evaluated once and
            ' carried forward.
            i = BinaryResources.GetInt(1)
            SecondMoment = SummaryTableBuilder.Calculate_SX3D_AtPoint(WallIndex, Project.FoundationElements, Project.Footings, Ordered.LineLoads, Ordered.Surcharges,
                                                                      X0, _2DPxSection.Y, Y(i), Poisson(i), RefSection, _2DPxSection, Ordered, SideSign, LimitDepth, Codes, Side,
                                                                      UseTension, FullSurcharge, FI_Fav, BinaryResources.GetInt(1) <> 0, SurchargeFlag, Project, BinaryResources.GetInt(1))
            SecondMoment = Max(-SecondMoment * ValToDriveEarth, BinaryResources.GetDouble(8))
            Vertical.qx(i, BinaryResources.GetInt(1)) = SecondMomentP

            ' Surcharge-only integration: each slice adds its surcharge force, and its moment is
            ' taken about YF so it combines with AdditionalM.
            For i = BinaryResources.GetInt(1) To nSlices - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                iNext = i + BinaryResources.GetInt(0)
                SecondMomentP = SummaryTableBuilder.Calculate_SX3D_AtPoint(WallIndex, Project.FoundationElements, Project.Footings, Ordered.LineLoads, Ordered.Surcharges,
                                                                           X0, _2DPxSection.Y, Y(i + BinaryResources.GetInt(0)), Poisson(i + BinaryResources.GetInt(0)), RefSection, _2DPxSection, Ordered, SideSign, LimitDepth, Codes, Side,
                                                                           UseTension, FullSurcharge, FI_Fav, BinaryResources.GetInt(1) <> 0, SurchargeFlag, Project, BinaryResources.GetInt(1))
                SecondMomentP = Max(-SecondMomentP * ValToDriveEarth, BinaryResources.GetDouble(8))
                SigmaNcurrent(iNext) = SecondMomentP
                Vertical.qx(iNext, BinaryResources.GetInt(1)) = SecondMomentP

                Vsurcharge = Ct * (SecondMoment + SecondMomentP) / BinaryResources.GetDouble(11)
                VsliceTot = Vsurcharge
                DeltaVertical = BinaryResources.GetDouble(8)
                If Vsurcharge <> BinaryResources.GetDouble(8) Then
                    DeltaVertical = GeometryHelpers.TrapezoidRight_Center(Ct, SecondMoment, SecondMomentP)
                    ' The lever arm is the slice centroid height above YF, matching the YF datum
                    ' of the wedge moment.
                    SurchargeMoment = SurchargeMoment + VsliceTot * (Y(i) - DeltaVertical - YF)
                End If
                SurchargeForce = SurchargeForce + VsliceTot
                SecondMoment = SecondMomentP
            Next

            ' With any surcharge, the resultant is the combined moment over the combined force,
            ' shifted back by YF, and the surcharge is added to the returned total.
            If SurchargeForce <> BinaryResources.GetDouble(8) Then
                ResultantY = (AdditionalM + SurchargeMoment) / (TotalForce + SurchargeForce) + YF
                TotalForce = TotalForce + SurchargeForce
            End If
        End If

        ' The water force between YF and the wall top is computed in every branch; WaterForceY
        ' receives its position from the helper.
        TopY = YF + RefWall.WallHeight
        WaterForce = FlowBoundaryHelpers.Water_between_two_points(Ordered, WallIndex, X0, YF, TopY, WaterForceY)
        Return TotalForce
    End Function

#Region "THETAONLY"

    ''' <summary>
    ''' Estimates the horizontal force of a soil wedge behind or in front of the wall at (X0, YF).
    ''' It scans trial failure-plane angles around a friction-dependent mid angle and computes a
    ''' custom-surface horizontal force for each. It returns the maximum or minimum of those forces.
    ''' Side chooses the direction of the wedge and the active or passive sense.
    ''' </summary>
    Public Function Fhorizontal_VsliceSoilWedgeAnalysis(ByRef Stage As Integer, ByRef alphaD As Double, ByVal WallIndex As Integer,
                                                        ByRef X0 As Double, ByRef YF As Double, ByRef SlabIndex As Integer,
                                                        ByVal Boring As BoringHelpers.Boring, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2),
                                                        ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef Ord As SummaryTableBuilder.DesignSection,
                                                        ByVal Side As Integer, ByRef Coefficient As Double, ByRef UseTension As Integer, ByRef NO_Pass As Boolean,
                                                        ByRef PhiActive As Double, ByRef FullSurcharge As Boolean, ByRef Fact180 As Double,
                                                        ByRef phir As Double, ByRef NO_Disp As Boolean, ByRef Project As CountryLookup.ProjectModel) As Double
        Dim GroundX As Double(), GroundY As Double()
        Dim Surface As New SurfaceLineModule.SurfaceLine()
        Dim Soil As EarthPressure.SoilLayer2
        Dim Analysis As New SlopeStability2.SlopeAnalysis()
        Dim Slip As SlopeStability2.SlipPoint
        Dim Result As Double
        Dim IsMax As Boolean = BinaryResources.GetInt(0) <> 0
        Dim k As Integer
        Dim AngleStart As Double, AngleEnd As Double, AngleMid As Double, AngleStep As Double
        Dim nAngles As Integer
        Dim Wedge As Double
        Dim ActiveSide As Boolean
        Dim Angles As Double(), Forces As Double()

        ' Soil properties are sampled at a point offset from the wall toward Side and above YF,
        ' and only Soil.FrictionAngle is used, to set the angle range.
        Dim SoilX As Double = X0 + BinaryResources.GetDouble(240) * Side
        Dim SoilY As Double = YF + BinaryResources.GetDouble(240)
        Soil = UnitConversions.SoilAt_XYZ_BASE(WallIndex, SoilX, SoilY, Ord, Boring, SoilLayers, Codes, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Project, BinaryResources.GetDouble(8))

        ' ActiveSide stays at its GetInt(1)-based value in every branch except the last, where it
        ' is switched to the GetInt(0)-based value.
        ActiveSide = BinaryResources.GetInt(1) <> 0
        ' The four branches combine Side with IsMax; each sets the Wedge angle and a mid angle
        ' offset from a base angle by plus or minus half the friction angle.
        If Side <= BinaryResources.GetInt(1) Then
            If IsMax Then
                Wedge = BinaryResources.GetDouble(393) - Soil.FrictionAngle / BinaryResources.GetDouble(11)
                AngleMid = BinaryResources.GetDouble(231) - Soil.FrictionAngle / BinaryResources.GetDouble(11)
                ' Start and end angles are scaled from the mid angle by the stage's wedge MaxDepth
                ' and MaxDepthFactor through Tan and Atan, then shifted by a stored angle.
                AngleStart = Atan(Ord.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).WedgeSettingsData.MaxDepth * Tan(AngleMid))
                AngleEnd = Atan(Ord.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).WedgeSettingsData.MaxDepthFactor * Tan(AngleMid))
                AngleStart = AngleStart + BinaryResources.GetDouble(12)
                AngleEnd = AngleEnd + BinaryResources.GetDouble(12)
            Else
                Wedge = BinaryResources.GetDouble(393) + Soil.FrictionAngle / BinaryResources.GetDouble(11)
                AngleMid = BinaryResources.GetDouble(231) + Soil.FrictionAngle / BinaryResources.GetDouble(11)
                AngleStart = Atan(Ord.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).WedgeSettingsData.MaxDepth * Tan(AngleMid))
                AngleEnd = Atan(Ord.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).WedgeSettingsData.MaxDepthFactor * Tan(AngleMid))
                AngleStart = AngleStart + BinaryResources.GetDouble(12)
                AngleEnd = AngleEnd + BinaryResources.GetDouble(12)
            End If
        ElseIf IsMax Then
            Wedge = BinaryResources.GetDouble(231) + Soil.FrictionAngle / BinaryResources.GetDouble(11)
            AngleMid = BinaryResources.GetDouble(231) - Soil.FrictionAngle / BinaryResources.GetDouble(11)
            AngleStart = Atan(Ord.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).WedgeSettingsData.MaxDepth * Tan(AngleMid))
            AngleEnd = Atan(Ord.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).WedgeSettingsData.MaxDepthFactor * Tan(AngleMid))
            ' On the other side the same angles are reflected about the stored angle instead of
            ' shifted, so the wedge opens the other way.
            AngleStart = BinaryResources.GetDouble(12) - AngleStart
            AngleEnd = BinaryResources.GetDouble(12) - AngleEnd
        Else
            Wedge = BinaryResources.GetDouble(231) - Soil.FrictionAngle / BinaryResources.GetDouble(11)
            AngleMid = BinaryResources.GetDouble(231) + Soil.FrictionAngle / BinaryResources.GetDouble(11)
            ActiveSide = BinaryResources.GetInt(0) <> 0
            AngleStart = Atan(Ord.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).WedgeSettingsData.MaxDepth * Tan(AngleMid))
            AngleEnd = Atan(Ord.Walls(BinaryResources.GetInt(1)).Stages(WallIndex).WedgeSettingsData.MaxDepthFactor * Tan(AngleMid))
            AngleStart = BinaryResources.GetDouble(12) - AngleStart
            AngleEnd = BinaryResources.GetDouble(12) - AngleEnd
        End If

        ' The number of trial angles follows a fixed angular step and is never below the
        ' GetInt(16) minimum.
        nAngles = CInt(Abs(AngleStart - AngleEnd) / BinaryResources.GetDouble(849))
        nAngles = Max(nAngles, BinaryResources.GetInt(16))
        AngleStep = (AngleEnd - AngleStart) / nAngles
        ' If start and end coincide, the step would be zero and every trial angle identical, so
        ' the fixed step is used instead.
        If AngleStep = BinaryResources.GetDouble(8) Then
            AngleStep = BinaryResources.GetDouble(849)
        End If

        ' GroundX and GroundY are filled with the ground surface for this wall; every trial
        ' surface is built against them.
        SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(WallIndex, Ord, GroundX, GroundY, BinaryResources.GetInt(0) <> 0)

        Angles = New Double(nAngles + BinaryResources.GetInt(0) - 1) {}
        Forces = New Double(nAngles + BinaryResources.GetInt(0) - 1) {}
        ' Trial angles run from AngleStart in equal steps; the last entry is then set to AngleEnd
        ' exactly, so rounding cannot move the range end.
        For k = BinaryResources.GetInt(1) To nAngles Step BinaryResources.GetInt(0)
            Angles(k) = AngleStart + AngleStep * k
        Next
        Angles(nAngles) = AngleEnd
        ' The Wedge angle is inserted into the trial list; the following loop reads the upper
        ' bound of Angles after this call, so it covers whatever entries the call leaves.
        GeometryHelpers.Path_Insert_Xintersect(Angles, Forces, Wedge)

        ' For each trial angle, a surface through the offset point at YF is generated and its
        ' horizontal force is stored in the matching Forces entry.
        For k = BinaryResources.GetInt(1) To Angles.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            Surface.Generate_SurfaceFromAngleAndPoint(Surface, Angles(k), X0 + BinaryResources.GetDouble(240) * Side, YF, GroundX, GroundY)
            Analysis.DR_Side = Side
            ' IsMax is reassigned on every pass and is not changed afterwards, so this value, not
            ' the one used in the side branches, decides the final max-or-min selection.
            IsMax = BinaryResources.GetInt(0) <> 0
            Forces(k) = Analysis.CustomSurface_HorizontalForce(ActiveSide, IsMax, alphaD, WallIndex, Ord, Codes, Boring, SoilLayers, Ord.Supports(BinaryResources.GetInt(1)), Slip,
                                                               BinaryResources.GetDouble(9), BinaryResources.GetInt(1), UseTension, GroundX, GroundY, FullSurcharge, Surface,
                                                               BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8),
                                                               BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0,
                                                               Coefficient, Fact180, phir, NO_Disp,
                                                               BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9),
                                                               BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(9),
                                                               BinaryResources.GetInt(1) <> 0, Project)
        Next

        ' The governing force is the extreme over all trial surfaces: the largest when IsMax is
        ' True, otherwise the smallest.
        If IsMax Then
            Result = GeometryHelpers.Array_FindMax(Forces)
        Else
            Result = GeometryHelpers.Array_FindMin(Forces)
        End If
        Return Result
    End Function

#End Region

End Module
