' Sets up the per-stage soil-spring properties of a wall model. It covers strengths from SPT or
' CPT logs, soil types, clay undrained strength that grows with vertical effective stress, and the
' activation and submergence flags. The four spring sets on WallSolver (ActiveSpringsA/B,
' PassiveSpringsA/B) hold arrays indexed by stage number, one entry per node, and share the node
' elevations in RES.EL and the stress columns AtRestV (active side) and ResultsRa (passive side).
' SetUp_SoilSpringStandardProperties picks the standard-property route from custom-line mode and
' soil zones, and the strength routines then overwrite friction, cohesion, OCR and Ko for one
' stage. In the zone and custom-line routes, left-side springs are set for every stage before
' right-side ones, and the flags are set last.
Option Strict Off
Option Explicit On

Imports HelixPile.ModMain
Imports HelixPile.ModBorings

Partial Module MOD_DeepCalculator

    Partial Public Class DeepCalculatorSimple

#Region "SoilSprings"
        '------------------------------
        'SoilSpring Setup
        '------------------------------
#Region "Setup SoilSprings"

#Region "SetUpSPT"
        ''' <summary>
        ''' Updates one spring's stage-MyN friction, undrained strength and OCR/Ko from an SPT
        ''' boring record. Depth is measured down from the record's top elevation, so TopEL 10 and
        ''' MyEL 4 give 6. The three estimates run in this order, each gated by its own flag on
        ''' SL_EQ, so the friction step runs first and can decide whether the undrained estimate
        ''' applies.
        ''' </summary>
        Public Shared Sub Setup_SoilSpringStrengthSPT(ByRef MyEL As Double, ByRef MySP As SoilMath.SoilData2, ByRef MySPT As SptAnalysis.BoringRecord, ByRef MyN As Integer, ByRef SL_EQ As SoilModule.SoilSample, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MySVE As Double, ByRef IsRAD As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MySVEcurrent As Double, AnalysisMethodTyp As Integer)
            Dim Elevation As Double = MySPT.TopEL - MyEL
            Dim TempFriction As Double
            Dim TempC0 As Double
            Dim TempSUBz As Double
            ' Friction is computed on a scratch layer that carries only soil type and friction
            ' angle, and the returned angle goes straight into Fr(MyN); a fresh FractionBuilder is
            ' used for the call.
            If SL_EQ.SoilFrictionSPT_Equation > 0 Then
                Dim tempS0 As New EarthPressure.SoilLayer2
                tempS0.SoilType = MySP.SoilType(MyN)
                tempS0.FrictionAngle = MySP.FrictionAngle(MyN)
                Dim R0 As New FormulaFormatting.FractionBuilder

                MySP.Fr(MyN) = MySPT.SetFrictionAtElevation(Elevation, tempS0, MySVE, tempUserCode, SL_EQ.SoilFrictionSPT_Equation, IsRAD, MyI, R0,
                                                            TempC0, TempSUBz, TempFriction, AnalysisMethodTyp)

                Dim TempCohesion As Double = tempS0.Cohesion
                Dim tempVal As Integer
                ' The cohesion helper takes friction as an Integer, so TempFriction is rounded by
                ' CInt (33.6 becomes 34) and receives back the possibly changed whole value.
                tempVal = CInt(TempFriction)
                SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(tempS0, tempVal, MyI, tempUserCode, TempCohesion)
                TempFriction = tempVal
            End If
            If SL_EQ.EstimateSu_FromSPT Then
                ' Undrained strength is estimated only for soil type 1 whose friction at this
                ' stage is still zero, so a nonzero Fr set by the step above blocks it.
                If MySP.SoilType(MyN) = 1 Then
                    If MySP.Fr(MyN) = 0 Then
                        Dim TempSoil As New EarthPressure.SoilLayer2
                        TempSoil.SoilType = MySP.SoilType(MyN)
                        TempSoil.FrictionAngle = MySP.FrictionAngle(MyN)
                        TempSoil.Cohesion = MySP.Cohesion(MyN)
                        Dim R0 As New FormulaFormatting.FractionBuilder
                        MySP.c(MyN) = MySPT.SetUndrainedStrengthAtElevation(Elevation, TempSoil, MySVE, tempUserCode, R0, MOD_3D_Project.GeneralInfo())
                    End If
                End If
            End If
            If SL_EQ.EstimateKoOCR_FromSPT Then
                ' OCR and Ko are estimated only for soil types 0, 2 and 3, and the layer's own
                ' cohesion, friction and OCR seed the scratch layer.
                If MySP.SoilType(MyN) = 0 Or MySP.SoilType(MyN) = 3 Or MySP.SoilType(MyN) = 2 Then
                    Dim TempSoil As New EarthPressure.SoilLayer2
                    TempSoil.SoilType = MySP.SoilType(MyN)
                    TempSoil.FrictionAngle = MySP.FrictionAngle(MyN)
                    TempSoil.Cohesion = MySP.Cohesion(MyN)
                    TempSoil.OCR = MySP.OCR(MyN)
                    Dim TempSigV0 As Double
                    Dim R0 As New FormulaFormatting.FractionBuilder
                    MySP.OCR(MyN) = MySPT.SetOCRatElevation(Elevation, TempSoil, MySVE, TempSigV0, MySVEcurrent, MOD_3D_Project.GeneralInfo())
                    ' Ko is derived from the OCR held at index 0 of the spring's OCR array
                    ' together with the scratch layer's friction angle.
                    MySP.Ko(MyN) = MODsoils.Ko_MayneKullhawy_1982_Sands(MySP.OCR(0), TempSoil.FrictionAngle, True)
                End If
            End If
        End Sub
#End Region
#Region "Setup SoilSprings CPT"
        ''' <summary>
        ''' The CPT update runs only when the design section points at an existing sounding (list
        ''' not Nothing, index 0 to Count-1); otherwise the springs are left as they are. The
        ''' initial ground level is the elevation of layer 1 of the section's boring.
        ''' </summary>
        Public Shared Sub Setup_SoilSpringStrengthsCPT(ByRef MyW As WallAnalysis.WallSolver, ByRef SL_EQ As SoilModule.SoilSample, ByRef IsRad As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection,
                                                       ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef MyCPT As List(Of CptAnalysis.CptSounding), ByRef MyN As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyST As StageListHelpers.StageSettings,
                                                       ByRef Borings As List(Of BoringHelpers.Boring))
            If DS.CPTindex >= 0 Then
                If Not MyCPT Is Nothing Then
                    If DS.CPTindex <= MyCPT.Count - 1 Then
                        Dim YgroundInit = Borings(DS.BoringIndex).Layers(1).EL
                        SetUp_SoilSpringStrengthsCPTbase(MyW, MyCPT(DS.CPTindex), SL_EQ, IsRad, MyI, UserSoilCode1, MyN, YgroundInit, MySoils, MyST)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Visits every wall node and updates each spring set that is active at stage MyN. Active
        ''' springs are given stresses from AtRestV and passive springs from ResultsRa, with column
        ''' 0 passed as the initial value and column MyN as the current one.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCPTbase(ByRef MyW As WallAnalysis.WallSolver, ByRef MyCPT As CptAnalysis.CptSounding, ByRef SL_EQ As SoilModule.SoilSample, ByRef IsRad As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                           ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyN As Integer, ByRef YgroundInit As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyST As StageListHelpers.StageSettings)
            For i As Integer = 0 To MyW.RES.EL.GetUpperBound(0)
                If MyW.ActiveSpringsA(i).IsActive(MyN) = True Then
                    Setup_SoilSpringStrengthCPT(YgroundInit, MyW.RES.EL(i), MyW.ActiveSpringsA(i), MyCPT, MyN, SL_EQ, tempUserCode, MyW.AtRestV(i, 0), IsRad, MyI, MyW.AtRestV(i, MyN), MySoils, MyST)
                End If
                If MyW.ActiveSpringsB(i).IsActive(MyN) = True Then
                    Setup_SoilSpringStrengthCPT(YgroundInit, MyW.RES.EL(i), MyW.ActiveSpringsB(i), MyCPT, MyN, SL_EQ, tempUserCode, MyW.AtRestV(i, 0), IsRad, MyI, MyW.AtRestV(i, MyN), MySoils, MyST)
                End If
                If MyW.PassiveSpringsA(i).IsActive(MyN) = True Then
                    Setup_SoilSpringStrengthCPT(YgroundInit, MyW.RES.EL(i), MyW.PassiveSpringsA(i), MyCPT, MyN, SL_EQ, tempUserCode, MyW.ResultsRa(i, 0), IsRad, MyI, MyW.ResultsRa(i, MyN), MySoils, MyST)
                End If
                If MyW.PassiveSpringsB(i).IsActive(MyN) = True Then
                    Setup_SoilSpringStrengthCPT(YgroundInit, MyW.RES.EL(i), MyW.PassiveSpringsB(i), MyCPT, MyN, SL_EQ, tempUserCode, MyW.ResultsRa(i, 0), IsRad, MyI, MyW.ResultsRa(i, MyN), MySoils, MyST)
                End If
            Next
        End Sub
        Public Shared Sub Setup_SoilSpringStrengthCPT(ByRef YgroundInit As Double, ByRef MyEL As Double, ByRef MySP As SoilMath.SoilData2, ByRef MyCPT As CptAnalysis.CptSounding, ByRef MyN As Integer,
                                                      ByRef SL_EQ As SoilModule.SoilSample, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MySVE As Double, ByRef IsRAD As Boolean,
                                                      ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MySVEcurrent As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyST As StageListHelpers.StageSettings)
            ' Depth into the sounding is the initial ground level minus the node elevation, e.g.
            ' ground 12.0 and node 7.5 give 4.5.
            Dim Elevation As Double = YgroundInit - MyEL

            Dim Index As Integer = MyCPT.FindIndexAtDepth(Elevation)
            ' Nothing changes when no log point matches the depth (Index below 0) or the matched
            ' point has SBTn below 1.
            If Index >= 0 Then
                If MyCPT.LogPoints(Index).SBTn >= 1 Then
                    Dim S As New EarthPressure.SoilLayer2
                    ' The spring's soil layer for this stage is copied into a scratch layer, so
                    ' AdjustSoilAtDepth changes S and not the shared MySoils entry.
                    MySoils(MySP.SoilIndex(MyN)).CopyTo(S, False)
                    S.FrictionAngle = MySP.FrictionAngle(MyN)
                    ' When IsRAD is False the angle is multiplied by 180/π before adjustment, e.g.
                    ' 0.5236 becomes 30.0.
                    If Not IsRAD Then S.FrictionAngle *= 180 / Math.PI
                    S.Cohesion = MySP.Cohesion(MyN) 'factor is accounted for in AdjustSoilAtDepth
                    S.UndrainedShearStrength = MySP.c(MyN) 'factor is accounted for in AdjustSoilAtDepth

                    'adjust soilproperties
                    MyCPT.AdjustSoilAtDepth(S, Elevation, MyI, IsRAD, SL_EQ.EstimateE_FromSPT, SL_EQ.EstimateKoOCR_FromSPT)
                    ' The adjusted angle is written back to the spring, and the factor steps below
                    ' then work on Fr and c for this stage.
                    MySP.FrictionAngle(MyN) = S.FrictionAngle
                    If Not IsRAD Then MySP.Fr(MyN) *= Math.PI / 180

                    ' 26.x.2019 apply friction reduction factor
                    If Not tempUserCode.Cases(0).F_Fr = 1 And tempUserCode.Cases(0).F_Fr > 0 Then
                        MySP.Fr(MyN) = Math.Atan(Math.Tan(MySP.Fr(MyN)) / tempUserCode.Cases(0).F_Fr)
                    End If

                    ' For type 1, stages with UndrainedAnalysis above 0 switch the spring to an
                    ' undrained model: zero friction and c set to the CPT-adjusted undrained
                    ' strength.
                    If S.SoilType = 1 Then
                        If MyST.UndrainedAnalysis > 0 Then
                            MySP.Fr(MyN) = 0
                            MySP.c(MyN) = S.UndrainedShearStrength
                        End If
                        ' Strength factors divide c, so c 40 with F_Su 1.25 gives 32. Type 1 uses
                        ' F_Su and other types use F_C, both from case 0 of the code set.
                        If Not tempUserCode.Cases(0).F_Su = 1 Then MySP.c(MyN) *= 1 / tempUserCode.Cases(0).F_Su
                    Else
                        If Not tempUserCode.Cases(0).F_C = 1 Then MySP.c(MyN) *= 1 / tempUserCode.Cases(0).F_C
                    End If
                End If
            End If
        End Sub
#End Region
        ''' <summary>
        ''' Refreshes each spring's stored soil type for stages 0 through nST inclusive from the
        ''' soil it points to via SoilIndex, so nST is an upper index, not a count. The node loop
        ''' bound comes from ActiveSpringsA and is used for all four spring arrays.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringSoilTypes(ByRef MyW As WallAnalysis.WallSolver, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef nST As Integer)
            For k As Integer = 0 To nST
                For i As Integer = 0 To MyW.ActiveSpringsA.GetUpperBound(0)
                    MyW.ActiveSpringsA(i).SoilType(k) = MySoils(MyW.ActiveSpringsA(i).SoilIndex(k)).SoilType
                    MyW.ActiveSpringsB(i).SoilType(k) = MySoils(MyW.ActiveSpringsB(i).SoilIndex(k)).SoilType
                    MyW.PassiveSpringsA(i).SoilType(k) = MySoils(MyW.PassiveSpringsA(i).SoilIndex(k)).SoilType
                    MyW.PassiveSpringsB(i).SoilType(k) = MySoils(MyW.PassiveSpringsB(i).SoilIndex(k)).SoilType
                Next
            Next
        End Sub
        ''' <summary>
        ''' Runs the single-stage recheck for every stage, passing the list position as the stage
        ''' number.
        ''' </summary>
        Public Shared Sub RecheckSoilSpringAct(ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings))
            For MyN = 0 To MyST.Count - 1
                RecheckSoilSpringAct(MyW, MyST(MyN), MyN)
            Next
        End Sub
        Public Shared Sub RecheckSoilSpringAct(ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings, ByRef MyN As Integer)
            ' Any runtime error here, for example an index outside a spring array, skips the
            ' failing statement and the loops carry on.
            On Error Resume Next
            'This subroutine check's if the element has been slit in a new element. If so, the new element might be deactivated 
            Dim Y0 As Double = ModMain.Y_Surface(MyW.RES.x, MyST)
            Dim Y0R As Double = Y0

            For i = 0 To MyW.ActiveSpringsA.GetUpperBound(0)
                If MyW.RES.EL(i) < Y0 Then
                    MyW.ActiveSpringsA(i).IsActive(MyN) = True
                End If
            Next
            For i = 0 To MyW.ActiveSpringsB.GetUpperBound(0)
                If MyW.RES.EL(i) < Y0 Then
                    MyW.ActiveSpringsB(i).IsActive(MyN) = True
                End If
            Next
            For i = 0 To MyW.PassiveSpringsA.GetUpperBound(0)
                If MyW.RES.EL(i) < Y0R Then
                    MyW.PassiveSpringsA(i).IsActive(MyN) = True
                End If
            Next
            For i = 0 To MyW.PassiveSpringsB.GetUpperBound(0)
                If MyW.RES.EL(i) < Y0R Then
                    MyW.PassiveSpringsB(i).IsActive(MyN) = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' Stages with UndrainedAnalysis 3 are skipped. With OptUpdateSu False every stage takes
        ''' stresses from column MyNo; with it True stage i reads column i. For MyNo 0 and stage 2
        ''' that means AtRestV(node, 0) without update and AtRestV(node, 2) with it.
        ''' </summary>
        Public Shared Sub SetUp_SuSVE_ClayStrengthsAllStages(ByRef MyNo As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyST As List(Of StageListHelpers.StageSettings),
                                                             ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef OptUpdateSu As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            If Not OptUpdateSu Then
                For i = 0 To MyST.Count - 1
                    If Not MyST(i).UndrainedAnalysis = 3 Then
                        SetUp_SuSVE_ClayStrengths(i, MyNo, MyW, MySoils, MyST(i), UserSoilCode1, MyI)
                    End If
                Next
            Else
                For i = 0 To MyST.Count - 1
                    If Not MyST(i).UndrainedAnalysis = 3 Then
                        SetUp_SuSVE_ClayStrengths(i, i, MyW, MySoils, MyST(i), UserSoilCode1, MyI)
                    End If
                Next
            End If
        End Sub
        Public Shared Sub SetUp_SuSVE_ClayStrengths(ByRef MyN As Integer, ByRef MyNo As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyST As StageListHelpers.StageSettings,
                                                    ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim F_Su As Double
            ' The Su factor comes from the stage's selected code case when a single code is used,
            ' from case 0 of UserSoilCode1 when multiple codes are on, and is 1 when no code
            ' applies.
            If (MyST.SoilCode_Use And Not MyST.UseMultipleCodes) Then
                F_Su = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
            ElseIf MyST.UseMultipleCodes Then
                F_Su = UserSoilCode1.Cases(0).F_Su
            Else
                F_Su = 1
            End If
            SetUp_SuSVE_ClayStrengths(MyN, MyNo, MyW, MySoils, MyST, F_Su, MyI)
        End Sub
        Public Shared Sub SetUp_SuSVE_ClayStrengths(ByRef MyN As Integer, ByRef MyNo As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyST As StageListHelpers.StageSettings,
                                                    ByRef LF_Su As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2)

            Dim ClaySoilsUsingClaySVE As Integer
            Dim i As Integer
            Dim MySvE0 As Double()
            Dim MySvE1 As Double()
            Dim MyZ As Double()
            ' A stage with UndrainedAnalysis 0 leaves all springs untouched.
            If Not MyST.UndrainedAnalysis = 0 Then

                ' Searches soils from index 1 upward for a type-1 soil that uses the clay SVE
                ' slope; index 0 is not checked. When none is found the For counter ends at Count,
                ' which the test below rejects, so the node loop is skipped.
                For ClaySoilsUsingClaySVE = 1 To MySoils.Count - 1
                    If MySoils(ClaySoilsUsingClaySVE).SoilType = 1 And MySoils(ClaySoilsUsingClaySVE).UseClaySVEslope = True Then Exit For
                Next

                If ClaySoilsUsingClaySVE <= MySoils.Count - 1 Then
                    ReDim MySvE0(MyW.RES.EL.GetUpperBound(0))
                    ReDim MySvE1(MyW.RES.EL.GetUpperBound(0))
                    ReDim MyZ(MyW.RES.EL.GetUpperBound(0))

                    ' Each node's four springs are recomputed, active ones against AtRestV and
                    ' passive ones against ResultsRa, both from stress column MyNo. The per-spring
                    ' routine decides again, spring by spring, whether its own soil qualifies.
                    For i = 0 To MyW.RES.EL.GetUpperBound(0)
                        SetUpClaySoilSpringC_ForSuSVE(MyW.ActiveSpringsA(i), MyN, LF_Su, MyW.AtRestV(i, MyNo), MySoils, MyST, MyI) 'last variable SVE_0, is the vertical effective stress, multiplied with either the Clay SVE slope, or the Undrained SVE slope
                        SetUpClaySoilSpringC_ForSuSVE(MyW.ActiveSpringsB(i), MyN, LF_Su, MyW.AtRestV(i, MyNo), MySoils, MyST, MyI)
                        MySvE0(i) = MyW.ActiveSpringsB(i).c(MyN)
                        MySvE1(i) = MyW.AtRestV(i, MyNo)
                        MyZ(i) = MyW.RES.EL(i)

                        SetUpClaySoilSpringC_ForSuSVE(MyW.PassiveSpringsA(i), MyN, LF_Su, MyW.ResultsRa(i, MyNo), MySoils, MyST, MyI)
                        SetUpClaySoilSpringC_ForSuSVE(MyW.PassiveSpringsB(i), MyN, LF_Su, MyW.ResultsRa(i, MyNo), MySoils, MyST, MyI)
                    Next
                End If
            End If
        End Sub
        Public Shared Sub SetUpClaySoilSpringC_ForSuSVE(ByRef S As SoilMath.SoilData2, ByRef MyN As Integer, ByRef LF_Su As Double, ByRef SVE_0 As Double, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                        ByRef MyST As StageListHelpers.StageSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            ' Only springs active at stage MyN whose soil is type 1 with UseClaySVEslope set are
            ' changed.
            If S.IsActive(MyN) = False Then Exit Sub
            If MySoils(S.SoilIndex(MyN)).SoilType = 1 AndAlso MySoils(S.SoilIndex(MyN)).UseClaySVEslope = True Then


                ' A spring is skipped only when both hold: the stage has UndrainedAnalysis 2 and
                ' its soil is marked drained.
                If Not MyST.UndrainedAnalysis = 2 OrElse Not MySoils(S.SoilIndex(MyN)).IsDrained Then
                    Dim LF_SuN As Double

                    ' The factor divides the strength only for soils flagged UseInVariation; other
                    ' soils use 1.
                    If Not MySoils(S.SoilIndex(MyN)).UseInVariation Then
                        LF_SuN = 1
                    Else
                        LF_SuN = LF_Su
                    End If
                    Dim SuStart0 As Double = MySoils(S.SoilIndex(MyN)).SuStart / LF_Su 'we don not use Lf_SuN, beacuse is will result in an adjustt cyrve for SuStart in a variation calculation. We want the original curve.
                    Dim SuFinal0 As Double = MySoils(S.SoilIndex(MyN)).UndrainedShearStrength / LF_Su

                    ' Su grows linearly with stress: (SuStart·ConvC + fClaySVEslope·SVE_0) /
                    ' LF_SuN. With ConvC 1, SuStart 10, slope 0.25, SVE_0 80 and LF_SuN 1.25 this
                    ' gives (10 + 20) / 1.25 = 24.
                    S.c(MyN) = (MySoils(S.SoilIndex(MyN)).SuStart * MyI.ConvC + MySoils(S.SoilIndex(MyN)).fClaySVEslope * SVE_0) / LF_SuN


                    ' The result is capped at UndrainedShearStrength / LF_Su (LF_Su, not LF_SuN)
                    ' times ConvC, then floored at 0. With a final Su of 50 and LF_Su 1.25 the cap
                    ' is 40, so SVE_0 200 gives (10 + 50) / 1.25 = 48, which is cut to 40.
                    S.c(MyN) = Math.Min(S.c(MyN), SuFinal0 * MyI.ConvC)
                    S.c(MyN) = Math.Max(S.c(MyN), 0)
                End If
            End If

        End Sub


        Public Shared Sub SetUp_SoilSpringStandardProperties(ByRef MyB As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef MyGWT As FlowBoundaryHelpers.FlowSettings,
                                                             ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef DS As SummaryTableBuilder.DesignSection, ByRef CheckActivationsB As Boolean, ByRef Windex As Integer,
                                                             ByRef UseCustomLineMode As Boolean, ByRef Winst As WallInstance, ByRef MyScratch As FileUtilities.LogFile, ByRef P3 As CountryLookup.ProjectModel,
                                                             ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet)

            ' There are four routes: geometry from the boring or from custom layer lines, each
            ' with or without soil zones. Zones are used whenever the design section lists any,
            ' and the log message is written only when a log file is supplied.
            If UseCustomLineMode = False Then
                If Not MyScratch Is Nothing Then
                    MyScratch.WriteMSG("10.0.A: Soil spring standard properties for wall " & Windex & " defined from borehole " & MyB.Name)
                End If
                If DS.SoilZones.Count = 0 Then
                    ' The boring route without zones passes the project's Sleeves and SuProfiles
                    ' lists as the extra soil and Su-profile inputs.
                    SetUp_SoilSpringStandardProp_BASE(MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, CheckActivationsB, P3.Sleeves, P3.SuProfiles)
                Else
                    SetUp_SoilSpringStandardProp_BASE_WithZones(MyB, MyW, MyST, MyGWT, MySoils, DS, CheckActivationsB, Windex)
                End If
            Else
                If Not MyScratch Is Nothing Then
                    MyScratch.WriteMSG("10.0.B: Soil spring standard properties for wall " & Windex & " defined from custom layer lines at wall coordinates" & MyW.RES.x)
                End If
                If DS.SoilZones.Count = 0 Then
                    SetUp_SoilSpringStandardPropCustomLayerLines(MyB, MyW, MyST, MyGWT, MySoils, DS, CheckActivationsB, Windex, Winst, P3)
                Else
                    SetUp_SoilSpringStandardPropCustomLayerLines_WitZones(MyB, MyW, MyST, MyGWT, MySoils, DS, CheckActivationsB, Windex, Winst, P3)
                End If
            End If
        End Sub

        Public Shared Sub SetUp_SoilSpringStandardProp_BASE(ByRef MyB As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef MyGWT As FlowBoundaryHelpers.FlowSettings,
                                                            ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef CheckActivationsB As Boolean,
                                                            ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef SUPROFS As List(Of ProfileStore.Profile))
            Dim nL As Integer = MyB.Nlayers()
            Dim ns As Integer = MyST.Count - 1

            Dim ConvC As Double = 1 / DS.ProjectInfo.ConvC
            Dim ConvL2 As Double = DS.ProjectInfo.ConvLD ^ 2
            Dim i0 As Integer


            ' For each stage the left-side springs are set before the right-side springs.
            For I0 = 0 To ns
                SetLeftSideSprings(MyB, I0, MyW, MySoils, MyST, UserSoilCode1, DS, Soils, SUPROFS)
                SetRightSideSprings(MyB, I0, MyW, MySoils, MyST, UserSoilCode1, DS, Soils, SUPROFS)
            Next

        End Sub
        Public Shared Sub SetUp_SoilSpringStandardProp_BASE_WithZones(ByRef MyB1 As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef MyGWT As FlowBoundaryHelpers.FlowSettings,
                                                                      ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef DS As SummaryTableBuilder.DesignSection, ByRef CheckActivationsB As Boolean, ByRef Windex As Integer)

            Dim ns As Integer = MyST.Count - 1
            Dim T1 As Double
            Dim T2 As Double

            Dim i0 As Integer

            ' MyB is a working boring. MyB1 is copied into it afresh for each stage before zone
            ' adjustment, so one stage's zone changes do not carry into the next.
            Dim MyB As New BoringHelpers.Boring(False)


            'pre run to set uo passive properties for stages without movements
            For I0 = 0 To MyST.Count - 1
                MyB1.CopyTo(MyB, False, False)
                Call SoilZone.AdjustBoringForZones(MyB, I0, MyW.RES.x, MySoils, DS.SoilZones)
                Setup_LeftSoilSpringsStandardOneStage(MyB, MyW, MySoils, I0, DS)
            Next

            'now layers
            For I0 = 0 To MyST.Count - 1
                MyB1.CopyTo(MyB, False, False)
                Call SoilZone.AdjustBoringForZones(MyB, I0, MyW.RES.x, MySoils, DS.SoilZones)
                ' Right-side springs are set in a second pass, after every stage's left side,
                ' again from a fresh zone-adjusted copy.
                Setup_RightSoilSpringsStandardOneStage(MyB, MyW, MySoils, I0, DS)
            Next

            For I01 = 0 To ns
                Dim MaxST0 As Integer = MyST(I01).LeftSurface.GetUpperBound(0)
                ' T1 is the water level tested by active springs and T2 the one tested by passive
                ' springs. A stage with a water line takes both from the custom surface at the
                ' wall x, so they are then equal.
                T1 = MyST(I01).WaterData.Z
                T2 = MyST(I01).WaterData.PrimaryValue

                If MyST(I01).WaterData.UseWaterLine Then
                    T1 = MyST(I01).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                    T2 = MyST(I01).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                End If

                Dim Y0_G As Double = ModMain.Y_SurfaceGeneral(I01, MyW.RES.x, DS)

                ' Nodes run from 0 to NodeCount inclusive. Activation is rewritten only when
                ' CheckActivationsB is set: a spring below the ground surface Y0_G is on and one
                ' above it is off. At a node exactly on the surface the A spring is off and the B
                ' spring on, and the strict comparisons keep the three cases apart.
                For ii = 0 To MyW.NodeCount
                    If CheckActivationsB Then
                        If MyW.RES.EL(ii) < Y0_G Then
                            MyW.ActiveSpringsA(ii).IsActive(I01) = True
                            MyW.ActiveSpringsB(ii).IsActive(I01) = True
                        End If
                        If MyW.RES.EL(ii) > Y0_G Then
                            MyW.ActiveSpringsA(ii).IsActive(I01) = False
                            MyW.ActiveSpringsB(ii).IsActive(I01) = False
                        End If
                        If MyW.RES.EL(ii) = Y0_G Then
                            MyW.ActiveSpringsA(ii).IsActive(I01) = False   'It will randomly go in one of the following if statements otherwise
                            MyW.ActiveSpringsB(ii).IsActive(I01) = True       'It will randomly go in one of the following if statements otherwise
                        End If
                        If MyW.RES.EL(ii) < Y0_G Then
                            MyW.PassiveSpringsA(ii).IsActive(I01) = True
                            MyW.PassiveSpringsB(ii).IsActive(I01) = True
                        End If
                        If MyW.RES.EL(ii) > Y0_G Then
                            MyW.PassiveSpringsA(ii).IsActive(I01) = False
                            MyW.PassiveSpringsB(ii).IsActive(I01) = False
                        End If
                        If MyW.RES.EL(ii) = Y0_G Then
                            MyW.PassiveSpringsA(ii).IsActive(I01) = False
                            MyW.PassiveSpringsB(ii).IsActive(I01) = True
                        End If
                    End If
                    'Checking if submerged
                    MyW.ActiveSpringsA(ii).IsSubmerged(I01) = False
                    MyW.ActiveSpringsB(ii).IsSubmerged(I01) = False
                    ' Submergence is reset and then set only for nodes strictly below the water
                    ' level, so with T1 at 5.0 a node at 5.0 stays dry.
                    If MyW.RES.EL(ii) < T1 Then
                        MyW.ActiveSpringsA(ii).IsSubmerged(I01) = True
                        MyW.ActiveSpringsB(ii).IsSubmerged(I01) = True
                    End If

                    MyW.PassiveSpringsA(ii).IsSubmerged(I01) = False
                    MyW.PassiveSpringsB(ii).IsSubmerged(I01) = False
                    If MyW.RES.EL(ii) < T2 Then
                        MyW.PassiveSpringsA(ii).IsSubmerged(I01) = True
                        MyW.PassiveSpringsB(ii).IsSubmerged(I01) = True
                    End If

                Next
            Next

        End Sub
        ''' <summary>
        ''' Builds spring properties from the custom surface lines instead of the boring's layering.
        ''' The boring is taken by value and copied into MyB, which GenerateEquivalentBoringAtX
        ''' rebuilds at the wall x from the first surface line.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStandardPropCustomLayerLines(ByVal MyB1 As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef MyGWT As FlowBoundaryHelpers.FlowSettings,
                                                                       ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef DS As SummaryTableBuilder.DesignSection, ByRef CheckActivationsB As Boolean, ByRef Windex As Integer,
                                                                       ByRef Winst As WallInstance, ByRef P3 As CountryLookup.ProjectModel)
            'Here we generate a boring at the wall coordinates as a function of the custom surface lines

            Dim T1 As Double
            Dim T2 As Double

            Dim i0 As Integer
            Dim ii As Integer
            ' 31.1.2020
            'The following variables reflect the largest number at the index,so add 1 to get the number of items
            Dim MyB As New BoringHelpers.Boring(False)
            MyB1.CopyTo(MyB, False, False)

            MyB.Nlayers() ' 29.5.2019 - to count the number of layerds '
            Dim ns As Integer = MyST.Count - 1

            'Generate boring at wall coordinate
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(0, MyW.RES.x, DS, MyB, MySoils, P3)

            For I0 = 0 To ns
                Setup_LeftSoilSpringsStandardOneStage(MyB, MyW, MySoils, I0, DS)
            Next

            ' The equivalent boring is generated again before the right-side pass, so the right
            ' side starts from a freshly built boring.
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(0, MyW.RES.x, DS, MyB, MySoils, P3)

            MyB.Nlayers() ' count the number of layerds '
            For I0 = 0 To ns
                Setup_RightSoilSpringsStandardOneStage(MyB, MyW, MySoils, I0, DS)
            Next


            For I01 = 0 To ns
                Dim I1 As Integer = MyST(I01).LeftSurface.GetUpperBound(0)
                T1 = MyST(I01).WaterData.Z
                T2 = MyST(I01).WaterData.PrimaryValue

                If MyST(I01).WaterData.UseWaterLine Then
                    T1 = MyST(I01).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                    T2 = MyST(I01).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                End If


                Dim Y0_G As Double = ModMain.Y_SurfaceGeneral(I01, MyW.RES.x, DS)

                For ii = 0 To MyW.NodeCount
                    If CheckActivationsB Then
                        If MyW.RES.EL(ii) < Y0_G Then
                            MyW.ActiveSpringsA(ii).IsActive(I01) = True
                            MyW.ActiveSpringsB(ii).IsActive(I01) = True
                        End If
                        If MyW.RES.EL(ii) > Y0_G Then
                            MyW.ActiveSpringsA(ii).IsActive(I01) = False
                            MyW.ActiveSpringsB(ii).IsActive(I01) = False
                        End If
                        ' Here the on-surface test for active springs compares the node with the
                        ' last point of the stage's left surface rather than Y0_G. A node exactly
                        ' at Y0_G that differs from that point keeps its earlier active flags.
                        If MyW.RES.EL(ii) = MyST(I01).LeftSurface(I1).Y Then
                            MyW.ActiveSpringsA(ii).IsActive(I01) = False   'It will randomly go in one of the following if statements otherwise
                            MyW.ActiveSpringsB(ii).IsActive(I01) = True       'It will randomly go in one of the following if statements otherwise
                        End If
                        If MyW.RES.EL(ii) < Y0_G Then
                            MyW.PassiveSpringsA(ii).IsActive(I01) = True
                            MyW.PassiveSpringsB(ii).IsActive(I01) = True
                        End If
                        If MyW.RES.EL(ii) > Y0_G Then
                            MyW.PassiveSpringsA(ii).IsActive(I01) = False
                            MyW.PassiveSpringsB(ii).IsActive(I01) = False
                        End If
                        ' Passive springs use Y0_G for all three cases, as in the zone route.
                        If MyW.RES.EL(ii) = Y0_G Then
                            MyW.PassiveSpringsA(ii).IsActive(I01) = False
                            MyW.PassiveSpringsB(ii).IsActive(I01) = True
                        End If
                    End If
                    'Checking if submerged
                    MyW.ActiveSpringsA(ii).IsSubmerged(I01) = False
                    MyW.ActiveSpringsB(ii).IsSubmerged(I01) = False
                    ' As in the zone route, a spring is submerged only when its node lies strictly
                    ' below T1 for active springs or T2 for passive springs.
                    If MyW.RES.EL(ii) < T1 Then
                        MyW.ActiveSpringsA(ii).IsSubmerged(I01) = True
                        MyW.ActiveSpringsB(ii).IsSubmerged(I01) = True
                    End If

                    MyW.PassiveSpringsA(ii).IsSubmerged(I01) = False
                    MyW.PassiveSpringsB(ii).IsSubmerged(I01) = False
                    If MyW.RES.EL(ii) < T2 Then
                        MyW.PassiveSpringsA(ii).IsSubmerged(I01) = True
                        MyW.PassiveSpringsB(ii).IsSubmerged(I01) = True
                    End If

                Next
            Next

        End Sub

#End Region 'Setup soilsprings
#End Region 'SoilSprings
    End Class
End Module
