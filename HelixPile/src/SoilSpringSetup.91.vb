' Finds a toe-embedment safety factor for one wall stage by building two running sums down the
' wall nodes and dividing one by the other. Place_SidePres and Place_SidePresRES fill the
' side-pressure arrays that feed these sums, KAA scales each elevation step, and alpax adds a
' signed per-node term. The ratio is taken at node iAtEL, the node returned by
' WallDesign.Find_iAtEL for the active wall bottom. A later scan finds the first node where the
' resisting sum reaches the driving sum and reports its depth through iTAUSTAR. Text goes to fsLOG
' always, and to AR only when IsLogSummaryNeeded is set.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Returns iMin and writes the two sums at iAtEL to MTotReturn and MRESReturn. iTAUSTAR is set
    ''' only when iMin exceeds the GetDouble(8) value; otherwise it keeps the caller's value.
    ''' </summary>
    Public Function FS_Toe_MULTI_PAS_DISTRIBUTED(ByVal CurrentFS As Int32, ByRef Wall As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByVal FSMETHOD As Int32,
                                                 ByVal EQ As Integer, ByRef alpax() As Double, ByVal SF As Double, ByVal FSiTOECorr As Integer,
                                                 ByRef iTAUSTAR As Double, ByRef iEQ_Toe As Double, ByRef iKO_Toe As Double, ByRef IgnoreEQDir As Boolean, ByRef MTotReturn As Double, ByRef MRESReturn As Double,
                                                 ByRef fsLOG As String, ByRef TAB As String, ByRef IsLogSummaryNeeded As Boolean, ByRef AR As FormulaFormatting.FractionBuilder, ByRef B1n As Boolean,
                                                 ByRef TAUSTAR As Double, ByRef sm As WallAnalysis.RetainingWall, ByRef OMRC_Text As ProjectInfoHelper.ProjectInfo2) As Double

        Dim iMin As Double
        ' H1 is the pressure height passed to both placement calls: SF, or the smaller of SF and
        ' sm.ELpass when sm.UseElPass is set.
        Dim H1 As Double = SF
        If sm.UseElPass = True Then
            H1 = Math.Min(H1, sm.ELpass)
        End If

        Dim jj, kk As Int32
        ' VB sizes each array with upper bound NodeCount(), giving NodeCount()+1 zero-filled
        ' slots, so iAtEL must not exceed NodeCount(). Entries below the loop start stay zero and
        ' seed the recurrences.
        Dim M(Wall.NodeCount()) As Double
        Dim MA(Wall.NodeCount()) As Double
        Dim PRES(Wall.NodeCount()) As Double
        Dim EM(Wall.NodeCount()) As Double
        Dim EPRES(Wall.NodeCount()) As Double
        Dim MPAS(Wall.NodeCount()) As Double
        Dim EMPAS(Wall.NodeCount()) As Double
        Dim PA(Wall.NodeCount()) As Double

        Dim iAtEL As Int32
        Dim KAA As Double
        ' KAA is the GetDouble(9) constant divided by the wall inclination factor, so a different
        ' wall inclination rescales every summed step.
        KAA = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(sm)
        ' iAtEL is the last node of both sums and the node where the ratio is taken.
        iAtEL = WallDesign.Find_iAtEL(Wall, Stage.WallBottomActive)
        ' Each call appends a header with the CurrentFS index to fsLOG, so repeated calls
        ' accumulate in the same string.
        fsLOG += TextDecoder.Decode("", 61980) + TAB + TextDecoder.Decode("", 60235) + CStr(CurrentFS) + TextDecoder.Decode("", 61980)
        If IsLogSummaryNeeded Then
            AR.Add_SimpleText(TextDecoder.Decode("", 62120))
            AR.Add_SimpleText(TextDecoder.Decode("", 62417) + Stage.Name)
            AR.Add_SimpleEqual(TextDecoder.Decode("", 61507), TextDecoder.Decode("", 58140), CStr(Math.Round(Wall.Spacing, BinaryResources.GetInt(2))), OMRC_Text.Panel)
            ' The toe EQ value is reported only when it differs from the GetDouble(9) constant;
            ' the KO value below follows the same rule.
            If iEQ_Toe <> BinaryResources.GetDouble(9) Then
                AR.Add_SimpleEqual(TextDecoder.Decode("", 60917), TextDecoder.Decode("", 62583), CStr(Math.Round(iEQ_Toe, BinaryResources.GetInt(2))), "")
            End If
            If iKO_Toe <> BinaryResources.GetDouble(9) Then
                AR.Add_SimpleEqual(TextDecoder.Decode("", 60579), TextDecoder.Decode("", 61014), CStr(Math.Round(iKO_Toe, BinaryResources.GetInt(2))), "")
            End If
            ' The three notes are written only when IgnoreEQDir is set and iEQ_Toe equals the
            ' GetDouble(9) constant. The If(…,1,0) form turns that equality into an indicator that
            ' is compared with GetInt(1).
            If IgnoreEQDir And (If(iEQ_Toe = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1)) Then
                AR.Add_SimpleText(TextDecoder.Decode("", 59137))
                AR.Add_SimpleText(TextDecoder.Decode("", 59330))
                AR.Add_SimpleText(TextDecoder.Decode("", 61183))
            End If
        End If

        ' Both branches run the same loops. They differ only in the sixth argument to
        ' Place_SidePresRES: GetInt(0) here and -1 in the other branch.
        If FSMETHOD = -1 Then
            Place_SidePres(CurrentFS, Wall, MA, PRES, H1, FSMETHOD, FSMETHOD, iEQ_Toe, iKO_Toe, IgnoreEQDir, B1n)
            Place_SidePresRES(CurrentFS, Wall, EM, EPRES, H1, BinaryResources.GetInt(0), FSMETHOD, iEQ_Toe, iKO_Toe, IgnoreEQDir, B1n)
            For jj = BinaryResources.GetInt(1) To iAtEL
                MPAS(jj) = Math.Max(alpax(jj), BinaryResources.GetDouble(8))
                EMPAS(jj) = Math.Min(alpax(jj), BinaryResources.GetDouble(8))
            Next

            For jj = FSiTOECorr + BinaryResources.GetInt(0) To iAtEL
                ' Resisting sum: each node adds the sum of EPRES at this node and EM at the
                ' previous node, times KAA, times the elevation drop from the previous node,
                ' divided by the GetDouble(11) constant. It then adds the larger of alpax and the
                ' GetDouble(8) value. The step is positive when EL falls as the node index rises.
                M(jj) = M(jj - BinaryResources.GetInt(0)) + (EPRES(jj) + EM(jj - BinaryResources.GetInt(0))) * KAA * (Wall.RES.EL(jj - BinaryResources.GetInt(0)) - Wall.RES.EL(jj)) / BinaryResources.GetDouble(11) + Math.Max(alpax(jj), BinaryResources.GetDouble(8))
            Next
            For jj = FSiTOECorr + BinaryResources.GetInt(0) To iAtEL
                ' Driving sum: it uses PRES and MA in the same way, but adds the smaller of alpax
                ' and GetDouble(8). Each alpax value therefore feeds only one of the two sums.
                PA(jj) = PA(jj - BinaryResources.GetInt(0)) + (PRES(jj) + MA(jj - BinaryResources.GetInt(0))) * KAA * (Wall.RES.EL(jj - BinaryResources.GetInt(0)) - Wall.RES.EL(jj)) / BinaryResources.GetDouble(11) + Math.Min(alpax(jj), BinaryResources.GetDouble(8))
            Next
        Else
            Place_SidePres(CurrentFS, Wall, MA, PRES, H1, FSMETHOD, FSMETHOD, iEQ_Toe, iKO_Toe, IgnoreEQDir, B1n)
            Place_SidePresRES(CurrentFS, Wall, EM, EPRES, H1, -1, FSMETHOD, iEQ_Toe, iKO_Toe, IgnoreEQDir, B1n)
            For jj = BinaryResources.GetInt(1) To iAtEL
                MPAS(jj) = Math.Max(alpax(jj), BinaryResources.GetDouble(8))
                EMPAS(jj) = Math.Min(alpax(jj), BinaryResources.GetDouble(8))
            Next
            For jj = FSiTOECorr + BinaryResources.GetInt(0) To iAtEL
                M(jj) = M(jj - BinaryResources.GetInt(0)) + (EPRES(jj) + EM(jj - BinaryResources.GetInt(0))) * KAA * (Wall.RES.EL(jj - BinaryResources.GetInt(0)) - Wall.RES.EL(jj)) / BinaryResources.GetDouble(11) + Math.Max(alpax(jj), BinaryResources.GetDouble(8))
            Next
            For jj = FSiTOECorr + BinaryResources.GetInt(0) To iAtEL
                PA(jj) = PA(jj - BinaryResources.GetInt(0)) + (PRES(jj) + MA(jj - BinaryResources.GetInt(0))) * KAA * (Wall.RES.EL(jj - BinaryResources.GetInt(0)) - Wall.RES.EL(jj)) / BinaryResources.GetDouble(11) + Math.Min(alpax(jj), BinaryResources.GetDouble(8))
            Next
        End If

        Try
            ' Both outputs are reset first, so the branches below that leave them unset, or an
            ' exception, return the GetDouble(8) value.
            MTotReturn = BinaryResources.GetDouble(8)
            MRESReturn = BinaryResources.GetDouble(8)
            If PA(iAtEL) <> BinaryResources.GetDouble(8) Then
                ' For example, M(iAtEL)=120, TAUSTAR=30 and PA(iAtEL)=100 give
                ' iMin=(120+30)/100=1.5. TAUSTAR adds to the resisting side only.
                iMin = (M(iAtEL) + TAUSTAR) / PA(iAtEL)

                MTotReturn = PA(iAtEL)
                MRESReturn = M(iAtEL)

                ' The log gets the toe elevation, then the resisting sum, the driving sum and the
                ' ratio, each rounded to GetInt(2) places.
                fsLOG += TAB + TextDecoder.Decode("", 59997) + CStr(Math.Round(Wall.RES.EL(iAtEL), BinaryResources.GetInt(2))) + TextDecoder.Decode("", 61980)
                fsLOG += TAB + TextDecoder.Decode("", 61559) + CStr(Math.Round(MRESReturn, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59108) + CStr(Math.Round(MTotReturn, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 60196) + CStr(Math.Round(iMin, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 61980)

                If IsLogSummaryNeeded Then
                    ' The summary states the elevation range from node FSiTOECorr to node iAtEL.
                    AR.Add_SimpleEqual(TextDecoder.Decode("", 60568) + CStr(Math.Round(Wall.RES.EL(FSiTOECorr), BinaryResources.GetInt(2))) + OMRC_Text.Panel + TextDecoder.Decode("", 61038), TextDecoder.Decode("", 60953), CStr(Math.Round(Wall.RES.EL(iAtEL), BinaryResources.GetInt(2))), OMRC_Text.Panel)
                    ' When TAUSTAR differs from GetDouble(8), the summary lists M and TAUSTAR
                    ' separately and then their total. Otherwise it lists M alone.
                    If TAUSTAR <> BinaryResources.GetDouble(8) Then
                        AR.Add_SimpleEqual(TextDecoder.Decode("", 58457), TextDecoder.Decode("", 58034), CStr(Math.Round(MRESReturn, OMRC_Text.Style)), OMRC_Text.Panel)
                        AR.Add_SimpleEqual(TextDecoder.Decode("", 58457), TextDecoder.Decode("", 60088), CStr(Math.Round(TAUSTAR, OMRC_Text.Style)), OMRC_Text.Material + TextDecoder.Decode("", 58772))
                        AR.Add_TwoParameterAdd(TextDecoder.Decode("", 58457), TextDecoder.Decode("", 59016), TextDecoder.Decode("", 58457), TextDecoder.Decode("", 62949), TextDecoder.Decode("", 58457), TextDecoder.Decode("", 58034), CStr(Math.Round(M(iAtEL) + TAUSTAR, OMRC_Text.Style)), OMRC_Text.Material)
                    Else
                        AR.Add_SimpleEqual(TextDecoder.Decode("", 58457), TextDecoder.Decode("", 59016), CStr(Math.Round(MRESReturn, OMRC_Text.Style)), OMRC_Text.Panel)
                    End If
                    ' The fraction line shows the rounded resisting and driving sums with the
                    ' rounded ratio, so its figures match the fsLOG line above.
                    AR.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59707), TextDecoder.Decode("", 62741), TextDecoder.Decode("", 58457), TextDecoder.Decode("", 59016), "", TextDecoder.Decode("", 58457), TextDecoder.Decode("", 59546), "", CStr(Math.Round(iMin, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62120), Math.Round(MRESReturn, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(MTotReturn, BinaryResources.GetInt(2)))
                End If

            ElseIf PA(iAtEL) = BinaryResources.GetDouble(8) And (If(M(iAtEL) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Then

                ' Both sums at iAtEL equal GetDouble(8) here, so no division is made and iMin
                ' takes the GetDouble(86) constant. MTotReturn keeps its reset value.
                fsLOG += TAB + TextDecoder.Decode("", 60204) + CStr(Math.Round(Wall.RES.EL(iAtEL), BinaryResources.GetInt(2))) + TextDecoder.Decode("", 61980)
                fsLOG = fsLOG + TAB + TextDecoder.Decode("", 58404)
                iMin = BinaryResources.GetDouble(86)
                MRESReturn = M(iAtEL)
                If IsLogSummaryNeeded Then
                    AR.Add_SimpleEqual(TextDecoder.Decode("", 60568) + CStr(Math.Round(Wall.RES.EL(FSiTOECorr), BinaryResources.GetInt(2))) + OMRC_Text.Panel + TextDecoder.Decode("", 61038), TextDecoder.Decode("", 60953), CStr(Math.Round(Wall.RES.EL(iAtEL), BinaryResources.GetInt(2))), OMRC_Text.Panel)
                    If TAUSTAR <> BinaryResources.GetDouble(8) Then
                        AR.Add_SimpleEqual(TextDecoder.Decode("", 58457), TextDecoder.Decode("", 58034), CStr(Math.Round(MRESReturn, OMRC_Text.Style)), OMRC_Text.Panel)
                        AR.Add_SimpleEqual(TextDecoder.Decode("", 58457), TextDecoder.Decode("", 60088), CStr(Math.Round(TAUSTAR, OMRC_Text.Style)), OMRC_Text.Material + TextDecoder.Decode("", 58772))
                    Else
                        AR.Add_SimpleEqual(TextDecoder.Decode("", 58457), TextDecoder.Decode("", 59016), CStr(Math.Round(MRESReturn, OMRC_Text.Style)), OMRC_Text.Panel)
                    End If
                    AR.Add_SimpleEqual(TextDecoder.Decode("", 58457), TextDecoder.Decode("", 59546), CStr(Math.Round(MTotReturn, OMRC_Text.Style)), OMRC_Text.Panel)
                    AR.Add_SimpleEqual(TextDecoder.Decode("", 59543), TextDecoder.Decode("", 62741), TextDecoder.Decode("", 60556), TextDecoder.Decode("", 63423))
                End If

            Else

                ' Any other case, where PA(iAtEL) equals GetDouble(8) but M(iAtEL) does not, also
                ' sets iMin to GetDouble(86). Both outputs keep their reset values.
                iMin = BinaryResources.GetDouble(86)
                If IsLogSummaryNeeded Then
                    AR.Add_SimpleEqual(TextDecoder.Decode("", 59543), TextDecoder.Decode("", 62741), TextDecoder.Decode("", 60556), TextDecoder.Decode("", 60009))
                End If
            End If

        Catch ex As Exception

        End Try

        ' If the Try block throws before iMin is set, iMin keeps VB's default of 0, and this test
        ' decides whether the scan runs at all.
        If iMin > BinaryResources.GetDouble(8) Then
            ' The scan starts at Wall.RES.bb(CurrentFS), not at FSiTOECorr, so any nodes before
            ' the sums begin hold zeros in both arrays and meet M(kk) >= PA(kk).
            For kk = Wall.RES.bb(CurrentFS) To iAtEL
                If M(kk) >= PA(kk) Then
                    ' iTAUSTAR is the elevation drop from the scan start to the first node with M
                    ' at least PA, scaled by KAA. For example, KAA=2 with elevations 10 and 7
                    ' gives 6.
                    iTAUSTAR = KAA * (Wall.RES.EL(Wall.RES.bb(CurrentFS)) - Wall.RES.EL(kk))
                    If IsLogSummaryNeeded Then
                        AR.Add_SimpleEqual(TextDecoder.Decode("", 57528), TextDecoder.Decode("", 58419), CStr(Math.Round(iTAUSTAR, BinaryResources.GetInt(2))), OMRC_Text.Panel + TextDecoder.Decode("", 61665))
                        AR.Add_SimpleEqual(TextDecoder.Decode("", 63073), TextDecoder.Decode("", 58419), CStr(Math.Round(Wall.RES.EL(kk), BinaryResources.GetInt(2))), OMRC_Text.Panel)
                        AR.Add_SimpleEqual(TextDecoder.Decode("", 58891), TextDecoder.Decode("", 63266), CStr(Math.Round(M(kk), OMRC_Text.Style)), OMRC_Text.Material)
                        AR.Add_SimpleEqual(TextDecoder.Decode("", 61289), TextDecoder.Decode("", 60342), CStr(Math.Round(PA(kk), OMRC_Text.Style)), OMRC_Text.Material)
                    End If
                    ' The first matching node ends the function, so later nodes are never checked.
                    Return iMin
                End If
            Next
            ' No node reached M >= PA, so iTAUSTAR is cleared to GetDouble(8).
            iTAUSTAR = BinaryResources.GetDouble(8)
        End If

        Return iMin
    End Function

End Module
