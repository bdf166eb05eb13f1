' Works out the earth-pressure loading for one stage of one wall section. It reads the stage's
' excavation indexes and support elevations, derives a stability number Ns from a basal
' calculation, and recalculates the coefficients and spring limits on sect. It then picks a peak
' pressure, mAIstatic, from the strength profile and either passes it to FHWA_DistributePressures
' or, for non-uniform soil with lower Ns, shapes trapezoidal springs directly and stops there.
' Each step writes text to the proxy log when proxy is not Nothing and a formatted equation to
' ProgressReporter.
Partial Module SoilSpringSetup

    ''' <summary>
    ''' Steps run in a fixed order: excavation indexes, then support elevations, then Ns from the
    ''' basal calculators, then coefficient and spring updates on sect, and only then the strength
    ''' branches that read the updated spring values at node v2. GPMj selects the column of every
    ''' per-node array read or written on sect. All state is shared through the ByRef arguments and
    ''' the arrays on sect.
    ''' </summary>
    Public Sub FHWA_PRESSURES(ByRef GPMj As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef sect As WallAnalysis.WallSolver, ByRef SCj As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions,
                              ByRef supports As List(Of SoilReinforcement.Support), ByVal boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef loadCase As Integer,
                              ByVal DragToe As Boolean, ByRef Quit As Boolean, ByRef ProgressReporter As FormulaFormatting.FractionBuilder, ByRef GSESTAT As Boolean, ByRef ten_cap As Double, ByRef defaultStage As Integer,
                              ByRef wall As WallAnalysis.RetainingWall, ByRef proxy As FileUtilities.LogFile, ByRef project As CountryLookup.ProjectModel)
        Dim sX As String
        Dim extraText As String = ""
        Dim mLOG As String
        Dim ligp As Integer
        Dim ki As Integer
        Dim v2 As Integer
        Dim STAGE As Integer
        Dim u As Integer
        Dim mCai As Double
        Dim mCLi As Double
        Dim mPA As Double
        Dim mTop As Double
        Dim HT As Double
        Dim HB As Double
        Dim l1 As Double
        Dim l2 As Double
        Dim lt As Double
        Dim lb As Double
        Dim Pa_ As Double
        Dim Po As Double
        Dim PH1 As Double
        Dim PH2 As Double
        Dim ShimFactor As Double
        Dim twoGSE As Double
        Dim okToCont As Boolean
        Dim uniform As Boolean
        Dim phi As Double
        Dim coh As Double
        Dim phiUsed As Double
        Dim cohUsed As Double
        Dim mCu As Double
        Dim dBase As Double
        Dim mBasalFS As Double
        Dim mAIstatic As Double
        Dim Ns As Double
        Dim clayFactor As Double
        Dim thrust As Double
        Dim mKa As Double

        ' The opening text goes to the log only when a log object exists; every later log write
        ' uses the same Nothing test, so a missing proxy silences logging without skipping any
        ' calculation.
        If Not proxy Is Nothing Then proxy.WriteMSG(TextDecoder.Decode("", 58938))
        ' ligp starts at -1 so that, if GetTopBottomSupportElevations leaves it negative, the
        ' method reports and returns before touching any spring. ki, v2 and STAGE start at zero so
        ' the node range and stage depend only on SetExcavationLevelsAndIndexes.
        ligp = -1
        v2 = 0
        ki = 0
        STAGE = 0
        sX = TextDecoder.Decode("", 59151)
        ' twoGSE is a multiplier on later coefficients, applied only where it differs from the
        ' constant at index 9. With ten_cap at zero, Math.Sin gives zero and this default equals
        ' that constant, so the multiplier steps are skipped unless the ratio below replaces it.
        twoGSE = BinaryResources.GetDouble(9) + Math.Sin(ten_cap)
        ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 58938))
        ' mCai, mCLi, mPA, ki and v2 are read from here on as filled by this call. A STAGE still
        ' zero afterwards is replaced by defaultStage, so a zero defaultStage keeps every later
        ' STAGE test on its "<= 0" side.
        SetExcavationLevelsAndIndexes(SCj, sect, mCai, mCLi, mPA, STAGE, ki, v2)
        If STAGE = 0 Then
            STAGE = defaultStage
        End If

        ' For STAGE <= 0, Pa_ is AtRestV and Po is AtRestT at node v2. For positive stages they
        ' are ResultsRa and AtRestU. The Select cases cover every integer, so Po is always
        ' assigned. Po later divides cohesion and mCu, so a zero Po yields infinity or NaN instead
        ' of an exception.
        If STAGE <= 0 Then
            Pa_ = sect.AtRestV(v2, GPMj)
        Else
            Pa_ = sect.ResultsRa(v2, GPMj)
        End If
        Select Case STAGE
            Case Is <= 0
                Po = sect.AtRestT(v2, GPMj)
            Case Is > 0
                Po = sect.AtRestU(v2, GPMj)
        End Select

        ' Only with GSESTAT off does twoGSE become the ratio of the two integrated profiles from
        ' node 0 to v2, each with the same ShimFactor added. Example: PH1 = 28, PH2 = 23 and
        ' ShimFactor = 2 give 30 / 25 = 1.2. A PH2 at or below the constant at index 8 keeps the
        ' default.
        If Not GSESTAT Then
            PH1 = Integrate_ActivePressures(sect, GPMj, 0, v2, STAGE)
            PH2 = IntegrateCalculate_ActiveRankinePressures(sect, GPMj, 0, v2, STAGE)
            ShimFactor = Integrate_mClayPressures(sect, GPMj, 0, v2, STAGE, SCj.mClay)
            PH1 = PH1 + ShimFactor
            PH2 = PH2 + ShimFactor
            If PH2 > BinaryResources.GetDouble(8) Then
                twoGSE = PH1 / PH2
            End If
        End If

        ' The log shows mPA and mCLi unrounded and mCai, Po and Pa_ to three places, while the
        ' report rounds all three levels.
        mLOG = sX & TextDecoder.Decode("", 61051)
        mLOG = mLOG & sX & TextDecoder.Decode("", 62401) & mPA & TextDecoder.Decode("", 61252) & mCLi & TextDecoder.Decode("", 62548) & Math.Round(mCai, 3) & TextDecoder.Decode("", 57440)
        mLOG = mLOG & sX & TextDecoder.Decode("", 61970) & Math.Round(Po, 3) & info.Grade & TextDecoder.Decode("", 57440)
        mLOG = mLOG & sX & TextDecoder.Decode("", 61849) & Math.Round(Pa_, 3) & info.Grade
        If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)

        ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 59687) & SCj.Name)
        ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62401) & Math.Round(mPA, 3) & TextDecoder.Decode("", 61252) & Math.Round(mCLi, 3) & TextDecoder.Decode("", 62548) & Math.Round(mCai, 3))
        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 60023) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62627), CStr(Math.Round(Po, 3)), info.Grade & TextDecoder.Decode("", 62343))
        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 59073) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58749), CStr(Math.Round(Pa_, 3)), info.Grade & TextDecoder.Decode("", 62343))

        'Determine Bracing
        mTop = Math.Max(mCLi, SCj.WallTopActive)
        ' mTop is the larger of mCLi and SCj.WallTopActive. HT, HB and ligp are read from this
        ' call.
        GetTopBottomSupportElevations(supports, GPMj, loadCase, HT, HB, mCai, mTop, ligp)

        okToCont = True

        ' l1 runs from mCLi down to the top support HT and is floored at the constant at index 8.
        ' l2 runs from the bottom support HB down to mCai. lt and lb are those lengths over mPA,
        ' scaled by the constant at index 88. Example: mCLi 10, HT 7, HB 2, mCai 0 and mPA 12 give
        ' l1 3 (if above the floor), l2 2, and ratios 0.25 and about 0.167 before scaling. Double
        ' division by a zero mPA gives infinity, not an exception, while any exception leaves the
        ' unassigned lengths at zero.
        Try
            l1 = Math.Max(mCLi - HT, BinaryResources.GetDouble(8))
            l2 = HB - mCai
            lt = l1 / mPA * BinaryResources.GetDouble(88)
            lb = l2 / mPA * BinaryResources.GetDouble(88)
        Catch ex As Exception
        End Try

        ' A positive ligp reports both HT and HB and clears okToCont. Zero reports HT only and
        ' leaves okToCont True. A negative ligp writes three messages and leaves the method, so no
        ' springs are changed and FHWA_DistributePressures never runs.
        If ligp > 0 Then
            okToCont = False
            mLOG = sX & TextDecoder.Decode("", 57600)
            mLOG = mLOG & sX & TextDecoder.Decode("", 61059) & HT & TextDecoder.Decode("", 62399) & HB & TextDecoder.Decode("", 57440)
            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 58481))
            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 60873), TextDecoder.Decode("", 63052), CStr(Math.Round(HT, 3)), design.ProjectInfo.Panel)
            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 57607), TextDecoder.Decode("", 62306), CStr(Math.Round(HB, 3)), design.ProjectInfo.Panel)
        ElseIf ligp = 0 Then
            mLOG = sX & TextDecoder.Decode("", 63448)
            mLOG = mLOG & sX & TextDecoder.Decode("", 59508) & HT & TextDecoder.Decode("", 57440)
            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 58372))
            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61425), TextDecoder.Decode("", 63052), CStr(Math.Round(HT, 3)), design.ProjectInfo.Grade)
        Else
            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 61506))
            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 61388))
            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 61972))
            okToCont = False
            Exit Sub
        End If

        ' These lines extend the mLOG begun in the chosen support branch. That text reaches the
        ' log only through the write in the not-SCj.s branch below; with SCj.s set it is replaced
        ' before any write.
        mLOG = mLOG & sX & TextDecoder.Decode("", 61740) & l1 & TextDecoder.Decode("", 63027) & l2 & TextDecoder.Decode("", 57440)
        mLOG = mLOG & sX & TextDecoder.Decode("", 61669) & Math.Round(lt, 3) & TextDecoder.Decode("", 58789) & Math.Round(lb, 3) & TextDecoder.Decode("", 57440)

        ' The report lines restate l1 and l2 as differences and lt and lb as fractions, all
        ' rounded to three places.
        ProgressReporter.Add_TwoParameterSubtract(TextDecoder.Decode("", 61573), TextDecoder.Decode("", 59737), TextDecoder.Decode("", 59438), TextDecoder.Decode("", 58666), TextDecoder.Decode("", 59438), TextDecoder.Decode("", 63052), CStr(Math.Round(l1, 3)), design.ProjectInfo.Panel)
        ProgressReporter.Add_TwoParameterSubtract(TextDecoder.Decode("", 60634), TextDecoder.Decode("", 58615), TextDecoder.Decode("", 59438), TextDecoder.Decode("", 61298), TextDecoder.Decode("", 59438), TextDecoder.Decode("", 63642), CStr(Math.Round(l2, 3)), design.ProjectInfo.Panel)
        ProgressReporter.Add_TwoParameterFraction(TextDecoder.Decode("", 58340), TextDecoder.Decode("", 58528), TextDecoder.Decode("", 62584), TextDecoder.Decode("", 59737), TextDecoder.Decode("", 62584), "", CStr(Math.Round(lt, 3)), TextDecoder.Decode("", 62790))
        ProgressReporter.Add_TwoParameterFraction(TextDecoder.Decode("", 63139), TextDecoder.Decode("", 61963), TextDecoder.Decode("", 62584), TextDecoder.Decode("", 58615), TextDecoder.Decode("", 62584), "", CStr(Math.Round(lb, 3)), TextDecoder.Decode("", 62790))

        ' With SCj.s set, the peak is mPA times SCj.Drive_TwoStep_RM1, e.g. 12 × 0.3 = 3.6. Every
        ' strength branch sits under "If Not SCj.s", so this value reaches
        ' FHWA_DistributePressures unchanged.
        If SCj.s Then
            mAIstatic = mPA * SCj.Drive_TwoStep_RM1
            ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 59538), TextDecoder.Decode("", 61252), TextDecoder.Decode("", 61501), "", TextDecoder.Decode("", 62584), TextDecoder.Decode("", 60213), CStr(Math.Round(mAIstatic, 3)), info.Grade, CStr(Math.Round(SCj.Drive_TwoStep_RM1, 6)), CStr(Math.Round(mPA, 3)))
        Else
            ' Reporting only. When twoGSE differs from the constant at index 9, the report shows
            ' the sine-based default (GSESTAT on) or the PH1/PH2 fraction (GSESTAT off); twoGSE
            ' itself is not changed here.
            If twoGSE <> BinaryResources.GetDouble(9) And GSESTAT Then
                ProgressReporter.Add_TwoParameterAdd(TextDecoder.Decode("", 61107), TextDecoder.Decode("", 62499), TextDecoder.Decode("", 59737), "", TextDecoder.Decode("", 58928) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60339), "", CStr(Math.Round(twoGSE, 3)), TextDecoder.Decode("", 63365))
            ElseIf Not GSESTAT And twoGSE <> BinaryResources.GetDouble(9) Then
                ProgressReporter.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61771), TextDecoder.Decode("", 62499), TextDecoder.Decode("", 63580), TextDecoder.Decode("", 60992), "", TextDecoder.Decode("", 63580), TextDecoder.Decode("", 59277), "", CStr(Math.Round(twoGSE, 3)), TextDecoder.Decode("", 62551), Math.Round(PH1, 3), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(PH2, 3))
                ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 61614))
            End If
            If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)
        End If

        ' uniform stays True only if every node from ki to v2 - 1 matches node ki in both e and c.
        ' The comparison uses the active B springs for STAGE <= 0 and the passive B springs
        ' otherwise. Example: ki 2 and v2 5 compare nodes 2, 3 and 4, and a different c at node 4
        ' clears uniform and ends the loop. If v2 <= ki the loop does not run and uniform stays
        ' True. phiUsed and cohUsed always hold node ki's values.
        uniform = True
        If STAGE <= 0 Then
            phi = sect.ActiveSpringsB(ki).e(GPMj)
            coh = sect.ActiveSpringsB(ki).c(GPMj)
            phiUsed = phi
            cohUsed = coh
            For u = ki To v2 - 1
                If sect.ActiveSpringsB(u).e(GPMj) <> phi Then
                    uniform = False
                    Exit For
                End If
                If sect.ActiveSpringsB(u).c(GPMj) <> coh Then
                    uniform = False
                    Exit For
                End If
            Next
        Else
            phi = sect.PassiveSpringsB(ki).e(GPMj)
            coh = sect.PassiveSpringsB(ki).c(GPMj)
            phiUsed = phi
            cohUsed = coh
            For u = ki To v2 - 1
                If sect.PassiveSpringsB(u).e(GPMj) <> phi Then
                    uniform = False
                    Exit For
                End If
                If sect.PassiveSpringsB(u).c(GPMj) <> coh Then
                    uniform = False
                    Exit For
                End If
            Next
        End If

        ' Only the message differs here; the uniform flag itself steers the branch choice further
        ' down.
        If uniform Then
            mLOG = sX & TextDecoder.Decode("", 60134)
            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 58570))
        Else
            mLOG = sX & TextDecoder.Decode("", 61655)
            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62142))
        End If

        If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)

        Ns = BinaryResources.GetDouble(3)

        ' With SCj.i set and the excavation level more than the constant at index 8 above
        ' SCj.WallBottomActive, the circular-slope index is used and dBase comes from
        ' Calculate_Dbase. Otherwise the basic index is used, and dBase is only what that call may
        ' set through its argument, else zero. Any exception here, including one from a report
        ' call, goes to the Catch, which sets Ns to the constant at index 60 and keeps whatever
        ' mCu and mBasalFS had reached.
        Try
            If SCj.i Then
                If SCj.GetExcavationLevel() - SCj.WallBottomActive > BinaryResources.GetDouble(8) Then
                    mBasalFS = BasalFootingCalculator.Calculate_BasalFSIndex_CircularSlope(project, GPMj, sect, boringData, SCj, SCj, options, info, layers, codeSet, design, dBase, Quit, mLOG, sX, True, ProgressReporter, loadCase, False)
                    dBase = BasalFootingCalculator.Calculate_Dbase(project, GPMj, sect, boringData, SCj, SCj, options, info, layers, codeSet, design, Quit, mLOG, sX, False, ProgressReporter, loadCase)
                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 59363), TextDecoder.Decode("", 58283), CStr(Math.Round(mBasalFS, 3)), TextDecoder.Decode("", 59655))
                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 58358), TextDecoder.Decode("", 61757), CStr(Math.Round(dBase, 3)), info.Panel & TextDecoder.Decode("", 60603))
                Else
                    mBasalFS = BasalFootingCalculator.Calculate_BasalFSIndex_Basic(GPMj, sect, boringData, SCj, SCj, options, info, layers, codeSet, design, dBase, Quit, mLOG, sX, True, ProgressReporter, wall, project, loadCase)
                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 59363), TextDecoder.Decode("", 58283), CStr(Math.Round(mBasalFS, 3)), TextDecoder.Decode("", 58338))
                End If
            Else
                mBasalFS = BasalFootingCalculator.Calculate_BasalFSIndex_Basic(GPMj, sect, boringData, SCj, SCj, options, info, layers, codeSet, design, dBase, Quit, mLOG, sX, True, ProgressReporter, wall, project, loadCase)
                ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 59363), TextDecoder.Decode("", 58283), CStr(Math.Round(mBasalFS, 3)), TextDecoder.Decode("", 58338))
            End If

            mLOG = sX & TextDecoder.Decode("", 59042) & Math.Round(dBase, 3) & info.Panel & TextDecoder.Decode("", 57440)
            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 57778), TextDecoder.Decode("", 61757), CStr(Math.Round(dBase, 3)), info.Panel & TextDecoder.Decode("", 57866))
            ' mCu is mBasalFS × Po / the constant at index 445, so Ns = Po / mCu reduces to that
            ' constant divided by mBasalFS whenever Po is non-zero. Doubling mBasalFS halves Ns. A
            ' zero mBasalFS gives mCu zero and Ns infinite, which passes every "greater than" test
            ' below. If Po is also zero, Ns is NaN and fails all of them.
            mCu = mBasalFS * Po / BinaryResources.GetDouble(445)
            Ns = Po / mCu
            mLOG = mLOG & sX & TextDecoder.Decode("", 62118) & Math.Round(mBasalFS, 3) & TextDecoder.Decode("", 62013) & Math.Round(mCu, 3) & info.Grade & TextDecoder.Decode("", 57440)
            mLOG = mLOG & sX & TextDecoder.Decode("", 57802) & Math.Round(Ns)
            ProgressReporter.Add_FractionTwoByOne(TextDecoder.Decode("", 59234), TextDecoder.Decode("", 58303), TextDecoder.Decode("", 59363), TextDecoder.Decode("", 58283), "", GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62627), "", TextDecoder.Decode("", 60102), "", "", CStr(Math.Round(mCu, 3)), info.Grade)
            ProgressReporter.Add_TwoParameterFraction(TextDecoder.Decode("", 60729), TextDecoder.Decode("", 60746), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62627), TextDecoder.Decode("", 61267), TextDecoder.Decode("", 58303), CStr(Math.Round(Ns, 3)), TextDecoder.Decode("", 62947))
        Catch ex As Exception
            mLOG = sX & TextDecoder.Decode("", 58637)
            Ns = BinaryResources.GetDouble(60)
            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 60199), TextDecoder.Decode("", 60746), TextDecoder.Decode("", 61766), TextDecoder.Decode("", 59683))
        End Try

        If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)

        ' clayFactor keeps the constant at index 9 unless the non-uniform trapezoid path replaces
        ' it with SCj.mClay just before FHWA_SetUndrainedClaysPeck.
        clayFactor = BinaryResources.GetDouble(9)
        ' With DragToe False, the coefficients for STAGE are recalculated by Drive_Ka. If
        ' SCj.UseWallFRA is set, Drive_ReCALC_WallFriction then runs after it, adding its text to
        ' extraText.
        If Not DragToe Then
            mLOG = sX & TextDecoder.Decode("", 62420)
            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 59559))
            Drive_Ka(GPMj, sect, STAGE)
            If SCj.UseWallFRA Then
                mLOG = mLOG & TextDecoder.Decode("", 61039)
                ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62163))
                Drive_ReCALC_WallFriction(GPMj, STAGE, sect, SCj, extraText, sX, False, ProgressReporter, wall, project.Sleeves, project.GeneralInfo)
            End If
            If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)
        End If

        ' Runs on every path that gets this far, after any coefficient recalculation and before
        ' the two minimum-setting calls. Because of that order, the later branches read the
        ' node-v2 n values and R values as left by all three calls.
        MODIFY_WALLsprings_ChangeKa(loadCase, sect, GPMj, design.SoilChanges, SCj, design.ProjectInfo.UnitSystem, layers, design.ProjectInfo, True, wall, BinaryResources.GetDouble(9))

        SCj.EquationSettings.SetMinActivePressures(sect, GPMj, STAGE, SCj, design, loadCase, -1)
        SCj.EquationSettings.SetSpringMinR(sect, GPMj, STAGE, SCj, design, loadCase)

        ' Runs only with SCj.s off. Uniform profiles branch on node ki's cohUsed and phiUsed;
        ' non-uniform profiles branch on Ns alone. In the uniform Else, the four tests are
        ' separate If blocks, so several can run and each later one overwrites mAIstatic. If both
        ' strengths are at or below the constant at index 8, none runs and mAIstatic keeps its
        ' default of zero.
        If Not SCj.s Then
            If uniform Then
                If cohUsed = BinaryResources.GetDouble(8) And phiUsed > BinaryResources.GetDouble(8) Then
                    If STAGE <= 0 Then
                        ' The peak starts as Drive_Ka_Mult times the n value of node v2's A
                        ' spring, active or passive by STAGE. The thrust formed from it, mAIstatic
                        ' × mPA / the constant at index 11, only enters the log; the integration
                        ' below replaces it.
                        mAIstatic = SCj.Drive_Ka_Mult * sect.ActiveSpringsA(v2).n(GPMj)
                    Else
                        mAIstatic = SCj.Drive_Ka_Mult * sect.PassiveSpringsA(v2).n(GPMj)
                    End If

                    mLOG = sX & TextDecoder.Decode("", 63428) & Math.Round(mAIstatic / SCj.Drive_Ka_Mult, 3) & info.Grade & TextDecoder.Decode("", 57440)
                    mLOG = mLOG & sX & TextDecoder.Decode("", 59839) & Math.Round(mAIstatic / SCj.Drive_Ka_Mult, 3) & TextDecoder.Decode("", 59577) & SCj.Drive_Ka_Mult & TextDecoder.Decode("", 58226) & Math.Round(mAIstatic, 3) & info.Grade & TextDecoder.Decode("", 57440)
                    thrust = mAIstatic * mPA / BinaryResources.GetDouble(11)
                    mLOG = mLOG & sX & TextDecoder.Decode("", 62569) & Math.Round(thrust, 3)
                    If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)

                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 59816) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57722), CStr(Math.Round(mAIstatic / SCj.Drive_Ka_Mult, 3)), info.Grade & TextDecoder.Decode("", 63151) & Math.Round(sect.RES.EL(v2), 3) & info.Panel & TextDecoder.Decode("", 60339))

                    ' thrust becomes the integrated active profile from node 0 to v2, then is
                    ' scaled by Drive_Ka_Mult; e.g. 40 × 1.3 = 52. The report shows the product
                    ' before it is stored.
                    thrust = Integrate_ActivePressures(sect, GPMj, 0, v2, STAGE)
                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 60555), TextDecoder.Decode("", 57722), CStr(Math.Round(thrust, info.Style + 1)), info.Material)
                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 62085), TextDecoder.Decode("", 57516), CStr(Math.Round(SCj.Drive_Ka_Mult, 3)), TextDecoder.Decode("", 59671))
                    ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 59293), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 61373), TextDecoder.Decode("", 57516), TextDecoder.Decode("", 63580), TextDecoder.Decode("", 57722), CStr(Math.Round(thrust * SCj.Drive_Ka_Mult, info.Style + 1)), info.Material)
                    thrust = thrust * SCj.Drive_Ka_Mult

                    ' With SCj.ShearCheckFlag set, the water thrust is added. Its weight is the
                    ' constant at index 9, or with SCj.ArcLengthFlag the larger of Drive_Ka_Mult
                    ' and that constant. Example: thrust 52, water 10 and a factor of 1.3 give 65.
                    ' Each later branch repeats this block and its order after the multiplier.
                    If SCj.ShearCheckFlag Then
                        ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62715))
                        ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62274))
                        Dim waterThrust As Double = CDbl(WaterThrustToExcavationSubgrade(GPMj, STAGE, SCj, sect))
                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 63580), TextDecoder.Decode("", 61658), CStr(Math.Round(waterThrust, info.Style + 1)), info.Material & TextDecoder.Decode("", 57908))
                        Dim waterFactor As Double = BinaryResources.GetDouble(9)
                        If SCj.ArcLengthFlag Then
                            waterFactor = Math.Max(SCj.Drive_Ka_Mult, BinaryResources.GetDouble(9))
                            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60750), CStr(Math.Round(waterFactor, 3)), TextDecoder.Decode("", 61091))
                        Else
                            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60750), CStr(Math.Round(waterFactor, 3)), TextDecoder.Decode("", 63741))
                        End If
                        thrust = thrust + waterThrust * waterFactor
                        ProgressReporter.Add_TwoParameterAdd(TextDecoder.Decode("", 59293), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 63580), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 61303), TextDecoder.Decode("", 61658), CStr(Math.Round(thrust, info.Style + 1)), info.Material)
                    End If

                    ' The return value becomes mAIstatic, the value later handed to
                    ' FHWA_DistributePressures. Its inputs are the total thrust, okToCont, mPA and
                    ' the current l1 and l2. sX is then put in front of mLOG before the write.
                    mAIstatic = FHWA_TotalMaxPressure(thrust, okToCont, mPA, l1, l2, mLOG, ProgressReporter, info)
                    mLOG = sX & mLOG
                    If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)
                Else
                    ' Runs the same sequence as the cohesionless case. It is a separate If, so the
                    ' clay-only and Ns blocks below can still replace its result.
                    If phiUsed > BinaryResources.GetDouble(8) And cohUsed > BinaryResources.GetDouble(8) Then
                        If STAGE <= 0 Then
                            mAIstatic = SCj.Drive_Ka_Mult * sect.ActiveSpringsA(v2).n(GPMj)
                        Else
                            mAIstatic = SCj.Drive_Ka_Mult * sect.PassiveSpringsA(v2).n(GPMj)
                        End If

                        mLOG = sX & TextDecoder.Decode("", 58706) & Math.Round(mAIstatic / SCj.Drive_Ka_Mult, 3) & info.Grade & TextDecoder.Decode("", 57440)
                        mLOG = mLOG & sX & TextDecoder.Decode("", 59839) & Math.Round(mAIstatic / SCj.Drive_Ka_Mult, 3) & TextDecoder.Decode("", 59577) & SCj.Drive_Ka_Mult & TextDecoder.Decode("", 58226) & Math.Round(mAIstatic, 3) & info.Grade & TextDecoder.Decode("", 57440)
                        thrust = mAIstatic * mPA / BinaryResources.GetDouble(11)
                        mLOG = mLOG & sX & TextDecoder.Decode("", 62569) & Math.Round(thrust, 3)

                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 59816) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57722), CStr(Math.Round(mAIstatic / SCj.Drive_Ka_Mult, 3)), info.Grade & TextDecoder.Decode("", 63151) & Math.Round(sect.RES.EL(v2), 3) & info.Panel & TextDecoder.Decode("", 60339))

                        thrust = Integrate_ActivePressures(sect, GPMj, 0, v2, STAGE)
                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 60555), TextDecoder.Decode("", 57722), CStr(Math.Round(thrust, info.Style + 1)), info.Material)
                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 62085), TextDecoder.Decode("", 57516), CStr(Math.Round(SCj.Drive_Ka_Mult, 3)), TextDecoder.Decode("", 59671))
                        ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 59293), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 61373), TextDecoder.Decode("", 57516), TextDecoder.Decode("", 63580), TextDecoder.Decode("", 57722), CStr(Math.Round(thrust * SCj.Drive_Ka_Mult, info.Style + 1)), info.Material)
                        thrust = thrust * SCj.Drive_Ka_Mult

                        If SCj.ShearCheckFlag Then
                            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62715))
                            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62274))
                            Dim waterThrust As Double = CDbl(WaterThrustToExcavationSubgrade(GPMj, STAGE, SCj, sect))
                            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 63580), TextDecoder.Decode("", 61658), CStr(Math.Round(waterThrust, info.Style + 1)), info.Material & TextDecoder.Decode("", 57908))
                            Dim waterFactor As Double = BinaryResources.GetDouble(9)
                            If SCj.ArcLengthFlag Then
                                waterFactor = Math.Max(SCj.Drive_Ka_Mult, BinaryResources.GetDouble(9))
                                ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60750), CStr(Math.Round(waterFactor, 3)), TextDecoder.Decode("", 61091))
                            Else
                                ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60750), CStr(Math.Round(waterFactor, 3)), TextDecoder.Decode("", 63741))
                            End If
                            thrust = thrust + waterThrust * waterFactor
                            ProgressReporter.Add_TwoParameterAdd(TextDecoder.Decode("", 59293), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 63580), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 61303), TextDecoder.Decode("", 61658), CStr(Math.Round(thrust, info.Style + 1)), info.Material)
                        End If

                        mAIstatic = FHWA_TotalMaxPressure(thrust, okToCont, mPA, l1, l2, mLOG, ProgressReporter, info)
                        mLOG = sX & mLOG
                        If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)
                    End If

                    ' With friction at the constant at index 8 and positive cohesion, the peak is
                    ' SCj.mClay times the vertical pressure at v2 (AtRestV for STAGE <= 0,
                    ' ResultsRa otherwise). It is then multiplied by twoGSE when that differs from
                    ' the constant at index 9; e.g. 0.4 × 120 = 48, times 1.2 gives 57.6. No
                    ' thrust is formed, so l1 and l2 stay the support lengths.
                    If phiUsed = BinaryResources.GetDouble(8) And cohUsed > BinaryResources.GetDouble(8) Then
                        mLOG = sX & TextDecoder.Decode("", 61796)
                        ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 63156))
                        If STAGE <= 0 Then
                            mAIstatic = SCj.mClay * sect.AtRestV(v2, GPMj)
                            mLOG = mLOG & sX & TextDecoder.Decode("", 61898) & SCj.mClay & TextDecoder.Decode("", 59577) & Math.Round(sect.AtRestV(v2, GPMj), 3) & TextDecoder.Decode("", 58226) & Math.Round(mAIstatic, 3) & info.Grade & TextDecoder.Decode("", 57440)
                            ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 58340), TextDecoder.Decode("", 61252), TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60118), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60689), CStr(Math.Round(mAIstatic, 3)), design.ProjectInfo.Grade)
                        Else
                            mAIstatic = SCj.mClay * sect.ResultsRa(v2, GPMj)
                            mLOG = mLOG & sX & TextDecoder.Decode("", 58152) & SCj.mClay & TextDecoder.Decode("", 59577) & Math.Round(sect.ResultsRa(v2, GPMj), 3) & TextDecoder.Decode("", 58226) & Math.Round(mAIstatic, 3) & info.Grade & TextDecoder.Decode("", 57440)
                            ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 58340), TextDecoder.Decode("", 61252), TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60118), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60689), CStr(Math.Round(mAIstatic, 3)), design.ProjectInfo.Grade)
                        End If
                        If twoGSE <> BinaryResources.GetDouble(9) Then
                            mAIstatic = mAIstatic * twoGSE
                            ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 58340), TextDecoder.Decode("", 60084), TextDecoder.Decode("", 61373), TextDecoder.Decode("", 62499), TextDecoder.Decode("", 58512), TextDecoder.Decode("", 59749), CStr(Math.Round(mAIstatic, 3)), design.ProjectInfo.Grade & TextDecoder.Decode("", 58498))
                        End If
                        mLOG = mLOG & sX & TextDecoder.Decode("", 58440)
                        If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)
                    End If

                    ' For Ns above the constant at index 15 and up to the one at index 92, with
                    ' positive cohesion, mKa is the constant at index 9 minus the constant at
                    ' index 15 times cohUsed / Po, then raised to the constant at index 7 if
                    ' lower. A larger cohesion relative to Po lowers mKa until that floor applies.
                    If Ns > BinaryResources.GetDouble(15) And Ns <= BinaryResources.GetDouble(92) And cohUsed > BinaryResources.GetDouble(8) Then
                        ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 61021))
                        clayFactor = BinaryResources.GetDouble(9)
                        mKa = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(15) * cohUsed / Po
                        ProgressReporter.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62085), TextDecoder.Decode("", 60145), TextDecoder.Decode("", 59737), "", TextDecoder.Decode("", 59046), TextDecoder.Decode("", 63671), TextDecoder.Decode("", 58212), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63468), CStr(Math.Round(mKa, 3)), "")
                        If mKa < BinaryResources.GetDouble(7) Then
                            mKa = BinaryResources.GetDouble(7)
                            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 60788), TextDecoder.Decode("", 60518), TextDecoder.Decode("", 62831), TextDecoder.Decode("", 62364))
                        End If
                        ' l1 and l2 are reset to mPA times the constant at index 1 and to the
                        ' constant at index 8. They replace the support lengths for
                        ' FHWA_TotalMaxPressure here and for FHWA_DistributePressures at the end.
                        l1 = BinaryResources.GetDouble(1) * mPA
                        l2 = BinaryResources.GetDouble(8)
                        ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 57755))
                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 62584), TextDecoder.Decode("", 59737), TextDecoder.Decode("", 61726) & Math.Round(l1, 3), info.Panel)
                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 62584), TextDecoder.Decode("", 58615), TextDecoder.Decode("", 58995) & Math.Round(l2, 3), info.Panel)
                        ' twoGSE is applied after the floor, so a twoGSE below one can leave mKa
                        ' under the constant at index 7.
                        If twoGSE <> BinaryResources.GetDouble(9) Then
                            mKa = mKa * twoGSE
                            ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 62085), TextDecoder.Decode("", 60145), TextDecoder.Decode("", 61373), TextDecoder.Decode("", 62499), TextDecoder.Decode("", 60788), TextDecoder.Decode("", 62955), CStr(Math.Round(mKa, 3)), TextDecoder.Decode("", 58498))
                        End If
                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 60775), TextDecoder.Decode("", 60746), CStr(Math.Round(Ns, 3)), TextDecoder.Decode("", 62585))
                        mLOG = sX & TextDecoder.Decode("", 62740) & Math.Round(Ns, 3) & TextDecoder.Decode("", 61910)
                        mLOG = mLOG & sX & TextDecoder.Decode("", 62740) & Math.Round(cohUsed, 3) & TextDecoder.Decode("", 57381) & Math.Round(Pa_, 3) & TextDecoder.Decode("", 58199) & Math.Round(mKa, 3) & TextDecoder.Decode("", 57440)
                        ' thrust is the constant at index 442 times mKa × Pa_ × mPA; e.g. mKa 0.5,
                        ' Pa_ 120 and mPA 12 give 720 times that constant. Any exception in this
                        ' Try is swallowed, leaving mAIstatic from an earlier block, or zero.
                        Try
                            thrust = BinaryResources.GetDouble(442) * mKa * Pa_ * mPA
                            mLOG = mLOG & sX & TextDecoder.Decode("", 63492) & Math.Round(thrust, 3) & TextDecoder.Decode("", 57440)
                            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 57369))
                            ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 58591), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 62909), TextDecoder.Decode("", 60145), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63468), CStr(Math.Round(thrust, info.Style + 1)), info.Material)
                            If SCj.ShearCheckFlag Then
                                ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62715))
                                ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62274))
                                Dim waterThrust As Double = CDbl(WaterThrustToExcavationSubgrade(GPMj, STAGE, SCj, sect))
                                ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 63580), TextDecoder.Decode("", 61658), CStr(Math.Round(waterThrust, info.Style + 1)), info.Material & TextDecoder.Decode("", 57908))
                                Dim waterFactor As Double = BinaryResources.GetDouble(9)
                                If SCj.ArcLengthFlag Then
                                    waterFactor = Math.Max(SCj.Drive_Ka_Mult, BinaryResources.GetDouble(9))
                                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60750), CStr(Math.Round(waterFactor, 3)), TextDecoder.Decode("", 61091))
                                Else
                                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60750), CStr(Math.Round(waterFactor, 3)), TextDecoder.Decode("", 63741))
                                End If
                                thrust = thrust + waterThrust * waterFactor
                                ProgressReporter.Add_TwoParameterAdd(TextDecoder.Decode("", 59293), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 63580), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 61303), TextDecoder.Decode("", 61658), CStr(Math.Round(thrust, info.Style + 1)), info.Material)
                            End If
                            mAIstatic = FHWA_TotalMaxPressure(thrust, okToCont, mPA, l1, l2, mLOG, ProgressReporter, info)
                            mLOG = sX & mLOG
                            If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)
                        Catch ex As Exception
                        End Try
                    End If

                    ' For Ns above the constant at index 92, with positive cohesion, mKa adds a
                    ' second term to the cohesion term. That term grows with dBase / mPA and with
                    ' the constant at index 9 minus the constant at index 446 times mCu / Po. If
                    ' the formula or its report throws, mKa falls back to the constant at index 9
                    ' and the thrust step still runs.
                    If Ns > BinaryResources.GetDouble(92) And cohUsed > BinaryResources.GetDouble(8) Then
                        mLOG = sX & TextDecoder.Decode("", 62740) & Math.Round(Ns, 3) & TextDecoder.Decode("", 59626)
                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 60775), TextDecoder.Decode("", 60746), CStr(Math.Round(Ns, 3)), TextDecoder.Decode("", 61681))
                        Try
                            l1 = BinaryResources.GetDouble(1) * mPA
                            l2 = BinaryResources.GetDouble(8)
                            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 57755))
                            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 62584), TextDecoder.Decode("", 59737), TextDecoder.Decode("", 61726) & Math.Round(l1, 3), info.Panel)
                            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 62584), TextDecoder.Decode("", 58615), TextDecoder.Decode("", 58995) & Math.Round(l2, 3), info.Panel)
                            mLOG = mLOG & sX & TextDecoder.Decode("", 57469)
                            mKa = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(15) * cohUsed / Po + BinaryResources.GetDouble(11) * Math.Sqrt(BinaryResources.GetDouble(11)) * (dBase / mPA) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(446) * mCu / Po)
                            Dim olE(2) As String
                            olE(0) = ProgressReporter.Return_OneParameterMergeTwoParameterFraction("", TextDecoder.Decode("", 59737), "", TextDecoder.Decode("", 59046), TextDecoder.Decode("", 59765), "", GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62627), "")
                            olE(1) = ProgressReporter.Return_TwoParameterFraction(TextDecoder.Decode("", 61122), TextDecoder.Decode("", 61407), TextDecoder.Decode("", 61757), TextDecoder.Decode("", 62584), "")
                            olE(2) = ProgressReporter.Return_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62882), TextDecoder.Decode("", 59737), "", TextDecoder.Decode("", 59046), TextDecoder.Decode("", 60249), TextDecoder.Decode("", 58303), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62627), TextDecoder.Decode("", 60339))
                            ProgressReporter.Add_GenericEquations(TextDecoder.Decode("", 62085), TextDecoder.Decode("", 62955), olE, CStr(Math.Round(mKa, 3)), TextDecoder.Decode("", 58540))
                            If twoGSE <> BinaryResources.GetDouble(9) Then
                                mKa = mKa * twoGSE
                                ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 62085), TextDecoder.Decode("", 60145), TextDecoder.Decode("", 61373), TextDecoder.Decode("", 62499), TextDecoder.Decode("", 60788), TextDecoder.Decode("", 62955), CStr(Math.Round(mKa, 3)), TextDecoder.Decode("", 58498))
                            End If
                            mLOG = mLOG & sX & TextDecoder.Decode("", 59018) & Math.Round(cohUsed, 3) & TextDecoder.Decode("", 61203) & Math.Round(Po, 3) & TextDecoder.Decode("", 62888) & Math.Round(dBase, 3) & TextDecoder.Decode("", 57381) & Math.Round(mPA, 3) & TextDecoder.Decode("", 60827)
                            mLOG = mLOG & TextDecoder.Decode("", 63486) & Math.Round(mCu, 3) & TextDecoder.Decode("", 57381) & Math.Round(Po, 3) & TextDecoder.Decode("", 60339)
                            mLOG = mLOG & TextDecoder.Decode("", 58199) & Math.Round(mKa, 3) & TextDecoder.Decode("", 57440)
                        Catch ex As Exception
                            mKa = BinaryResources.GetDouble(9)
                            mLOG = mLOG & sX & TextDecoder.Decode("", 57373)
                        End Try

                        ' The coefficient text is written here, before the thrust Try, so it
                        ' reaches the log even if that Try fails. mLOG keeps growing, so the
                        ' writes below repeat it.
                        If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)

                        Try
                            thrust = BinaryResources.GetDouble(442) * mKa * Pa_ * mPA
                            mLOG = mLOG & sX & TextDecoder.Decode("", 57466) & Math.Round(thrust, 3) & TextDecoder.Decode("", 57440)
                            ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 57369))
                            ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 58591), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 62909), TextDecoder.Decode("", 60145), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63468), CStr(Math.Round(thrust, info.Style + 1)), info.Material)
                            If SCj.ShearCheckFlag Then
                                ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62715))
                                ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62274))
                                Dim waterThrust As Double = CDbl(WaterThrustToExcavationSubgrade(GPMj, STAGE, SCj, sect))
                                ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 63580), TextDecoder.Decode("", 61658), CStr(Math.Round(waterThrust, info.Style + 1)), info.Material & TextDecoder.Decode("", 57908))
                                Dim waterFactor As Double = BinaryResources.GetDouble(9)
                                If SCj.ArcLengthFlag Then
                                    waterFactor = Math.Max(SCj.Drive_Ka_Mult, BinaryResources.GetDouble(9))
                                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60750), CStr(Math.Round(waterFactor, 3)), TextDecoder.Decode("", 61091))
                                Else
                                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60750), CStr(Math.Round(waterFactor, 3)), TextDecoder.Decode("", 63741))
                                End If
                                thrust = thrust + waterThrust * waterFactor
                                ProgressReporter.Add_TwoParameterAdd(TextDecoder.Decode("", 59293), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 63580), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 61303), TextDecoder.Decode("", 61658), CStr(Math.Round(thrust, info.Style + 1)), info.Material)
                            End If
                            ' mLOG is written once before FHWA_TotalMaxPressure and again,
                            ' prefixed with sX, after it.
                            If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)
                            mAIstatic = FHWA_TotalMaxPressure(thrust, okToCont, mPA, l1, l2, mLOG, ProgressReporter, info)
                            mLOG = sX & mLOG
                            If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Else
                ' For non-uniform profiles with only a top support, lb is rebuilt from the part of
                ' mPA below l1. It is the constant at index 11 times (mPA − l1) over (the constant
                ' at index 43 × mPA), scaled by the constant at index 88, so HB no longer enters
                ' it. Example: mPA 12 and l1 3 use 9 / 12 = 0.75.
                If ligp = 0 Then
                    lb = BinaryResources.GetDouble(11) * (mPA - l1) / (BinaryResources.GetDouble(43) * mPA) * BinaryResources.GetDouble(88)
                End If

                ' mKa starts as Drive_Ka_Mult and goes unchanged to Drive_Ka_Trap on the lower-Ns
                ' path; the high-Ns path replaces it.
                mKa = SCj.Drive_Ka_Mult
                mLOG = sX & TextDecoder.Decode("", 63212) & mKa
                ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 62085), TextDecoder.Decode("", 57516), CStr(Math.Round(SCj.Drive_Ka_Mult, 3)), TextDecoder.Decode("", 59671))

                ' For Ns above the constant at index 92, cohUsed becomes the mean c and phi the
                ' mean of vertical pressure × tan(e) over nodes ki to v2. Unlike the uniformity
                ' check, node v2 is included. Math.Tan reads e as radians. Example: ki 2 and v2 4
                ' divide both sums by 3.
                If Ns > BinaryResources.GetDouble(92) Then
                    Select Case STAGE
                        Case Is < 0
                            cohUsed = BinaryResources.GetDouble(8)
                            phi = BinaryResources.GetDouble(8)
                            For u = ki To v2
                                cohUsed = cohUsed + sect.ActiveSpringsB(u).c(GPMj)
                                phi = phi + sect.AtRestV(u, GPMj) * Math.Tan(sect.ActiveSpringsB(u).e(GPMj))
                            Next
                            cohUsed = cohUsed / (v2 - ki + 1)
                            phi = phi / (v2 - ki + 1)
                        Case Is > 0
                            cohUsed = BinaryResources.GetDouble(8)
                            phi = BinaryResources.GetDouble(8)
                            For u = ki To v2
                                cohUsed = cohUsed + sect.PassiveSpringsB(u).c(GPMj)
                                phi = phi + sect.ResultsRa(u, GPMj) * Math.Tan(sect.PassiveSpringsB(u).e(GPMj))
                            Next
                            cohUsed = cohUsed / (v2 - ki + 1)
                            phi = phi / (v2 - ki + 1)
                    End Select

                    mLOG = sX & TextDecoder.Decode("", 62740) & Math.Round(Ns, 3) & TextDecoder.Decode("", 59626)
                    mLOG = mLOG & sX & TextDecoder.Decode("", 57605) & Math.Round(cohUsed, 3) & TextDecoder.Decode("", 63682) & Math.Round(phi, 3) & TextDecoder.Decode("", 57440)
                    ' The mean cohesion and the mean frictional term are summed into cohUsed,
                    ' which the mKa formula below uses as the single strength.
                    cohUsed = cohUsed + phi
                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 60775), TextDecoder.Decode("", 60746), CStr(Math.Round(Ns, 3)), TextDecoder.Decode("", 61681))
                    ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 63075) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58525))
                    ProgressReporter.Add_ThreeParameterMerge(TextDecoder.Decode("", 61267), TextDecoder.Decode("", 63388), TextDecoder.Decode("", 61267), TextDecoder.Decode("", 58212), "", TextDecoder.Decode("", 60676), TextDecoder.Decode("", 62882), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63468), "", TextDecoder.Decode("", 58938), TextDecoder.Decode("", 61083) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60339), "", "", TextDecoder.Decode("", 60339), CStr(Math.Round(cohUsed, 3)), info.Grade)
                    mLOG = mLOG & sX & TextDecoder.Decode("", 57469)
                    ' Same formula as the uniform high-Ns case, using the combined strength. This
                    ' block has no exception handler, so a failure here leaves the method.
                    mKa = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(15) * cohUsed / Po + BinaryResources.GetDouble(11) * Math.Sqrt(BinaryResources.GetDouble(11)) * (dBase / mPA) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(446) * mCu / Po)
                    Dim olE(2) As String
                    olE(0) = ProgressReporter.Return_OneParameterMergeTwoParameterFraction("", TextDecoder.Decode("", 59737), "", TextDecoder.Decode("", 59046), TextDecoder.Decode("", 63671), TextDecoder.Decode("", 63388), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62627), "")
                    olE(1) = ProgressReporter.Return_TwoParameterFraction(TextDecoder.Decode("", 61122), TextDecoder.Decode("", 61407), TextDecoder.Decode("", 61757), TextDecoder.Decode("", 62584), "")
                    olE(2) = ProgressReporter.Return_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62882), TextDecoder.Decode("", 59737), "", TextDecoder.Decode("", 59046), TextDecoder.Decode("", 60249), TextDecoder.Decode("", 58303), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62627), TextDecoder.Decode("", 60339))
                    ProgressReporter.Add_GenericEquations(TextDecoder.Decode("", 62085), TextDecoder.Decode("", 61367), olE, CStr(Math.Round(mKa, 3)), TextDecoder.Decode("", 63417))
                    mLOG = mLOG & sX & TextDecoder.Decode("", 59018) & Math.Round(cohUsed, 3) & TextDecoder.Decode("", 61203) & Math.Round(Po, 3) & TextDecoder.Decode("", 62888) & Math.Round(dBase, 3) & TextDecoder.Decode("", 57381) & Math.Round(mPA, 3) & TextDecoder.Decode("", 60827)
                    mLOG = mLOG & TextDecoder.Decode("", 63486) & Math.Round(mCu, 3) & TextDecoder.Decode("", 57381) & Math.Round(Po, 3) & TextDecoder.Decode("", 60339)
                    mLOG = mLOG & TextDecoder.Decode("", 58199) & Math.Round(mKa, 3) & TextDecoder.Decode("", 57440)
                    If twoGSE <> BinaryResources.GetDouble(9) Then
                        mKa = mKa * twoGSE
                        ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 62085), TextDecoder.Decode("", 61367), TextDecoder.Decode("", 61373), TextDecoder.Decode("", 62499), TextDecoder.Decode("", 60788), TextDecoder.Decode("", 62400), CStr(Math.Round(mKa, 3)), TextDecoder.Decode("", 58498))
                    End If
                    ' thrust is scaled by the constant at index 17 here, where the uniform clay
                    ' branches use the constant at index 442. l1 and l2 keep the support lengths
                    ' on this path.
                    thrust = BinaryResources.GetDouble(17) * mKa * Pa_ * mPA
                    ProgressReporter.Add_TwoParameterMultiply(TextDecoder.Decode("", 59293), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 61316), TextDecoder.Decode("", 61367), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60259), CStr(Math.Round(thrust, info.Style + 1)), info.Material)
                    mLOG = mLOG & sX & TextDecoder.Decode("", 59375) & Math.Round(thrust, 3) & TextDecoder.Decode("", 57440)
                    If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)

                    If SCj.ShearCheckFlag Then
                        ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62715))
                        ProgressReporter.Add_SimpleText(TextDecoder.Decode("", 62274))
                        Dim waterThrust As Double = CDbl(WaterThrustToExcavationSubgrade(GPMj, STAGE, SCj, sect))
                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 63580), TextDecoder.Decode("", 61658), CStr(Math.Round(waterThrust, info.Style + 1)), info.Material & TextDecoder.Decode("", 57908))
                        Dim waterFactor As Double = BinaryResources.GetDouble(9)
                        If SCj.ArcLengthFlag Then
                            waterFactor = Math.Max(SCj.Drive_Ka_Mult, BinaryResources.GetDouble(9))
                            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60750), CStr(Math.Round(waterFactor, 3)), TextDecoder.Decode("", 61091))
                        Else
                            ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 61373), TextDecoder.Decode("", 60750), CStr(Math.Round(waterFactor, 3)), TextDecoder.Decode("", 63741))
                        End If
                        thrust = thrust + waterThrust * waterFactor
                        ProgressReporter.Add_TwoParameterAdd(TextDecoder.Decode("", 59293), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 63580), TextDecoder.Decode("", 58905), TextDecoder.Decode("", 61303), TextDecoder.Decode("", 61658), CStr(Math.Round(thrust, info.Style + 1)), info.Material)
                    End If

                    mAIstatic = FHWA_TotalMaxPressure(thrust, okToCont, mPA, l1, l2, mLOG, ProgressReporter, info)
                    mLOG = sX & mLOG
                    If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)
                Else
                    ' For Ns at or below the constant at index 92 in a non-uniform profile, no
                    ' single peak is formed. Trapezoid springs are set directly, and the path ends
                    ' with its own Exit Sub.
                    mLOG = sX & TextDecoder.Decode("", 61199) & Math.Round(lt, 3) & TextDecoder.Decode("", 61109) & Math.Round(lb, 3) & TextDecoder.Decode("", 62618) & Math.Round(mKa, 3)
                    If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)

                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 60775), TextDecoder.Decode("", 60746), CStr(Math.Round(Ns, 3)), TextDecoder.Decode("", 57680))
                    ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 63224), TextDecoder.Decode("", 62905), TextDecoder.Decode("", 59516) & Math.Round(lt / BinaryResources.GetDouble(91) * mPA), design.ProjectInfo.Panel)

                    ' mDLOAD defaults to lb × the constant at index 11 / the constant at index 43.
                    ' With ligp 0, lb already carries that factor from its rebuild, so it is used
                    ' as is and mLoadBottom comes from mPA − l1. With two supports, mLoadBottom is
                    ' mPA × (lb / the constant at index 88) × the same factor, which undoes the
                    ' scaling by the constant at index 88.
                    Dim mDLOAD As Double = lb * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43)
                    Dim mLoadTop As Double
                    Dim mLoadBottom As Double
                    If ligp = 0 Then
                        mDLOAD = lb
                        mLoadBottom = BinaryResources.GetDouble(11) * (mPA - l1) / BinaryResources.GetDouble(43)
                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 62598), TextDecoder.Decode("", 61926), TextDecoder.Decode("", 62603) & Math.Round(mDLOAD * mPA), design.ProjectInfo.Panel)
                    Else
                        ProgressReporter.Add_SimpleEqual(TextDecoder.Decode("", 62598), TextDecoder.Decode("", 61926), TextDecoder.Decode("", 62603) & Math.Round(lb / BinaryResources.GetDouble(91) * mPA), design.ProjectInfo.Panel)
                        mLoadBottom = mPA * (lb / BinaryResources.GetDouble(88)) * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43)
                    End If

                    ' Drive_Ka_Trap receives mKa, the top length lt × the constant at index 11 /
                    ' the constant at index 43, and mDLOAD. After it, clayFactor takes SCj.mClay
                    ' and mLoadTop is built from lt like mLoadBottom. Both loads and Ns then go to
                    ' FHWA_SetUndrainedClaysPeck.
                    Drive_Ka_Trap(GPMj, sect, STAGE, mKa, lt * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43), mDLOAD, SCj.UseWallFRA, SCj, boringData, layers, codeSet, DragToe, extraText, sX, ProgressReporter, design, loadCase, wall, True, project.Sleeves)
                    clayFactor = SCj.mClay
                    mLoadTop = mPA * (lt / BinaryResources.GetDouble(88)) * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43)
                    FHWA_SetUndrainedClaysPeck(GPMj, sect, STAGE, clayFactor, SCj.Use50PerCentLimitStiffProfiles, extraText, sX, GSESTAT, ten_cap, ProgressReporter, mLoadTop, mLoadBottom, Ns, project.Sleeves, project.GeneralInfo, SCj.gp)

                    ' Rst is the largest R over the A and B springs at nodes 0 to v2, starting
                    ' from zero, and Rmin is the constant at index 17 times Rst. RC is Rst over a
                    ' length built from lb and mPA, so a raised stiffness grows linearly with
                    ' DistMax − EL. Example: Rst 1000 over a length of 4 gives RC 250, and a node
                    ' whose EL is 2 under DistMax gets Rmin + 500.
                    If SCj.Use50PerCentLimitStiffProfiles Then
                        Dim Rst As Double
                        Dim DistMax As Double
                        Dim RC As Double
                        Dim Rmin As Double
                        Select Case STAGE
                            Case Is <= 0
                                For u = 0 To v2
                                    Rst = Math.Max(Rst, sect.ActiveSpringsA(u).R(GPMj))
                                    Rst = Math.Max(Rst, sect.ActiveSpringsB(u).R(GPMj))
                                Next
                            Case Is > 0
                                For u = 0 To v2
                                    Rst = Math.Max(Rst, sect.PassiveSpringsA(u).R(GPMj))
                                    Rst = Math.Max(Rst, sect.PassiveSpringsB(u).R(GPMj))
                                Next
                        End Select

                        Try
                            Rmin = BinaryResources.GetDouble(17) * Rst
                            mLOG = sX & TextDecoder.Decode("", 60613)
                            mLOG = mLOG & sX & TextDecoder.Decode("", 58358) & Math.Round(Rmin, 3) & TextDecoder.Decode("", 63576)
                            If Not proxy Is Nothing Then proxy.WriteMSG(mLOG)

                            RC = Rst / (lb * mPA / BinaryResources.GetDouble(88))
                            DistMax = sect.RES.EL(v2) + BinaryResources.GetDouble(17) * lb * mPA / BinaryResources.GetDouble(88)

                            ' Only nodes 0 to v2 − 1 with EL below DistMax and A-spring R below
                            ' Rmin are raised. The B spring is set equal to the new A value.
                            For u = 0 To v2 - 1
                                If sect.RES.EL(u) < DistMax Then
                                    Select Case STAGE
                                        Case Is <= 0
                                            If sect.ActiveSpringsA(u).R(GPMj) < Rmin Then
                                                sect.ActiveSpringsA(u).R(GPMj) = Rmin + RC * (DistMax - sect.RES.EL(u))
                                                sect.ActiveSpringsB(u).R(GPMj) = sect.ActiveSpringsA(u).R(GPMj)
                                            End If
                                        Case Is > 0
                                            If sect.PassiveSpringsA(u).R(GPMj) < Rmin Then
                                                sect.PassiveSpringsA(u).R(GPMj) = Rmin + RC * (DistMax - sect.RES.EL(u))
                                                sect.PassiveSpringsB(u).R(GPMj) = sect.PassiveSpringsA(u).R(GPMj)
                                            End If
                                    End Select
                                End If
                            Next

                            ' u is reset to v2 after the loop, and node v2's A spring is set to
                            ' Rst while its B spring is left as is. Exceptions are swallowed,
                            ' keeping any R values already changed.
                            u = v2
                            Select Case STAGE
                                Case Is <= 0
                                    sect.ActiveSpringsA(u).R(GPMj) = Rst
                                Case Is > 0
                                    sect.PassiveSpringsA(u).R(GPMj) = Rst
                            End Select
                        Catch ex As Exception
                        End Try
                    End If

                    ' This path returns here, so FHWA_DistributePressures runs only for SCj.s,
                    ' uniform profiles, and the high-Ns non-uniform case.
                    Exit Sub
                End If
            End If
        End If

        ' Receives mAIstatic with ligp, STAGE, ki, v2, mPA and the current l1 and l2. Those
        ' lengths are the support-based ones unless a cohesive Ns block reset them. A uniform
        ' profile with no matching strength case passes a zero mAIstatic.
        FHWA_DistributePressures(ligp, sect, GPMj, mAIstatic, STAGE, ki, v2, l1, mPA, l2, SCj.Use50PerCentLimitStiffProfiles)
    End Sub

End Module
