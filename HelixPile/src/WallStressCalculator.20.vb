Partial Module WallStressCalculator

    ''' <summary>
    ''' Computes the ultimate bearing capacity at base point (x, y) for a footing width B. It places
    ''' an evaluation line at L beside the footing and takes the vertical stress there at y and at y
    ''' - B. It averages soil friction and cohesion over the depth below the base and passes
    ''' everything to Footing.BearingCapacityEquation_qU. The Double result is returned boxed as
    ''' Object.
    ''' </summary>
    Public Function RT_Wall_BearingCapacity_qU(ByVal WallIndex As Integer, ByRef x As Double, ByRef B As Double, ByRef y As Double,
                                             ByVal Side As Double, ByRef Wall As WallAnalysis.RetainingWall, ByRef XSec As WallData, ByVal R As Double, ByVal EQ_GroundWater As Boolean, ByVal EQ_Surcharge As Boolean,
                                             ByRef Stage As StageListHelpers.StageSettings, ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef Borings As List(Of EarthPressure.SoilLayer2),
                                             ByRef BaseBoring As BoringHelpers.Boring, ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection,
                                             ByRef Units As Integer, ByRef Repeat As Boolean, ByRef Balanced As Boolean,
                                             ByRef Qn As Double, ByRef KM As Double, ByRef Solver As WallAnalysis.WallSolver, ByRef OutreachEarthq As Double, ByRef IR As Double,
                                             ByRef Log As FileUtilities.LogFile, ByRef Model As CountryLookup.ProjectModel, ByRef Report As FormulaFormatting.FractionBuilder) As Object

        Dim TempBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
        Dim SourceBoring As BoringHelpers.Boring = BaseBoring
        Dim Qu As Double
        Dim T As Double
        Dim BPrime As Double
        Dim L As Double
        Dim WL As Double
        Dim U As Double
        Dim WLAtEnd As Double
        Dim TAtEnd As Double
        Dim Maxqi As Double
        Dim VerticalEffectiveStress As Double
        Dim cSlope As Double
        Dim SoilEarthq As EarthPressure.SoilLayer2
        Dim BelowGradeEarthq As Double
        Dim Foot As FootingModule.Footing
        Dim cA As Double

        SourceBoring.CopyTo(TempBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
        ' BPrime is the reduced width sent to the bearing equation. B itself is still used as the
        ' depth span for the stress gradient and the strength sampling.
        BPrime = BinaryResources.GetDouble(85) * B
        ' The sign of Side picks the direction away from x. For example, x = 10, B = 4 and Side =
        ' 1 give L = 14, while Side = -1 gives L = 6.
        L = x + B * Side

        ' For an inclined wall, L is pushed past the cross-section nodes so the stress line lies
        ' outside the section. On the back it uses the largest NodeX, and the right surface start
        ' as well when BetaWall is small. On the front it uses the smallest NodeX. Each case then
        ' adds a fixed offset.
        If Wall.WallIsInclined = True Then
            If Side > BinaryResources.GetDouble(8) Then
                'Back of Wall
                If Wall.BetaWall < BinaryResources.GetDouble(8) Then
                    L = Math.Max(L, Stage.RightSurface(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(241))
                End If
                L = Math.Max(L, GeometryHelpers.Array_FindMax(XSec.NodeX))
                L = L + BinaryResources.GetDouble(241)
            Else
                'Front of Wall
                L = Math.Min(L, GeometryHelpers.Array_FindMin(XSec.NodeX))
                L = L + BinaryResources.GetDouble(451)
            End If
        End If
        ' On the front side, L is also kept from going beyond the last point of the left ground
        ' surface.
        If Side < BinaryResources.GetDouble(8) Then
            L = Math.Min(L, Stage.LeftSurface(Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X)
        End If
        ' The water level and pore pressure are taken at L, not at x, so they match the point
        ' where T is computed.
        WL = FlowBoundaryHelpers.Y_water(WallIndex, Stage.WaterData, L, Wall.X)

        U = FlowBoundaryHelpers.Water_UatXYZ(WallIndex, Options, Wall, Stage, Stage, L, y, BinaryResources.GetDouble(8), Units, designSection.ProjectInfo, designSection, Solver, Model)

        ' With Balanced set, TempBoring is rebuilt as an equivalent boring at L before the stress
        ' is read there.
        If Balanced = True Then
            designSection.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(WallIndex, L, designSection, TempBoring, Borings, Model)
        End If
        T = SurfaceCalculations.SVE(Model.Slabs, WallIndex, L, y, WL, U, Stage, TempBoring, Wall, BinaryResources.GetInt(1) <> 0, Units, Borings, designSection, XSec, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(1) <> 0, Model)
        ' Ground surface height at L minus the base elevation, i.e. the cover above the base. It
        ' is rounded so tiny negative values from geometry noise fall on the threshold.
        WLAtEnd = SurfaceCalculations.Y_Surface(WallIndex, L, Stage, Wall, XSec, Model) - y
        WLAtEnd = Math.Round(WLAtEnd, BinaryResources.GetInt(21))
        ' With no cover above the base, capacity is set directly and all strength averaging and
        ' reporting is skipped.
        If WLAtEnd < BinaryResources.GetDouble(8) Then
            Qu = BinaryResources.GetDouble(8)
        Else
            ' A negative stress with positive pore pressure is offset by adding U, so T gains the
            ' water pressure back.
            If T < BinaryResources.GetDouble(8) And U > BinaryResources.GetDouble(8) Then
                T = U + T
            End If
            ' Pore pressure is recomputed one width below the base, because the second stress call
            ' at y - B needs its own U.
            U = FlowBoundaryHelpers.Water_UatXYZ(WallIndex, Options, Wall, Stage, Stage, L, y - B, BinaryResources.GetDouble(8), Units, designSection.ProjectInfo, designSection, Solver, Model)

            ' Stress gradient with depth. For example, T = 50 at y and 80 at y - B with B = 3 give
            ' TAtEnd = (80 - 50) / 3 = 10 per unit depth.
            TAtEnd = (SurfaceCalculations.SVE(Model.Slabs, WallIndex, L, y - B, WL, U, Stage, TempBoring, Wall, BinaryResources.GetInt(0) <> 0, Units, Borings, designSection, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, Codes, BinaryResources.GetInt(1) <> 0, Model) - T) / B
            ' Maxqi sets how finely the depth B is split when sampling soil strength.
            Maxqi = BinaryResources.GetDouble(97)

            ' Strength is sampled along x, so with Balanced set the equivalent boring is
            ' regenerated there, replacing the one built at L.
            If Balanced = True Then
                designSection.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(WallIndex, x, designSection, TempBoring, Borings, Model)
            End If
            ' An extra sample just below y seeds both sums before the loop adds the rest.
            BelowGradeEarthq = y - BinaryResources.GetDouble(240)
            SoilEarthq = UnitConversions.SoilAt_XYZ(WallIndex, x, BelowGradeEarthq, Stage, TempBoring, Wall, Borings, Codes, BinaryResources.GetInt(1) <> 0, designSection, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Model.Slabs, Model, BinaryResources.GetDouble(8))

            VerticalEffectiveStress += GeometryHelpers.ToRadians(SoilEarthq.FrictionAngle)
            cSlope += SoilEarthq.Cohesion

            ' Each pass samples at y - B·C2/Maxqi. With B = 2 and Maxqi = 4, C2 = 2 samples y - 1,
            ' and C2 = Maxqi reaches y - B.
            For C2 As Integer = BinaryResources.GetInt(0) To CInt(Maxqi) Step BinaryResources.GetInt(0)

                BelowGradeEarthq = y - B * C2 / Maxqi

                SoilEarthq = UnitConversions.SoilAt_XYZ(WallIndex, x, BelowGradeEarthq, Stage, TempBoring, Wall, Borings, Codes, BinaryResources.GetInt(1) <> 0, designSection, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Model.Slabs, Model, BinaryResources.GetDouble(8))

                VerticalEffectiveStress += GeometryHelpers.ToRadians(SoilEarthq.FrictionAngle)

                cSlope += SoilEarthq.Cohesion
            Next

            ' Summed cohesion is converted to the reporting unit set before averaging. Units
            ' values not matched leave it unchanged.
            Select Case Units
                Case BinaryResources.GetInt(0) : cSlope = cSlope / BinaryResources.GetDouble(86)
                Case Is >= BinaryResources.GetInt(3) : cSlope = cSlope * designSection.ProjectInfo.CohesionFactor
            End Select
            ' Both sums share the same divisor, Maxqi plus a fixed value, so cohesion and angle
            ' are averaged over the same samples.
            cSlope = cSlope / (Maxqi + BinaryResources.GetDouble(9))
            VerticalEffectiveStress = VerticalEffectiveStress / (Maxqi + BinaryResources.GetDouble(9))

            Report.Add_SimpleEqual(TextDecoder.Decode("", 57877), TextDecoder.Decode("", 58269), CStr(Math.Round(cSlope, designSection.ProjectInfo.Decimals + BinaryResources.GetInt(0))), designSection.ProjectInfo.StressUnit)
            ' The angle is reported in degrees while the variable still holds radians.
            Report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58269), CStr(Math.Round(GeometryHelpers.DEG(VerticalEffectiveStress), BinaryResources.GetInt(3))), TextDecoder.Decode("", 62516))
            ' From here on VerticalEffectiveStress holds the average friction angle in degrees,
            ' and that is what the bearing equation receives.
            VerticalEffectiveStress = GeometryHelpers.DEG(VerticalEffectiveStress)
            Report.Add_SimpleEqual(GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58269), CStr(Math.Round(TAtEnd, designSection.ProjectInfo.Decimals + BinaryResources.GetInt(3))), designSection.ProjectInfo.UnitLabel & TextDecoder.Decode("", 61674) & designSection.ProjectInfo.LengthUnit & TextDecoder.Decode("", 59269))

            Foot = New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)
            ' cA comes from the wall cross-section and stage, and is logged before the capacity
            ' call.
            cA = Calc_RT_Wall_cACotPHI(WallIndex, XSec, Stage, BinaryResources.GetInt(1) <> 0, Wall, Report)

            Report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61866), CStr(Math.Round(cA, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63452))

            ' A first pass uses the caller's KM. A repeat pass instead reads per-wall factors from
            ' the XSec arrays at WallIndex and adds two trailing constant arguments.
            If Repeat = False Then
                Qu = Foot.BearingCapacityEquation_qU(Log, Qn, BPrime, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, WLAtEnd, R, TAtEnd, cSlope, VerticalEffectiveStress, T, KM, cA, OutreachEarthq, IR, Stage.CapacityData, Report)
            Else
                Qu = Foot.BearingCapacityEquation_qU(Log, Qn, BPrime, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, WLAtEnd, R, TAtEnd, cSlope, VerticalEffectiveStress, T, XSec.ValuesAk(WallIndex), XSec.ValuesAl(WallIndex), XSec.ValuesAm(WallIndex), XSec.Angles(WallIndex), XSec.ValuesAo(WallIndex), XSec.ValuesAp(WallIndex), XSec.Fcd(WallIndex), XSec.ValuesAq(WallIndex), XSec.ValuesAr(WallIndex), XSec.Accumulators(WallIndex), XSec.ValuesAt(WallIndex), XSec.ValuesAu(WallIndex), cA, OutreachEarthq, IR, Stage.CapacityData, Report, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
            End If

        End If

        Return Qu

    End Function

    ''' <summary>
    ''' Length-weighted mean angle of the base segments flagged as bottom, then offset by a fixed
    ''' angle according to WallSide. For example, segments of length 3 at 0.2 rad and length 1 at
    ''' 0.6 rad give (0.6 + 0.6) / 4 = 0.3 before the offset. Without LineSegments it returns the
    ''' default value.
    ''' </summary>
    Public Function RT_WAll_FindAverageBaseAngleRad(ByRef XSec As WallData, ByRef WallSide As Integer) As Double
        Dim SumAW As Double
        Dim SumW As Double
        Dim DW As Double
        If XSec.LineSegments Is Nothing Then
            RT_WAll_FindAverageBaseAngleRad = BinaryResources.GetDouble(8)
        Else

            Dim Alpha As Double = BinaryResources.GetDouble(8)

            For Q2 As Integer = BinaryResources.GetInt(1) To XSec.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If XSec.LineSegments(Q2).IsAtBot IsNot Nothing AndAlso XSec.LineSegments(Q2).IsAtBot(BinaryResources.GetInt(1)) = True Then
                    ' The angle and length of each bottom segment are measured between its two end
                    ' nodes in NodeX/NodeY.
                    Dim dxdy As Double = GeometryHelpers.FindAnglefromX(XSec.NodeX(Q2 + BinaryResources.GetInt(0)), XSec.NodeY(Q2 + BinaryResources.GetInt(0)), XSec.NodeX(Q2), XSec.NodeY(Q2))
                    DW = Math.Sqrt((XSec.NodeX(Q2 + BinaryResources.GetInt(0)) - XSec.NodeX(Q2)) ^ BinaryResources.GetDouble(11) + (XSec.NodeY(Q2 + BinaryResources.GetInt(0)) - XSec.NodeY(Q2)) ^ BinaryResources.GetDouble(11))
                    SumAW += dxdy * DW
                    SumW += DW
                End If
            Next
            ' Alpha takes the weighted mean only when DW, the length last measured in the loop, is
            ' positive. Otherwise the default stays.
            If DW > BinaryResources.GetDouble(8) Then Alpha = SumAW / SumW
            ' One side subtracts the fixed angle and the other subtracts Alpha from it, which
            ' mirrors the sign between the two wall sides.
            If WallSide <= BinaryResources.GetInt(1) Then
                Alpha -= BinaryResources.GetDouble(10)
            Else
                Alpha = BinaryResources.GetDouble(10) - Alpha
            End If
            RT_WAll_FindAverageBaseAngleRad = Alpha
        End If
    End Function

    ''' <summary>
    ''' Classifies support S for stage i. Each failed check exits with the initial result. Only a
    ''' support on this wall, at or below the wall top (NodeY + Th), active in stage i, not
    ''' prestressed on a repeat pass, within the angle range and of the pile type code gets the
    ''' other result. An exception inside the checks also leaves the initial result.
    ''' </summary>
    Public Function SupportIsPile(ByRef i As Integer, ByRef Wall As WallData, ByRef WallIndex As Integer, ByRef S As SoilReinforcement.Support, ByRef Repeat As Boolean) As Boolean
        SupportIsPile = BinaryResources.GetInt(1) <> 0
        Try
            Dim WallElevation As Double = Wall.NodeY(BinaryResources.GetInt(1)) + Wall.Th

            If S.WallIndex <> WallIndex Then Exit Function
            If S.Elevation > WallElevation Then Exit Function
            If S.IsActive(i) = False Then Exit Function
            If Repeat = True Then If S.IsPrestressed(i) = True Then Exit Function
            If S.Angle < BinaryResources.GetDouble(98) Or S.Angle > BinaryResources.GetDouble(99) Then Exit Function

            If S.Type = BinaryResources.GetInt(3) Then
                SupportIsPile = BinaryResources.GetInt(0) <> 0
            End If

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Uses the same filters as SupportIsPile, then rejects four type codes, one of which is the
    ''' pile code. A support therefore cannot pass both this check and SupportIsPile.
    ''' </summary>
    Public Function SupportIsTiedown(ByRef i As Integer, ByRef Wall As WallData, ByRef WallIndex As Integer, ByRef S As SoilReinforcement.Support, ByRef Repeat As Boolean) As Boolean
        SupportIsTiedown = BinaryResources.GetInt(1) <> 0
        Try
            Dim WallElevation As Double = Wall.NodeY(BinaryResources.GetInt(1)) + Wall.Th

            If S.WallIndex <> WallIndex Then Exit Function
            If S.Elevation > WallElevation Then Exit Function
            If S.IsActive(i) = False Then Exit Function
            If Repeat = True Then If S.IsPrestressed(i) = True Then Exit Function
            If S.Angle < BinaryResources.GetDouble(98) Or S.Angle > BinaryResources.GetDouble(99) Then Exit Function

            If S.Type = BinaryResources.GetInt(0) Or S.Type = BinaryResources.GetInt(3) Or S.Type = BinaryResources.GetInt(2) Or S.Type = BinaryResources.GetInt(15) Then Exit Function
            SupportIsTiedown = BinaryResources.GetInt(0) <> 0
        Catch ex As Exception
        End Try
    End Function

    'THIS SUB CALCULATES PILE REACTIONS
    Public Sub Calculate_PierType_SupportReactions(ByRef StageIndex As Integer, ByRef XSec As WallData, ByRef Wall As WallAnalysis.RetainingWall, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Stage As StageListHelpers.StageSettings, ByRef BaseBoring As BoringHelpers.Boring, ByRef Borings As List(Of EarthPressure.SoilLayer2), ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef S As List(Of SoilReinforcement.Support), ByRef PierMoment As Double, ByRef PierULoad As Double, ByRef PierHLoad As Double, ByRef PierDeflection As Double, ByRef HeadFixity As Integer, ByRef WallIndex As Integer, ByRef Units As Integer, ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef R As Double, ByRef Repeat As Boolean, ByRef Solver As WallAnalysis.WallSolver, ByRef Log As FileUtilities.LogFile, ByRef Model As CountryLookup.ProjectModel)

        ' Shares the pier axial load and moment among the pile supports in proportion to their
        ' axial stiffness. It then runs the lateral analysis, adds the pier deflection to the
        ' solver, computes geotechnical capacities and zeros base stresses on bottom segments for
        ' StageIndex.
        Dim i As Integer
        Dim dB As Double
        Dim dA As Integer
        Dim SegIndex As Integer
        ' dD holds the last filled index of PSB, so it stays -1 when no pile qualifies.
        Dim dD As Integer = -1
        Dim dbt As Double
        Dim PSB() As Integer
        Dim PsI() As Double
        Dim d1() As Double
        Dim d2() As Double
        Dim FX() As Double
        Dim FXt() As Double
        Dim CYH() As Double
        Dim XC() As Double
        Dim EB() As Double
        Dim SumFX As Double

        Try
            dbt = XSec.NodeY(BinaryResources.GetInt(1)) + XSec.Th
            For i = BinaryResources.GetInt(1) To S.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' These filters match SupportIsPile for this stage, except that prestressed
                ' supports are rejected whether or not Repeat is set.
                If S(i).WallIndex = WallIndex AndAlso S(i).Elevation <= dbt AndAlso S(i).IsActive(StageIndex) = True AndAlso S(i).IsPrestressed(StageIndex) = False AndAlso Not (S(i).Angle < BinaryResources.GetDouble(98) Or S(i).Angle > BinaryResources.GetDouble(99)) AndAlso S(i).Type = BinaryResources.GetInt(3) Then
                    ' PSB grows by one slot per accepted support and stores that support's index
                    ' in S.
                    dD += BinaryResources.GetInt(0) : ReDim Preserve PSB(dD + BinaryResources.GetInt(0) - 1) : PSB(dD) = i
                End If
            Next
        Catch ex As Exception
        End Try
        ' Without piles the routine ends before any reaction, deflection or capacity is written.
        If dD < BinaryResources.GetInt(0) Then Exit Sub
        ReDim PsI(dD + BinaryResources.GetInt(0) - 1), CYH(dD + BinaryResources.GetInt(0) - 1), d2(dD + BinaryResources.GetInt(0) - 1), EB(dD + BinaryResources.GetInt(0) - 1), XC(dD + BinaryResources.GetInt(0) - 1), d1(dD + BinaryResources.GetInt(0) - 1), FX(dD + BinaryResources.GetInt(0) - 1), FXt(dD + BinaryResources.GetInt(0) - 1)
        For i = BinaryResources.GetInt(1) To dD Step BinaryResources.GetInt(0)
            dA = PSB(i) : PsI(i) = S(dA).BaseOffset : d1(i) = S(dA).Spacing : d2(i) = S(dA).Lfree
            CYH(i) = Model.Corners(S(dA).Index).BeamData.A : EB(i) = Model.Corners(S(dA).Index).BeamData.E
            ' XC converts the support angle to radians using fixed factors; its cosine projects
            ' axial stiffness and force.
            XC(i) = (BinaryResources.GetDouble(198) - S(dA).Angle) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' Axial stiffness per unit wall length is A·E·cos / (Lfree·Spacing). For example, A =
            ' 0.01, E = 200000, cos = 1, Lfree = 10 and Spacing = 2 give 100.
            FX(i) = CYH(i) * EB(i) * Math.Cos(XC(i)) / (d2(i) * d1(i))
        Next i
        Dim dC As Double
        ' dC is computed from FX and PsI. If that computation fails, the routine exits before any
        ' reaction is written.
        If GeometryHelpers.AverageXA(FX, PsI, dC) = False Then Exit Sub
        Dim MI As Double = GeometryHelpers.MomentInertia_Agroup(FX, PsI, dC)
        Dim Fixity As Integer = HeadFixity
        ' Fixity keeps the caller's value for the moment split below. HeadFixity itself changes
        ' from 0 to -1 before it is passed on to the lateral analysis.
        If Fixity = 0 Then HeadFixity = -1
        For i = BinaryResources.GetInt(1) To dD Step BinaryResources.GetInt(0)
            ' The moment share of each pile is proportional to its stiffness times its lever arm
            ' from dC over MI, scaled by a factor that depends on Fixity.
            FXt(i) = (BinaryResources.GetInt(1) - Fixity) * PierMoment * FX(i) * (PsI(i) - dC) / MI
            SumFX += FX(i)
        Next i
        ' Axial load is split by stiffness share. Stiffnesses 100 and 300 with PierULoad = 800
        ' give 200 and 600.
        For i = BinaryResources.GetInt(1) To dD Step BinaryResources.GetInt(0) : FXt(i) += PierULoad * FX(i) / SumFX : Next i
        ' Per-length forces become forces along each pile: times Spacing, divided by the cosine of
        ' its angle.
        For i = BinaryResources.GetInt(1) To dD Step BinaryResources.GetInt(0) : FXt(i) *= d1(i) / Math.Cos(XC(i)) : Next i
        For i = BinaryResources.GetInt(1) To dD Step BinaryResources.GetInt(0)
            S(PSB(i)).AxialForces(StageIndex) = FXt(i) : S(PSB(i)).FxST(StageIndex) = FXt(i) : S(PSB(i)).ResultsExist(StageIndex) = BinaryResources.GetInt(0) <> 0
        Next i
        ' R receives the summed lateral value returned by the lateral routine, which also fills
        ' PierDeflection.
        R = Calculate_PierType_LateralPileLoads(StageIndex, HeadFixity, XSec, Wall, S, designSection, Stage, PSB, XC, FXt, BaseBoring, Borings, Codes, PierHLoad, PierDeflection, Units, Options, Repeat, Solver, Model)

        If Units = BinaryResources.GetInt(0) Then
            PierDeflection = PierDeflection * BinaryResources.GetDouble(95)
        ElseIf Units >= BinaryResources.GetInt(3) Then
            PierDeflection = PierDeflection * designSection.ProjectInfo.LengthFactor
        End If

        ' The pier deflection is added to the horizontal displacement of every solver node in this
        ' stage.
        For i = BinaryResources.GetInt(1) To Solver.DisplacementDx.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            Solver.DisplacementDx(i, StageIndex) += PierDeflection
        Next
        Dim SkinFactor As Double = PileAnalysis.PileSettingsList(BinaryResources.GetInt(1)).mSkin : Dim LimitSkinFriction As Boolean = PileAnalysis.PileSettingsList(BinaryResources.GetInt(1)).LimitSkinFriction : Dim FSallow As Double = PileAnalysis.PileSettingsList(BinaryResources.GetInt(1)).FSallow
        ' The earthquake safety factor replaces the static one when EQ_Use is set and the EQ_ax
        ' comparison holds.
        If (Stage.EQ_ax = BinaryResources.GetDouble(8)) = (BinaryResources.GetInt(1) <> 0) And Stage.EQ_Use = True Then FSallow = PileAnalysis.PileSettingsList(BinaryResources.GetInt(1)).FSeq
        For i = BinaryResources.GetInt(1) To dD Step BinaryResources.GetInt(0)
            Dim Tension As Boolean
            Dim Compression As Boolean
            ' A negative force marks tension, and capacity is then requested with Compression off.
            If FXt(i) < BinaryResources.GetDouble(8) Then Tension = BinaryResources.GetInt(0) <> 0 : Compression = BinaryResources.GetInt(1) <> 0 Else Tension = BinaryResources.GetInt(1) <> 0 : Compression = BinaryResources.GetInt(0) <> 0
            dB = PileAnalysis.PILE_FindAxialCapacity(StageIndex, S(PSB(i)), XSec.NodeY(BinaryResources.GetInt(1)), BaseBoring, Wall, Stage, Options, Borings, Codes, BinaryResources.GetInt(37), designSection, LimitSkinFriction, SkinFactor, Compression, Units, XSec, PileAnalysis.PileSettingsList(BinaryResources.GetInt(1)), Repeat, Solver, Log, Model)
            ' Tension capacity is reduced by the TensionRP setting.
            If Tension = True Then dB *= PileAnalysis.PileSettingsList(BinaryResources.GetInt(1)).TensionRP / BinaryResources.GetDouble(88)
            ' Allowable capacity is the ultimate capacity divided by the chosen factor of safety.
            S(PSB(i)).PultGEO(StageIndex) = dB : S(PSB(i)).PallGEO(StageIndex) = S(PSB(i)).PultGEO(StageIndex) / FSallow
        Next i
        ' For every segment flagged as bottom, the stage's sy values are set to zero at all its
        ' points.
        For SegIndex = BinaryResources.GetInt(1) To XSec.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            If XSec.LineSegments(SegIndex).IsAtBot IsNot Nothing Then
                If XSec.LineSegments(SegIndex).IsAtBot(BinaryResources.GetInt(1)) = True Then
                    For i = BinaryResources.GetInt(1) To XSec.LineSegments(SegIndex).xp.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        XSec.LineSegments(SegIndex).sy(i, StageIndex) = BinaryResources.GetDouble(8)
                    Next
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Runs the lateral pile analysis for the piles listed in PsB. It stores pile depths and
    ''' moments per stage and finds the pile with the highest stress ratio. It then returns the sum
    ''' over piles of PZ scaled by that pile's allowable-to-actual moment ratio, divided by spacing.
    ''' </summary>
    Public Function Calculate_PierType_LateralPileLoads(ByRef StageIndex As Integer, ByRef Fixity As Integer, ByRef XSec As WallData, ByRef Wall As WallAnalysis.RetainingWall, ByRef S As List(Of SoilReinforcement.Support), ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Stage As StageListHelpers.StageSettings, ByRef PsB() As Integer, ByRef Angles As Double(), ByRef AxialLoads As Double(), ByRef BaseBoring As BoringHelpers.Boring, ByRef Borings As List(Of EarthPressure.SoilLayer2), ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef HLoad As Double, ByRef Deflection As Double, ByRef Units As Integer, ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef Repeat As Boolean, ByRef Solver As WallAnalysis.WallSolver, ByRef Model As CountryLookup.ProjectModel) As Double

        'THIS FUNCTION CALCULATES THE LATERAL FORCES ON PILES

        Dim dD As Double = XSec.NodeY(BinaryResources.GetInt(1))
        ' dC is the last index of PsB, and every per-pile array below is sized to match it.
        Dim dC As Integer = PsB.GetUpperBound(BinaryResources.GetInt(1))
        Dim i As Integer
        Dim dB(dC + BinaryResources.GetInt(0) - 1) As Double
        Dim dF(dC + BinaryResources.GetInt(0) - 1) As Double
        Dim dE(dC + BinaryResources.GetInt(0) - 1) As Double
        Dim dA1(dC + BinaryResources.GetInt(0) - 1) As Double
        Dim PSE(dC + BinaryResources.GetInt(0) - 1) As Double
        Dim dC1(dC + BinaryResources.GetInt(0) - 1) As Double
        Dim d2(dC + BinaryResources.GetInt(0) - 1) As Double
        Dim Width(dC + BinaryResources.GetInt(0) - 1) As Double : Dim [Mod](dC + BinaryResources.GetInt(0) - 1) As Double
        Dim PZ(dC + BinaryResources.GetInt(0) - 1) As Double
        Dim CP(dC + BinaryResources.GetInt(0) - 1) As Double
        Dim VF() As Double
        Dim XX() As Double
        Dim ZP(dC + BinaryResources.GetInt(0) - 1) As Double
        Dim MO As Double
        Dim MW As Double
        Dim przA As Double
        For i = BinaryResources.GetInt(1) To dC Step BinaryResources.GetInt(0)
            ' From the pile's section this fills dA1 with the moment of inertia, dE with the
            ' width, dF with the depth and dB with the modulus.
            GetPileSizeFromSupport(S(PsB(i)), dA1(i), dE(i), dF(i), dB(i), Units, Model)
            ' d2 is the embedded length, from the base down to the tip at Elevation -
            ' Lfree·cos(angle). For example, base 100, Elevation 100, Lfree 10 and cos 1 put the
            ' tip at 90, so d2 = 10.
            PSE(i) = S(PsB(i)).Elevation - dD : d2(i) = dD - (S(PsB(i)).Elevation - S(PsB(i)).Lfree * Math.Cos(Angles(i)))
            ' d2 gets a minimum value. ZP limits the modulus search depth to the smaller of the
            ' embedment and a multiple of the pile width.
            d2(i) = Math.Max(d2(i), BinaryResources.GetDouble(16)) : dC1(i) = S(PsB(i)).BaseOffset : Width(i) = S(PsB(i)).Spacing : ZP(i) = dD - Math.Min(d2(i), BinaryResources.GetDouble(95) * dE(i))
        Next i
        For i = BinaryResources.GetInt(1) To dC Step BinaryResources.GetInt(0)
            ' A subgrade modulus is found per pile along a vertical line at its offset, from just
            ' below the base down to ZP.
            [Mod](i) = PileAnalysis.Find_SubgradeModulusAlongVerticalLine(StageIndex, designSection, Borings, BaseBoring, Stage, Options, dC1(i), dD - BinaryResources.GetDouble(241), ZP(i), Wall, Codes, BinaryResources.GetDouble(318), dE(i), Units, Repeat, Solver, Model)
        Next i
        ' The lateral analysis shares HLoad among the piles and fills PZ and CP per pile plus MO.
        PileAnalysis.DM7_LateralPileAnalysis(Fixity, dC1, d2, Width, [Mod], HLoad, PSE, dE, dF, dA1, dB, Units, PZ, CP, MO)
        Deflection = MO
        Dim Gp As Integer = Fixity
        ' A fixity of 0 is treated as -1, so the stored value below becomes a scaled PZ.
        If Fixity = 0 Then Gp = -1
        For i = BinaryResources.GetInt(1) To dC Step BinaryResources.GetInt(0)
            S(PsB(i)).Elevations(StageIndex) = (BinaryResources.GetInt(1) - Gp) * PZ(i) : S(PsB(i)).MomentsPrimary(StageIndex) = CP(i)
        Next i
        ReDim VF(dC + BinaryResources.GetInt(0) - 1)
        Dim KK As Double
        Dim KA As Double
        ' KK tracks the highest stress ratio and KA its pile. If no ratio is above zero, KA stays
        ' at 0.
        For i = BinaryResources.GetInt(1) To dC Step BinaryResources.GetInt(0)

            VF(i) = PileAnalysis.PileStressCheck_STR(StageIndex, S(PsB(i)), CP(i), AxialLoads(i), designSection, Units, BinaryResources.GetInt(0) <> 0, PsB(i), Model)

            If VF(i) > KK Then KK = VF(i) : KA = i
        Next
        ' MW is the allowable moment of the governing pile, found with its own moment and axial
        ' load.
        MW = PileAnalysis.PileStressCheck_FindMallow(StageIndex, S(PsB(CInt(KA))), Model.Corners, CP(CInt(KA)), AxialLoads(CInt(KA)), designSection, Units, PsB(CInt(KA)), Model)
        Dim SC As Double
        ReDim XX(dC + BinaryResources.GetInt(0) - 1)
        ' SC is the allowable-to-actual moment ratio. A zero moment leaves SC at 0, so every XX is
        ' 0. For example, MW = 50 and CP = 25 give SC = 2, and with PZ = 10 and Spacing = 2 that
        ' pile adds 10.
        If CP(CInt(KA)) <> BinaryResources.GetDouble(8) Then SC = Math.Abs(MW / CP(CInt(KA)))
        For i = BinaryResources.GetInt(1) To dC Step BinaryResources.GetInt(0)
            XX(i) = SC * PZ(i) / Width(i) : przA += XX(i)
        Next i
        Calculate_PierType_LateralPileLoads = przA

    End Function
    ''' <summary>
    ''' Fills Ix, S (width), d (depth) and e (modulus) for a pile support. Lengths are divided by Z
    ''' and inertia by a power of Z. Supports of any other type leave all outputs untouched.
    ''' </summary>
    Public Sub GetPileSizeFromSupport(ByRef Support As SoilReinforcement.Support, ByRef Ix As Double, ByRef S As Double, ByRef d As Double, ByRef e As Double, ByRef Units As Integer, ByRef Model As CountryLookup.ProjectModel)
        Dim Z As Double = BinaryResources.GetDouble(95)
        If Units >= BinaryResources.GetInt(3) Then Z = Model.GeneralInfo.LengthFactor
        Dim WebIndex As Integer = Support.Index
        Dim Zf As Double = Math.Pow(Z, BinaryResources.GetDouble(15))
        If Support.Type = BinaryResources.GetInt(3) Then
            If Model.Corners(WebIndex).BeamData.Type = 0 Then
                ' IsFlat swaps which dimension counts as width and uses Iyy instead of Ixx.
                If Model.Corners(WebIndex).BeamData.IsFlat = True Then
                    S = Model.Corners(WebIndex).BeamData.bf / Z
                    d = Model.Corners(WebIndex).BeamData.D / Z
                    Ix = Model.Corners(WebIndex).BeamData.Iyy / Zf
                Else
                    S = Model.Corners(WebIndex).BeamData.D / Z
                    d = Model.Corners(WebIndex).BeamData.bf / Z
                    Ix = Model.Corners(WebIndex).BeamData.Ixx / Zf
                End If
            End If
            If Model.Corners(WebIndex).BeamData.Type = 0 Then
                S = Model.Corners(WebIndex).BeamData.D / Z
                d = S
                Ix = Model.Corners(WebIndex).BeamData.Ixx / Zf
            End If

            ' The modulus is scaled by a power of Z or by the project force and unit factors. Any
            ' other Units value leaves e unchanged.
            If Units = BinaryResources.GetInt(0) Then
                e = Model.Corners(WebIndex).BeamData.E * Math.Pow(Z, BinaryResources.GetDouble(11))
            ElseIf Units >= BinaryResources.GetInt(3) Then
                e = Model.Corners(WebIndex).BeamData.E * Model.GeneralInfo.ForceFactor * Model.GeneralInfo.UnitFactor / Math.Pow(Z, BinaryResources.GetDouble(11))
            End If
        End If
    End Sub

End Module
