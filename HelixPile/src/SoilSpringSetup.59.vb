Partial Module SoilSpringSetup
    ''' <summary>
    ''' Returns a passive earth-pressure coefficient for level ground. DelFi is an angle in radians.
    ''' Wall friction is applied only when the stage's UseWallFRP flag is set. KA and Kanq are
    ''' passed on only in the Wall.an = 3 case; no other branch here touches them.
    ''' </summary>
    Public Function ReturnKP_LevelGround(ByRef DelFi As Double, ByRef Layer As WallAnalysis.RetainingWall, ByRef Wall As StageListHelpers.StageSettings, ByRef KA As Double, ByRef Kanq As Double) As Double
        Dim DELTA_ef As Double
        ' Rankine passive coefficient, returned as is when wall friction is off. Worked example:
        ' DelFi = 30° (0.5236 rad) gives sin = 0.5, so KpFound = 1.5 / 0.5 = 3.
        Dim KpFound As Double = (1 + System.Math.Sin(DelFi)) / (1 - System.Math.Sin(DelFi))
        If Wall.UseWallFRP Then
            ' Builds the wall-friction angle in radians. Type 1 treats DFRP as a percent of DelFi,
            ' so DFRP = 50 with DelFi = 0.5236 gives 0.2618. Type 2 converts DFR from degrees, so
            ' 15 also gives 0.2618. Any other type leaves DELTA_ef at its initial 0.
            Select Case Layer.DFrictionType
                Case 0
                    DELTA_ef = 0
                Case 1
                    DELTA_ef = (Layer.DFRP * DelFi) / 100
                Case 2
                    DELTA_ef = (Layer.DFR * System.Math.PI) / 180
            End Select
            ' Wall.an chooses the coefficient method. Every branch passes a zero angle in the
            ' slope-like position, which keeps this function on level ground.
            Select Case Wall.an
                Case 3
                    KpFound = EarthPressure.Lancellota_Kp(DelFi, 0, DELTA_ef, True, True, KA, Kanq)
                Case 1
                    KpFound = EarthPressure.Kp_ButteeTable(0, DELTA_ef, DelFi, True, True)
                Case 2
                    KpFound = EarthPressure.Kp_CaquotKerisel(DelFi, DELTA_ef, 0, True, True)
                Case 4
                    KpFound = EarthPressure.EurocodePassiveCoefficient(DelFi, 0, 0.5, DELTA_ef, True, True)
                Case 5
                    KpFound = EarthPressure.EurocodePassiveCoefficientAlternate(DelFi, 0, 0.5, DELTA_ef, True, True)
                Case Else 'Mononabe and Okabe
                    ' Closed form used for Wall.an = 0 and any unlisted value. The trailing
                    ' Cos(DELTA_ef) cancels the one in the denominator. With DELTA_ef = 0 and
                    ' DelFi = 30°, this gives 0.75 / (1 − 0.5)² = 3, which matches the Rankine
                    ' value above.
                    KpFound = ((System.Math.Cos(DelFi) * System.Math.Cos(DelFi)) / (System.Math.Cos(DELTA_ef) * (1 - System.Math.Sqrt(System.Math.Sin(DELTA_ef + DelFi) * System.Math.Sin(DelFi) / System.Math.Cos(DELTA_ef))) ^ 2)) * System.Math.Cos(DELTA_ef)
            End Select
        End If
        Return KpFound
    End Function
    ''' <summary>
    ''' Hands the stage's UseWallFRP switch to Return_WallFriction with fixed remaining arguments.
    ''' This lets the passive friction angle follow the same on/off setting as ReturnKP_LevelGround.
    ''' </summary>
    Public Function ReturnPassiveDFR(ByRef DelFi As Double, ByRef Wall As StageListHelpers.StageSettings, ByRef Layer As WallAnalysis.RetainingWall) As Double
        ReturnPassiveDFR = Return_WallFriction(DelFi, Layer, 0.5, 0, Wall.UseWallFRP, False)
    End Function
    ''' <summary>
    ''' Zeroes column lk of both surcharge arrays for nodes 0 through NodeCount() inclusive.
    ''' Calculate_LineSurcharge adds into these columns with +=, so clearing a step's column before
    ''' accumulating keeps repeated passes from stacking.
    ''' </summary>
    Public Sub Reset_Surcharges(ByVal lk As Integer, ByRef SoilElementStressObject As WallAnalysis.WallSolver)
        Dim kk As Integer
        For kk = 0 To SoilElementStressObject.NodeCount()
            ' An exception from either write is discarded, so the loop still reaches the remaining
            ' nodes.
            Try
                SoilElementStressObject.SurchargeK(kk, lk) = 0
                SoilElementStressObject.SurchargeL(kk, lk) = 0
            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Applies every line load in TempData.LineLoads at step j and does nothing when the list is
    ''' empty. Each load's list index is passed as iAnalysisCalculationStep and
    ''' WallObject.mElasticLoads as the elastic factor. All other state is shared by reference
    ''' across the calls.
    ''' </summary>
    Public Sub Calculate_LineSurcharges(ByVal j As Integer, ByRef SoilElementStressObject As WallAnalysis.WallSolver, ByVal WallObject As StageListHelpers.StageSettings, ByVal i8 As Integer, ByRef TempData As SummaryTableBuilder.DesignSection,
                                        ByRef SoilObject As SoilCodeDefaults.SoilCodeSet, ByRef iCntAnalysisStep As Integer, ByRef sAnalysisStepD As String,
                                         ByRef ik As Integer, ByRef iCalculateKaOnly As Boolean, ByRef STRIP_BETA As Double, ByRef SoilIsCohesive As Boolean,
                                         ByRef TempLines As FormulaFormatting.FractionBuilder, ByRef iSurchargeIdentification As Integer, ByRef ProfileHandler As BoringHelpers.Boring, ByRef pKpContainers As System.Collections.Generic.List(Of EarthPressure.SoilLayer2),
                                         ByRef ProgWorkingLayerObject As WallAnalysis.RetainingWall, ByRef CurrentWall As WallDesign.Wall, ByRef AnalysisWorker As FileUtilities.LogFile, ByRef PileReference As CountryLookup.ProjectModel)
        Dim kk As Integer
        If TempData.LineLoads.Count = 0 Then Exit Sub
        For kk = 0 To TempData.LineLoads.Count - 1
            Call Calculate_LineSurcharge(j, SoilElementStressObject, WallObject, i8, TempData, SoilObject, iCntAnalysisStep, sAnalysisStepD, ik, iCalculateKaOnly, STRIP_BETA, SoilIsCohesive, TempLines, iSurchargeIdentification, ProfileHandler, pKpContainers, ProgWorkingLayerObject, CurrentWall, TempData.LineLoads.Item(kk), kk, WallObject.mElasticLoads, AnalysisWorker, PileReference)
        Next
    End Sub
    ''' <summary>
    ''' Adds one line load's lateral pressure to column j of SurchargeK and SurchargeL. Depending on
    ''' iSurchargeIdentification, it first applies a factored distribution method. It then runs an
    ''' elastic pass over the nodes and writes a report for identification 0. Nodes below the load
    ''' get pressures from SH_LineLoad, once with PressureAu and once with PressureAv.
    ''' </summary>
    Public Sub Calculate_LineSurcharge(ByVal j As Integer, ByRef SoilElementStressObject As WallAnalysis.WallSolver, ByVal WallObject As StageListHelpers.StageSettings, ByVal i8 As Integer, ByRef TempData As SummaryTableBuilder.DesignSection,
                                      ByRef SoilObject As SoilCodeDefaults.SoilCodeSet, ByRef iCntAnalysisStep As Integer, ByRef sAnalysisStepD As String,
                                      ByRef ik As Integer, ByRef iCalculateKaOnly As Boolean, ByRef STRIP_BETA As Double, ByRef SoilIsCohesive As Boolean,
                                      ByRef TempLines As FormulaFormatting.FractionBuilder, ByRef iSurchargeIdentification As Integer, ByRef ProfileHandler As BoringHelpers.Boring, ByRef pKpContainers As System.Collections.Generic.List(Of EarthPressure.SoilLayer2),
                                      ByRef ProgWorkingLayerObject As WallAnalysis.RetainingWall, ByRef CurrentWall As WallDesign.Wall, ByRef Line As LineLoads.LineLoad, ByRef iAnalysisCalculationStep As Integer,
                                      ByVal ElasticLoadFactor As Double, ByRef AnalysisWorker As FileUtilities.LogFile, ByRef PileReference As CountryLookup.ProjectModel)
        Dim pext1, KeepY1, pext2, PZHIGLF As Double, UseSurchargeWidth, HasPXZ, L, PrintLFEq As Boolean
        Dim CutoffDepth, SurfaceDistance, TestLS As Double
        Dim TotalSl, TotalS, iDepth, iSurfacePoint, iStaticModuliElasticTheory1 As Integer
        Dim TotalSl2, d, d1, WallToLoadDistance, HighestProfileLoadDepth, pseDum, pZ, iy, pextTemp1, pextTemp2 As Double
        Dim loadFactorText, OriginalPrintUnitsString As String
        ' Starting at 1 means the report at Line9510 uses a neutral factor when the load is
        ' inactive or not at wall i8.
        PZHIGLF = 1
        ' These are the heights of the last left-surface point and the first right-surface point
        ' above the active wall bottom. Non-positive heights become 1; for example, a surface at
        ' 10 over a bottom at 12 gives −2, which becomes 1.
        HighestProfileLoadDepth = WallObject.LeftSurface(WallObject.LeftSurface.GetUpperBound(0)).Y - WallObject.WallBottomActive
        WallToLoadDistance = WallObject.RightSurface(0).Y - WallObject.WallBottomActive
        If HighestProfileLoadDepth <= 0 Then HighestProfileLoadDepth = 1
        If WallToLoadDistance <= 0 Then WallToLoadDistance = 1
        OriginalPrintUnitsString = "    "
        PZHIGLF = 1
        ' Only a load active at step j, whose X position lists wall i8, is applied. Otherwise
        ' control falls to Line9510 with d, d1, pext1 and pext2 still 0.
        If Line.IsActive(j) Then
            If TempData.ListOfWallsAtX(Line.XPosition, 0).Contains(i8) Then
                loadFactorText = ""
                ' The text placed in loadFactorText is appended to the step description and also
                ' logged.
                PZHIGLF = FootingLoadFactors.LoadFactor_LineLoad(j, Line, iAnalysisCalculationStep, TempData, WallObject, SoilObject, iCntAnalysisStep, loadFactorText, ik, iCalculateKaOnly, STRIP_BETA, OriginalPrintUnitsString)

                sAnalysisStepD = sAnalysisStepD & loadFactorText
                If AnalysisWorker IsNot Nothing Then AnalysisWorker.WriteMSG(OriginalPrintUnitsString & loadFactorText)
                If AnalysisWorker IsNot Nothing Then AnalysisWorker.WriteMSG(OriginalPrintUnitsString & "PZHIGLF=" & PZHIGLF)
                TempLines.Add_SimpleText("Surcharge No: " & iAnalysisCalculationStep & "  with Identification: " & Line.name & "  at Step: " & j & "  with P factor " & System.Math.Round(PZHIGLF, 3))
                If Not Line.IsOnWall Then
                    If Not Line.IsSurface Then
                        ' A buried load whose Z at step j lies above the ground at its X (within
                        ' 1e-8) ends the sub. Nothing is added and no report is written.
                        pZ = SurfaceCalculations.Y_Surface(j, Line.XPosition, WallObject, ProgWorkingLayerObject, PileReference, False)
                        If Line.ZPositions(j) > (pZ + 0.00000001) Then Exit Sub
                    End If

                    ' Identifications 0 and 7 only rescale by the elastic factor. Identification 6
                    ' applies the Rankine Ka line-load method. Identifications 1 and 4 use a
                    ' distribution angle, and 2, 3 and 5 use a triangular spread; 3 and 5 add the
                    ' surcharge width, and 4 sets L. Every case then continues into the elastic
                    ' pass below.
                    If iSurchargeIdentification = 0 Or iSurchargeIdentification = 7 Then
                        If SoilIsCohesive Then
                            If Not Line.IsSurface Then
                                ' In cohesive soil only buried loads are rescaled. For example,
                                ' PZHIGLF = 1.2 with factor 0.75 becomes 0.9.
                                PZHIGLF *= ElasticLoadFactor
                                TempLines.Add_SimpleText("Line Load is FRONT")
                                TempLines.Add_TwoParameterMultiply("Pz = Pz * Elastic Modification Factor =", "Pz", "EMF", "", "kPa", "-", CStr(System.Math.Round(PZHIGLF, 3)), " kPa")
                            End If
                        Else
                            ' In cohesionless soil the factor is skipped for elasticity equations
                            ' 2 and 3.
                            If Not Line.ElasticityEquation = 3 And Not Line.ElasticityEquation = 2 Then PZHIGLF *= ElasticLoadFactor
                            If ElasticLoadFactor <> 1 Then
                                TempLines.Add_TwoParameterMultiply("Pz = Pz * Elastic Modification Factor =", "Pz", "EMF", "", "kPa", "-", CStr(System.Math.Round(PZHIGLF, 3)), " kPa ")
                            End If
                        End If
                    ElseIf iSurchargeIdentification = 6 Then
                        TempLines.Add_SimpleText("Line Load on Ka Rankine")
                        EarthPressureModule.EarthPressureCalculator.CalculateLineLoad(Line, j, ik, WallObject, SoilElementStressObject, TempData, SoilObject, iCntAnalysisStep, iCalculateKaOnly, STRIP_BETA, PZHIGLF, ProgWorkingLayerObject, PileReference)
                    Else
                        UseSurchargeWidth = False
                        If iSurchargeIdentification = 3 Or iSurchargeIdentification = 5 Then UseSurchargeWidth = True
                        ' L is a local that starts False, and only identification 4 sets it.
                        If iSurchargeIdentification = 4 Then L = True
                        'TRAPEZOIDAL LOAD
                        If iSurchargeIdentification = 1 Or iSurchargeIdentification = 4 Then
                            SurchargeCalculations.LineLoad_ApplyToWallWithDistributionAngle(Line, SoilElementStressObject, WallObject, TempData, j, WallObject.STRIP_BETA, PZHIGLF, UseSurchargeWidth, SoilCodeDefaults.Columns(0), L, ProfileHandler, pKpContainers, iSurchargeIdentification, ProgWorkingLayerObject, PileReference)
                        End If
                        'TRIANGULAR LOAD
                        If iSurchargeIdentification = 2 Or iSurchargeIdentification = 3 Or iSurchargeIdentification = 5 Then
                            SurchargeCalculations.LineLoad_ApplyToWallWithTriangularDistribution(Line, SoilElementStressObject, WallObject, TempData, j, WallObject.STRIP_BETA, PZHIGLF, UseSurchargeWidth, SoilCodeDefaults.Columns(0), ProgWorkingLayerObject, PileReference)
                        End If
                    End If
                    'end of surcharge ident cases
                    TestLS = Line.XPosition
                    ' Decides which side of the wall the load is on. A load at or left of RES.x is
                    ' on the left: it uses the last left-surface point, sign +1, and d = RES.x −
                    ' X. A load at or right of the wall's right face is on the right: it uses sign
                    ' −1, so with X = 5, wall X = 0 and width 0.6, d = 4.4. A load between these
                    ' keeps pseDum = 0 and so adds nothing.
                    If TestLS <= SoilElementStressObject.RES.x Then
                        d = SoilElementStressObject.RES.x - Line.XPosition
                        iSurfacePoint = WallObject.LeftSurface.GetUpperBound(0)
                        d1 = WallObject.LeftSurface(iSurfacePoint).Y
                        pseDum = 1
                        SurfaceDistance = HighestProfileLoadDepth
                    ElseIf TestLS >= (ProgWorkingLayerObject.X + ProgWorkingLayerObject.WallWidth()) Then
                        d = Line.XPosition - (ProgWorkingLayerObject.X + ProgWorkingLayerObject.WallWidth())
                        iSurfacePoint = 0
                        d1 = WallObject.RightSurface(0).Y
                        pseDum = -1
                        SurfaceDistance = WallToLoadDistance
                    End If
                    pext1 = Line.PxLoads(j)
                    pext2 = Line.PzLoads(j)
                    iStaticModuliElasticTheory1 = Line.ElasticityEquation
                    ' Identification 8 forces elasticity theory 4 and keeps both components. Any
                    ' other nonzero identification drops Pz, leaving only Px. When Px is also
                    ' zero, control skips the node loop.
                    If iSurchargeIdentification = 8 Then
                        iStaticModuliElasticTheory1 = 4
                    Else
                        If iSurchargeIdentification > 0 Then pext2 = 0
                        If iSurchargeIdentification > 0 And pext1 = 0 Then GoTo Line9510
                    End If
                    HasPXZ = Line.IsSurface
                    CutoffDepth = 0
                    ' Depth of a buried load below the surface at its X. For example, a surface at
                    ' 10 and a load at 8 give 2; surface loads keep 0.
                    If Not Line.IsSurface Then CutoffDepth = SurfaceCalculations.Y_SurfaceGeneral(j, Line.XPosition, TempData, PileReference) - Line.ZPositions(j)

                    ' For a cut-off load, SurfaceDistance is capped at the load's height above the
                    ' wall bottom, with a minimum of 1. For example, min(6, 4 − 1) = 3, and max(3,
                    ' 1) = 3. CutoffDepth may not exceed the load's Z.
                    If Line.CutOffAboveElevation Then
                        HasPXZ = True
                        SurfaceDistance = System.Math.Min(SurfaceDistance, Line.ZPositions(j) - WallObject.WallBottomActive)
                        SurfaceDistance = System.Math.Max(SurfaceDistance, 1)
                        CutoffDepth = System.Math.Min(CutoffDepth, Line.ZPositions(j))
                    End If
                    TotalSl2 = 0
                    TotalS = SoilElementStressObject.NodeCount()
                    For iDepth = 0 To TotalS
                        ' Only nodes at or below the side's surface elevation d1 receive load. iy
                        ' is the load's elevation above the node.
                        If SoilElementStressObject.RES.EL(iDepth) <= d1 Then
                            iy = Line.ZPositions(j) - SoilElementStressObject.RES.EL(iDepth)
                            KeepY1 = SoilElementStressObject.PressureAu(iDepth)
                            ' Negative SH_LineLoad results are clipped to 0 before the side sign
                            ' and the load factor are applied. For example, a result of 5 with
                            ' pseDum = −1 and PZHIGLF = 1.2 gives −6.
                            pextTemp1 = pseDum * System.Math.Max(SH_LineLoad(pext1, pext2, KeepY1, iy, d, HasPXZ, CutoffDepth, SurfaceDistance, SoilIsCohesive, iStaticModuliElasticTheory1, TempData.ProjectInfo), 0) * PZHIGLF
                            KeepY1 = SoilElementStressObject.PressureAv(iDepth)
                            pextTemp2 = pseDum * System.Math.Max(SH_LineLoad(pext1, pext2, KeepY1, iy, d, HasPXZ, CutoffDepth, SurfaceDistance, SoilIsCohesive, iStaticModuliElasticTheory1, TempData.ProjectInfo), 0) * PZHIGLF
                            ' Tracks the node with the largest absolute pressure from either
                            ' variant. PrintLFEq records which variant won there, and the report
                            ' below uses it to choose the pressure it recomputes.
                            If System.Math.Max(System.Math.Abs(pextTemp1), System.Math.Abs(pextTemp2)) > TotalSl2 Then
                                TotalSl = iDepth
                                If System.Math.Abs(pextTemp2) > System.Math.Abs(pextTemp1) Then PrintLFEq = True Else PrintLFEq = False
                                TotalSl2 = System.Math.Max(System.Math.Abs(pextTemp1), System.Math.Abs(pextTemp2))
                            End If
                            SoilElementStressObject.SurchargeK(iDepth, j) += pextTemp1
                            SoilElementStressObject.SurchargeL(iDepth, j) += pextTemp2
                        End If
                    Next
                End If
            End If
        End If

' Reached after the node loop, from the Px = 0 skip, or when the load was not applied. Only
' identification 0 is reported, so a run that took the skip (which needs a nonzero identification)
' never prints here.
Line9510:

        If iSurchargeIdentification = 0 Then
            TempLines.Add_SimpleText("Surcharge  " & iAnalysisCalculationStep & " has length " & d & TempData.ProjectInfo.c & " / depth " & iAnalysisCalculationStep & " has length " & d1 & TempData.ProjectInfo.c)
            TempLines.Add_SimpleEqual("P(x) =", "Pv", CStr(System.Math.Round(pext2, TempData.ProjectInfo.ai)), TempData.ProjectInfo.b)
            If pext1 <> 0 Then
                TempLines.Add_SimpleEqual("Pz(x)", "Ph", CStr(System.Math.Round(pext1, TempData.ProjectInfo.ai)), TempData.ProjectInfo.b)
            End If
            ' Recomputes the peak node with the SH_LineLoad overload that takes TempLines, so the
            ' formula steps appear in the report. The side sign is left off until the separate
            ' negated line, which is printed for right-side loads only.
            If TotalSl2 > 0 Then
                TempLines.Add_SimpleText("The max line load is for al:" & System.Math.Round(SoilElementStressObject.RES.EL(TotalSl), 3) & "  with Identification: " & TempData.ProjectInfo.pan)
                iy = Line.ZPositions(j) - SoilElementStressObject.RES.EL(TotalSl)
                If PrintLFEq Then
                    KeepY1 = SoilElementStressObject.PressureAu(TotalSl)
                    pextTemp1 = System.Math.Max(SH_LineLoad(pext1, pext2, KeepY1, iy, d, HasPXZ, CutoffDepth, SurfaceDistance, SoilIsCohesive, Line.ElasticityEquation, TempLines, TempData.ProjectInfo), 0)
                Else
                    KeepY1 = SoilElementStressObject.PressureAv(TotalSl)
                    pextTemp1 = System.Math.Max(SH_LineLoad(pext1, pext2, KeepY1, iy, d, HasPXZ, CutoffDepth, SurfaceDistance, SoilIsCohesive, Line.ElasticityEquation, TempLines, TempData.ProjectInfo), 0)
                End If
                If PZHIGLF <> 1 Then
                    pextTemp1 *= PZHIGLF
                    TempLines.Add_TwoParameterMultiply("Pz(x) = Pz(x) * Elastic Modification Factor =", "P" & iAnalysisCalculationStep, "EMF", "", "kN/m", "x", CStr(System.Math.Round(pextTemp1, 3)), TempData.ProjectInfo.c)
                End If
                If pseDum < 0 Then
                    TempLines.Add_SimpleEqual("-P(x)", "P" & iAnalysisCalculationStep, CStr(System.Math.Round(-pextTemp1, 3)), TempData.ProjectInfo.c)
                End If
            End If
            If AnalysisWorker IsNot Nothing Then
                Call AnalysisWorker.WriteMSG(OriginalPrintUnitsString & "Surcharge  " & iAnalysisCalculationStep & " has length " & d & " / depth " & iAnalysisCalculationStep & " has length " & d1 & " / Px" & iAnalysisCalculationStep & " = " & pext1 & " / Pz" & iAnalysisCalculationStep & " has length " & pext2 & " ")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the same loop as Calculate_LineSurcharges, with the same arguments, index and elastic
    ''' factor. The difference is that each load is handed to
    ''' Calculate_LineSurchargeOnlyHorizontalBase instead.
    ''' </summary>
    Public Sub Calculate_LineSurchargesOnlyHorizontal(ByVal j As Integer, ByRef SoilElementStressObject As WallAnalysis.WallSolver, ByVal WallObject As StageListHelpers.StageSettings, ByVal i8 As Integer, ByRef TempData As SummaryTableBuilder.DesignSection,
                                         ByRef SoilObject As SoilCodeDefaults.SoilCodeSet, ByRef iCntAnalysisStep As Integer, ByRef sAnalysisStepD As String,
                                          ByRef ik As Integer, ByRef iCalculateKaOnly As Boolean, ByRef STRIP_BETA As Double, ByRef SoilIsCohesive As Boolean,
                                          ByRef TempLines As FormulaFormatting.FractionBuilder, ByRef iSurchargeIdentification As Integer, ByRef ProfileHandler As BoringHelpers.Boring, ByRef pKpContainers As System.Collections.Generic.List(Of EarthPressure.SoilLayer2),
                                          ByRef ProgWorkingLayerObject As WallAnalysis.RetainingWall, ByRef CurrentWall As WallDesign.Wall, ByRef AnalysisWorker As FileUtilities.LogFile, ByRef PileReference As CountryLookup.ProjectModel)
        Dim kk As Integer
        If TempData.LineLoads.Count = 0 Then Exit Sub
        For kk = 0 To TempData.LineLoads.Count - 1
            Call Calculate_LineSurchargeOnlyHorizontalBase(j, SoilElementStressObject, WallObject, i8, TempData,
                                                  SoilObject, iCntAnalysisStep, sAnalysisStepD,
                                                  ik, iCalculateKaOnly, STRIP_BETA, SoilIsCohesive,
                                                  TempLines, iSurchargeIdentification, ProfileHandler, pKpContainers,
                                                  ProgWorkingLayerObject, CurrentWall, TempData.LineLoads.Item(kk), kk, WallObject.mElasticLoads, AnalysisWorker, PileReference)
        Next
    End Sub
End Module
