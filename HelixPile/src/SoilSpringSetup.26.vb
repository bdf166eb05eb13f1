Partial Module SoilSpringSetup
    ' StageSettings.UseKa, BelowSubgradeMethod and UsePassive, with the values that the staged
    ' pressure set-up (Select Case on DriveMethod, BelowSubgradeMethod and ResistMethod) gives
    ' the same routines.
    Public Enum PressureMethods
        FullRetained_MONONOBE_OK = 0
        FullRetained_DIMENSIONLESS = 1
        FullRetained_TERZAGHI = 2
        FullRetained_TRAPEZOIDAL_OK_Greywacke = 3
        User_Array = 4
        FullRetained_TWOSTEPS_CLAYS_OR_LAYERED = 5
        FullRetained_FHWA = 6
        FullRetained_ADAPTIVEAPARENT_US_DOT = 7
        PARTIALLY_RESTRAINED_NAVY_DM7_EL_EVOLUTION = 8
        FullRetained_NAVY = 10
        FullRetained_ITALIAN = 11
        FullRetained_TWOSTEPS_USER_CLAYS = 12
        PartlyRestrained_ICE_REAL = 13
        FullRetained_AASHTO_TEMP_WORKS = 14
        FullRetained_TRAPEZOIDAL_PRESET = 15
        Schabel1982 = 16
    End Enum

    Public Enum EarthUseBelowSubgrade
        ZeroKaKpBelowEX = 1
        SK_Min_KHoriz_RockSocket = 2
        PxPassive_DIVIDED_byLoadFactor = 3
        Pactive_as_Kph = 4
    End Enum

    Public Enum PRMethPAss
        Pass_FullRetained_Rankine_Ko = 0
        Pass_FullRetained_Rankine_eq2330 = 1
        Pass_FullRetained_Rankine_CoulombMultiplier = 2
        Pass_FullRetained_Rankine_MultiplierSoil1 = 3
        CustomizedPressures = 4
        Pass_UserDefinedSlopes = 5
    End Enum


#Region "EARTH PRESSURES"

    '*****************EARTH PRESSURE SECTION********************
    Public Sub Place_ActingPressures1(ByVal i As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef WALL As StageListHelpers.StageSettings, ByRef WALLp As StageListHelpers.StageSettings, ByVal ws As FlowBoundaryHelpers.AnalysisOptions, ByRef surcharges As BoringHelpers.Boring, ByRef nsurcharges As Integer, ByVal LE As Integer, ByRef d01 As List(Of EarthPressure.SoilLayer2), ByRef slop As SoilCodeDefaults.SoilCodeSet, ByRef PRESS As SummaryTableBuilder.DesignSection, ByVal UseNEMonPasSide As Boolean, ByRef txtFHWA_PRoddments As TextBox, ByRef OutputMissingWaterWarning As Boolean, ByRef TW_EP1 As FormulaFormatting.FractionBuilder, ByRef f_PP_EP_DIVIDE As HelixPile.FormMainNew, ByRef Recalc_Pactive_Last As Boolean, ByRef WallModulus As Integer, ByRef HasbeenHaulBacked As Boolean, ByRef WAIN As WallAnalysis.RetainingWall, ByRef ThreeDInputs As FileUtilities.LogFile, ByRef ProjData As CountryLookup.ProjectModel)
        ' Sets up the driving pressures for face i as a fixed sequence on the same RES. First the
        ' slope check, then the surcharge alpha and PassSpringSaToSaInitial. Then one pressure
        ' method chosen by WALL.UseKa, one below-subgrade treatment chosen by
        ' WALL.BelowSubgradeMethod, and last the optional Drive_KaMult step.
        Dim S_FHWAPressureDiagramType As String
        ' The two diagram-type strings start as an empty string and a single backquote. They are
        ' handed to several Drive routines below, and this method does not read them again.
        Dim FHWA_PresssureDiagramType As String = "`"
        S_FHWAPressureDiagramType = ""
        ' Runs for every UseKa value before any method branch, with face i's bb entry and
        ' BinaryResources.GetDouble(9).
        Check_Slope_Active_Solution(i, RES, ws, BinaryResources.GetDouble(9), WALL, WALLp, LE, RES.RES.bb(i), nsurcharges, d01, slop, PRESS, txtFHWA_PRoddments, OutputMissingWaterWarning, f_PP_EP_DIVIDE, Recalc_Pactive_Last, HasbeenHaulBacked, WAIN, ThreeDInputs, ProjData, WallModulus)

        ' Ka_SurchargeTOP gets no value here before SingleStageSurfaceAlpha receives it. Both it
        ' and the returned Ka_SurchargeBOT go on to the Peck, FHWA, AASHTO, adaptive, Schabel and
        ' WallAnalyzer routines, and TOP alone goes to SetActBelowExcNYCDEP.
        Dim Ka_SurchargeTOP As Double
        Dim Ka_SurchargeBOT As Boolean
        ' LE decides which flag SingleStageSurfaceAlpha gets. An LE not above
        ' BinaryResources.GetInt(1) passes GetInt(0) <> 0, and a larger LE passes GetInt(1) <> 0.
        If LE <= BinaryResources.GetInt(1) Then
            Ka_SurchargeBOT = SingleStageSurfaceAlpha(Ka_SurchargeTOP, WALL, BinaryResources.GetInt(0) <> 0)
        Else
            Ka_SurchargeBOT = SingleStageSurfaceAlpha(Ka_SurchargeTOP, WALL, BinaryResources.GetInt(1) <> 0)
        End If

        '***********************CHECK FREE EARTH SUPPORTS********************
        PassSpringSaToSaInitial(i, RES, LE)
        '*******************************************************************
        Select Case WALL.UseKa
            ' Overwrites UnitConversions.ProjectName with the selection message. The elevation in
            ' that text is the literal 0 whatever the face.
            Case PressureMethods.FullRetained_MONONOBE_OK
                UnitConversions.ProjectName = "Active Pressure on Wall: PRESSURE MODEL 204, 3D CONTINUUM, for face " & i & ", from results at Elevation=" & 0
                UnitConversions.ProjectName &= " was selected." & vbCrLf
                ' Drive_Ka places the pressures first. The wall friction recalculation runs only
                ' after it, and only when UseWallFRA is True.
                Drive_Ka(i, RES, LE)

                If WALL.UseWallFRA = True Then
                    Drive_ReCALC_WallFriction(i, LE, RES, WALL, S_FHWAPressureDiagramType, FHWA_PresssureDiagramType, BinaryResources.GetInt(1) <> 0, TW_EP1, WAIN, ProjData.Sleeves, PRESS.ProjectInfo)
                End If

            Case PressureMethods.FullRetained_TRAPEZOIDAL_OK_Greywacke

                ' Compares the Y of the left surface's last point with the Y of the right
                ' surface's first point, by exact equality. When they are equal, the trapezoid is
                ' skipped and control jumps to BAD1Overburden, which runs the
                ' FullRetained_DIMENSIONLESS path.
                If WALL.LeftSurface(WALL.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y = WALL.RightSurface(BinaryResources.GetInt(1)).Y Then GoTo BAD1Overburden
                ' Takes WALL.Drive_Ka_Mult, Drive_Ka_HtriBot and Drive_Ka_Htri from the stage.
                ' FullRetained_TRAPEZOIDAL_PRESET calls the same routine with BinaryResources
                ' values in those places.
                Drive_Ka_Trap(i, RES, LE, WALL.Drive_Ka_Mult, WALL.Drive_Ka_HtriBot, WALL.Drive_Ka_Htri, WALL.UseWallFRA, WALL, surcharges, d01, slop, UseNEMonPasSide, S_FHWAPressureDiagramType, FHWA_PresssureDiagramType, TW_EP1, PRESS, WallModulus, WAIN, BinaryResources.GetInt(0) <> 0, ProjData.Sleeves)


            Case PressureMethods.FullRetained_TERZAGHI

                ' Drive_Peck takes WALL.mClay, the stiff-profile flag and PeckSettings from the
                ' stage, plus the surcharge pair found above.
                Drive_Peck(i, RES, LE, WALL.mClay, WALL.Use50PerCentLimitStiffProfiles, S_FHWAPressureDiagramType, FHWA_PresssureDiagramType, Ka_SurchargeBOT, Ka_SurchargeTOP, TW_EP1, ProjData.Sleeves, ProjData.GeneralInfo, WALL.PeckSettings)

            Case PressureMethods.FullRetained_TWOSTEPS_CLAYS_OR_LAYERED

                ' The spring length is the elevation at face i's bc node minus the elevation at
                ' its bb node. For example, EL 12.0 at bc and 7.5 at bb give 4.5.
                Dim kspringLength As Double = RES.RES.EL(RES.RES.bc(i)) - RES.RES.EL(RES.RES.bb(i))
                Dim stringOfText As String = ""
                Drive_TwoStep(i, LE, RES, WALL, ws, kspringLength, stringOfText, FHWA_PresssureDiagramType, TW_EP1, ProjData.GeneralInfo)
                If IsNothing(ThreeDInputs) = False Then ThreeDInputs.WriteMSG(stringOfText)
                ' The text filled by Drive_TwoStep reaches the log only when ThreeDInputs exists.
                ' It is then cleared, so the text handed to Drive_ShMIN_Clays starts empty.
                stringOfText = ""

                ' This branch also runs the minimum clay pressure check after Drive_TwoStep, with
                ' its own message text logged the same way.
                Drive_ShMIN_Clays(i, RES, LE, WALL, surcharges, BinaryResources.GetInt(1) <> 0, d01, slop, stringOfText, FHWA_PresssureDiagramType, TW_EP1, PRESS.ProjectInfo)
                If IsNothing(ThreeDInputs) = False Then ThreeDInputs.WriteMSG(stringOfText)
                stringOfText = ""

            Case PressureMethods.FullRetained_TWOSTEPS_USER_CLAYS

                Dim kspringLength As Double
                Dim stringOfText As String
                Drive_TwoStepUser(i, LE, RES, WALL, ws, kspringLength, stringOfText, FHWA_PresssureDiagramType, TW_EP1, ProjData.GeneralInfo)

            Case PressureMethods.FullRetained_FHWA
                ' Any exception from FHWA_PRESSURES is caught and dropped. The method then goes on
                ' to the below-subgrade step with no sign of the failure.
                Try
                    FHWA_PRESSURES(i, PRESS, PRESS.ProjectInfo, RES, WALL, ws, PRESS.Supports2, surcharges, d01, slop, WallModulus, UseNEMonPasSide, OutputMissingWaterWarning, TW_EP1, Ka_SurchargeBOT, Ka_SurchargeTOP, LE, WAIN, ThreeDInputs, ProjData)
                Catch ex As Exception
                End Try

            Case PressureMethods.FullRetained_AASHTO_TEMP_WORKS
                ' Same catch-and-continue handling as the FHWA branch.
                Try
                    AASHTO_TEMP_WORKS_PRESSURES(i, PRESS, PRESS.ProjectInfo, RES, WALL, ws, PRESS.Supports2, surcharges, d01, slop, WallModulus, UseNEMonPasSide, OutputMissingWaterWarning, TW_EP1, Ka_SurchargeBOT, Ka_SurchargeTOP, LE, WAIN, ThreeDInputs, ProjData)
                Catch ex As Exception
                End Try

            Case PressureMethods.FullRetained_ADAPTIVEAPARENT_US_DOT

                Try
                    ' Unlike FHWA_PRESSURES and AASHTO_TEMP_WORKS_PRESSURES, this call takes no LE
                    ' argument. Its exceptions are dropped too.
                    Drive_AdaptiveAparent(i, PRESS, PRESS.ProjectInfo, RES, WALL, ws, PRESS.Supports2, surcharges, d01, slop, WallModulus, UseNEMonPasSide, OutputMissingWaterWarning, TW_EP1, Ka_SurchargeBOT, Ka_SurchargeTOP, WAIN, ThreeDInputs, ProjData)


                Catch ex As Exception

                End Try

            Case PressureMethods.FullRetained_TRAPEZOIDAL_PRESET

                ' Same level-surface test as FullRetained_TRAPEZOIDAL_OK_Greywacke.
                If WALL.LeftSurface(WALL.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y = WALL.RightSurface(BinaryResources.GetInt(1)).Y Then GoTo BAD1Overburden
                ' Preset trapezoid: the multiplier and the two heights come from
                ' BinaryResources.GetDouble(52), GetDouble(97) and GetDouble(8) rather than WALL.
                ' WALL.UseWallFRA is still passed.
                Drive_Ka_Trap(i, RES, LE, BinaryResources.GetDouble(52), BinaryResources.GetDouble(97), BinaryResources.GetDouble(8), WALL.UseWallFRA, WALL, surcharges, d01, slop, UseNEMonPasSide, S_FHWAPressureDiagramType, FHWA_PresssureDiagramType, TW_EP1, PRESS, WallModulus, WAIN, BinaryResources.GetInt(0) <> 0, ProjData.Sleeves)

            Case PressureMethods.Schabel1982

                Dim stringofText As String
                ' Level surfaces also send a message to the log and add a line to TW_EP1 before
                ' the jump, so the report records the switch away from Drive_Schabel1982.
                If WALL.LeftSurface(WALL.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y = WALL.RightSurface(BinaryResources.GetInt(1)).Y Then
                    stringofText = ""
                    If IsNothing(ThreeDInputs) = False Then ThreeDInputs.WriteMSG(FHWA_PresssureDiagramType & TextDecoder.Decode("", 61528) & i)
                    TW_EP1.Add_SimpleText(TextDecoder.Decode("", 62330))
                    GoTo BAD1Overburden
                End If

                stringofText = ""
                ' Reached only when the two surface points are not level.
                Drive_Schabel1982(i, PRESS, PRESS.ProjectInfo, RES, WALL, ws, PRESS.Supports2, surcharges, d01, slop, WallModulus, UseNEMonPasSide, OutputMissingWaterWarning, TW_EP1, Ka_SurchargeBOT, Ka_SurchargeTOP, WAIN, ThreeDInputs, ProjData)


            Case PressureMethods.FullRetained_DIMENSIONLESS
' BAD1Overburden is the GoTo target of the two trapezoid branches and the Schabel branch. Arriving
' that way runs the same Drive_Ko and wedge recheck as selecting FullRetained_DIMENSIONLESS
' directly.
BAD1Overburden:
                Drive_Ko(i, RES, LE)
                ' The wedge recheck runs after Drive_Ko and receives the two diagram-type strings.
                RecheckSKo_ForWedgeSolution(i, LE, RES, WALL, S_FHWAPressureDiagramType, FHWA_PresssureDiagramType)

            Case PressureMethods.PARTIALLY_RESTRAINED_NAVY_DM7_EL_EVOLUTION
                Drive_Ko(i, RES, LE)
                RecheckSKo_ForWedgeSolution(i, LE, RES, WALL, S_FHWAPressureDiagramType, FHWA_PresssureDiagramType)
                ' Drive_KaKo comes last in this branch, after the Ko pressures and the wedge
                ' recheck, and takes WALL.KaKoRatio.
                Drive_KaKo(i, RES, LE, WALL.KaKoRatio)

            Case PressureMethods.FullRetained_NAVY
                Try
                    ' A new WallAnalyzer is built for each call, and any exception from Analyze is
                    ' caught and dropped.
                    Dim DM7_ELEVOL As New WallAnalysisHelpers.WallAnalyzer
                    DM7_ELEVOL.Analyze(RES, WallModulus, LE, i, PRESS, WALL, S_FHWAPressureDiagramType, Ka_SurchargeBOT, Ka_SurchargeTOP, TW_EP1, d01, WAIN, ProjData.Sleeves, ProjData)
                Catch ex As Exception
                End Try

            Case PressureMethods.FullRetained_ITALIAN
                ' This call has no Try, so an exception from SetEarthPressures leaves this method.
                EarthPressureModule.EarthPressureCalculator.SetEarthPressures(i, RES, PRESS, WallModulus, WALL, TW_EP1, ProjData.Walls, LE, d01, WAIN, ProjData)
            Case PressureMethods.PartlyRestrained_ICE_REAL
                Dim extrastuff As String
                ' Uses fixed values from BinaryResources.GetDouble(444), GetDouble(85) and
                ' GetDouble(97). GetInt(1) <> 0 sits where the other trapezoid calls pass
                ' WALL.UseWallFRA. The routine's text comes back in extrastuff for the log.
                Drive_Ka_Trap(i, RES, LE, BinaryResources.GetDouble(444), BinaryResources.GetDouble(85), BinaryResources.GetDouble(97), BinaryResources.GetInt(1) <> 0, WALL, surcharges, d01, slop, UseNEMonPasSide, extrastuff, FHWA_PresssureDiagramType, TW_EP1, PRESS, WallModulus, WAIN, BinaryResources.GetInt(0) <> 0, ProjData.Sleeves)
                If IsNothing(ThreeDInputs) = False Then ThreeDInputs.WriteMSG(extrastuff)
                extrastuff = ""
                ' The minimum surcharge step runs after the trapezoid and belongs to this method
                ' only.
                ExcavationSurcharge.NYC_DEP_MinSurcharge(WALL, RES, i, PRESS.ProjectInfo, d01, WAIN)
            Case PressureMethods.User_Array
                ' The report line is added before Drive_Custom runs.
                TW_EP1.Add_SimpleText("**************User Array defined by user in PressureArray.txt file in Settings Directory.")
                Drive_Custom(i, LE, RES, WALL)

        End Select
        '*************************************************************************************************

        Select Case WALL.BelowSubgradeMethod
            ' The order here is: springs modified through MODIFY_WALLsprings_ChangeKa first, then
            ' the below-subgrade active pressure, then the minimum clay check, whose text goes to
            ' the log.
            Case EarthUseBelowSubgrade.SK_Min_KHoriz_RockSocket
                TW_EP1.Add_SimpleText("***************BELOW SUBGRADE IS SOCKETED IN BEDROCK, PER T. MERRIFIELD NAVFAC")

                ' WallModulus is passed in the first place, where MODIFY_WALLsprings_ChangeKp in
                ' the resisting routine takes counterFHWA.
                MODIFY_WALLsprings_ChangeKa(WallModulus, RES, i, PRESS.SoilChanges, WALL, PRESS.ProjectInfo.UnitSystem, d01, PRESS.ProjectInfo, BinaryResources.GetInt(1) <> 0, WAIN, BinaryResources.GetDouble(9))
                Drive_Ka_BelowSubgrade(i, LE, RES)
                Dim stringOfText As String = ""
                Drive_ShMIN_Clays(i, RES, LE, WALL, surcharges, BinaryResources.GetInt(1) <> 0, d01, slop, stringOfText, FHWA_PresssureDiagramType, TW_EP1, PRESS.ProjectInfo)

                If IsNothing(ThreeDInputs) = False Then ThreeDInputs.WriteMSG(stringOfText)
                stringOfText = ""
            Case EarthUseBelowSubgrade.ZeroKaKpBelowEX 'zero earth pressures below subgrade
                TW_EP1.Add_SimpleText("***************BELOW SUBGRADE IS ZERO, PER T. MERRIFIELD NAVFAC")
                ' Drive_Zero_BelowSubgrade needs only the face, LE and RES.
                Drive_Zero_BelowSubgrade(i, LE, RES)
            Case EarthUseBelowSubgrade.PxPassive_DIVIDED_byLoadFactor
                TW_EP1.Add_SimpleText("***************PASSIVE RETAINED BELOW EXCAVATION PER MERRIFIELD LIMIT STATE IN CONTINUUM OR USER ARRAY")
                ' Gets the same BinaryResources.GetInt(0) <> 0 flag that
                ' Resist_UserDefinedSlopeMethod gets on the resisting side.
                Drive_UserDefinedSlopeMethod(i, LE, RES, WALL, PRESS, BinaryResources.GetInt(0) <> 0, TW_EP1)
            Case EarthUseBelowSubgrade.Pactive_as_Kph
                TW_EP1.Add_SimpleText("***************PASSIVE RETAINED BELOW EXCAVATION PER MERRIFIELD " & vbCrLf & "RALNELOR HORIZONTAL PRESSURE COEFFICIENTS " & vbCrLf & "Design I: Without safety factor, Kph = Kp/1" & vbCrLf & "Design II: Safety Factor = 1.5, Kph = Kp/1.5")
                ' The report text is added first. SetActBelowExcNYCDEP then receives
                ' Ka_SurchargeTOP from SingleStageSurfaceAlpha.
                SetActBelowExcNYCDEP(RES, i, Ka_SurchargeTOP, LE, WALL, WAIN)
        End Select

        ' Runs after both Select blocks, only when UseKa equals BinaryResources.GetInt(20). It
        ' takes WALL.Drive_Ka_Mult, the multiplier the stage trapezoid uses.
        If WALL.UseKa = BinaryResources.GetInt(20) Then Drive_KaMult(i, RES, LE, WALL.Drive_Ka_Mult)


    End Sub

    ''' <summary>
    ''' Sets up resisting pressures for face i in a fixed order. The passive slope check comes
    ''' first, then one method chosen by WALL.UsePassive, then the optional ignore-depth cut and the
    ''' optional maximum-pressure cap. counterFHWA goes to the slope check and to
    ''' MODIFY_WALLsprings_ChangeKp.
    ''' </summary>
    Public Sub Place_ResistingPressures1(ByRef counterFHWA As Integer, ByVal i As Integer, ByRef RES As WallAnalysis.WallSolver, ByRef WALL As StageListHelpers.StageSettings, ByRef WALLp As StageListHelpers.StageSettings, ByRef ws As FlowBoundaryHelpers.AnalysisOptions, ByRef surcharges As BoringHelpers.Boring, ByVal LE As Integer, ByRef nsurcharges As Integer, ByRef d01 As List(Of EarthPressure.SoilLayer2), ByRef slop As SoilCodeDefaults.SoilCodeSet, ByRef PRESS As SummaryTableBuilder.DesignSection, ByRef UseNEMonPasSide As Boolean, ByRef TextLsp As String, ByRef TextcLsp As String, ByRef NOWARNING As Boolean, ByRef TW_EP1 As FormulaFormatting.FractionBuilder, ByRef txtFHWA_PRODDMENTS As TextBox, ByRef f1 As HelixPile.FormMainNew, ByRef HasBeenHaulBacked As Boolean, ByRef WAIN As WallAnalysis.RetainingWall, ByRef ProjData As CountryLookup.ProjectModel)
        ' The selection message is written before the slope check, and written again with the same
        ' text in the Pass_FullRetained_Rankine_eq2330 branch.
        UnitConversions.ProjectName = "Passive Pressure on Wall: PRESSURE MODEL 201, 3D CONTINUUM WITH RESISTING PRESSURES DISTRIBUTED FROM FARFIELD  for face " & i & ", from results at elevation=" & 0
        UnitConversions.ProjectName &= " was selected." & vbCrLf

        ' Runs for every UsePassive value, with BinaryResources.GetDouble(60) and face i's bb
        ' entry.
        Check_Slope_Passive_Solution(i, RES, ws, BinaryResources.GetDouble(60), WALL, WALLp, LE, RES.RES.bb(i), nsurcharges, d01, slop, PRESS, UseNEMonPasSide, txtFHWA_PRODDMENTS, f1, HasBeenHaulBacked, WAIN, ProjData, counterFHWA, BinaryResources.GetInt(0) <> 0)

        Select Case WALL.UsePassive
            Case PRMethPAss.Pass_FullRetained_Rankine_eq2330  '6/29/20
                UnitConversions.ProjectName = "Passive Pressure on Wall: PRESSURE MODEL 201, 3D CONTINUUM WITH RESISTING PRESSURES DISTRIBUTED FROM FARFIELD  for face " & i & ", from results at elevation=" & 0
                UnitConversions.ProjectName &= " was selected." & vbCrLf
                ' Resist_Kp runs first, then the wall friction recalculation when UseWallFRP is
                ' True. Last comes the spring modification, with BinaryResources.GetDouble(9) as
                ' its final argument.
                Resist_Kp(i, RES, LE)

                If WALL.UseWallFRP = True Then
                    Resist_ReCALC_WallFriction(i, LE, RES, WALL, TextLsp, TextcLsp, slop, NOWARNING, TW_EP1, WAIN, ProjData.Sleeves, ProjData.GeneralInfo)
                End If

                MODIFY_WALLsprings_ChangeKp(counterFHWA, RES, i, PRESS.SoilChanges, WALL, PRESS.ProjectInfo.UnitSystem, d01, PRESS.ProjectInfo, BinaryResources.GetInt(0) <> 0, WAIN, BinaryResources.GetDouble(9))


            Case PRMethPAss.Pass_FullRetained_Rankine_Ko

                ' Ko pressures with BinaryResources.GetDouble(9). The Coulomb-multiplier case
                ' below differs only by passing WALL.Resist_Ko_M.
                Resist_Ko(i, RES, BinaryResources.GetDouble(9), LE)
                RecheckSKo_ForWedgeSolution(i, LE, RES, WALL, TextcLsp, TextLsp)

            Case PRMethPAss.Pass_FullRetained_Rankine_CoulombMultiplier
                Resist_Ko(i, RES, WALL.Resist_Ko_M, LE)
                RecheckSKo_ForWedgeSolution(i, LE, RES, WALL, TextcLsp, TextLsp)
            Case PRMethPAss.Pass_FullRetained_Rankine_MultiplierSoil1
                ' Same sequence as eq2330, but it starts with Resist_KpDIV. WALL.Resist_KpDIV also
                ' goes to the spring modification in place of BinaryResources.GetDouble(9).
                Resist_KpDIV(i, RES, LE, WALL.Resist_KpDIV)
                If WALL.UseWallFRP = True Then
                    Resist_ReCALC_WallFriction(i, LE, RES, WALL, TextLsp, TextcLsp, slop, NOWARNING, TW_EP1, WAIN, ProjData.Sleeves, ProjData.GeneralInfo)
                End If
                MODIFY_WALLsprings_ChangeKp(counterFHWA, RES, i, PRESS.SoilChanges, WALL, PRESS.ProjectInfo.UnitSystem, d01, PRESS.ProjectInfo, BinaryResources.GetInt(0) <> 0, WAIN, WALL.Resist_KpDIV)
            Case PRMethPAss.CustomizedPressures
                ' Pressures come from Resist_Custom alone. Only the two optional limits below can
                ' change them afterwards.
                Resist_Custom(i, LE, RES, WALL)
            Case PRMethPAss.Pass_UserDefinedSlopes
                Resist_UserDefinedSlopeMethod(i, LE, RES, WALL, PRESS, BinaryResources.GetInt(0) <> 0, TW_EP1)
        End Select


        ' Both limits run after the method Select, so they act on whichever method ran. The
        ' ignore-depth step comes before the maximum-pressure cap, and its depth argument is
        ' BinaryResources.GetInt(1) - LE.
        If WALL.UseIgnorePassiveDepth Then Resist_Kp_IgnorePassiveOverDepth(RES, i, BinaryResources.GetInt(1) - LE, WALL, WALL.IgnorePassiveDepth, BinaryResources.GetInt(0) <> 0, TW_EP1, PRESS.ProjectInfo)
        If WALL.UseMaxPassivePressure Then
            Resist_LimitMaxPressure(i, RES, LE, WALL.PassiveMaxPressure)
        End If

    End Sub


    '***********************************'
    Public Function FHWA_PER_SINGLE(ByRef H As Double, ByRef elcomp As Double, ByRef z As Double, ByRef OUTPUT As Boolean) As Double
        '*******************SINGLE LEVEL
        Dim Density As Double = Math.Max(H, BinaryResources.GetDouble(8))

        ' Returns a weight for depth z in a single-level layout, with Density being H raised to at
        ' least BinaryResources.GetDouble(8). The formula is chosen by where z falls against
        ' elcomp and against thresholds built from Density, elcomp, GetDouble(11) and
        ' GetDouble(43). Any exception is dropped, keeping the value set so far.
        Try
            ' A z not greater than BinaryResources.GetDouble(8) returns that value at once, before
            ' the final Math.Max.
            If z <= BinaryResources.GetDouble(8) Then
                FHWA_PER_SINGLE = BinaryResources.GetDouble(8)
                Exit Function
            ElseIf z > elcomp Then
                ' A z beyond elcomp gets BinaryResources.GetDouble(8).
                FHWA_PER_SINGLE = BinaryResources.GetDouble(8)
            ElseIf z >= BinaryResources.GetDouble(11) * Density / BinaryResources.GetDouble(43) + elcomp / BinaryResources.GetDouble(43) Then
                ' From L up to elcomp the weight is (elcomp - z) divided by GetDouble(11) *
                ' (elcomp - Density) / GetDouble(43), so the numerator is 0 at z = elcomp.
                FHWA_PER_SINGLE = (elcomp - z) / (BinaryResources.GetDouble(11) * (elcomp - Density) / BinaryResources.GetDouble(43))
                ' With OUTPUT True and z at or past zp = elcomp - (elcomp - Density) /
                ' GetDouble(43), the ramp value is replaced by a straight line. The line starts at
                ' per1, the ramp value at zp. Because perslope * (elcomp - zp) equals GetDouble(9)
                ' - per1, it ends at GetDouble(9) when z equals elcomp.
                If OUTPUT = True Then
                    Dim zp As Double = elcomp - (elcomp - Density) / BinaryResources.GetDouble(43)
                    If z >= zp Then
                        Dim zSLOPE As Double = elcomp - zp

                        Dim per1 As Double = (elcomp - zp) / (BinaryResources.GetDouble(11) * (elcomp - Density) / BinaryResources.GetDouble(43))
                        Dim perslope As Double = (BinaryResources.GetDouble(9) - per1) / zSLOPE
                        FHWA_PER_SINGLE = per1 + perslope * (z - zp)

                    End If

                ElseIf z >= elcomp Then
                    ' With OUTPUT False this applies only when z equals elcomp exactly, because a
                    ' larger z was handled above.
                    FHWA_PER_SINGLE = BinaryResources.GetDouble(8)
                End If
            ElseIf If(Not (z >= BinaryResources.GetDouble(11) * Density / BinaryResources.GetDouble(43)), 1, 0) = BinaryResources.GetInt(1) And If(Not (z <= elcomp - BinaryResources.GetDouble(11) * (elcomp - Density) / BinaryResources.GetDouble(43)), 1, 0) = BinaryResources.GetInt(1) Then
                FHWA_PER_SINGLE = BinaryResources.GetDouble(9)
            Else
                ' Every other z short of L gets z / (GetDouble(11) * Density / GetDouble(43)).
                FHWA_PER_SINGLE = z / (BinaryResources.GetDouble(11) * Density / BinaryResources.GetDouble(43))
            End If

        Catch ex As Exception

        End Try

        ' Floors the result at BinaryResources.GetDouble(8). The early return for small z bypasses
        ' this.
        FHWA_PER_SINGLE = Math.Max(FHWA_PER_SINGLE, BinaryResources.GetDouble(8))
    End Function
    ''' <summary>
    ''' Multi-level weight. DensityMax_TOP_of_PerMax sets the upper threshold and DistanceLengths,
    ''' held as permax, sets the lower band. per starts at BinaryResources.GetDouble(9), and a z at
    ''' or past the upper threshold but short of the lower band matches no branch and keeps that
    ''' value.
    ''' </summary>
    Public Function FHWA_PER_MULT(ByRef DensityMax_TOP_of_PerMax As Double, ByRef elcomp As Double, ByRef DistanceLengths As Double, ByRef z As Double, ByRef OUTPUT As Boolean) As Double
        '***************************gives weights at each depth in wall
        Dim per As Double = BinaryResources.GetDouble(9)
        Dim permax As Double = DistanceLengths

        Try
            ' Same early return as FHWA_PER_SINGLE, which skips the final floor.
            If z <= BinaryResources.GetDouble(8) Then
                FHWA_PER_MULT = BinaryResources.GetDouble(8)
                Exit Function
            ElseIf z > elcomp Then
                per = BinaryResources.GetDouble(8)
            ElseIf z >= elcomp - BinaryResources.GetDouble(11) * (permax) / BinaryResources.GetDouble(43) Then
                ' The ramp divides by permax only when permax is above
                ' BinaryResources.GetDouble(8). Otherwise the band takes GetDouble(9).
                If permax > BinaryResources.GetDouble(8) Then
                    per = (elcomp - z) / (BinaryResources.GetDouble(11) * (permax) / BinaryResources.GetDouble(43))
                Else
                    per = BinaryResources.GetDouble(9)
                End If
                If OUTPUT = True Then '**********OUTPUT TRAPEZOID WITH CONSTANT BOTTOM AT Pmax
                    ' With OUTPUT True, from z2 = elcomp - GetDouble(17) * permax onward the
                    ' weight runs in a straight line from per2, the ramp value at z2, to
                    ' GetDouble(9) at elcomp, where (z - z2) / (elcomp - z2) is 1.
                    Dim z2 As Double = elcomp - BinaryResources.GetDouble(17) * permax
                    If z >= z2 Then
                        Dim per2 As Double = (elcomp - z2) / (BinaryResources.GetDouble(11) * (permax) / BinaryResources.GetDouble(43))
                        per = per2 + (BinaryResources.GetDouble(9) - per2) * (z - z2) / (elcomp - z2)
                    End If
                End If
            ElseIf If(Not (z >= BinaryResources.GetDouble(11) * DensityMax_TOP_of_PerMax / BinaryResources.GetDouble(43)), 1, 0) = BinaryResources.GetInt(1) And If(Not (z <= elcomp - BinaryResources.GetDouble(11) * permax / BinaryResources.GetDouble(43)), 1, 0) = BinaryResources.GetInt(1) Then
                per = BinaryResources.GetDouble(9)
            ElseIf z < BinaryResources.GetDouble(11) * DensityMax_TOP_of_PerMax / BinaryResources.GetDouble(43) Then
                per = z / (BinaryResources.GetDouble(11) * DensityMax_TOP_of_PerMax / BinaryResources.GetDouble(43))
            End If

        Catch ex As Exception
        End Try

        ' Floors the result at BinaryResources.GetDouble(8). per already holds a value on every
        ' path that reaches here.
        FHWA_PER_MULT = Math.Max(per, BinaryResources.GetDouble(8))
    End Function

#End Region

End Module
