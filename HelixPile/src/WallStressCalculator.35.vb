Partial Module WallStressCalculator


    ''' <summary>
    ''' Builds a two-dimensional string table with the column index first and the row index second.
    ''' The first row holds titles, the second holds units, and each later row holds one wall's peak
    ''' values. If any RT wall has the excluded tie-rod type or user points, or if no wall
    ''' qualifies, it returns Nothing instead of a table.
    ''' </summary>
    Function RT_Wall_GenerateHeelMresults_Heel_AllStagesAllWalls(ByRef projInfo As ProjectInfoHelper.ProjectInfo2, ByRef hw As SummaryTableBuilder.DesignSection) As String(,)

        'FIND RT_WALLs
        Dim i As Integer = -1
        ' Holds the indices of qualifying RT walls in ascending loop order, and that order becomes
        ' the row order of the table.
        Dim myWalls As New List(Of Integer)
        For ifnd = BinaryResources.GetInt(1) To hw.GetNumberOfWalls
            If hw.UseRT_Wall(ifnd) Then
                With hw.Walls(ifnd).TieRods
                    ' This GoTo leaves the whole function with Nothing rather than skipping just
                    ' this wall, so one such wall suppresses the table for all walls.
                    If .Type = BinaryResources.GetInt(25) Then GoTo generateExcel

                    If .useUserPTS Then GoTo generateExcel
                    ' A wall qualifies only if the largest absolute value in its ActiveForces
                    ' array is above the threshold, so walls whose values all stay at or below it
                    ' get no row.
                    If GeometryHelpers.Array_FindMaxABS(.ActiveForces) > BinaryResources.GetDouble(8) Then myWalls.Add(ifnd)
                End With
            End If
        Next
        If myWalls.Count = 0 Then GoTo generateExcel
        ' i is derived from the wall count and, together with the added offset in the next
        ' declaration, sets the upper bound of the row dimension so that both header rows and one
        ' row per wall fit.
        i = myWalls.Count - BinaryResources.GetInt(0)


        ' The first dimension is the column count, fixed from a resource value, and every column
        ' index written below must stay inside it.
        Dim res(BinaryResources.GetInt(20) - 1, i + BinaryResources.GetInt(3)) As String
        ' cc is the row cursor; it starts on the title row and is advanced before the units row
        ' and before each wall row.
        Dim cc As Integer = BinaryResources.GetInt(1)
        'titles
        res(BinaryResources.GetInt(1), cc) = "Wall Name"
        res(BinaryResources.GetInt(0), cc) = "Max Moment"
        res(BinaryResources.GetInt(3), cc) = "Max Sheer"
        res(BinaryResources.GetInt(2), cc) = "Max Thrust"

        res(BinaryResources.GetInt(15), cc) = "Min Base Heel"
        res(BinaryResources.GetInt(16), cc) = "Min Base reinf"
        res(BinaryResources.GetInt(17), cc) = "Max Base reinf"

        res(BinaryResources.GetInt(18), cc) = "Min main reinf"
        res(BinaryResources.GetInt(19), cc) = "Min secondary reinf"

        cc = cc + BinaryResources.GetInt(0)
        res(BinaryResources.GetInt(1), cc) = "Wall Name"
        ' Each unit label is assembled from decoded fragments around project fields: the first
        ' four columns use projInfo.Packaging and the later columns use projInfo.Material, each
        ' combined with projInfo.Panel.
        res(BinaryResources.GetInt(0), cc) = TextDecoder.Decode("", 61755) & projInfo.Packaging & TextDecoder.Decode("", 63415) & projInfo.Panel & TextDecoder.Decode("", 62168)
        ' The next two columns copy the unit text just built, so they always show the same units
        ' as that column.
        res(BinaryResources.GetInt(3), cc) = res(BinaryResources.GetInt(0), cc)
        res(BinaryResources.GetInt(2), cc) = res(BinaryResources.GetInt(0), cc)
        res(BinaryResources.GetInt(15), cc) = TextDecoder.Decode("", 61755) & projInfo.Packaging & TextDecoder.Decode("", 63415) & projInfo.Panel & TextDecoder.Decode("", 62168)
        res(BinaryResources.GetInt(16), cc) = TextDecoder.Decode("", 61755) & projInfo.Material & TextDecoder.Decode("", 63415) & projInfo.Panel & TextDecoder.Decode("", 62168)
        res(BinaryResources.GetInt(17), cc) = TextDecoder.Decode("", 61755) & projInfo.Material & TextDecoder.Decode("", 63415) & projInfo.Panel & TextDecoder.Decode("", 62168)
        res(BinaryResources.GetInt(18), cc) = TextDecoder.Decode("", 61755) & projInfo.Material & TextDecoder.Decode("", 63415) & projInfo.Panel & TextDecoder.Decode("", 62168)
        res(BinaryResources.GetInt(19), cc) = TextDecoder.Decode("", 61755) & projInfo.Material & TextDecoder.Decode("", 63415) & projInfo.Panel & TextDecoder.Decode("", 62168)

        ' Each wall adds exactly one row, so the row count written here matches the bound computed
        ' from myWalls.Count.
        For Each iWall In myWalls
            cc = cc + BinaryResources.GetInt(0)
            With hw.Walls(iWall).TieRods
                res(BinaryResources.GetInt(1), cc) = hw.Walls(iWall).MyWall.Name
                ' Math.Round returns a Double that is converted to String when stored. The digit
                ' count from projInfo.Flags must lie in the range Math.Round accepts, or it throws
                ' ArgumentOutOfRangeException.
                res(BinaryResources.GetInt(0), cc) = Math.Round(GeometryHelpers.Array_FindMaxABS(.ActiveForces), projInfo.Flags)
                res(BinaryResources.GetInt(3), cc) = Math.Round(GeometryHelpers.Array_FindMaxABS(.Moments), projInfo.Flags)
                res(BinaryResources.GetInt(2), cc) = Math.Round(GeometryHelpers.Array_FindMaxABS(.Forces), projInfo.Flags)

                ' From here on the columns round with an offset added to the digit count, using
                ' projInfo.Flags for this column and projInfo.Style for the rest.
                res(BinaryResources.GetInt(15), cc) = Math.Round(GeometryHelpers.Array_FindMaxABS(.EffectiveStresses), projInfo.Flags + BinaryResources.GetInt(0))
                res(BinaryResources.GetInt(16), cc) = Math.Round(GeometryHelpers.Array_FindMaxABS(.Heights2), projInfo.Style + BinaryResources.GetInt(0))
                res(BinaryResources.GetInt(17), cc) = Math.Round(GeometryHelpers.Array_FindMaxABS(.Shears), projInfo.Style + BinaryResources.GetInt(0))
                res(BinaryResources.GetInt(18), cc) = Math.Round(GeometryHelpers.Array_FindMaxABS(.AxialForces), projInfo.Style + BinaryResources.GetInt(0))
                res(BinaryResources.GetInt(19), cc) = Math.Round(GeometryHelpers.Array_FindMaxABS(.FrictionAngles), projInfo.Style + BinaryResources.GetInt(0))

            End With
        Next

        'Return
        Return res
' Every early exit jumps here, so a Nothing result is the caller's sign that there is no table to
' output.
generateExcel:
        Return Nothing
    End Function

    ''' <summary>
    ''' For stage i, recomputes the solver's vertical stress results at every elevation in
    ''' solver.RES.EL, sampling a front point and a back point at each level. The front and back
    ''' results are then reduced by their water pressures.
    ''' </summary>
    Public Sub RT_Wall_RecalSVE_BaseCustomLine(ByRef D As WallData, ByRef solver As WallAnalysis.WallSolver, ByRef PIEZs As List(Of EarthPressure.SoilLayer2), ByRef i As Integer, ByRef ourEQ As StageListHelpers.StageSettings, ByRef hw As SummaryTableBuilder.DesignSection,
                                           ByRef waterIndex As Integer, ByRef ssX As WallAnalysis.RetainingWall, ByRef project As CountryLookup.ProjectModel)

        ' u is the last elevation index, and the loop below writes exactly one result pair per
        ' elevation.
        Dim u As Integer = solver.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
        Dim waterStage As Integer

        Dim ELw As Double
        ' The front water level is taken at ssX.X and the back level at the first point of the
        ' right surface, so the two sides can have different water levels.
        ELw = FlowBoundaryHelpers.Water_EL(i, ssX.X, hw, waterStage, hw.Walls(BinaryResources.GetInt(1)).Stages(i))
        Dim ELwBack As Double
        ELwBack = FlowBoundaryHelpers.Water_EL(i, ourEQ.RightSurface(BinaryResources.GetInt(1)).X, hw, waterStage, hw.Walls(BinaryResources.GetInt(1)).Stages(i))
        ' The elevation of the last left-surface point and of the first right-surface point are
        ' passed as the specific elevations for the front and back equivalent borings.
        Dim EQ_X2 As Double = ourEQ.LeftSurface(ourEQ.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
        Dim EQ_YBack As Double = ourEQ.RightSurface(BinaryResources.GetInt(1)).Y
        For j As Integer = BinaryResources.GetInt(1) To u

            Dim x1 As Double
            Dim x2 As Double
            ' x1 and x2 are the horizontal limits found at this elevation and are used as the two
            ' sampling positions.
            Find_RT_Xlimits_AtEL(D, solver.RES.EL(j), x1, x2)

            ' Fixed offsets shift the sampling points away from the limits found at this level
            ' before the borings are built there.
            x1 = x1 + BinaryResources.GetDouble(451)
            x2 = x2 + BinaryResources.GetDouble(241)

            ' New borings are created on every pass, so values from the previous elevation cannot
            ' leak into this one.
            Dim EQbaseFront As New BoringHelpers.Boring(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            Dim EQbaseBack As New BoringHelpers.Boring(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            Dim tt As New SurfaceLineModule.SurfaceLine

            tt.GenerateEquivalentBoringAtX_SpecificEL(i, x1, hw, EQbaseFront, PIEZs, EQ_X2)
            tt.GenerateEquivalentBoringAtX_SpecificEL(i, x2, hw, EQbaseBack, PIEZs, EQ_YBack)

            ' AtRestT must be written before AtRestV, because AtRestV is AtRestT less
            ' WaterPressureO at the same elevation and stage.
            solver.AtRestT(j, i) = SurfaceCalculations.SVE_BASE(i, x1, solver.RES.EL(j), ELw, BinaryResources.GetDouble(8), ourEQ, EQbaseFront, ssX, BinaryResources.GetInt(0), hw.ProjectInfo.UnitSystem, PIEZs, hw, BinaryResources.GetInt(0), project)
            solver.AtRestV(j, i) = solver.AtRestT(j, i) - solver.WaterPressureO(j, i)


            ' The back side repeats the front calculation at x2 with the back water level and back
            ' boring.
            solver.AtRestU(j, i) = SurfaceCalculations.SVE_BASE(i, x2, solver.RES.EL(j), ELwBack, BinaryResources.GetDouble(8), ourEQ, EQbaseBack, ssX, BinaryResources.GetInt(0), hw.ProjectInfo.UnitSystem, PIEZs, hw, BinaryResources.GetInt(0), project)

            ' The back result is stored in ResultsRa, as AtRestU less WaterPressureP.
            solver.ResultsRa(j, i) = solver.AtRestU(j, i) - solver.WaterPressureP(j, i)


        Next


    End Sub
    ''' <summary>
    ''' Returns an uplift force caused by the difference between the front and back water levels
    ''' across the base, and returns its moment through momuplift. The force scales with the level
    ''' difference, the base width, GroundWater.Height and ProjectInfo.v. The moment arm is the
    ''' distance from ELvt to a point set along the base.
    ''' </summary>
    Function CALC_RT_WALL_TidalUpliftAndMoment(ByRef i As Integer, ByRef ourEQ As StageListHelpers.StageSettings, ByRef D As WallData, ByRef hw As SummaryTableBuilder.DesignSection, ByRef ELvt As Double, ByRef momuplift As Double) As Double

        ' Both outputs start at the same default value, and the early exits below leave that value
        ' in place.
        CALC_RT_WALL_TidalUpliftAndMoment = BinaryResources.GetDouble(8)
        momuplift = BinaryResources.GetDouble(8)


        Dim H As Double = D.BaseWidth
        Dim elb As Double = D.NodeY(BinaryResources.GetInt(1))
        Dim waterStage As Integer

        Dim ELw As Double = FlowBoundaryHelpers.Water_EL(i, ourEQ.LeftSurface(ourEQ.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X, hw, waterStage, hw.Walls(BinaryResources.GetInt(1)).Stages(i))
        Dim ELwBack As Double = FlowBoundaryHelpers.Water_EL(i, ourEQ.RightSurface(BinaryResources.GetInt(1)).X, hw, waterStage, hw.Walls(BinaryResources.GetInt(1)).Stages(i))

        ' When both water levels are equal there is no difference to act on, so the default value
        ' is returned.
        If ELw = ELwBack Then
            CALC_RT_WALL_TidalUpliftAndMoment = BinaryResources.GetDouble(8)
            Exit Function
        End If

        ' The force is computed only when both water levels are at or above the base elevation
        ' elb, which is the Y of the first node. Otherwise the function exits with the defaults.
        If ELw >= elb And ELwBack >= elb Then GoTo fineeee

        'no forces
        Exit Function

fineeee:
        Dim dh1 As Double
        Dim dh2 As Double
        Dim xuii As Double
        ' Example: with ELw 5 and ELwBack 3, dh1 is 2 and dh2 is 0. With ELw 3 and ELwBack 5, the
        ' other branch sets dh2 to -2, so the returned force is negative.
        If ELw > ELwBack Then
            dh1 = ELw - ELwBack
            dh2 = BinaryResources.GetDouble(8)
            ' The point used for the moment arm is placed at a fraction of the base width H from
            ' the first node, and that fraction depends on which side has the higher water level.
            xuii = D.NodeX(BinaryResources.GetInt(1)) + H / BinaryResources.GetDouble(43)
        Else
            dh2 = ELw - ELwBack
            dh1 = BinaryResources.GetDouble(8)
            xuii = D.NodeX(BinaryResources.GetInt(1)) + BinaryResources.GetDouble(11) * H / BinaryResources.GetDouble(43)
        End If

        CALC_RT_WALL_TidalUpliftAndMoment = (BinaryResources.GetDouble(17) * (dh1 + dh2) * H * hw.Walls(BinaryResources.GetInt(1)).GroundWater.Height * hw.ProjectInfo.v)
        ' Only the lever arm is taken as an absolute value, so the moment has the same sign as the
        ' returned force.
        momuplift = Math.Abs(ELvt - xuii) * CALC_RT_WALL_TidalUpliftAndMoment

    End Function
    ''' <summary>
    ''' For stage i, writes water pressure at each point of the bottom line segments. Each value is
    ''' interpolated linearly between the front pressure at the first node and the back pressure one
    ''' base width further along.
    ''' </summary>
    Sub Calc_RT_wall_PlaceBasePressureHydrostatic(ByRef i As Integer, ByRef D As WallData, ByRef ourEQ As StageListHelpers.StageSettings, ByRef hw As SummaryTableBuilder.DesignSection)


        Dim elb As Double = D.NodeY(BinaryResources.GetInt(1))
        Dim waterStage As Integer
        Dim ELw As Double = FlowBoundaryHelpers.Water_EL(i, ourEQ.LeftSurface(ourEQ.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X, hw, waterStage, hw.Walls(BinaryResources.GetInt(1)).Stages(i))
        Dim ELwBack As Double = FlowBoundaryHelpers.Water_EL(i, ourEQ.RightSurface(BinaryResources.GetInt(1)).X, hw, waterStage, hw.Walls(BinaryResources.GetInt(1)).Stages(i))
        ' When both water levels are equal, nothing is written, and any earlier values in up for
        ' this stage stay as they were.
        If ELw = ELwBack Then Exit Sub


        ' Example: with ELw 4 and elb 1, h1 is 3 × GroundWater.Height × ProjectInfo.v. A level
        ' below the base is clamped by Math.Max, so that side gets the default value.
        Dim h1 As Double = Math.Max(ELw - elb, BinaryResources.GetDouble(8)) * hw.Walls(BinaryResources.GetInt(1)).GroundWater.Height * hw.ProjectInfo.v
        Dim h2 As Double = Math.Max(ELwBack - elb, BinaryResources.GetDouble(8)) * hw.Walls(BinaryResources.GetInt(1)).GroundWater.Height * hw.ProjectInfo.v

        ' When neither side has pressure, the segments are left untouched.
        If h1 = BinaryResources.GetDouble(8) And h2 = BinaryResources.GetDouble(8) Then Exit Sub

        Dim x1 As Double = D.NodeX(BinaryResources.GetInt(1))
        Dim x2 As Double = x1 + D.BaseWidth

        For j As Integer = BinaryResources.GetInt(1) To D.LineSegments.GetUpperBound(BinaryResources.GetInt(1))

            Try
                ' Only segments whose first IsAtBot flag is set receive pressures. Each point
                ' xp(k) gets the value on the straight line from (x1, h1) to (x2, h2).
                If D.LineSegments(j).IsAtBot(BinaryResources.GetInt(1)) Then

                    For k As Integer = BinaryResources.GetInt(1) To D.LineSegments(j).up.GetUpperBound(BinaryResources.GetInt(1))

                        D.LineSegments(j).up(k, i) = GeometryHelpers.Find_VALinBetweenX(D.LineSegments(j).xp(k), x1, h1, x2, h2)

                    Next

                End If

            Catch ex As Exception
                ' An exception in one segment, such as one whose IsAtBot or up array is Nothing,
                ' is caught so the remaining segments are still processed.
                j = j
            End Try

        Next


    End Sub
    ''' <summary>
    ''' For stage i, replaces NaN values in the four spring result sets at every elevation with the
    ''' default value. This happens only for an RT wall that is inclined and whose BetaWall differs
    ''' from that default.
    ''' </summary>
    Sub RT_Wall_SetNanToZero(ByRef solver As WallAnalysis.WallSolver, ByRef i As Integer, ByRef ssX As WallAnalysis.RetainingWall)

        If ssX.UseRT_Wall = False Then Exit Sub

        If ssX.WallIsInclined = False Then Exit Sub
        If ssX.BetaWall = BinaryResources.GetDouble(8) Then Exit Sub

        Dim u As Integer = solver.RES.EL.GetUpperBound(BinaryResources.GetInt(1))

        For j As Integer = BinaryResources.GetInt(1) To u

            ' NaN never compares equal to anything, including itself, so Double.IsNaN is the only
            ' way to detect it here.
            If Double.IsNaN(solver.ActiveSpringsB(j).R(i)) Then solver.ActiveSpringsB(j).R(i) = BinaryResources.GetDouble(8)
            If Double.IsNaN(solver.ActiveSpringsA(j).R(i)) Then solver.ActiveSpringsA(j).R(i) = BinaryResources.GetDouble(8)

            If Double.IsNaN(solver.PassiveSpringsA(j).R(i)) Then solver.PassiveSpringsA(j).R(i) = BinaryResources.GetDouble(8)
            If Double.IsNaN(solver.PassiveSpringsB(j).R(i)) Then solver.PassiveSpringsB(j).R(i) = BinaryResources.GetDouble(8)

        Next
    End Sub
    Partial Public Class WallData

        Public Name As String
        Public WallHeight As Double
        Public BaseWidth As Double
        Public UseBackSlope As Boolean
        Public UseFrontSlope As Boolean
        Public Xs As Double
        Public Ys As Double
        Public Ts As Double
        Public TstemExtend As Double
        Public UseKey As Boolean
        Public Xk As Double
        Public Yk As Double
        Public Tk As Double
        Public Xh As Double
        Public Th As Double
        Public Xt As Double
        Public Tt As Double

        ''' <summary>
        ''' NodeX and NodeY are parallel arrays describing the section outline; ReturnWallBase also
        ''' uses segment indices to read NodeX.
        ''' </summary>
        Public NodeX() As Double 'coordinates for points
        Public NodeY() As Double

        ''' <summary>
        ''' Segments flagged by IsAtBot are the ones that take base water pressure and define the
        ''' base extent in ReturnWallBase.
        ''' </summary>
        Public LineSegments() As SectionGeometry.RtLine


        ''' <summary>
        ''' The REB_ and GetReinforcement members index this list directly and perform no bounds
        ''' check.
        ''' </summary>
        Public Reinforcements As New List(Of SectionModule.RebarGroup)


        Public REB_Shrink As New SlabDesign.Rebar

        Public Depth As Double
        Public REB_ShrinkAS As Double
        Public PileResults() As RebarData
        Public iTopL As Integer
        Public iTopR As Integer
        Public BottomRightIndex As Integer
        Public iKey1 As Integer
        Public iKey2 As Integer
        Public UseStem As Boolean
        Public UseToe As Boolean
        Public UseHeel As Boolean
        Public DrainBackFace As Boolean
        Public UseDriveAtBackEdge As Boolean
        Public Deflections2() As Double 'reinf per m2
        Public ActiveForces() As Double 'Acs,min
        Public PassiveForces() As Double
        Public Heights2() As Double
        Public Moments() As Double
        Public Shears() As Double
        Public ShearForces() As Double
        Public ShearStrengths() As Double
        Public Forces() As Double
        Public AxialForces() As Double
        Public EffectiveStresses() As Double
        Public CohesionValues() As Double
        Public FrictionAngles() As Double
        Public DepthLimits() As Double
        Public Depth2 As Double
        Public ProfileCount As Integer
        Public Uplifts() As Double
        Public UnitWeights() As Double
        Public Weights() As Double
        Public Depths() As Double
        Public Deflections() As Double
        Public Bearings() As Double
        Public EnclosureParamA() As Double
        Public EnclosureParamB() As Double
        Public EnclosureParamC() As Double
        Public EnclosureParamD() As Double
        Public MinCover As Double 'hmin cover
        Public Heights() As Double 'size reinf bars
        Public Qmax() As Double
        Public Accelerations() As Double 'minimummainreinf',bv
        Public MomentCapacities() As Double 'minimumsecondaryreinf',bv
        Public SpacingFactors() As Double 'Spass_fact', bv
        Public ActualSpacings() As Double  'Sact
        Public ReinfCenterHeights() As Double  'Reinf Height (center reinforcement)
        Public Angles() As Double  'Reinf Height (center reinforcement) against the water
        Public ReinfWidths() As Double  'Width of Reinforcement against the water
        Public ConcreteCompressionCapacity() As Double 'reinf_betoncapacity_in_compression
        Public Fcd() As Double 'reinf_betoncapacity_in_compression  widths
        Public CompressionCapacity2() As Double 'reinf_betoncapacity_in_compression
        Public CompressionWidths2() As Double 'reinf_betoncapacity_in_compression  widths
        Public Accumulators() As Double
        Public MaxHeelShear() As Double 'Maximum Shear at heel
        Public ExtraValuesA() As Double
        Public ExtraValuesB() As Double
        Public ExtraValuesC() As Double
        Public ReinfCenterHeightsWater() As Double  'Reinf Height (center reinforcement) against the water
        Public Yields() As Double  'Width of Reinforcement against the water
        Public SlidingFactors() As Double
        Public AddedMoments() As Double
        Public VerticalSeismicCoefficients() As Double
        Public UpliftPressures() As Double
        Public UpliftFactors() As Double
        Public StemShears() As Double
        Public StemMoments() As Double
        Public SteelStresses() As Double
        Public StabilityThrusts() As Double
        Public StabilityHeights() As Double
        Public ShotPressures() As Double
        Public ShearVelocities() As Double
        Public ShearStresses() As Double
        Public SeismicPressures() As Double
        Public SeismicIncrements() As Double
        Public SeismicHeights() As Double
        Public SeismicAngles() As Double
        Public PorePressures() As Double
        Public OverturningFactors() As Double
        Public NetMoments() As Double
        Public LiquefactionLoads() As Double
        Public LeverArms() As Double
        Public HorizontalCoefficients() As Double
        Public GlobalFactors() As Double
        Public FinalSeismicCoefficients() As Double
        Public ConcreteStresses() As Double
        Public BondStresses() As Double
        Public BearingFactors() As Double
        Public ValuesAk() As Double
        Public ValuesAl() As Double
        Public ValuesAm() As Double
        Public ValuesAo() As Double
        Public ValuesAp() As Double
        Public ValuesAq() As Double
        Public ValuesAr() As Double
        Public ValuesAt() As Double
        Public ValuesAu() As Double
        Public WallWeight As Double
        Public TopSpacingMin As Double 'width of the wall top
        Public ExtentHeightMin As Double
        Public LinkedWall As WallData
        Public ConcMatIndex As Integer
        Public ConcSteelIndex As Integer
        Public UseGFRP As Boolean
        Public GFRPmatIndex As Integer
        ''' <summary>
        ''' Compared against a resource value in ReturnArea and in the table builder above to pick
        ''' the block-based handling.
        ''' </summary>
        Public Type As Integer '5
        Public Analysis As PileAnalysisData
        Public Anchors() As SegmentGeometry.StageResults


        Public SpaceH As Double
        Public WidthH As Double
        Public Spass As Double 'alpha
        Public Sact As Double 'sactuall
        Public useUserPTS As Boolean
        Public UserPT As New List(Of GraphDrawing2.DataPoint)
        'DETAILS WINGS STEMs ETC
        Public GeneralType As Integer 'propers, piles, other

        Public Const GeneralTypeOne = 1
        Public Const GeneralTypeTwo = 2
        Public Const GeneralTypeThree = 3
        Public Const GeneralTypeFour = 4

        Public FootingPiles As New List(Of FootingModule.FootingPile)
        Public PilesAreFixed As Boolean

        Public AbutmentWidth As Double
        Public InfillZones As New List(Of FillZoneTools.FillZone)
        ''' <summary>
        ''' Quay and cap dimensions start from resource-table defaults when the object is created.
        ''' </summary>
        Public Quay_Nx As Integer = BinaryResources.GetInt(2)
        Public Quay_Ny As Integer = BinaryResources.GetInt(17)
        Public Quay_TwallExternal As Double = BinaryResources.GetDouble(15)
        Public Quay_TwallInternal As Double = BinaryResources.GetDouble(43)
        Public Quay_Tceiling As Double = BinaryResources.GetDouble(43)
        Public Quay_Tfloor As Double = BinaryResources.GetDouble(43)

        Public UseCap As Boolean
        Public h1_cap As Double = BinaryResources.GetDouble(43)
        Public h2_cap As Double = BinaryResources.GetDouble(43)
        Public L1_cap As Double = BinaryResources.GetDouble(85)
        Public L2_cap As Double = BinaryResources.GetDouble(60)

        Public CopeTop As Boolean
        Public Hcope As Double
        Public AngleCope As Double = BinaryResources.GetDouble(309) 'deg

        Public Blocks As New List(Of SegmentGeometry.SegmentBlock)

        Public Galleries As New List(Of Gallery)

        Sub New()
            Name = "Wall"
        End Sub
        ''' <summary>
        ''' An index outside the list throws ArgumentOutOfRangeException.
        ''' </summary>
        Function REB_Use(ByRef i As Integer) As Boolean
            REB_Use = Reinforcements(i).Use
        End Function
        ''' <summary>
        ''' The Integer from the resource table is converted to Boolean, so any nonzero value gives
        ''' True.
        ''' </summary>
        Public UserHasKey As Boolean = BinaryResources.GetInt(1)
        ''' <summary>
        ''' Returns one flag per reinforcement group from the loop's start index up to u, or Nothing
        ''' when u falls below that start.
        ''' </summary>
        Function REB_Use() As Boolean()
            Dim u As Integer = Reinforcements.Count - BinaryResources.GetInt(0)
            If u < BinaryResources.GetInt(1) Then Return Nothing

            Dim vals(u) As Boolean

            For i As Integer = BinaryResources.GetInt(1) To u

                vals(i) = Reinforcements(i).Use

            Next
            REB_Use = vals
        End Function
        Function GetReinforcement(ByRef i As Integer) As SlabDesign.Rebar

            GetReinforcement = Reinforcements(i).Bar
        End Function
        Function GetReinforcementSpacing(ByRef i As Integer) As Double
            GetReinforcementSpacing = Reinforcements(i).Space
        End Function

        Function GetReinforcementCover(ByRef i As Integer) As Double
            GetReinforcementCover = Reinforcements(i).CentreCoord
        End Function
        Function GetReinforcementCount(ByRef i As Integer) As Double
            GetReinforcementCount = Reinforcements(i).Position2
        End Function
        Function GetReinforcementArea(ByRef i As Integer) As Double
            GetReinforcementArea = Reinforcements(i).SteelArea
        End Function
        Function FindMaxX() As Double
            FindMaxX = GeometryHelpers.Array_FindMax(NodeX)
        End Function
        Function FindMinX() As Double
            FindMinX = GeometryHelpers.Array_FindMin(NodeX)
        End Function
        Function FindXcenter() As Double
            Dim MINx As Double = FindMinX()
            Dim maxx As Double = FindMaxX()
            ' The centre is computed from the sum of the smallest and largest node X values,
            ' scaled by a resource factor.
            FindXcenter = BinaryResources.GetDouble(17) * (MINx + maxx)
        End Function
        ''' <summary>
        ''' Scans the line segments from last to first and keeps the largest NodeX among segments
        ''' flagged at the bottom. The result is that node's distance from the first node. Example:
        ''' a first node at X 1 and a furthest bottom node at X 4 give 3.
        ''' </summary>
        Public Function ReturnWallBase(ByRef Wallslope As Double) As Double
            Dim xbot_base As Double = NodeX(BinaryResources.GetInt(1))
            Dim cix As Double = xbot_base
            For i As Integer = LineSegments.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(1) Step -1
                ' Segments without an IsAtBot array are skipped, so they cannot widen the base.
                If LineSegments(i).IsAtBot Is Nothing Then Continue For
                If LineSegments(i).IsAtBot(BinaryResources.GetInt(1)) Then
                    cix = Math.Max(cix, NodeX(i))
                End If
            Next
            ReturnWallBase = Math.Abs(cix - xbot_base)

            If Wallslope <> BinaryResources.GetDouble(8) Then
                'fix horizontal distance based on wall angle
                ReturnWallBase *= BinaryResources.GetDouble(9) / Math.Abs(Math.Cos(Wallslope))
            End If
        End Function
        ''' <summary>
        ''' No return type is declared, so the Double area is returned as Object. For the
        ''' block-based type, the block areas are summed; the centroid outputs xc and yc are
        ''' overwritten on each pass and not used.
        ''' </summary>
        Public Function ReturnArea()

            Dim Area As Double
            Dim xc As Double
            Dim yc As Double
            If Type = BinaryResources.GetInt(25) Then
                For Each bx In Blocks
                    Area += bx.AreaAndCentroid(xc, yc)
                Next

            Else
                Area = GeometryHelpers.Region_Area(NodeX, NodeY, BinaryResources.GetInt(1))

            End If
            Return Area
        End Function
        ''' <summary>
        ''' Writes every wall in list order inside one wrapping element, passing each its running
        ''' index.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef xmlwriter As Xml.XmlWriter, ByRef tag As String, ByRef list As List(Of WallData))
            xmlwriter.WriteStartElement(tag)
            xmlwriter.WriteAttributeString("Count", TextDecoder.Decode("", 60910))
            Dim i As Integer = -1
            For Each M In list
                i = i + BinaryResources.GetInt(0)
                M.WriteToXML(xmlwriter, i)
            Next
            xmlwriter.WriteEndElement()
        End Sub
        ''' <summary>
        ''' The list is cleared first, so the result holds only walls read from this node list. Only
        ''' child nodes with the LocalName Rebar produce walls, and each gets a default name before
        ''' ReadXML fills it.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef xmlnode As Xml.XmlNodeList, ByRef list As List(Of WallData))
            list.Clear()
            Dim i As Integer = -1
            For Each XNsC As Xml.XmlNode In xmlnode
                Dim nodetag As String = XNsC.LocalName
                If nodetag = "Rebar" Then

                    Dim m As New WallData
                    i = i + BinaryResources.GetInt(0)
                    m.Name = "Wall" & i
                    m.ReadXML(XNsC)
                    list.Add(m)
                End If
            Next
        End Sub
    End Class
End Module
