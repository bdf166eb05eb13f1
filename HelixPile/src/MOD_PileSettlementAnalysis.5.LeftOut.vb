' Finds pile embedment lengths that carry the design loads and computes installation torque along
' depth, plus two small geometry helpers (3D distance between stress nodes and clear spacing to
' neighbouring piles across a flow direction). Both depth sweeps take the plate-zone length of the
' anchor at ModMain.HelicalAnchors(SP.Index) as the shortest fixed length and step SP.Lfix by
' DSTEP up to the maximum depth. At each step they rerun the capacity calculation and append one
' row to the parallel depth arrays. The support sweep then keeps the shallowest row that meets the
' axial demands. The short torque overload calls the long one and afterwards reads RES.Ztorque and
' RES.TtorqueCalc to set the required torque.
Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator
        Public Shared Function DistanceBetweenStressNodes(ByRef i1 As Integer, ByRef i2 As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint) As Double
            Return Math.Sqrt((STRP.X(i2) - STRP.X(i1)) ^ 2 + (STRP.Y(i2) - STRP.Y(i1)) ^ 2 + (STRP.Z(i2) - STRP.Z(i1)) ^ 2)
        End Function
        '-------------------------------------------------------------------------------------------
        Public Shared Function ClearDistanceBetweenPilesForWaterFlow(ByRef SP As MOD_Helical.Helical_Pile, ByRef iSP As Integer, ByRef L As List(Of FootingModule.FootingPile), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef flowDirectionRAD As Double) As Double
            Dim min_Dist As Double = 0.0F
            Dim d As Double
            Dim i As Integer
            Dim Debug_xx As Double
            Dim Debug_yy As Double
            ' The stage-0 diameter is the width of the band a neighbour's projected point must
            ' fall within to count.
            d = SP.GetDiameterBasic(0, MyI)
            ' Starting value of 1000 means only neighbours closer than 1000 can ever set found.
            min_Dist = 1000.0F
            Dim found As Boolean = False
            For i = 0 To L.Count - 1
                If i <> iSP Then
                    ' Piles other than iSP are tested; when the projection helper returns False
                    ' the pile is skipped, otherwise Debug_xx/Debug_yy hold the projected point.
                    If FindProjectionPointToLine(SP.Y, SP.X, flowDirectionRAD, L(i).Element.X, L(i).Element.Y, Debug_xx, Debug_yy) Then
                        '--------------
                        If Math.Sqrt((SP.X - Debug_xx) ^ 2 + (SP.Y - Debug_yy) ^ 2) <= d Then
                            ' The kept distance runs from the neighbour to its projected point.
                            ' Example: d = 0.3 and the point is 0.2 from this pile, so it counts;
                            ' a neighbour 1.5 from that point gives 1.5.
                            Dim temp_Dist As Double = Math.Sqrt((L(i).Element.X - Debug_xx) ^ 2 + (L(i).Element.Y - Debug_yy) ^ 2)
                            ' Only a strict improvement is kept, so equal distances keep the first
                            ' pile found.
                            If temp_Dist < min_Dist Then
                                found = True
                                min_Dist = temp_Dist
                            End If
                        End If
                    End If
                End If
            Next
            '---------------------------------------------------
            If found Then
                ClearDistanceBetweenPilesForWaterFlow = min_Dist
            Else
                ' A result of 0 means no other pile qualified.
                ClearDistanceBetweenPilesForWaterFlow = 0.0F
            End If
        End Function
        '---------------------------------------------------------------
        Sub CalculateSupportCapacityDepthAnalysis(ByRef tempSoils As List(Of EarthPressure.SoilLayer2), ByRef SP As MOD_Helical.Helical_Pile, ByRef DepthMax As Double, ByRef DSTEP As Double, ByRef RES As MOD_HelicalPileResults.HelicalPileResults, ByRef HA As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef MyAxLoads As Loads.LoadGroup, ByRef OptionLimitSVEtoTopOfPile As Boolean, ByRef P3 As CountryLookup.ProjectModel, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator, OptIncludeExternalRC As Boolean)
            'we run depth analysis: z=SP.lfree, z+DS, z+2*DS = Depthmax
            'final depth will be DepthMax to count for all plates (if DS>0)
            Dim imx As Integer
            Dim imxZ As Integer
            Dim i As Integer
            Dim S As Double
            Dim zhMAX As Double
            Dim lfreeORG As Double
            Dim lfixORG As Double
            Dim xSTEP As Double
            Dim t_MAX As Double
            Dim t_MIN As Double
            Dim P0 As Double
            Dim iBoring As Integer
            Dim MYRES() As FormulaFormatting.FractionBuilder 'handling only
            ' Original lengths are saved because the sweeps overwrite SP.Lfix; Zdepth adds
            ' lfreeORG back to report total depth.
            lfreeORG = SP.Lfree
            zhMAX = 0
            lfixORG = SP.Lfix
            ' Fixed length needed to reach DepthMax, not allowed below 0.
            xSTEP = Math.Max(DepthMax - lfreeORG, 0)
            ' Clearing lets the ReDim Preserve calls below start from index 0.
            RES.FdepthCOMP = Nothing
            RES.FdepthCOMP_ULT = Nothing
            RES.FdepthTEN = Nothing
            RES.Zdepth = Nothing
            ' Scratch result holder with one slot per stage of SP.IsActive; only the final
            ' accepted recalculation writes into RES.MyXML.
            ReDim MYRES(SP.IsActive.GetUpperBound(0))
            ' minimum depth must be at the plate zone
            If ModMain.HelicalAnchors(SP.Index).UseDifferentPlates Then
                ' With different plates, the spacings of all plates after the first are summed,
                ' e.g. three plates at 0.9 give 1.8; otherwise the first plate's spacing times
                ' (Nhelix - 1) is used.
                For i = 0 To ModMain.HelicalAnchors(SP.Index).MyPlates.Count - 1
                    If i > 0 Then zhMAX += ModMain.HelicalAnchors(SP.Index).MyPlates(i).S
                Next
            Else
                zhMAX = ModMain.HelicalAnchors(SP.Index).MyPlates(0).S * (ModMain.HelicalAnchors(SP.Index).Nhelix - 1)
            End If
            zhMAX += ModMain.HelicalAnchors(SP.Index).InitialOffset
            If ModMain.HelicalAnchors(SP.Index).HasExternalPipe Or ModMain.HelicalAnchors(SP.Index).HasExternalRC Then
                ' The external pipe or RC length also lies within the minimum length.
                zhMAX += SP.Lexternal
            End If
            ' Raising xSTEP to at least zhMAX makes the sweep run at least once. Example: lfree 1,
            ' DepthMax 6, zhMAX 2.1, DSTEP 1 gives xSTEP 5 and S = 2.1, 3.1, 4.1, so Zdepth = 3.1,
            ' 4.1, 5.1.
            xSTEP = Math.Max(xSTEP, zhMAX)
            imx = SP.IsActive.GetUpperBound(0)
            ' Starts at -1 so the first increment gives index 0. DSTEP must be positive: with Step
            ' 0 the For loop never ends, and a negative step skips the loop, leaving Zdepth
            ' Nothing for GetUpperBound.
            i = -1
            If HA(0).Settlement_UseForOptimization Then
                'change depth and perform settlement analysis for pdefault
                For S = zhMAX To xSTEP Step DSTEP
                    SP.Lfix = S
                    'helices again
                    CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, MYRES, SP, RES, imx, HA, OptionLimitSVEtoTopOfPile, OptIncludeExternalRC, Nothing, Nothing)
                    '-------------
                    i += 1
                    ' All five arrays grow together so one index refers to the same depth in each.
                    ReDim Preserve RES.FdepthCOMP(i), RES.FdepthCOMP_ULT(i), RES.FdepthTEN(i), RES.FdepthTEN_ULT(i), RES.Zdepth(i)
                    RES.Zdepth(i) = lfreeORG + S
                    ' Each depth stores the smallest value over all stages, i.e. the governing
                    ' one.
                    RES.FdepthCOMP(i) = Array_FindMin(RES.PallGEO)
                    RES.FdepthCOMP_ULT(i) = Array_FindMin(RES.PultGEO)
                    RES.FdepthTEN(i) = Array_FindMin(RES.PallGEOtension)
                    RES.FdepthTEN_ULT(i) = Array_FindMin(RES.PultGEOtension)
                    ' perform settlement analysis
                    PerformSettlementAnalysis(tempSoils, SP, DS1, HA, RES, OptIncludeExternalRC)
                    ' The settlement results feed the P-Y stress ratios, which are then searched
                    ' for a critical load.
                    SettlementAnalysis_PassCriticalValuesToDS(RES, HA)
                    SetStressRatios_PYresponseList(DS1, RES, MyAxLoads)
                    P0 = 0
                    If PYresponseList_CriticalPallGEO(DS1, P0, RES, MyAxLoads) Then
                        ' When a critical load P0 is found, compression capacity at this depth is
                        ' capped by it.
                        RES.FdepthCOMP(i) = Math.Min(RES.FdepthCOMP(i), P0)
                    End If
                Next
                '________________________________________
                imxZ = RES.Zdepth.GetUpperBound(0)
                ' A closing point is added using the original fixed length, recorded in Zdepth as
                ' lfixORG.
                If RES.Zdepth(imxZ) < xSTEP Then
                    '
                    SP.Lfix = lfixORG
                    CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, MYRES, SP, RES, imx, HA, OptionLimitSVEtoTopOfPile, OptIncludeExternalRC, Nothing, Nothing)
                    '-------------
                    i += 1
                    ReDim Preserve RES.FdepthCOMP(i), RES.FdepthCOMP_ULT(i), RES.FdepthTEN(i), RES.FdepthTEN_ULT(i), RES.Zdepth(i)
                    RES.Zdepth(i) = lfixORG
                    RES.FdepthCOMP(i) = Array_FindMin(RES.PallGEO)
                    RES.FdepthCOMP_ULT(i) = Array_FindMin(RES.PultGEO)
                    RES.FdepthTEN(i) = Array_FindMin(RES.PallGEOtension)
                    RES.FdepthTEN_ULT(i) = Array_FindMin(RES.PultGEOtension)
                    ' perform settlement analysis
                    PerformSettlementAnalysis(tempSoils, SP, DS1, HA, RES, OptIncludeExternalRC)
                    SettlementAnalysis_PassCriticalValuesToDS(RES, HA)
                    SetStressRatios_PYresponseList(DS1, RES, MyAxLoads)
                    P0 = 0
                    If PYresponseList_CriticalPallGEO(DS1, P0, RES, MyAxLoads) Then
                        RES.FdepthCOMP(i) = Math.Min(RES.FdepthCOMP(i), P0)
                    End If
                End If
            Else
                'change depth
                For S = zhMAX To xSTEP Step DSTEP
                    ' Same sweep without the settlement and P-Y checks, so capacities come only
                    ' from the helix calculation.
                    SP.Lfix = S
                    'helices again
                    CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, MYRES, SP, RES, imx, HA, OptionLimitSVEtoTopOfPile, OptIncludeExternalRC, Nothing, Nothing)
                    '-------------
                    i += 1
                    ReDim Preserve RES.FdepthCOMP(i), RES.FdepthCOMP_ULT(i), RES.FdepthTEN(i), RES.FdepthTEN_ULT(i), RES.Zdepth(i)
                    RES.Zdepth(i) = lfreeORG + S
                    RES.FdepthCOMP(i) = Array_FindMin(RES.PallGEO)
                    RES.FdepthCOMP_ULT(i) = Array_FindMin(RES.PultGEO)
                    RES.FdepthTEN(i) = Array_FindMin(RES.PallGEOtension)
                    RES.FdepthTEN_ULT(i) = Array_FindMin(RES.PultGEOtension)
                Next
                'final judgment for length (xSTEP):
                imxZ = RES.Zdepth.GetUpperBound(0)
                ' Same closing point at the original fixed length as in the settlement branch.
                If RES.Zdepth(imxZ) < xSTEP Then
                    SP.Lfix = lfixORG
                    CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, MYRES, SP, RES, imx, HA, OptionLimitSVEtoTopOfPile, OptIncludeExternalRC, Nothing, Nothing)
                    '-------------
                    i += 1
                    ReDim Preserve RES.FdepthCOMP(i), RES.FdepthCOMP_ULT(i), RES.FdepthTEN(i), RES.FdepthTEN_ULT(i), RES.Zdepth(i)
                    RES.Zdepth(i) = lfixORG
                    RES.FdepthCOMP(i) = Array_FindMin(RES.PallGEO)
                    RES.FdepthCOMP_ULT(i) = Array_FindMin(RES.PultGEO)
                    RES.FdepthTEN(i) = Array_FindMin(RES.PallGEOtension)
                    RES.FdepthTEN_ULT(i) = Array_FindMin(RES.PultGEOtension)
                End If
            End If

            ' Compression demand is the largest primary axial load; tension demand comes from the
            ' smallest secondary axial load.
            t_MAX = Array_FindMax(MyAxLoads.AxialPrimary)
            t_MIN = Array_FindMin(MyAxLoads.AxialSecondary)
            iBoring = -1
            ' The helper can change t_MAX and t_MIN by reference to include trapezoidal axial
            ' loads; -1 is passed as the boring index.
            AddTrapezoidalAxialLoadsToRequiredAxial(iBoring, DS1, MyTrapLoads, t_MAX, t_MIN)
            If t_MAX < 0 Then t_MAX = 0
            ' Demands are made non-negative. Example: t_MIN = -40 gives a tension demand of 40,
            ' while t_MIN = 15 gives 0.
            If t_MIN > 0 Then t_MIN = 0 Else t_MIN = Math.Abs(t_MIN)
            'accept capacity :
            For i = 0 To imxZ
                ' Rows are scanned from shallowest up. If none meets both demands, SP.Lfix keeps
                ' the last value the sweep assigned.
                If RES.FdepthCOMP(i) >= t_MAX And RES.FdepthTEN(i) >= t_MIN Then
                    SP.Lfix = RES.Zdepth(i) - lfreeORG
                    ' Capacities are recomputed at the accepted length so RES and RES.MyXML
                    ' describe that pile and not the last swept depth.
                    CalculateCapacitiesBase(P3, DS1, ModMain.HelicalAnchors, P3.Borings(DS1.BoringIndex), tempSoils, RES.MyXML, SP, RES, imx, HA, OptionLimitSVEtoTopOfPile, OptIncludeExternalRC, Nothing, Nothing)
                    ' The scan stops only when tension capacity is positive; otherwise it moves on
                    ' to the next deeper row that passes.
                    If Array_FindMin(RES.PallGEOtension) > 0 Then
                        Exit For
                    End If
                End If
            Next
        End Sub
        '-------------------------------------------------------------------------------------
        Sub CalculateInstallationTorqueDepthAnalysis(ByRef DS As SummaryTableBuilder.DesignSection, ByVal tempsoils As List(Of EarthPressure.SoilLayer2), ByRef SP As MOD_Helical.Helical_Pile,
                                                     ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef RES As MOD_HelicalPileResults.HelicalPileResults,
                                                     ByRef OptionLimitSVEtoTopOfPile As Boolean, ByRef P3 As CountryLookup.ProjectModel, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator)
            Dim lastDepth As Double
            Dim torqueAtDepth As Double
            ' Any error jumps to errHandler, which just exits with TorqueIsCalculated still False
            ' from the next line.
            On Error GoTo errHandler
            RES.TorqueIsCalculated = False
            Dim DSTEP As Double = HA.DeltaDepth
            Dim depMAX As Double
            If HA.PerformDepthAnalysis Then
                ' With depth analysis the sweep runs to HA.MaxDepth; otherwise it stops at the
                ' current total length.
                depMAX = HA.MaxDepth
            Else
                depMAX = SP.Lfix + SP.Lfree
            End If
            ' The overload fills RES.Ztorque and RES.TtorqueCalc; it varies a new pile object, not
            ' SP.Lfix, so lastDepth below uses the caller's length.
            Call CalculateInstallationTorqueDepthAnalysis(DS, tempsoils, SP, depMAX, DSTEP, HA, RES, OptionLimitSVEtoTopOfPile, P3, MyTrapLoads)
            RES.TorqueRequired = 0
            If HA.PerformDepthAnalysis Then
                lastDepth = SP.Lfree + SP.Lfix
                ' Torque is read off the depth curve at the current total length; if the lookup
                ' fails, TorqueRequired stays 0.
                If Find_VALatX(RES.Ztorque, RES.TtorqueCalc, lastDepth, torqueAtDepth, 0) Then
                    RES.TorqueRequired = torqueAtDepth
                End If
            Else
                Dim imx As Integer
                imx = RES.TtorqueCalc.GetUpperBound(0)
                ' Without depth analysis the sweep ends at the current length, so its last entry
                ' is used.
                RES.TorqueRequired = RES.TtorqueCalc(imx)
            End If
            RES.TorqueIsCalculated = True
            ' Torque of zero or less is reported as not calculated.
            If RES.TorqueRequired <= 0 Then RES.TorqueIsCalculated = False
            Exit Sub
errHandler:
        End Sub
        '-------------------------------------------------------------------------------------
        Sub CalculateInstallationTorqueDepthAnalysis(ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempSoils As List(Of EarthPressure.SoilLayer2), ByRef SP1 As MOD_Helical.Helical_Pile, ByRef DepthMax As Double, ByRef DSTEP As Double, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef RES As MOD_HelicalPileResults.HelicalPileResults, ByRef OptionLimitSVEtoTopOfPile As Boolean, ByRef P3 As CountryLookup.ProjectModel, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator)
            ' A separate working pile is swept so Lfix changes are made on SP, not SP1.
            Dim SP As New MOD_Helical.Helical_Pile
            SP1.CopySupport(SP1, SP, False, True)
            ' The working pile is reduced to a single stage, and R below is sized for one stage
            ' and imx + 1 plates.
            SP.Redim_InputDataNstages(0, True)
            Dim imx As Integer = ModMain.HelicalAnchors(SP.Index).GetNumberOfPlates - 1
            Dim R As New MOD_HelicalPileResults.HelicalPileResults
            R.Redim_ResultsNstages(0, True, imx)
            R.IsActive(0) = True
            SP.GeneralType = MOD_Helical.HelicalPileType.Micropile_CasingInTension
            Dim lfreeORG As Double = SP.Lfree
            Dim zhMAX As Double = 0
            Dim lfixORG As Double = SP.Lfix
            Dim xSTEP As Double = Math.Max(DepthMax - lfreeORG, 0)
            Dim Zt() As Double = Nothing
            R.FdepthCOMP = Nothing
            R.FdepthTEN = Nothing
            R.Zdepth = Nothing
            RES.Ztorque = Nothing
            If ModMain.HelicalAnchors(SP.Index).UseDifferentPlates Then
                For j As Integer = 0 To ModMain.HelicalAnchors(SP.Index).MyPlates.Count - 1
                    If j > 0 Then zhMAX += ModMain.HelicalAnchors(SP.Index).MyPlates(j).S
                Next
            Else
                ' Plate-zone length as in the support sweep, but without the external pipe or RC
                ' length.
                zhMAX = ModMain.HelicalAnchors(SP.Index).MyPlates(0).S * (ModMain.HelicalAnchors(SP.Index).Nhelix - 1)
            End If
            zhMAX += ModMain.HelicalAnchors(SP.Index).InitialOffset
            xSTEP = Math.Max(xSTEP, zhMAX)
            Dim i As Integer = -1
            Dim S As Double

            'change depth and compute torque
            For S = zhMAX To xSTEP Step DSTEP
                SP.Lfix = S
                ' Capacity errors are swallowed, so the step still adds a row from whatever R
                ' currently holds.
                Try
                    ' perform only for depth-point
                    CalculateCapacitiesForTorque(P3, 0, DS, ModMain.HelicalAnchors, P3.Borings(DS.BoringIndex), tempSoils, SP, HA, R, OptionLimitSVEtoTopOfPile)
                Catch ex As Exception
                End Try
                '-------------
                i += 1
                ReDim Preserve R.FdepthCOMP(i)
                ReDim Preserve R.FdepthTEN(i)
                ReDim Preserve Zt(i)
                ReDim Preserve RES.TtorqueCalc(i)
                Zt(i) = lfreeORG + S
                ' Minimum over R's stage results, which here is the single stage 0.
                R.FdepthCOMP(i) = Array_FindMin(R.PallGEO)
                R.FdepthTEN(i) = Array_FindMin(R.PallGEOtension)
                ' A failed torque calculation leaves that TtorqueCalc slot unchanged and the sweep
                ' continues.
                Try
                    RES.TtorqueCalc(i) = CalculateTorqueInstallation(0, ModMain.HelicalAnchors(SP.Index), DS, R.StressPoints(0), SP, HA, R)
                Catch ex As Exception
                End Try
            Next
            'final judgment for length (xSTEP):
            Dim imx_Z As Integer = Zt.GetUpperBound(0)
            ' The closing point at the original fixed length is not wrapped in Try, so its errors
            ' reach the caller's error handler.
            If Zt(imx_Z) < xSTEP Then
                SP.Lfix = lfixORG
                CalculateCapacitiesForTorque(P3, 0, DS, ModMain.HelicalAnchors, P3.Borings(DS.BoringIndex), tempSoils, SP, HA, R, OptionLimitSVEtoTopOfPile)
                '-------------
                i += 1
                ReDim Preserve R.FdepthCOMP(i)
                ReDim Preserve R.FdepthTEN(i)

                ReDim Preserve Zt(i)
                ReDim Preserve RES.TtorqueCalc(i)
                Zt(i) = lfixORG
                R.FdepthCOMP(i) = Array_FindMin(R.PallGEO)
                R.FdepthTEN(i) = Array_FindMin(R.PallGEOtension)
                RES.TtorqueCalc(i) = CalculateTorqueInstallation(0, ModMain.HelicalAnchors(SP.Index), DS, R.StressPoints(0), SP, HA, R)
            End If
            ' Ztorque is sized by imx_Z, the upper bound of Zt taken before the closing point is
            ' added.
            ReDim RES.Ztorque(imx_Z)
            For i = 0 To imx_Z
                RES.Ztorque(i) = Zt(i)
                RES.TtorqueCalc(i) = RES.TtorqueCalc(i)
            Next
        End Sub
        '-------------------------------------------------------------------------------------------
    End Class
End Module
