Partial Module SlopeStability2

    Partial Public Class Slice

        ''' <summary>
        ''' Fills this slice's geometry, water and strength fields for one column. Geometry runs
        ''' only when CalculateGeometry is set. The left side runs when IncludeLeft is set, and the
        ''' right side when IncludeRight is set or WallIndex is below a resource threshold. Side
        ''' soil properties are set last, when LineForce_Disturbed_True is set. r_Method is
        ''' overwritten as each stage starts, so on return or on an exception it holds the label of
        ''' the last stage entered.
        ''' </summary>
        Public Sub SetSliceParameters(ByRef sl As SummaryTableBuilder.DesignSection, ByRef boringData As BoringHelpers.Boring, ByVal ColumnIndex As Integer,
                                      ByRef soil As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet,
                                      ByRef R_Index As Integer, ByRef r_Method As String, ByVal CalculateGeometry As Boolean,
                                      ByRef IncludeLeft As Boolean, ByRef IncludeRight As Boolean, ByRef UseLineForce As Boolean,
                                      ByRef FilterWasApplied As Boolean, ByRef ConvertFilterIntext As Boolean, ByRef analysis As SlopeAnalysis,
                                      ByRef P() As Double, ByRef Q() As Double, ByRef UseLinePoints As Boolean,
                                      ByRef LineForce_Disturbed_True As Boolean, ByRef dynamicStress As Double,
                                      ByRef project As CountryLookup.ProjectModel, ByRef Built_in_the_Water As Boolean,
                                      ByRef refill_slope As Double, ByRef failureType As Integer,
                                      ByRef searchSettings As SlopeSearchSettings, Optional ByVal useSoilAtX As Boolean = True)
            Dim iii, BD As Integer, soilProps As EarthPressure.SoilLayer2, y1, y2, ang, ld3 As Double, c_Line, b_line As Double
            Dim leftWaterIndex, rightWaterIndex As Integer, leftYs() As Double, rightYs() As Double
            Dim UseSoilMassProperties As Boolean
            ' soilProps starts as a fresh layer and is replaced only when a soil lookup below
            ' runs; otherwise the rock-strength calls further down receive this default.
            soilProps = New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)

            ' r_Method is reset before any work, so a caller never sees a label left over from a
            ' previous slice.
            r_Method = TextDecoder.Decode("", 63483)
            ' Bearing and ExtraLoadY3 are reset on every call, even when geometry is not
            ' recalculated, because SetSumFx and SetSumFxNoSupports add Bearing directly.
            Bearing = BinaryResources.GetDouble(8)
            ExtraLoadY3 = BinaryResources.GetDouble(8)
            If CalculateGeometry Then
                ' ld3 is a fraction of the slice width. The surface is sampled that far inside
                ' each edge, so each head comes from within the slice's own span rather than
                ' exactly on a boundary.
                ld3 = System.Math.Abs(RightX - LeftX) / BinaryResources.GetDouble(86)
                LeftHead = SurfaceCalculations.Y_SurfaceGeneral(ColumnIndex, LeftX + ld3, sl, project)
                RightHead = SurfaceCalculations.Y_SurfaceGeneral(ColumnIndex, RightX - ld3, sl, project)


                ' Where the line points P/Q hold two consecutive entries with the same x at a
                ' slice edge (a vertical step), the head is replaced by the higher Q of that pair.
                ' The comparison rounds both x values to the same digit count so small floating
                ' differences still match.
                If UseLinePoints AndAlso P IsNot Nothing Then

                    ' The scan direction depends on R_Index. When several pairs share the edge x,
                    ' a forward scan keeps the first pair and a backward scan keeps the last,
                    ' because Exit For stops at the first hit.
                    If (R_Index <= BinaryResources.GetInt(1)) Then
                        For iii = BinaryResources.GetInt(0) To P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                            If System.Math.Round(P(iii), BinaryResources.GetInt(15)) = System.Math.Round(LeftX, BinaryResources.GetInt(15)) Then
                                If P(iii) = P(iii - BinaryResources.GetInt(0)) Then LeftHead = System.Math.Max(Q(iii), Q(iii - BinaryResources.GetInt(0))) : Exit For
                            End If
                        Next
                    Else
                        For iii = P.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(0) Step -1
                            If System.Math.Round(P(iii), BinaryResources.GetInt(15)) = System.Math.Round(LeftX, BinaryResources.GetInt(15)) Then
                                If P(iii) = P(iii - BinaryResources.GetInt(0)) Then LeftHead = System.Math.Max(Q(iii), Q(iii - BinaryResources.GetInt(0))) : Exit For
                            End If
                        Next
                    End If
                    ' The left head is always checked against the line points in this block, but
                    ' the right head only when IncludeRight is set.
                    If IncludeRight Then
                        If (R_Index <= BinaryResources.GetInt(1)) Then
                            For iii = BinaryResources.GetInt(0) To P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                If System.Math.Round(P(iii), BinaryResources.GetInt(15)) = System.Math.Round(RightX, BinaryResources.GetInt(15)) Then
                                    If P(iii) = P(iii - BinaryResources.GetInt(0)) Then RightHead = System.Math.Max(Q(iii), Q(iii - BinaryResources.GetInt(0))) : Exit For
                                End If
                            Next
                        Else
                            For iii = P.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(0) Step -1
                                If System.Math.Round(P(iii), BinaryResources.GetInt(15)) = System.Math.Round(RightX, BinaryResources.GetInt(15)) Then
                                    If P(iii) = P(iii - BinaryResources.GetInt(0)) Then RightHead = System.Math.Max(Q(iii), Q(iii - BinaryResources.GetInt(0))) : Exit For
                                End If
                            Next
                        End If
                    End If
                End If

                'Get geometric Parameters
                DeltaX = System.Math.Abs(LeftX - RightX)
                ' BaseAngle is the slope of the base chord. For example, BottomLeftY 5,
                ' BottomLevel 3 and DeltaX 2 give Atan(2/2) = 0.785 rad. If LeftX equals RightX,
                ' DeltaX is zero and the Double division gives an infinity (or NaN for 0/0)
                ' instead of an exception.
                BaseAngle = System.Math.Atan((BottomLeftY - BottomLevel) / DeltaX)
                ' ForceInclination is the same slope measure applied to the top edge, from
                ' LeftHead to RightHead.
                ForceInclination = System.Math.Atan((LeftHead - RightHead) / DeltaX)
                'calculate the slope angles for the bottom
                If R_Index <> 0 Then
                    ' For a nonzero R_Index, Gap and Head are the base and top angles scaled by a
                    ' factor built from R_Index. Otherwise they equal the angles unchanged. Gap
                    ' later feeds the cosine used for the rock sigma3.
                    Gap = (BinaryResources.GetInt(1) - R_Index) * BaseAngle : Head = (BinaryResources.GetInt(1) - R_Index) * ForceInclination
                Else
                    Gap = BaseAngle : Head = ForceInclination
                End If
                ' Length is the base chord and Depth3 the top chord, both formed from DeltaX and
                ' the vertical difference through Sqrt. CalculateWeightAndAverageParameters
                ' multiplies base and top pressures by them.
                Length = System.Math.Sqrt(DeltaX ^ BinaryResources.GetDouble(11) + (BottomLeftY - BottomLevel) ^ BinaryResources.GetDouble(11))
                Depth3 = System.Math.Sqrt(DeltaX ^ BinaryResources.GetDouble(11) + (LeftHead - RightHead) ^ BinaryResources.GetDouble(11))

                'get the coordinates
                r_Method = TextDecoder.Decode("", 62216)
                ' Walls are scanned in index order. For walls of the type tested below, the
                ' tie-rod polygon can only raise the heads. For other walls, a slice that exactly
                ' spans the wall section pins both heads to the wall top and ends the scan.
                For BD = BinaryResources.GetInt(1) To sl.GetNumberOfWalls() Step BinaryResources.GetInt(0)
                    If sl.Walls(BD).MyWall.WallType() <> BinaryResources.GetInt(18) Then

                        ' Both edges are rounded before comparing, so the slice must coincide with
                        ' the wall's left face and its left face plus the section width, up to
                        ' rounding.
                        If Math.Round(LeftX, BinaryResources.GetInt(2)) = Math.Round(sl.Walls(BD).MyWall.X, BinaryResources.GetInt(2)) And Math.Round(RightX, BinaryResources.GetInt(2)) = Math.Round(sl.Walls(BD).MyWall.X + sl.GetWallSection(BD, project).X, BinaryResources.GetInt(2)) Then


                            If sl.WallIsActive(ColumnIndex, BD) Then


                                ' y1 takes the highest of the last left-surface point, the first
                                ' right-surface point, the active wall top and C_elevation_Right.
                                ' Both heads get this one level, so the top edge over a wall is
                                ' flat.
                                y1 = System.Math.Max(sl.Walls(BD).Stages(ColumnIndex).LeftSurface(sl.Walls(BD).Stages(ColumnIndex).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, sl.Walls(BD).Stages(ColumnIndex).RightSurface(BinaryResources.GetInt(1)).Y)
                                y1 = System.Math.Max(y1, sl.Walls(BD).Stages(ColumnIndex).WallTopActive)
                                y1 = System.Math.Max(y1, sl.Walls(BD).Stages(ColumnIndex).C_elevation_Right)
                                LeftHead = y1
                                RightHead = y1
                                WallIndex = BD
                                y2 = sl.Walls(BD).Stages(ColumnIndex).WallBottomActive
                                ' IsBelowWall is decided by whether the higher base corner lies at
                                ' or above the active wall bottom.
                                If System.Math.Max(BottomLeftY, BottomLevel) >= y2 Then IsBelowWall = BinaryResources.GetInt(0) <> 0 Else IsBelowWall = BinaryResources.GetInt(1) <> 0
                                ' Only the first active matching wall is used; later walls,
                                ' including any tie-rod polygons after it, are not examined.
                                Exit For
                            End If

                        End If
                    Else
                        If sl.WallIsActive(ColumnIndex, BD) Then
                            With sl.Walls(BD).TieRods

                                ' c_Line and b_line are the x extent of the tie-rod node polygon.
                                ' The strict comparisons skip an edge lying exactly on the
                                ' polygon's leftmost or rightmost x.
                                c_Line = GeometryHelpers.Array_FindMin(.NodeX)
                                b_line = GeometryHelpers.Array_FindMax(.NodeX)
                                If LeftX > c_Line And LeftX < b_line Then
                                    ' All polygon crossings at LeftX are collected and their
                                    ' maximum is taken. Math.Max with the current head means the
                                    ' polygon can raise a head but never lower it.
                                    GeometryHelpers.Inter_ClosedPath_MultiYatX(.NodeX, .NodeY, leftYs, LeftX, BinaryResources.GetInt(1) <> 0)
                                    LeftHead = System.Math.Max(LeftHead, GeometryHelpers.Array_FindMax(leftYs))
                                End If
                                If RightX > c_Line And RightX < b_line Then
                                    GeometryHelpers.Inter_ClosedPath_MultiYatX(.NodeX, .NodeY, rightYs, RightX, BinaryResources.GetInt(1) <> 0)
                                    RightHead = System.Math.Max(GeometryHelpers.Array_FindMax(rightYs), RightHead)
                                End If

                                'the new code for rectangular
                                Adjust_RTwallIntersection(sl.Walls(BD).TieRods, project.Concrete, sl.ProjectInfo)
                            End With

                        End If
                    End If
                Next

                'get the mass above
                Moment = (LeftHead + RightHead - BottomLeftY - BottomLevel) / BinaryResources.GetDouble(15) + (BottomLeftY + BottomLevel) / BinaryResources.GetDouble(11)

                ' Rise is the scaled sum of the two head levels minus the same scaling of the two
                ' base levels, which is zero when the top and base coincide.
                Rise = BinaryResources.GetDouble(17) * (LeftHead + RightHead) - BinaryResources.GetDouble(17) * (BottomLeftY + BottomLevel)
            End If

            ' ang is computed outside the geometry block from the current corner fields, so with
            ' CalculateGeometry off it uses values set earlier. Its sign is opposite to BaseAngle:
            ' BottomLevel 3, BottomLeftY 5 and width 2 give -0.785 rad. It is passed to both soil
            ' lookups.
            ang = System.Math.Atan((BottomLevel - BottomLeftY) / (RightX - LeftX))
            ' Xo grows with R_Index. Because only its absolute value is used, both sample points
            ' move inward: the left one to the right and the right one to the left.
            Dim Xo As Double = BinaryResources.GetDouble(480) * R_Index


            'get the water pressures
            If IncludeLeft Then
                'get the water surface. To be done only once per column
                r_Method = TextDecoder.Decode("", 60640) : Eta = FlowBoundaryHelpers.Water_EL(ColumnIndex, LeftX, sl, leftWaterIndex, sl.Walls(BinaryResources.GetInt(1)).Stages(ColumnIndex))
                'Get the JWD if applicable
                If BottomLeftY < Eta Then
                    ' Surcharge is the water pressure at the left base corner, computed only when
                    ' that corner lies below the left water elevation Eta.
                    Surcharge = FlowBoundaryHelpers.Water_UatXYZ(ColumnIndex, sl, LeftX, BottomLeftY, BinaryResources.GetDouble(8), sl.ProjectInfo)

                    ' The left line force covers the water column from the base up to the lower of
                    ' Eta and LeftHead, so water above the ground top is not counted.
                    If UseLineForce Then ForwardIncrement = FlowBoundaryHelpers.Water_LineF(ColumnIndex, LeftX, BottomLeftY, System.Math.Min(Eta, LeftHead), BinaryResources.GetDouble(9), sl, sl.ProjectInfo, project)

                    ' When the top is also submerged, the pressure there is computed as well and
                    ' the resultant height comes from the trapezoid between the top and base
                    ' pressures.
                    If LeftHead < Eta Then
                        MomentCoefficientLeft = FlowBoundaryHelpers.Water_UatXYZ(ColumnIndex, sl, LeftX, LeftHead, BinaryResources.GetDouble(8), sl.ProjectInfo)
                        CentroidLeftX = GeometryHelpers.TrapezoidRight_Center(LeftHead - BottomLeftY, MomentCoefficientLeft, Surcharge)
                    Else
                        ' When the water line lies below the top, the top pressure takes a
                        ' resource value and the centroid is placed from the submerged height Eta
                        ' - BottomLeftY over a constant, measured up from the base.
                        MomentCoefficientLeft = BinaryResources.GetDouble(8)
                        CentroidLeftX = (Eta - BottomLeftY) / BinaryResources.GetDouble(43) + BottomLeftY
                    End If
                Else
                    ' A dry base puts the centroid at the base corner and resets the base pressure
                    ' and line force, so the values from a previous call do not carry over.
                    CentroidLeftX = BottomLeftY : Surcharge = BinaryResources.GetDouble(8) : ForwardIncrement = BinaryResources.GetDouble(8)
                End If
                r_Method = TextDecoder.Decode("", 62385)

                ' This is decided before the soil lookup because it is passed to SoilAt_XYZ_DS for
                ' the same corner.
                UseSoilMassProperties = analysis.UseSoilMassParameters(LeftX, BottomLeftY)

                ' w_2 starts as Eta. It is replaced by the wave-adjusted elevation only when wave
                ' pressures are enabled and the stage's wave design method exceeds the threshold.
                Dim w_2 As Double = Eta
                If searchSettings.UseWavePressuresOnSurface And sl.Walls(BinaryResources.GetInt(1)).Stages(ColumnIndex).WaveSettings.DesignMethod > BinaryResources.GetInt(1) Then w_2 = sl.FindApplicableWaterElevationForWave(LeftX, ColumnIndex, w_2, BinaryResources.GetInt(0) <> 0)
                r_Method = TextDecoder.Decode("", 59589)
                ' Factor is the vertical stress from SVE at the left sample point, shifted inward
                ' by |Xo|, using the possibly wave-adjusted water level w_2.
                Factor = SurfaceCalculations.SVE(project.Slabs, ColumnIndex, LeftX + System.Math.Abs(Xo), BottomLeftY, w_2, BinaryResources.GetDouble(8), boringData,
                                                 BinaryResources.GetInt(1) <> 0, sl.ProjectInfo.UnitSystem, soil, sl, BinaryResources.GetInt(1) <> 0, FilterWasApplied,
                                                 soilCodes, BinaryResources.GetInt(0) <> 0, project)

                ' For a slice built in the water, the base pressure becomes a share of the
                ' vertical stress, and the top pressure is replaced. For example, refill_slope 0.4
                ' and Factor 100 give Surcharge 40.
                If Built_in_the_Water Then Surcharge = refill_slope * Factor : MomentCoefficientLeft = BinaryResources.GetDouble(8)

                ' Capacity adds the top pressure to the vertical stress and subtracts the base
                ' pressure. For example, Factor 100, MomentCoefficientLeft 10 and Surcharge 30
                ' give 80. The rock branch below uses Capacity as its stress input.
                Capacity = Factor + MomentCoefficientLeft - Surcharge
                r_Method = TextDecoder.Decode("", 60845)
                ' The left soil lookup is gated on IsActive3 or useSoilAtX. When it is skipped,
                ' every left strength field keeps the value it had before this call.
                If If(IsActive3, 1, 0) = BinaryResources.GetInt(1) Or If(useSoilAtX, 1, 0) = BinaryResources.GetInt(1) Then

                    ' The sample point moves along the base chord: |Xo| to the right and
                    ' |Xo|·tan(BaseAngle) lower. For example, |Xo| = 1 with a 45° base gives a
                    ' point 1 right and 1 down, still on the chord.
                    soilProps = UnitConversions.SoilAt_XYZ_DS(ColumnIndex, LeftX + System.Math.Abs(Xo), BottomLeftY - System.Math.Abs(Xo) * System.Math.Tan(BaseAngle), sl, boringData, soil, soilCodes, BinaryResources.GetInt(0) <> 0, FilterWasApplied, ConvertFilterIntext, UseSoilMassProperties, project.Slabs, project, ang)
                    ' Cohesion is scaled by ProjectInfo.w, and the rock Qu is divided by F_Su of
                    ' one soil-code case before it is stored.
                    Depth = soilProps.FrictionAngle : LeftC = soilProps.Cohesion * sl.ProjectInfo.w : FirstMode = soilProps.SoilType : EndNode = soilProps.RockStrengthModel
                    LeftRockQu = soilProps.RockQu / soilCodes.Cases(BinaryResources.GetInt(1)).F_Su : LeftGsi = soilProps.GeologicalStrengthIndex : Friction = RockShearModels.ShearStrength.Return_ahb(soilProps.RockStrengthModel, soilProps.GeologicalStrengthIndex) : Cohesion = soilProps.DilationAngle : Density = soilProps.FactorJ
                    LeftMi = soilProps.HoekBrownMi : LeftDhb = soilProps.HoekBrownDisturbance
                    ' For the tested soil type under the tested undrained setting, the pore
                    ' pressures are zeroed and Capacity falls back to Factor alone. This must run
                    ' before the rock branch, which reads Capacity.
                    If FirstMode = BinaryResources.GetInt(0) And sl.Walls(BinaryResources.GetInt(1)).Stages(ColumnIndex).UndrainedAnalysis = BinaryResources.GetInt(2) Then Surcharge = BinaryResources.GetDouble(8) : MomentCoefficientLeft = BinaryResources.GetDouble(8) : Capacity = Factor

                    ' Only the tested soil type with a rock strength model at or above the
                    ' threshold is converted to equivalent Mohr-Coulomb values. Other soils keep
                    ' the values copied above.
                    If FirstMode = BinaryResources.GetInt(16) AndAlso EndNode >= BinaryResources.GetInt(0) Then

                        If searchSettings.Type = 0 Then
                            RockShearModels.ShearStrength.SetMohrCoulombForSlopeBishop(Depth, LeftC, Friction, Cohesion, Density, LeftRockQu, Capacity, LeftMi)
                        Else
                            ' sigma3 is the base stress projected by cos|Gap|. For example,
                            ' Capacity 80 with Gap 0.5 rad gives 80 × 0.8776 = 70.2.
                            Dim new_sigma3 As Double = (Capacity * System.Math.Cos(System.Math.Abs(Gap)))
                            ' Case 0 derives friction and cohesion from sigma3. The other listed
                            ' case puts the whole shear strength into LeftC and sets the friction
                            ' field to a resource constant. Any other failureType leaves both
                            ' unchanged.
                            Select Case failureType
                                Case 0
                                    RockShearModels.ShearStrength.SetMohrCoulombFromS3(Depth, LeftC, new_sigma3, soilProps)
                                Case BinaryResources.GetInt(0)
                                    LeftC = RockShearModels.ShearStrength.ReturnShearStrength(soilProps, new_sigma3)
                                    Depth = BinaryResources.GetDouble(8)
                            End Select
                        End If
                    End If
                End If
            End If
            'get the right side


            If IncludeRight Or If(WallIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                'get the water surface. To be done only once per column
                r_Method = TextDecoder.Decode("", 60084) : RightSurfaceY = FlowBoundaryHelpers.Water_EL(ColumnIndex, RightX, sl, rightWaterIndex, sl.Walls(BinaryResources.GetInt(1)).Stages(ColumnIndex))
                'Get the JWD if applicable
                If BottomLevel < RightSurfaceY Then
                    ' The right side mirrors the left. Elevation, Abscissa, Kappa and
                    ' CentroidRightX take the roles of Surcharge, MomentCoefficientLeft,
                    ' ForwardIncrement and CentroidLeftX, measured at RightX against
                    ' RightSurfaceY.
                    Elevation = FlowBoundaryHelpers.Water_UatXYZ(ColumnIndex, sl, RightX, BottomLevel, BinaryResources.GetDouble(8), sl.ProjectInfo)

                    If UseLineForce Then Kappa = FlowBoundaryHelpers.Water_LineF(ColumnIndex, RightX, BottomLevel, System.Math.Min(RightSurfaceY, RightHead), BinaryResources.GetDouble(9), sl, sl.ProjectInfo, project)

                    If RightHead < RightSurfaceY Then
                        Abscissa = FlowBoundaryHelpers.Water_UatXYZ(ColumnIndex, sl, RightX, RightHead, BinaryResources.GetDouble(8), sl.ProjectInfo)
                        CentroidRightX = GeometryHelpers.TrapezoidRight_Center(RightHead - BottomLevel, Abscissa, Elevation)
                    Else
                        Abscissa = BinaryResources.GetDouble(8)
                        CentroidRightX = (RightSurfaceY - BottomLevel) / BinaryResources.GetDouble(43) + BottomLevel
                    End If
                Else
                    ' A dry right base resets its pressure and line force, just as the left side
                    ' does.
                    CentroidRightX = BottomLevel : Elevation = BinaryResources.GetDouble(8) : Kappa = BinaryResources.GetDouble(8)
                End If


                r_Method = TextDecoder.Decode("", 59189)

                ' The soil-mass flag is recomputed for the right base corner, overwriting the
                ' left-side value.
                UseSoilMassProperties = analysis.UseSoilMassParameters(RightX, BottomLevel)

                If If(IsActive3, 1, 0) = BinaryResources.GetInt(1) Or If(useSoilAtX, 1, 0) = BinaryResources.GetInt(1) Then

                    ' The right sample moves left by |Xo| and up by |Xo|·tan(BaseAngle), which
                    ' keeps it on the base chord from the other end.
                    soilProps = UnitConversions.SoilAt_XYZ_DS(ColumnIndex, RightX - System.Math.Abs(Xo), BottomLevel + System.Math.Abs(Xo) * System.Math.Tan(BaseAngle), sl, boringData, soil, soilCodes, BinaryResources.GetInt(0) <> 0, FilterWasApplied, ConvertFilterIntext, UseSoilMassProperties, project.Slabs, project, ang)
                    ' The right-side fields mirror the left ones: RightBaseAngle and Acceleration
                    ' hold friction and scaled cohesion, and Energy holds the rock Qu divided by
                    ' F_Su.
                    RightBaseAngle = soilProps.FrictionAngle : Acceleration = soilProps.Cohesion * sl.ProjectInfo.w : Iteration = soilProps.SoilType : Phase = soilProps.RockStrengthModel
                    Energy = soilProps.RockQu / soilCodes.Cases(BinaryResources.GetInt(1)).F_Su : Gamma3 = soilProps.GeologicalStrengthIndex : Ratio = RockShearModels.ShearStrength.Return_ahb(soilProps.RockStrengthModel, soilProps.GeologicalStrengthIndex) : Alpha = soilProps.DilationAngle : Beta = soilProps.FactorJ
                    Delta = soilProps.HoekBrownMi : Epsilon = soilProps.HoekBrownDisturbance
                End If


                r_Method = TextDecoder.Decode("", 63516)
                ' This w_2 is a separate local in this block, so the left-side wave adjustment
                ' does not leak into the right side.
                Dim w_2 As Double = RightSurfaceY
                If searchSettings.UseWavePressuresOnSurface AndAlso sl.Walls(BinaryResources.GetInt(1)).Stages(ColumnIndex).WaveSettings.DesignMethod > BinaryResources.GetInt(1) Then w_2 = sl.FindApplicableWaterElevationForWave(RightX, ColumnIndex, w_2, BinaryResources.GetInt(0) <> 0)
                ' Margin is the right-side vertical stress from SVE, taken at the inward-shifted
                ' point.
                Margin = SurfaceCalculations.SVE(project.Slabs, ColumnIndex, RightX - System.Math.Abs(Xo), BottomLevel, w_2, BinaryResources.GetDouble(8), boringData,
                                                 BinaryResources.GetInt(1) <> 0, sl.ProjectInfo.UnitSystem, soil, sl, BinaryResources.GetInt(1) <> 0, FilterWasApplied,
                                                 soilCodes, BinaryResources.GetInt(0) <> 0, project)

                ' Built-in-the-water handling is the same as on the left, with Margin in place of
                ' Factor.
                If Built_in_the_Water Then Elevation = refill_slope * Margin : Abscissa = BinaryResources.GetDouble(8)

                Demand = Margin + Abscissa - Elevation
                ' Unlike the left side, this undrained check runs outside the soil lookup. When
                ' the lookup above was skipped, Iteration still holds the soil type from an
                ' earlier call.
                If Iteration = BinaryResources.GetInt(0) And sl.Walls(BinaryResources.GetInt(1)).Stages(ColumnIndex).UndrainedAnalysis = BinaryResources.GetInt(2) Then
                    Elevation = BinaryResources.GetDouble(8) : Abscissa = BinaryResources.GetDouble(8)
                    Demand = Margin

                End If
                ' The right side uses the same rock conversion as the left, with Demand as its
                ' stress input. The Bishop form receives Demand rather than sigma3.
                If Iteration = BinaryResources.GetInt(16) AndAlso Phase >= BinaryResources.GetInt(0) Then
                    Dim new_sigma3 As Double = (Demand * System.Math.Cos(System.Math.Abs(Gap)))
                    If searchSettings.Type = 0 Then
                        RockShearModels.ShearStrength.SetMohrCoulombForSlopeBishop(RightBaseAngle, Acceleration, Ratio, Alpha, Beta, Energy, Demand, Delta)
                    Else
                        Select Case failureType
                            Case 0
                                RockShearModels.ShearStrength.SetMohrCoulombFromS3(RightBaseAngle, Acceleration, new_sigma3, soilProps)
                            Case BinaryResources.GetInt(0)
                                ' In the shear-strength case, the result is divided by F_Su before
                                ' it becomes the right cohesion.
                                Acceleration = RockShearModels.ShearStrength.ReturnShearStrength(soilProps, new_sigma3) / (soilCodes.Cases(BinaryResources.GetInt(1)).F_Su)
                                RightBaseAngle = BinaryResources.GetDouble(8)
                        End Select
                    End If
                End If
            End If

            'get the dynamic loading
            If LineForce_Disturbed_True Then
                ' Each side's dynamic soil properties are set only when that side is included. The
                ' first flag tells SetSideSoilProperties which side it is filling.
                Dim D_Stress As Double = dynamicStress
                If IncludeLeft Then SetSideSoilProperties(BinaryResources.GetInt(0) <> 0, D_Stress, LeftFriction, LeftCohesionArray, LeftSliceX, CohesionValues, Forces, sl, ColumnIndex, boringData, soilCodes, soil, project)
                If IncludeRight Then SetSideSoilProperties(BinaryResources.GetInt(1) <> 0, D_Stress, RightFriction, Pressures, RightSliceX, CohesionValuesRight, RightSoilCohesion, sl, ColumnIndex, boringData, soilCodes, soil, project)
            End If
        End Sub
        ''' <summary>
        ''' Averages the left and right values of SI into base quantities: friction from Depth and
        ''' RightBaseAngle, and cohesion from LeftC and Acceleration. The weight is the stresses
        ''' Factor and Margin times DeltaX, the base water force the base pressures times Length,
        ''' and the top load the top pressures times Depth3. It must run after SetSliceParameters
        ''' has filled both sides.
        ''' </summary>
        Public Sub CalculateWeightAndAverageParameters(ByRef SI As Slice)
            With SI
                .FrictionAngle = BinaryResources.GetDouble(17) * (.Depth + .RightBaseAngle)
                .Cohesion2 = BinaryResources.GetDouble(17) * (.LeftC + .Acceleration)
                .LoadFactor = BinaryResources.GetDouble(17) * (.Factor + .Margin) * .DeltaX
                .BaseShearForce = BinaryResources.GetDouble(17) * (.Surcharge + .Elevation) * .Length
                ' The correction applies only to a positive base water force on a sloped base with
                ' one corner above its water line. For example, BottomLeftY 10, BottomLevel 4 and
                ' Eta 7 keep only the right pressure, over a fraction 3/6 = 0.5 of Length.
                If .BaseShearForce > BinaryResources.GetDouble(8) AndAlso (.BottomLeftY > .Eta Or .BottomLevel > .RightSurfaceY) AndAlso .BottomLeftY <> .BottomLevel Then
                    'IF BOTH WATER LINES ARE BELOW the ground on one side
                    'you get a false net force on that element downward.  So we need to check that
                    If .BottomLeftY > .Eta Then
                        'this means both lines are below and we cannot have a net foce downward like this
                        .BaseShearForce = BinaryResources.GetDouble(17) * .Elevation * .Length * System.Math.Abs(.Eta - .BottomLevel) / System.Math.Abs(.BottomLeftY - .BottomLevel)
                    Else
                        'this means it is above the ground
                        .BaseShearForce = BinaryResources.GetDouble(17) * .Surcharge * .Length * System.Math.Abs(.RightSurfaceY - .BottomLeftY) / System.Math.Abs(.BottomLeftY - .BottomLevel)
                    End If
                End If


                ' The top water force uses both top pressures over the top chord Depth3.
                .ExternalLoad = BinaryResources.GetDouble(17) * (.MomentCoefficientLeft + .Abscissa) * .Depth3
            End With
            'center point is calculated later elsewhere

        End Sub
        ''' <summary>
        ''' Radius is a scaled sum of the distances from centre (x, y) to the base-left and
        ''' base-right corners. x and y are not modified despite being ByRef.
        ''' </summary>
        Public Sub SetRadius(ByRef x As Double, ByRef y As Double)
            Radius = BinaryResources.GetDouble(17) * (System.Math.Sqrt((x - LeftX) ^ BinaryResources.GetDouble(11) + (y - BottomLeftY) ^ BinaryResources.GetDouble(11)) + System.Math.Sqrt((x - RightX) ^ BinaryResources.GetDouble(11) + (y - BottomLevel) ^ BinaryResources.GetDouble(11)))
        End Sub
        Public Sub SetSumFy()
            ' The terms added are ExternalForceB, the weight multiplied by a constant minus
            ' Anchor, and BottomWaterForce. The base water force is then subtracted through |cos
            ' BaseAngle|, and the top loads are added through |cos ForceInclination|. The absolute
            ' cosines keep each term's sign independent of which way the edge slopes. The result
            ' is rounded to a resource digit count.
            Heave = Math.Round(ExternalForceB + LoadFactor * (BinaryResources.GetDouble(9) - Anchor) + BottomWaterForce - BaseShearForce * System.Math.Abs(Math.Cos(BaseAngle)) + (ExternalLoad + AuxiliaryLoad) * System.Math.Abs(Math.Cos(ForceInclination)), BinaryResources.GetInt(19))
        End Sub
        ''' <summary>
        ''' Same vertical sum as SetSumFy, but without ExternalForceB and without the base water
        ''' force term. BottomWaterForce is still included.
        ''' </summary>
        Public Function SumFyNoBottomWaterNoSupports() As Double
            Return Math.Round(LoadFactor * (BinaryResources.GetDouble(9) - Anchor) + BottomWaterForce + (ExternalLoad + AuxiliaryLoad) * System.Math.Abs(Math.Cos(ForceInclination)), BinaryResources.GetInt(19))
        End Function
        ''' <summary>
        ''' Differs from SetSumFy only by leaving out the base water force term; ExternalForceB
        ''' stays in.
        ''' </summary>
        Public Function SumFyNoBottomWater() As Double
            Return Math.Round(ExternalForceB + LoadFactor * (BinaryResources.GetDouble(9) - Anchor) + BottomWaterForce + (ExternalLoad + AuxiliaryLoad) * System.Math.Abs(Math.Cos(ForceInclination)), BinaryResources.GetInt(19))
        End Function
        Public Sub SetSumFx()
            ' The horizontal sum adds HorizontalDelta, Bearing and Nu, the base water force
            ' through ArrowLength, and the top loads through sin ForceInclination. It then adds
            ' the net side line force, ForwardIncrement minus Kappa.
            RestoringForce = Math.Round(HorizontalDelta + Bearing + Nu + BaseShearForce * ArrowLength + (ExternalLoad + AuxiliaryLoad) * System.Math.Sin(ForceInclination) + ForwardIncrement - Kappa, BinaryResources.GetInt(19))

        End Sub
        Public Sub SetSumFxNoSupports()
            ' Besides leaving out HorizontalDelta, this version subtracts the top-load sine term
            ' instead of adding it, so the two results differ by more than the dropped term.
            RestoringForce = Math.Round(Bearing + Nu + BaseShearForce * ArrowLength - (ExternalLoad + AuxiliaryLoad) * System.Math.Sin(ForceInclination) + ForwardIncrement - Kappa, BinaryResources.GetInt(19))
        End Sub
        Public Sub Draw(ByRef gr As System.Drawing.Graphics, ByRef trans As GraphDrawing2.GraphSettings, ByVal XShift As Double, ByVal YShift As Double)

        End Sub
        ''' <summary>
        ''' Copies the listed fields into S. Fields not listed here, such as Gap, Head, Rise,
        ''' FirstMode, Iteration, Friction, LeftGsi, LeftMi, Gamma3, Ratio, Delta, Epsilon and the
        ''' side arrays, keep whatever S already held.
        ''' </summary>
        Public Sub CopyTo(ByRef S As Slice)

            S.Index = Index
            S.DR_Side = DR_Side
            S.LeftX = LeftX
            S.RightX = RightX
            S.BottomLeftY = BottomLeftY
            S.BottomLevel = BottomLevel
            S.BaseAngle = BaseAngle
            S.Radius = Radius
            S.Depth2 = Depth2
            S.DeltaX = DeltaX
            S.Length = Length
            S.Depth3 = Depth3
            S.LeftHead = LeftHead
            S.RightHead = RightHead
            S.ForceInclination = ForceInclination
            S.LoadFactor = LoadFactor
            S.Moment = Moment
            S.Area = Area
            S.BaseShearForce = BaseShearForce
            S.ExternalLoad = ExternalLoad
            S.EffectiveForce = EffectiveForce
            S.UpliftForce = UpliftForce
            S.Cohesion3 = Cohesion3
            S.Drag = Drag
            S.FrictionAngle = FrictionAngle
            S.Cohesion2 = Cohesion2
            S.Depth = Depth
            S.LeftRockQu = LeftRockQu
            S.EndNode = EndNode
            S.Cohesion = Cohesion
            S.Density = Density
            S.LeftC = LeftC
            S.RightBaseAngle = RightBaseAngle
            S.Acceleration = Acceleration
            S.Phase = Phase
            S.Energy = Energy
            S.Alpha = Alpha
            S.Beta = Beta

            S.ForwardIncrement = ForwardIncrement
            S.Eta = Eta
            S.RightSurfaceY = RightSurfaceY
            S.CentroidLeftX = CentroidLeftX
            S.Kappa = Kappa
            S.CentroidRightX = CentroidRightX
            S.BottomWaterForce = BottomWaterForce
            S.Nu = Nu
            S.ExternalForceB = ExternalForceB
            S.HorizontalDelta = HorizontalDelta
            S.ExtraLoadX = ExtraLoadX
            S.BottomShift = BottomShift
            S.BoundaryPressure = BoundaryPressure
            S.Chi = Chi
            S.Psi = Psi
            S.InterSliceForceLeft = InterSliceForceLeft
            S.LeftLoad = LeftLoad
            S.BaseLoad = BaseLoad
            S.Offset = Offset
            S.Gradient = Gradient
            S.Curvature = Curvature
            S.Anchor = Anchor
            S.Capacity = Capacity
            S.Demand = Demand
            S.Factor = Factor
            S.Margin = Margin
            S.Surcharge = Surcharge
            S.Elevation = Elevation
            S.MomentCoefficientLeft = MomentCoefficientLeft
            S.Abscissa = Abscissa
            S.PressureUp = PressureUp
            S.PressureDown = PressureDown
            S.AuxiliaryLoad = AuxiliaryLoad
            S.Bearing = Bearing
            S.ExtraLoadY3 = ExtraLoadY3

            S.WallIndex = WallIndex
            S.IsBelowWall = IsBelowWall
            S.CoefficientLeft = CoefficientLeft
            S.Bulge = Bulge
            S.Heave = Heave
            S.Deviation = Deviation
            S.Dn = Dn
            S.Dp = Dp

        End Sub

    End Class
End Module
