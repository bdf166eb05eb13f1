Partial Module SoilReinforcement

    Partial Public Class StrutChecker

        ''' <summary>
        ''' Runs the strength checks for one non-pile support at one stage. It picks a safety
        ''' factor, checks the section under the ultimate steel code, then either rechecks it under
        ''' the allowable code or divides the ultimate results by the safety factor. It finally
        ''' writes capacities, moments and the rounded stress ratio into the per-stage arrays of
        ''' TieRod indexed by WallPieceNumber; StageNo is only forwarded to the check routines.
        ''' </summary>
        Public Sub PerformRakerSTRchecks(ByRef TieRod As Support, ByRef WallPieceNumber As Integer, ByRef StageNo As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef PassDesignParameters As Boolean, ByRef PassMinDesignParameter As Double, ByRef PassTempData As CountryLookup.ProjectModel)
            'This subroutine performs structural checks for raker tieback elements and returns overstress results as well as individual components of raker
            'load for Pult, MXX, MYY

            Dim TimberForces As BeamLoadFunctions.BeamLoad = Nothing

            Dim ErrString As String = ""

            '***********INITIALIZE SAFETY FACTOR
            Dim SafetyFactor As Double = BinaryResources.GetDouble(9)

            Dim Index As Integer = TieRod.Index


            ' The safety factor is resolved in increasing priority: the resource default, then the
            ' stage's own wall factor when UseWallFS is set, then PassMinDesignParameter whenever
            ' PassDesignParameters is true, which overrides both.
            If designSection.Walls(BinaryResources.GetInt(1)).Stages(WallPieceNumber).UseWallFS Then
                SafetyFactor = designSection.Walls(BinaryResources.GetInt(1)).Stages(WallPieceNumber).FS_STR_Wall
            End If
            If PassDesignParameters Then
                SafetyFactor = PassMinDesignParameter
            End If

            Dim UnitSystem As Integer = designSection.ProjectInfo.UnitSystem
            ' Piles are skipped entirely, so for them every TieRod result is left untouched.
            If TieRod.IsPile = False Then


                '/************************************************************
                ' * RAKER STRESS CHECKS
                ' *
                ' ***************GET LOAD IN TIEBACK ELEMENT*************
                ' *********************************************************/

                Dim BeamGeo As SteelBeamXml.BeamCheckData
                BeamGeo.IsSwayFrame = BinaryResources.GetInt(0) <> 0
                ' The support angle is carried in AppliedLoad so the strut checks can work with
                ' the inclined member.
                BeamGeo.AppliedLoad = TieRod.Angle
                BeamGeo.IsBraced = BinaryResources.GetInt(0) <> 0
                ' Local buckling is switched on exactly for the stages that the design section
                ' reports as seismic.
                BeamGeo.IsLocalBuckling = designSection.IsSeismic(WallPieceNumber)

                ' MydP keeps its resource default unless a soil code or multiple codes apply. In
                ' that case it takes F_LV of the selected code case, and the same case sets the
                ' overstress parameters in BeamGeo before any check runs.
                Dim MydP As Double = BinaryResources.GetDouble(9)
                If designSection.Walls(BinaryResources.GetInt(1)).Stages(WallPieceNumber).SoilCode_Use _
                    Or designSection.Walls(BinaryResources.GetInt(1)).Stages(WallPieceNumber).UseMultipleCodes Then
                    Dim SingleCodetempDat As New SoilCodeDefaults.SoilCodeSet
                    Dim tCode As Integer = designSection.Return_CurrentUserSoilCode
                    SoilCodeDefaults.Reset_SoilCode(SingleCodetempDat)
                    designSection.Return_TempUserCode(WallPieceNumber, tCode, SingleCodetempDat)
                    MydP = SingleCodetempDat.Cases(BinaryResources.GetInt(1)).F_LV
                    designSection.SetBeamCheckOverstress(SingleCodetempDat.Cases(BinaryResources.GetInt(1)), BeamGeo)
                End If


                ' Any exception inside the checks is caught and discarded, so the assignments
                ' after the failing call are not made for this stage.
                Try
                    '/************* GET TIEBACK LOADS ****************/
                    Select Case TieRod.StrutSectionType
                        Case 0 'STEEL
                            ' Pthermal for this stage is set from the corner section before the
                            ' steel check runs.
                            Call PassThermalToStrut(WallPieceNumber, TieRod, PassTempData.Corners(TieRod.Index), designSection.ProjectInfo, TieRod.MyXML(WallPieceNumber), PassTempData)

                            Call Check_Steel_Strut(WallPieceNumber, BeamGeo, TimberForces, TieRod, PassTempData.Corners(Index), SteelCodes.CodeRecords(designSection.MySupportSteelCodeULT), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, ErrString, UnitSystem, StageNo, designSection.ProjectInfo, BinaryResources.GetInt(1) <> 0, designSection, TieRod.MyXML(WallPieceNumber), BinaryResources.GetInt(1) <> 0, MydP)

                        Case 1 'STEEL BIG PUNCH
                            Call PassThermalToStrut(WallPieceNumber, TieRod, PassTempData.Hangers(TieRod.Index).MainStrutSection, designSection.ProjectInfo, TieRod.MyXML(WallPieceNumber), PassTempData)

                            Call Check_Steel_Strut(WallPieceNumber, BeamGeo, TimberForces, TieRod, PassTempData.Hangers(TieRod.Index).MainStrutSection, SteelCodes.CodeRecords(designSection.MySupportSteelCodeULT) _
                      , BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, ErrString, UnitSystem, StageNo, designSection.ProjectInfo, BinaryResources.GetInt(1) <> 0, designSection, TieRod.MyXML(WallPieceNumber), BinaryResources.GetInt(1) <> 0, MydP)
                            ' The rated-strength check receives the BeamGeo just filled by the
                            ' code check, together with the free length and the service flag of
                            ' the ultimate code record.
                            PassTempData.Hangers(TieRod.Index).CheckAgainstRatedStrengths(BeamGeo, BinaryResources.GetInt(1) <> 0, TieRod.Lfree, SteelCodes.CodeRecords(designSection.MySupportSteelCodeULT).IsService, TimberForces) 'RE-DO RATED STRENGTHS

                        Case 2 'WOOD
                            Dim TR As New TimberDesignModule.DesignCalculator
                            ' For wood, beam loads are first passed into TimberForces; AnalyzePost
                            ' then uses them with the stiffener's timber material and the timber
                            ' code chosen by ConcCodeUlt to fill BeamGeo.
                            Call StrutSupportPassBeamLoads(WallPieceNumber, BeamGeo, TimberForces, TieRod, PassTempData.Stiffeners(TieRod.Index), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, StageNo, designSection.ProjectInfo, BinaryResources.GetInt(0) <> 0, designSection, TieRod.MyXML(WallPieceNumber), TieRod.IncludeSecondaryPY, MydP, SteelCodes.CodeRecords(designSection.MySupportConcCodeULT).Weight, BinaryResources.GetDouble(8), PassTempData)

                            TR.AnalyzePost(PassTempData.Stiffeners(TieRod.Index), TimberForces, BeamGeo, designSection.ProjectInfo, PassTempData.StructuralMaterials(PassTempData.Stiffeners(TieRod.Index).TimbMatIndex), TimberDesignModule.TimberDesignCodes(designSection.ConcCodeUlt), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, TieRod.MyXML(WallPieceNumber))
                    End Select

                    TieRod.ResultsExist(WallPieceNumber) = BinaryResources.GetInt(0) <> 0


                    ' These are the ultimate-code results before any safety-factor scaling, and
                    ' Pult and PultSTR receive the same capacity.
                    TieRod.Pult(WallPieceNumber) = BeamGeo.Pa
                    TieRod.PultSTR(WallPieceNumber) = BeamGeo.Pa
                    TieRod.Depths(WallPieceNumber) = BeamGeo.SlendernessRatio
                    TieRod.AxialForces2(WallPieceNumber) = BeamGeo.TorsionalDemand

                    '****************** CHECK STRENGTH USING ALLOWABLE STEEL CODE ************
                    If designSection.MySupportSteelCodeULT <> designSection.MySupportSteelCodeALL And TieRod.StrutSectionType <> BinaryResources.GetInt(3) Then
                        If TieRod.StrutSectionType = 0 Then
                            Call Check_Steel_Strut(WallPieceNumber, BeamGeo, TimberForces, TieRod, PassTempData.Corners(Index), SteelCodes.CodeRecords(designSection.MySupportSteelCodeALL), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, ErrString, UnitSystem, StageNo, designSection.ProjectInfo, BinaryResources.GetInt(0) <> 0, designSection, TieRod.MyXML(WallPieceNumber), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9))
                        Else
                            Call Check_Steel_Strut(WallPieceNumber, BeamGeo, TimberForces, TieRod, PassTempData.Hangers(TieRod.Index).MainStrutSection, SteelCodes.CodeRecords(designSection.MySupportSteelCodeALL), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, ErrString, UnitSystem, StageNo, designSection.ProjectInfo, BinaryResources.GetInt(0) <> 0, designSection, TieRod.MyXML(WallPieceNumber), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9))
                            PassTempData.Hangers(TieRod.Index).CheckAgainstRatedStrengths(BeamGeo, BinaryResources.GetInt(0) <> 0, TieRod.Lfree, SteelCodes.CodeRecords(designSection.MySupportSteelCodeALL).IsService, TimberForces) 'RE-DO RATED STRENGTHS
                        End If
                        TieRod.ResultsExist(WallPieceNumber) = BinaryResources.GetInt(0) <> 0
                        TieRod.FS_ULT(WallPieceNumber) = BinaryResources.GetDouble(9)

                    Else 'FACTOR BASED ON FS
                        ' Scaling divides the three capacities by the factor and multiplies the
                        ' stress ratio by it. For example, with SafetyFactor 1.5, Pa 300 becomes
                        ' 200 and a ratio of 0.6 becomes 0.9, so the ratio stays demand over the
                        ' reduced capacity.
                        TieRod.FS_ULT(WallPieceNumber) = SafetyFactor
                        BeamGeo.SlendernessRatio = BeamGeo.SlendernessRatio / SafetyFactor
                        BeamGeo.TorsionalDemand = BeamGeo.TorsionalDemand / SafetyFactor
                        BeamGeo.Pa = BeamGeo.Pa / SafetyFactor
                        'Scale stress check by FS
                        BeamGeo.StressCheck *= SafetyFactor

                        ' For hanger sections with rated strength, the ratio is recomputed
                        ' directly as the stage axial force over Pa. When the factor exceeds the
                        ' resource threshold, Pa is further capped at the hanger's Pall and the
                        ' rated check is re-run; for example, axial 150, Pa 200 and Pall 180 give
                        ' 150 / 180 = 0.833.
                        If (BeamGeo.StressCheck = BinaryResources.GetDouble(8) And TieRod.StrutSectionType) AndAlso PassTempData.Hangers(TieRod.Index).HasRatedStrength Then
                            If BeamGeo.Pa > BinaryResources.GetDouble(8) Then
                                BeamGeo.StressCheck = TieRod.AxialForces(WallPieceNumber) / BeamGeo.Pa
                                If SafetyFactor > BinaryResources.GetDouble(9) Then
                                    BeamGeo.Pa = Math.Min(BeamGeo.Pa, PassTempData.Hangers(TieRod.Index).Pall)
                                    PassTempData.Hangers(TieRod.Index).CheckAgainstRatedStrengths(BeamGeo, BinaryResources.GetInt(0) <> 0, TieRod.Lfree, BinaryResources.GetInt(1) <> 0, TimberForces) 'RE-DO RATED STRENGTHS
                                    BeamGeo.StressCheck = TieRod.AxialForces(WallPieceNumber) / BeamGeo.Pa
                                End If

                            Else
                                ' A non-positive Pa cannot divide the axial force, so the ratio
                                ' takes a fixed resource value instead.
                                BeamGeo.StressCheck = BinaryResources.GetDouble(88)
                            End If


                        End If

                        ' The scaled stress ratio is recorded in the stage's XML output, rounded
                        ' to the same resource precision used for StressCheck below.
                        TieRod.MyXML(WallPieceNumber).Add_TwoParameterMultiply("STR", "PlateMyAll", "SafetyFactor", "StressCheck", TextDecoder.Decode("", 57703), "", CStr(Math.Round(BeamGeo.StressCheck, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58483))

                        TieRod.ResultsExist(WallPieceNumber) = BinaryResources.GetInt(0) <> 0
                    End If

                    ' The primary moment is the larger of the two axis moments, each added to the
                    ' Offset or Spacing value that the check left in TimberForces.
                    TieRod.MomentsPrimary(WallPieceNumber) = Math.Max(TimberForces.MomentX + TimberForces.Offset, TimberForces.MomentY + TimberForces.Spacing)
                    ' LayerForces and OverloadValues receive the post-scaling values, while Depths
                    ' and AxialForces2 above kept the unscaled ones.
                    TieRod.LayerForces(WallPieceNumber) = BeamGeo.SlendernessRatio
                    TieRod.OverloadValues(WallPieceNumber) = BeamGeo.TorsionalDemand

                    ' Pall and PallSTR hold the capacity after the allowable recheck or the factor
                    ' division. With factor scaling, Pult / Pall equals SafetyFactor; for example,
                    ' Pult 300 and Pall 200 give 1.5.
                    TieRod.Pall(WallPieceNumber) = BeamGeo.Pa
                    TieRod.PallSTR(WallPieceNumber) = BeamGeo.Pa
                    TieRod.StressCheck(WallPieceNumber) = Math.Round(BeamGeo.StressCheck, BinaryResources.GetInt(2))
                    ' UtilizationStr mirrors the rounded stress ratio.
                    TieRod.UtilizationStr(WallPieceNumber) = TieRod.StressCheck(WallPieceNumber)


                Catch ex As Exception

                End Try
            End If
        End Sub

    End Class

End Module
