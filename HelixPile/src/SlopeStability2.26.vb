Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Runs the slope-stability check for stage i of objA. It first creates List1 with one
        ''' SoilLayer2 per sleeve of aNewSoilMaterial, each filled through that sleeve's CopyTo. It
        ''' then picks the search settings V, finds the driving side and may load a user soil code
        ''' into C. Finally it hands everything to a new SlopeAnalysis B, whose output goes to the
        ''' stage's new SoilProfileData. Any exception thrown in that block is not rethrown; it only
        ''' sets the stage's co field. When ShowHeader is off, it shows a message box instead of
        ''' analysing and then returns.
        ''' </summary>
        Public Sub CalculateForOneStage(ByRef i As Integer, ByRef objA As SummaryTableBuilder.DesignSection, ByRef Tbx As TextBox, ByRef FormMainNew As HelixPile.FormMainNew, ByRef xSlopeSoilProperties As FileUtilities.LogFile, ByRef ReverseX As Boolean, ByRef aNewSoilMaterial As CountryLookup.ProjectModel)
            Dim B As New SlopeAnalysis 'initializing slope-stability analysis
            Dim boo1 As Boolean = BinaryResources.GetInt(1)
            Dim id = BinaryResources.GetInt(1)
            ' C is created from id and reset before use. It must exist before DrivingSide reads it
            ' and before Return_TempUserCode may change it for this stage.
            Dim C = New SoilCodeDefaults.SoilCodeSet(id)
            SoilCodeDefaults.Reset_SoilCode(C)
            Dim List1 As New List(Of EarthPressure.SoilLayer2)
            Dim stageIndex As Integer
            Dim j As Integer, ih As Integer
            ' This value is overwritten at the V selection below before boo1 is ever read, so only
            ' V.UseCustomSoilCode reaches AnalyzeSlopeStability.
            boo1 = objA.Supports(BinaryResources.GetInt(1)).UseCustomSoilCode
            If objA.Walls(BinaryResources.GetInt(1)).Stages(i).g Then 'start slope analysis
                If UnitConversions.ShowHeader Then
                    ' The upper bound comes from the sleeve count, so List1 gets exactly one new
                    ' layer per sleeve entry. The layers are filled in the same order as the
                    ' sleeves, and list position matches sleeve position.
                    For iht = BinaryResources.GetInt(1) To CInt(aNewSoilMaterial.Sleeves.Count - BinaryResources.GetInt(0))
                        List1.Add(New EarthPressure.SoilLayer2(BinaryResources.GetInt(1)))
                        aNewSoilMaterial.Sleeves(iht).CopyTo(List1(iht), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                    Next
                    stageIndex = i
                    If objA.Walls(BinaryResources.GetInt(1)).Stages(i).g Then
                        ' Idx1 is the anchorage tied to stage i. When it is below the threshold,
                        ' no stage-specific anchorage settings are used and the section-wide
                        ' Supports settings apply instead.
                        Dim Idx1 = StageOperations.StageSetting.GetObjectIndexFromStageNumber(objA.Anchorages, i)
                        Dim V As SlopeSearchSettings
                        If Idx1 < BinaryResources.GetInt(1) Then
                            V = objA.Supports(BinaryResources.GetInt(1))
                        Else
                            V = objA.Anchorages(Idx1).Search
                        End If
                        boo1 = V.UseCustomSoilCode
                        If UnitConversions.ShowHeader Then 'driving side conversion
                            ' DR_Side is stored on Me, not on B. The analysis at the end of the
                            ' Try block receives it as an argument, so it must be settled before
                            ' that call.
                            Me.DR_Side = SoilSpringSetup.DrivingSide(stageIndex, objA.Walls(BinaryResources.GetInt(1)).Settings, objA.Walls(BinaryResources.GetInt(1)).Stages(i), objA.Walls(BinaryResources.GetInt(1)).Stages(i), objA.Water(BinaryResources.GetInt(1), i), aNewSoilMaterial.Borings(objA.BoringIndex), objA.ProjectInfo.UnitSystem, List1, C, objA, BinaryResources.GetInt(1), objA.UseCustomLineMode, objA.Walls(BinaryResources.GetInt(1)).MyWall, aNewSoilMaterial)
                            Try
                                'making sure Driving-side (i.e. the critical side)
                                If Me.DR_Side = BinaryResources.GetInt(1) And objA.UseRightWall Then
                                    ' When the first result equals the given side value and a
                                    ' right wall is in use, the side is worked out again from the
                                    ' other wall's settings, stage, water and MyWall data. The
                                    ' second result replaces the first.
                                    Me.DR_Side = SoilSpringSetup.DrivingSide(stageIndex, objA.Walls(BinaryResources.GetInt(0)).Settings, objA.Walls(BinaryResources.GetInt(0)).Stages(i), objA.Walls(BinaryResources.GetInt(0)).Stages(i), objA.Water(BinaryResources.GetInt(0), i), aNewSoilMaterial.Borings(objA.BoringIndex), objA.ProjectInfo.UnitSystem, List1, C, objA, BinaryResources.GetInt(0), objA.UseCustomLineMode, objA.Walls(BinaryResources.GetInt(0)).MyWall, aNewSoilMaterial)
                                End If
                                'end of making sure Driving-side (i.e. the critical side)
                                objA.Walls(BinaryResources.GetInt(1)).Stages(i).SoilProfileData = New SlopeAnalysis
                                ' The stage gets a fresh SoilProfileData object and a suggested
                                ' minimum FS before analysis starts. This object is later passed
                                ' to AnalyzeSlopeStability as its output target.
                                objA.Walls(BinaryResources.GetInt(1)).Stages(i).FSslopeMinSuggested = BinaryResources.GetDouble(3)
                                ' Multiple-code settings are read from a fixed stage, not from
                                ' stage i. Only the first entry flagged in Mult_Codes is applied:
                                ' its CodeIndex drives Return_TempUserCode on C, and Exit For
                                ' stops the search.
                                If objA.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then
                                    j = BinaryResources.GetInt(1)
                                    For ih = BinaryResources.GetInt(1) To CInt(objA.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode.Count - BinaryResources.GetInt(0))
                                        If objA.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).Mult_Codes(ih) = True Then
                                            j = objA.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode(ih).CodeIndex
                                            objA.Return_TempUserCode(i, j, C)
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' This call gets stage i's SurfaceBoundaries and the
                                ' SoilProfileData created above. It also gets V, boo1 and the
                                ' final C and DR_Side, so every step before it in this block feeds
                                ' it.
                                B.AnalyzeSlopeStability(i, objA, C, DR_Side, aNewSoilMaterial.Borings(objA.BoringIndex), List1, V, BinaryResources.GetInt(1), objA.Walls(BinaryResources.GetInt(1)).Stages(i).SurfaceBoundaries, objA.Walls(BinaryResources.GetInt(1)).Stages(i).SoilProfileData, Tbx, BinaryResources.GetInt(1), objA.UseCustomLineMode, boo1, FormMainNew, xSlopeSoilProperties, ReverseX, aNewSoilMaterial)
                            Catch ex As Exception
                                ' Any failure in the driving-side or analysis steps ends up here.
                                ' The exception is dropped after co is set, so callers must check
                                ' co to notice it.
                                objA.Walls(BinaryResources.GetInt(1)).Stages(i).co = BinaryResources.GetInt(1)
                            End Try
                        Else
                            ' StageCount chooses which of two decoded messages is shown. Exit Sub
                            ' then leaves without running any analysis for this stage.
                            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                                MsgBox(TextDecoder.Decode("", 62632), BinaryResources.GetInt(1), UnitConversions.AppTitle & TextDecoder.Decode("", 59757))
                            Else
                                MsgBox(TextDecoder.Decode("", 61036), BinaryResources.GetInt(1), UnitConversions.AppTitle & TextDecoder.Decode("", 59352))
                            End If
                            Exit Sub
                        End If
                    End If
                Else
                    ' Same pair of messages as the inner branch, used when ShowHeader is off at
                    ' the outer level. The method then falls through to its end.
                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                        MsgBox(TextDecoder.Decode("", 62632), BinaryResources.GetInt(1), UnitConversions.AppTitle & TextDecoder.Decode("", 59757))
                    Else
                        MsgBox(TextDecoder.Decode("", 61036), BinaryResources.GetInt(1), UnitConversions.AppTitle & TextDecoder.Decode("", 59352))
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Chooses between the two Morgenstern-Price solvers with identical argument lists. If any
        ''' slice has the given Iteration value and a Phase at or above the threshold, the base
        ''' solver runs; otherwise the Hoek-Brown variant runs.
        ''' </summary>
        Public Sub Slope_MorgensternPrice(ByRef i As Integer, ByRef objA As SummaryTableBuilder.DesignSection, ByRef C5 As SlopeAnalysis, ByRef obA As SlopeSearchSettings, ByRef xBoring As BoringHelpers.Boring, ByRef K As Integer, ByRef my As SlipPoint, ByRef BPI As Double, ByRef BAI As Double, ByRef ULsw As Integer, ByRef List1 As List(Of EarthPressure.SoilLayer2), ByRef C As SoilCodeDefaults.SoilCodeSet, ByRef ReverseX As Boolean)
            Dim stabrx As Boolean = BinaryResources.GetInt(0)
            ' The scan stops at the first matching slice, so one match is enough to choose the
            ' base solver.
            For counter = BinaryResources.GetInt(1) To C5.Slices.GetUpperBound(BinaryResources.GetInt(1))
                If C5.Slices(counter).Iteration = BinaryResources.GetInt(16) Then
                    If C5.Slices(counter).Phase >= BinaryResources.GetInt(0) Then
                        stabrx = BinaryResources.GetInt(1)
                        Exit For
                    End If
                End If
            Next
            If stabrx Then
                Slope_MorgensternPrice_Base(i, objA, C5, obA, xBoring, K, my, BPI, BAI, ULsw, List1, C, ReverseX)
            Else
                Slope_MorgensternPrice_withHoekBrown(i, objA, C5, obA, xBoring, K, my, BPI, BAI, ULsw, List1, C, ReverseX)
            End If
        End Sub
        ''' <summary>
        ''' Iterative Morgenstern-Price solution that alternates between the factor of safety and
        ''' the interslice scaling factor lambda. Each pass does the following: updates slice
        ''' PhiTerm values; raises FS above the minimum from MP_FsMIN; computes the Heel transfer
        ''' factors; evaluates FS by equation 6 twice; rebuilds interslice forces; and derives a new
        ''' lambda. C5's result fields are written only when convergence is reached and
        ''' MP_CalculateN_Tbase clears SolutionExists. If the loop ends any other way, they stay
        ''' unchanged.
        ''' </summary>
        Public Sub Slope_MorgensternPrice_Base(ByRef i As Integer, ByRef objA As SummaryTableBuilder.DesignSection, ByRef C5 As SlopeAnalysis, ByRef obA As SlopeSearchSettings, ByRef xBoring As BoringHelpers.Boring, ByRef K As Integer, ByRef my As SlipPoint, ByRef BPI As Double, ByRef BAI As Double, ByRef ULsw As Integer, ByRef List1 As List(Of EarthPressure.SoilLayer2), ByRef C As SoilCodeDefaults.SoilCodeSet, ByRef ReverseX As Boolean)
            Dim n As Integer
            Dim FS_New As Double
            Dim FS As Double = obA.MP_FSinitial
            Dim FSO As Double = BinaryResources.GetDouble(9)
            Dim Lamda_NEW As Double
            Dim TOL1 As Double = BinaryResources.GetDouble(237)
            Dim TOL2 = BinaryResources.GetDouble(426)
            ' trg is the last slice index. The M1 and M2 work arrays are sized to it and passed to
            ' MP_CalculateN_Tbase.
            Dim trg = CInt(C5.Slices.GetUpperBound(BinaryResources.GetInt(1)))
            Dim M1(trg) As Double
            Dim M2(trg) As Double
            Dim SolutionExists As Boolean = BinaryResources.GetInt(1)
            Dim EXPm = obA.MP_mEXP
            Dim EXPV = obA.MP_vEXP
            Dim Lamda_OLD_0 As Double = obA.MP_LamdaZero
            ' The left x of the first slice and the right x of the last slice bound the slip
            ' surface. MP_SetFiX gets them in swapped order when K is above the threshold,
            ' matching the reversed slice walk used by the PSI, Ei and equation-6 routines.
            Dim PHI_i_1 = C5.Slices(BinaryResources.GetInt(1)).LeftX
            Dim PHI_i = C5.Slices(trg).RightX
            Dim kOdR = C.Cases(BinaryResources.GetInt(1)).F_LV
            Dim PHRi(trg) As Double
            Dim HRi(trg) As Double
            Dim FR_s1(trg) As Double
            Dim CosB(trg) As Double
            Dim TanB(trg) As Double
            Dim deltaFs, FS1 As Double
            Dim iterCount As Integer

            ' Every slice gets SetSumFy and MP_SetRiTi before any PhiTerm is computed. With
            ' ReverseX, MP_SetFiX is skipped and CoefficientLeft and Bulge are set directly to a
            ' fixed value.
            For p1 = BinaryResources.GetInt(1) To trg
                CosB(p1) = Math.Cos(C5.Slices(p1).BaseAngle)
                TanB(p1) = Math.Sin(C5.Slices(p1).BaseAngle)
                C5.Slices(p1).SetSumFy()
                C5.Slices(p1).MP_SetRiTi()
                If Not ReverseX Then
                    If K <= BinaryResources.GetInt(1) Then
                        C5.Slices(p1).MP_SetFiX(EXPm, EXPV, PHI_i_1, PHI_i)
                    Else
                        C5.Slices(p1).MP_SetFiX(EXPm, EXPV, PHI_i, PHI_i_1)

                    End If
                Else

                    C5.Slices(p1).CoefficientLeft = BinaryResources.GetDouble(9)
                    C5.Slices(p1).Bulge = BinaryResources.GetDouble(9)
                End If
            Next
            deltaFs = BinaryResources.GetDouble(69)
            FS1 = BinaryResources.GetDouble(9)
            iterCount = BinaryResources.GetInt(0)
            ' Initial admissibility step. For example, with a starting FS of 1.0 and FS1 of 1.2,
            ' FS becomes 1.2 plus deltaFs. The Math.Max on the next lines then leaves it
            ' unchanged, because FS already exceeds FS1.
            MP_SetSlicePHI(C5, Lamda_OLD_0, FS)
            FS1 = MP_FsMIN(C5, Lamda_OLD_0)
            If FS < FS1 Then FS = FS1 + BinaryResources.GetDouble(69)
            FS = Math.Max(FS1, FS)

            ' At most obA.nIter passes are made. Leaving through the loop end means no result was
            ' stored on C5.
            For n = BinaryResources.GetInt(1) To obA.nIter 'start each iteration
                iterCount += BinaryResources.GetInt(0)
                MP_SetSlicePHI(C5, Lamda_OLD_0, FS)
                FS1 = MP_FsMIN(C5, Lamda_OLD_0)
                ' The push above the minimum grows with deltaFs times iterCount, so repeated
                ' out-of-range trials move further above FS1.
                If FS < FS1 Then
                    FS = FS1 + deltaFs * iterCount
                End If
                ' Heel factors depend on the trial FS, so they must be recomputed from the updated
                ' PhiTerm values before equation 6 is evaluated.
                MP_SetSlicePSI(C5, Lamda_OLD_0, FS, K)
                FSO = MP_FSequation6(C5, K)

                If FSO < FS1 Then FSO = FS1 + deltaFs * iterCount
                ' A second half-step: PhiTerm, the minimum FS and Heel are rebuilt with the new
                ' FSO, and equation 6 is evaluated again. This keeps the trial value and the slice
                ' terms consistent.
                MP_SetSlicePHI(C5, Lamda_OLD_0, FSO) 'FS Should be viable
                FS1 = MP_FsMIN(C5, Lamda_OLD_0)
                If FSO < FS1 Then
                    FSO = FS1 + deltaFs * iterCount
                End If
                MP_SetSlicePSI(C5, Lamda_OLD_0, FSO, K)
                FSO = MP_FSequation6(C5, K)
                If FSO < FS1 Then
                    FSO = FS1 + deltaFs * iterCount
                End If
                'Getting ready for the next step
                MP_CalculateEI(C5, FSO, K)
                ' MP_CalculateEI must run first, because the new lambda is computed from the
                ' interslice forces it stores on the slices.
                Lamda_NEW = MP_Lamda_EQ10(C5, K)

                ' Convergence needs both conditions: the lambda change is within TOL2, and FSO
                ' lies in a band around the previous FS that is widened or narrowed by
                ' obA.Tolerance.
                If Math.Abs(Lamda_OLD_0 - Lamda_NEW) <= TOL2 And n >= BinaryResources.GetInt(0) Then
                    If FSO >= FS * (BinaryResources.GetDouble(9) - obA.Tolerance) And FSO <= FS * (BinaryResources.GetDouble(9) + obA.Tolerance) Then
                        SolutionExists = BinaryResources.GetInt(1)
                        ' MP_CalculateN_Tbase may clear SolutionExists and supplies FS_New. If
                        ' SolutionExists stays True, iteration goes on with FS_New, or ends once
                        ' iterCount passes nIter. If it is False, the result is finalised below.
                        MP_CalculateN_Tbase(C5, K, Lamda_NEW, FSO, TOL1, M1, M2, SolutionExists, FS_New)
                        If SolutionExists = True Then
                            If iterCount > obA.nIter Then
                                If WallDesign.SuppressMessages Then
                                    Exit For
                                Else
                                    MsgBox(TextDecoder.Decode("", 59559), BinaryResources.GetInt(1), TextDecoder.Decode("", 63239))
                                    Exit Sub
                                End If
                            Else
                                FSO = FS_New
                            End If
                        Else
                            ' The nail-shear option rescales FSO using the per-slice driving and
                            ' resisting sums before it is stored. FactorOfSafety and TotalWeight
                            ' both receive the same final value.
                            If obA.UseAvailableNailShearMethod Then
                                FSO = ReturnFSforavailableNailShearMethod(C5, FSO)
                            End If
                            C5.FactorOfSafety = FSO
                            C5.HasResult = BinaryResources.GetInt(0)
                            C5.TotalWeight = FSO
                            Exit Sub
                        End If
                    End If
                End If
                ' Both lambda and FS carry over to the next pass, so each trial starts from the
                ' previous pass's output.
                Lamda_OLD_0 = Lamda_NEW
                FS = FSO
            Next
        End Sub
        ''' <summary>
        ''' Same iteration as Slope_MorgensternPrice_Base with three differences. First, a second
        ''' cap on iterCount. Second, the normal and base force step is chosen by obA.HoekBrownMode.
        ''' Third, when that step reports an unfavorable result, all slices rerun MP_SetRiTi and the
        ''' solver jumps back to ReStart1.
        ''' </summary>
        Public Sub Slope_MorgensternPrice_withHoekBrown(ByRef i As Integer, ByRef objA As SummaryTableBuilder.DesignSection, ByRef C5 As SlopeAnalysis, ByRef obA As SlopeSearchSettings, ByRef xBoring As BoringHelpers.Boring, ByRef K As Integer, ByRef my As SlipPoint, ByRef BPI As Double, ByRef BAI As Double, ByRef ULsw As Integer, ByRef List1 As List(Of EarthPressure.SoilLayer2), ByRef C As SoilCodeDefaults.SoilCodeSet, ByRef ReverseX As Boolean)
            Dim n As Integer
            Dim FS_New As Double
            Dim FS As Double = obA.MP_FSinitial
            Dim FSO As Double = BinaryResources.GetDouble(9)
            Dim Lamda_NEW As Double
            Dim TOL1 As Double = BinaryResources.GetDouble(237)
            Dim TOL2 = BinaryResources.GetDouble(426)
            Dim trg = CInt(C5.Slices.GetUpperBound(BinaryResources.GetInt(1)))
            Dim M1(trg) As Double
            Dim M2(trg) As Double
            Dim SolutionExists As Boolean = BinaryResources.GetInt(1)
            Dim EXPm = obA.MP_mEXP
            Dim EXPV = obA.MP_vEXP
            Dim Lamda_OLD_0 As Double = obA.MP_LamdaZero
            Dim PHI_i_1 = C5.Slices(BinaryResources.GetInt(1)).LeftX
            Dim PHI_i = C5.Slices(trg).RightX
            Dim kOdR = C.Cases(BinaryResources.GetInt(1)).F_LV
            Dim PHRi(trg) As Double
            Dim HRi(trg) As Double
            Dim FR_s1(trg) As Double
            Dim CosB(trg) As Double
            Dim TanB(trg) As Double
            Dim deltaFs, FS1 As Double
            Dim iterCount As Integer

            For p1 = BinaryResources.GetInt(1) To trg
                CosB(p1) = Math.Cos(C5.Slices(p1).BaseAngle)
                TanB(p1) = Math.Sin(C5.Slices(p1).BaseAngle)
                C5.Slices(p1).SetSumFy()
                C5.Slices(p1).MP_SetRiTi()
                If Not ReverseX Then
                    If K <= BinaryResources.GetInt(1) Then
                        C5.Slices(p1).MP_SetFiX(EXPm, EXPV, PHI_i_1, PHI_i)
                    Else
                        C5.Slices(p1).MP_SetFiX(EXPm, EXPV, PHI_i, PHI_i_1)

                    End If
                Else

                    C5.Slices(p1).CoefficientLeft = BinaryResources.GetDouble(9)
                    C5.Slices(p1).Bulge = BinaryResources.GetDouble(9)
                End If
            Next
            deltaFs = BinaryResources.GetDouble(69)
            FS1 = BinaryResources.GetDouble(9)
            iterCount = BinaryResources.GetInt(0)
            ' Lambda is set to the configured starting value once before the label. A jump back to
            ' ReStart1 therefore keeps the lambda and FS reached so far rather than starting over.
            Lamda_OLD_0 = obA.MP_LamdaZero
' Restart point. iterCount is not reset here, so the cap test and the deltaFs scaling see the
' count accumulated before the jump.
ReStart1:
            MP_SetSlicePHI(C5, Lamda_OLD_0, FS)
            FS1 = MP_FsMIN(C5, Lamda_OLD_0)
            If FS < FS1 Then FS = FS1 + BinaryResources.GetDouble(69)
            FS = Math.Max(FS1, FS)

            For n = BinaryResources.GetInt(1) To obA.nIter 'start each iteration
                iterCount += BinaryResources.GetInt(0)
                ' An extra limit, separate from obA.nIter. n restarts with each jump to ReStart1,
                ' but iterCount does not.
                If iterCount > BinaryResources.GetInt(1381) Then
                    Exit For
                End If
                MP_SetSlicePHI(C5, Lamda_OLD_0, FS)
                FS1 = MP_FsMIN(C5, Lamda_OLD_0)
                If FS < FS1 Then
                    FS = FS1 + deltaFs * iterCount
                End If
                MP_SetSlicePSI(C5, Lamda_OLD_0, FS, K)
                FSO = MP_FSequation6(C5, K)

                If FSO < FS1 Then FSO = FS1 + deltaFs * iterCount
                MP_SetSlicePHI(C5, Lamda_OLD_0, FSO) 'FS Should be viable
                FS1 = MP_FsMIN(C5, Lamda_OLD_0)
                If FSO < FS1 Then
                    FSO = FS1 + deltaFs * iterCount
                End If
                MP_SetSlicePSI(C5, Lamda_OLD_0, FSO, K)
                FSO = MP_FSequation6(C5, K)
                If FSO < FS1 Then
                    FSO = FS1 + deltaFs * iterCount
                End If
                'Getting ready for the next step
                MP_CalculateEI(C5, FSO, K)
                Lamda_NEW = MP_Lamda_EQ10(C5, K)

                If Math.Abs(Lamda_OLD_0 - Lamda_NEW) <= TOL2 And n >= BinaryResources.GetInt(0) Then
                    If FSO >= FS * (BinaryResources.GetDouble(9) - obA.Tolerance) And FSO <= FS * (BinaryResources.GetDouble(9) + obA.Tolerance) Then
                        SolutionExists = BinaryResources.GetInt(1)
                        Dim ResultFavorable As Boolean
                        ' HoekBrownMode picks between the full Hoek-Brown routine and the
                        ' shear-only routine. Both use the same arguments and return whether the
                        ' result is favorable.
                        Select Case obA.HoekBrownMode
                            Case 0
                                ResultFavorable = MP_CalculateN_Tbase_HoekBrown(C5, K, Lamda_NEW, FSO, TOL1, M1, M2, SolutionExists, FS_New)
                            Case BinaryResources.GetInt(0)
                                ResultFavorable = MP_CalculateN_Tbase_HoekBrownSHEARONLY(C5, K, Lamda_NEW, FSO, TOL1, M1, M2, SolutionExists, FS_New)
                        End Select

                        ' An unfavorable result leads to MP_SetRiTi being recomputed for every
                        ' slice before the iteration restarts from the current FS and lambda.
                        If ResultFavorable = False Then
                            For Each SingleSlice In C5.Slices
                                SingleSlice.MP_SetRiTi()
                            Next
                            GoTo ReStart1
                        End If


                        ' From here on the handling is the same as the base solver: accept FS_New
                        ' and continue, stop once iterCount exceeds nIter, or store the final FS
                        ' on C5.
                        If SolutionExists = True Then
                            If iterCount > obA.nIter Then
                                If WallDesign.SuppressMessages Then
                                    Exit For
                                Else
                                    MsgBox(TextDecoder.Decode("", 62465), BinaryResources.GetInt(1), TextDecoder.Decode("", 60276))
                                    Exit Sub
                                End If
                            Else
                                FSO = FS_New
                            End If
                        Else
                            If obA.UseAvailableNailShearMethod Then
                                FSO = ReturnFSforavailableNailShearMethod(C5, FSO)
                            End If
                            C5.FactorOfSafety = FSO
                            C5.HasResult = BinaryResources.GetInt(0)
                            C5.TotalWeight = FSO
                            Exit Sub
                        End If
                    End If
                End If
                Lamda_OLD_0 = Lamda_NEW
                FS = FSO
            Next
        End Sub
        ''' <summary>
        ''' Adds the nail resistance to the factor of safety, in proportion to the driving force.
        ''' The EffectiveForce values are summed as driving and the Dp values as resistance, and the
        ''' result is FS plus resistance divided by driving. Example: driving 200, resistance 50 and
        ''' FS 1.3 give (260 + 50) / 200 = 1.55. A zero driving sum makes the Double division return
        ''' infinity or NaN.
        ''' </summary>
        Public Function ReturnFSforavailableNailShearMethod(ByRef C5 As SlopeAnalysis, ByRef FSnew As Double) As Double
            Dim ActiveDriving As Double
            Dim ActiveResistance As Double
            For NailActives = BinaryResources.GetInt(1) To C5.Slices.GetUpperBound(BinaryResources.GetInt(1))
                ActiveDriving += C5.Slices(NailActives).EffectiveForce
                ActiveResistance += C5.Slices(NailActives).Dp
            Next
            Return (ActiveDriving * FSnew + ActiveResistance) / ActiveDriving
        End Function
        ''' <summary>
        ''' Computes each slice's PhiTerm for the given lambda and FS. Values under the threshold
        ''' are replaced by a fixed value, because PhiTerm is the divisor in MP_Ei_Equation4 and
        ''' MP_CalculateEI.
        ''' </summary>
        Public Sub MP_SetSlicePHI(ByRef C5 As SlopeAnalysis, ByRef LamdaM As Double, ByRef FS As Double)
            For p3 = BinaryResources.GetInt(1) To C5.Slices.GetUpperBound(BinaryResources.GetInt(1))
                C5.Slices(p3).MP_SetPHI(LamdaM, FS)
                If C5.Slices(p3).PhiTerm < BinaryResources.GetDouble(8) Then
                    C5.Slices(p3).PhiTerm = BinaryResources.GetDouble(480)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Sets the Heel transfer factor slice by slice for the given lambda and FS. When UL is at
        ''' or below the threshold, the walk goes up through the slices. Otherwise it goes down with
        ''' Step -1. Each Heel comes from MP_SetPSIminus1 on slice p4, using the PhiTerm of the
        ''' neighbouring slice whose Heel is being set.
        ''' </summary>
        Public Sub MP_SetSlicePSI(ByRef C5 As SlopeAnalysis, ByRef LamdaM As Double, ByRef FS As Double, ByRef UL As Integer)
            Dim p4, UB As Integer
            UB = C5.Slices.GetUpperBound(BinaryResources.GetInt(1))
            Dim PSI_Old(UB) As Double
            If UL <= BinaryResources.GetInt(1) Then
                For p4 = BinaryResources.GetInt(0) To UB
                    C5.Slices(p4 - BinaryResources.GetInt(0)).Heel = C5.Slices(p4).MP_SetPSIminus1(LamdaM, FS, C5.Slices(p4 - BinaryResources.GetInt(0)).PhiTerm)
                    PSI_Old(CInt(p4 - BinaryResources.GetInt(0))) = C5.Slices(p4).Heel
                Next
            Else
                For p4 = CInt(UB - BinaryResources.GetInt(0)) To BinaryResources.GetInt(1) Step -1
                    C5.Slices(p4 + BinaryResources.GetInt(0)).Heel = C5.Slices(p4).MP_SetPSIminus1(LamdaM, FS, C5.Slices(p4 + BinaryResources.GetInt(0)).PhiTerm)
                    PSI_Old(CInt(p4 + BinaryResources.GetInt(0))) = C5.Slices(p4).Heel
                Next
            End If
        End Sub
        ''' <summary>
        ''' Returns the slice where the interslice-force sums start. The forward direction checks
        ''' BottomShift starting from the first slice. The reverse direction checks ExtraLoadX
        ''' starting from the last slice. If the end slice's value equals the threshold, the first
        ''' slice in walking order with a larger value is taken. If none is found, the end index is
        ''' returned.
        ''' </summary>
        Public Function MP_StartNonZeroEi(ByRef C5 As SlopeAnalysis, ByRef UL As Integer) As Integer
            Dim K1, k2 As Integer
            Dim UB = C5.Slices.GetUpperBound(BinaryResources.GetInt(1))
            If UL <= BinaryResources.GetInt(1) Then
                K1 = BinaryResources.GetInt(1)
                If C5.Slices(K1).BottomShift = BinaryResources.GetDouble(8) Then
                    For k2 = BinaryResources.GetInt(0) To CInt(UB - BinaryResources.GetInt(0))
                        If C5.Slices(k2).BottomShift > BinaryResources.GetDouble(8) Then
                            K1 = k2
                            Exit For
                        End If
                    Next
                End If
            Else
                K1 = CInt(UB)
                If C5.Slices(K1).ExtraLoadX = BinaryResources.GetDouble(8) Then
                    For k2 = CInt(UB) To BinaryResources.GetInt(0) Step -1
                        If C5.Slices(k2).ExtraLoadX > BinaryResources.GetDouble(8) Then
                            K1 = k2
                            Exit For
                        End If
                    Next
                End If
            End If
            Return K1
        End Function

        ''' <summary>
        ''' Factor of safety from equation 6. Each Base (numerator sum) and Crest (denominator sum)
        ''' from Ibar to DNLimit is weighted by the product of the Heel values from that slice to
        ''' DNLimit. The end slice K1 is added once, unweighted. Example: two slices with Heel 0.9
        ''' and 0.8, Base 10 and 20, Crest 8 and 12, plus K1 with Base 30 and Crest 25. The Base
        ''' side gives 10×0.72 + 20×0.8 + 30 = 53.2. The Crest side gives 5.76 + 9.6 + 25 = 40.36.
        ''' FS = 53.2 / 40.36 ≈ 1.318.
        ''' </summary>
        Public Function MP_FSequation6(ByRef C5 As SlopeAnalysis, ByRef UL As Integer) As Double

            Dim DEN As Double
            Dim NUM, NUMPRODUCT, DENPRODUCT As Double

            Dim i4, Ibar, K1, K2, DNLimit As Integer

            Dim UB = C5.Slices.GetUpperBound(BinaryResources.GetInt(1))

            If UL <= BinaryResources.GetInt(1) Then
                Ibar = BinaryResources.GetInt(1)
                K2 = BinaryResources.GetInt(0)
                DNLimit = CInt(UB - BinaryResources.GetInt(0))
                K1 = UB
                ' The Ibar assigned just above is replaced by the first slice with a nonzero
                ' interslice force. The sums therefore skip leading slices whose force is at the
                ' threshold.
                Ibar = MP_StartNonZeroEi(C5, UL)
            Else
                Ibar = UB
                K2 = -1
                DNLimit = BinaryResources.GetInt(0)
                K1 = BinaryResources.GetInt(1)
                Ibar = MP_StartNonZeroEi(C5, UL)
            End If

            ' K2 sets the walking direction, with Step -1 in the reverse case. If Ibar already
            ' lies past DNLimit in that direction, both sums stay zero and FS becomes Base over
            ' Crest of slice K1.
            For i4 = Ibar To DNLimit Step K2
                DENPRODUCT = BinaryResources.GetDouble(9)
                For K7 = i4 To DNLimit Step K2
                    DENPRODUCT = DENPRODUCT * C5.Slices(K7).Heel
                Next
                DEN += C5.Slices(i4).Base * DENPRODUCT

            Next

            For i4 = Ibar To DNLimit Step K2
                NUMPRODUCT = BinaryResources.GetDouble(9)
                For K7 = i4 To DNLimit Step K2
                    NUMPRODUCT = NUMPRODUCT * C5.Slices(K7).Heel
                Next
                NUM += C5.Slices(i4).Crest * NUMPRODUCT
            Next
            MP_FSequation6 = (DEN + C5.Slices(K1).Base) / (NUM + C5.Slices(K1).Crest)
            ' A negative quotient is returned as its absolute value, so callers always see a
            ' non-negative FS.
            If MP_FSequation6 < BinaryResources.GetDouble(8) = True Then MP_FSequation6 = Math.Abs(MP_FSequation6)
        End Function
        ''' <summary>
        ''' Interslice force on slice FirstIdx from its neighbour SecondIdx. The neighbour's Heel ×
        ''' force × PhiTerm is added to FSe × Crest minus Base, then divided by the slice's own
        ''' PhiTerm and floored at the threshold. Example: Heel 0.9, neighbour force 50, neighbour
        ''' PhiTerm 1.1, FS 1.4, Crest 30, Base 40 and own PhiTerm 1.05 give (49.5 + 42 − 40) / 1.05
        ''' ≈ 49.05. Forward uses BottomShift; reverse uses ExtraLoadX.
        ''' </summary>
        Public Function MP_Ei_Equation4(ByRef C5 As SlopeAnalysis, ByRef FirstIdx As Integer, ByRef SecondIdx As Integer, ByRef FSe As Double, ByRef UL As Integer) As Double
            If UL <= BinaryResources.GetInt(1) Then
                MP_Ei_Equation4 = (C5.Slices(SecondIdx).Heel * C5.Slices(SecondIdx).BottomShift * C5.Slices(SecondIdx).PhiTerm + FSe * C5.Slices(FirstIdx).Crest - C5.Slices(FirstIdx).Base) / C5.Slices(FirstIdx).PhiTerm
                MP_Ei_Equation4 = Math.Max(MP_Ei_Equation4, BinaryResources.GetDouble(8))
            Else
                MP_Ei_Equation4 = (C5.Slices(SecondIdx).Heel * C5.Slices(SecondIdx).ExtraLoadX * C5.Slices(SecondIdx).PhiTerm + FSe * C5.Slices(FirstIdx).Crest - C5.Slices(FirstIdx).Base) / C5.Slices(FirstIdx).PhiTerm
                MP_Ei_Equation4 = Math.Max(MP_Ei_Equation4, BinaryResources.GetDouble(8))
            End If
        End Function
        ''' <summary>
        ''' Marches the interslice forces across the slip surface in the walking direction set by
        ''' UL. The end slice is computed from its own opposite-side force. Each following slice
        ''' then uses MP_Ei_Equation4 on the neighbour just computed, and copies that neighbour's
        ''' value into its other side field. The order cannot be changed, because each step reads
        ''' values written in the step before.
        ''' </summary>
        Public Sub MP_CalculateEI(ByRef C5 As SlopeAnalysis, ByRef FSe As Double, ByRef UL As Integer)
            Dim i4 As Integer, ABU As Integer = C5.Slices.GetUpperBound(BinaryResources.GetInt(1))
            If UL <= BinaryResources.GetInt(1) Then
                i4 = BinaryResources.GetInt(1)
                ' The starting slice has no neighbour yet, so its forward force is built from its
                ' own ExtraLoadX and floored like the rest.
                C5.Slices(i4).BottomShift = (C5.Slices(BinaryResources.GetInt(1)).ExtraLoadX + FSe * C5.Slices(i4).Crest - C5.Slices(i4).Base) / C5.Slices(i4).PhiTerm
                C5.Slices(i4).BottomShift = Math.Max(C5.Slices(i4).BottomShift, BinaryResources.GetDouble(8))
                For K6 = BinaryResources.GetInt(0) To ABU
                    C5.Slices(K6).BottomShift = MP_Ei_Equation4(C5, K6, K6 - BinaryResources.GetInt(0), FSe, UL)
                    C5.Slices(K6).ExtraLoadX = C5.Slices(K6 - BinaryResources.GetInt(0)).BottomShift
                Next
            Else
                i4 = ABU
                ' Mirror of the forward start: the last slice's ExtraLoadX is built from its own
                ' BottomShift, and the march then runs downward.
                C5.Slices(i4).ExtraLoadX = (C5.Slices(i4).BottomShift + FSe * C5.Slices(i4).Crest - C5.Slices(i4).Base) / C5.Slices(i4).PhiTerm
                C5.Slices(i4).ExtraLoadX = Math.Max(C5.Slices(i4).ExtraLoadX, BinaryResources.GetDouble(8))
                For K6 = CInt(ABU - BinaryResources.GetInt(0)) To BinaryResources.GetInt(1) Step -1
                    C5.Slices(K6).ExtraLoadX = MP_Ei_Equation4(C5, K6, K6 + BinaryResources.GetInt(0), FSe, UL)
                    C5.Slices(K6).BottomShift = C5.Slices(K6 + BinaryResources.GetInt(0)).ExtraLoadX
                Next
            End If
        End Sub

    End Class
End Module
