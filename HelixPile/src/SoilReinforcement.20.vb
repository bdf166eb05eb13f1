Partial Module SoilReinforcement
    Partial Public Class StrutChecker
        ''' <summary>
        ''' Runs the structural check of one support for one stage. It picks a safety factor, then
        ''' runs the section-specific strength check (corner steel section, hanger main section, or
        ''' timber post), which fills OverStress and STR_force. Next it either reruns the check
        ''' against a second steel code or scales the results by the factor. Finally it copies the
        ''' results into the support's per-stage arrays. Every parameter is ByRef, so a reassignment
        ''' inside reaches the caller.
        ''' </summary>
        Public Sub PerformStrutSTRchecks(ByRef InSTR As Support, ByRef i As Integer, ByRef STRUTcount As Integer, ByRef MainForm As SummaryTableBuilder.DesignSection, ByRef IsOverStressed As Boolean, ByRef UserFS As Double, ByRef InGEO As CountryLookup.ProjectModel)

            'create an overstress variable
            Dim OverStress As SteelBeamXml.BeamCheckData
            ' The check routines fill STR_force, and only its moments, Offset and Spacing are read
            ' at the end, for the reported moment.
            Dim STR_force As BeamLoadFunctions.BeamLoad

            Dim CheckType As String = ""


            'check buckling, yield and interaction of axial and moment forces
            ''''''''''''''''''''''''''''''''''''''''''''''''''

            Dim UnitSystem1 As Integer = MainForm.ProjectInfo.UnitSystem
            ' FS_STR_max is the factor that scales the results, and FS_ULT is the factor handed to
            ' the first strength check. Both start from the same resource value and are then
            ' overridden independently.
            Dim FS_STR_max As Double
            Dim FS_ULT As Double
            FS_STR_max = BinaryResources.GetDouble(9)
            FS_ULT = BinaryResources.GetDouble(9)


            ' The stage is capped at the stage count, so an i past the last stage reuses the last
            ' stage's wall settings and result slots. The capped index, not i, is used for every
            ' array below.
            Dim StageIndex As Integer = Math.Min(i, MainForm.GetNumberOfStages())

            ' The wall-stage factor applies when UseWallFS is set, and UserFS replaces it whenever
            ' IsOverStressed is set, because that assignment comes second. Example: with
            ' FS_STR_Wall 1.5, UserFS 1.3 and both flags set, the factor is 1.3.
            If MainForm.Walls(BinaryResources.GetInt(1)).Stages(StageIndex).UseWallFS Then
                FS_STR_max = MainForm.Walls(BinaryResources.GetInt(1)).Stages(StageIndex).FS_STR_Wall
            End If
            If IsOverStressed Then
                FS_STR_max = UserFS
            End If

            ' With a soil code (or multiple codes) on this stage, a freshly reset code set is
            ' filled for the stage and the user-code index. One of its cases supplies FS_ULT and
            ' the overstress settings written into OverStress. Without a code, FS_ULT keeps its
            ' resource default.
            If MainForm.Walls(BinaryResources.GetInt(1)).Stages(StageIndex).SoilCode_Use Or MainForm.Walls(BinaryResources.GetInt(1)).Stages(StageIndex).UseMultipleCodes Then

                Dim TempUserCode As New SoilCodeDefaults.SoilCodeSet
                Call SoilCodeDefaults.Reset_SoilCode(TempUserCode)
                Dim UserCodeIndex As Integer = MainForm.Return_UserCodeIndex()
                MainForm.Return_TempUserCode(StageIndex, UserCodeIndex, TempUserCode)
                FS_ULT = TempUserCode.Cases(BinaryResources.GetInt(1)).F_LV
                MainForm.SetBeamCheckOverstress(TempUserCode.Cases(BinaryResources.GetInt(1)), OverStress)

            End If


            'overstress variables
            ''''''''''''''''''''''''''''''''''''''''''''
            OverStress.IsSwayFrame = BinaryResources.GetInt(0) <> 0
            ' The local-buckling flag follows whether this stage is seismic, and it is set before
            ' any check reads OverStress.
            OverStress.IsLocalBuckling = MainForm.IsSeismic(StageIndex)
            ' Everything from the report header to the final copy sits in this Try. An exception
            ' in any check skips the remaining steps for this stage, and the routine returns with
            ' whatever arrays were already written.
            Try

                ' The header line is assembled from a fixed-size array of parts, placed at
                ' resource-defined positions: the rounded elevation, the panel text and the stage
                ' index. It is then concatenated into one line of the stage's report.
                Dim TextParts(BinaryResources.GetInt(16) - 1) As String
                TextParts(BinaryResources.GetInt(1)) = ""
                TextParts(BinaryResources.GetInt(0)) = CStr(Math.Round(InSTR.Elevation, BinaryResources.GetInt(2)))
                TextParts(BinaryResources.GetInt(3)) = MainForm.ProjectInfo.Panel
                TextParts(BinaryResources.GetInt(2)) = ""
                TextParts(BinaryResources.GetInt(15)) = CStr(StageIndex)
                InSTR.MyXML(StageIndex).Add_SimpleText(String.Concat(TextParts))

                ' The section type chooses the capacity route. Type 0 checks the corner section
                ' against the ULT steel code. Type 1 checks the hanger's main section and then its
                ' rated strengths. Type 2 passes beam loads for the stiffener and analyses it as a
                ' timber post. Any other type runs no check, and the results below are read from
                ' OverStress as it stands.
                Select Case InSTR.StrutSectionType
                    Case 0

                        Check_Steel_Strut(StageIndex, OverStress, STR_force, InSTR, InGEO.Corners(InSTR.Index), SteelCodes.CodeRecords(MainForm.MySupportSteelCodeULT), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, CheckType, UnitSystem1, STRUTcount, MainForm.ProjectInfo, BinaryResources.GetInt(1) <> 0, MainForm, InSTR.MyXML(StageIndex), InSTR.IncludeSecondaryPY, FS_ULT)


                    Case 1

                        Check_Steel_Strut(StageIndex, OverStress, STR_force, InSTR, InGEO.Hangers(InSTR.Index).MainStrutSection, SteelCodes.CodeRecords(MainForm.MySupportSteelCodeULT), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, CheckType, UnitSystem1, STRUTcount, MainForm.ProjectInfo, BinaryResources.GetInt(1) <> 0, MainForm, InSTR.MyXML(StageIndex), InSTR.IncludeSecondaryPY, FS_ULT)
                        ' This runs after Check_Steel_Strut so that the rated-strength check sees
                        ' the OverStress and STR_force that the strength check just filled.
                        InGEO.Hangers(InSTR.Index).CheckAgainstRatedStrengths(OverStress, BinaryResources.GetInt(1) <> 0, InSTR.Lfree, SteelCodes.CodeRecords(MainForm.MySupportSteelCodeULT).IsService, STR_force)

                    Case 2

                        Dim TEMP As New TimberDesignModule.DesignCalculator
                        ' StrutSupportPassBeamLoads fills STR_force and OverStress for the
                        ' stiffener before AnalyzePost reads them. The ULT concrete code supplies
                        ' the weight argument.
                        StrutSupportPassBeamLoads(StageIndex, OverStress, STR_force, InSTR, InGEO.Stiffeners(InSTR.Index), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, STRUTcount, MainForm.ProjectInfo, BinaryResources.GetInt(0) <> 0, MainForm, InSTR.MyXML(StageIndex), InSTR.IncludeSecondaryPY, FS_ULT, SteelCodes.CodeRecords(MainForm.MySupportConcCodeULT).Weight, BinaryResources.GetDouble(8), InGEO)


                        TEMP.AnalyzePost(InGEO.Stiffeners(InSTR.Index), STR_force, OverStress, MainForm.ProjectInfo, InGEO.StructuralMaterials(InGEO.Stiffeners(InSTR.Index).TimbMatIndex), TimberDesignModule.TimberDesignCodes(MainForm.ConcCodeUlt), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, InSTR.MyXML(StageIndex))



                End Select

                'Set allowable stresses
                InSTR.ResultsExist(StageIndex) = BinaryResources.GetInt(0) <> 0

                ' Pult, PultSTR, Depths and AxialForces2 take the unscaled values here, before the
                ' factor division below changes OverStress. The final copy stores the scaled
                ' values in other arrays.
                InSTR.Pult(StageIndex) = OverStress.Pa
                InSTR.PultSTR(StageIndex) = OverStress.Pa
                InSTR.Depths(StageIndex) = OverStress.SlendernessRatio
                InSTR.AxialForces2(StageIndex) = OverStress.TorsionalDemand


                ' Unless the section type equals the resource-defined value, the results go
                ' through the steel-code branch. Otherwise they go through the timber-code branch
                ' further down.
                If InSTR.StrutSectionType <> BinaryResources.GetInt(3) Then


                    ' When the ULT and ALL steel codes differ, the whole check is rerun against
                    ' the ALL code with a resource-defined factor, overwriting OverStress. When
                    ' they are the same code, the ULT results are instead divided by FS_STR_max.
                    If MainForm.MySupportSteelCodeULT <> MainForm.MySupportSteelCodeALL Then

                        InSTR.MyXML(StageIndex).Add_SimpleText("")
                        Dim ReportParts(BinaryResources.GetInt(16) - 1) As String
                        ReportParts(BinaryResources.GetInt(1)) = ""
                        ReportParts(BinaryResources.GetInt(0)) = CStr(Math.Round(InSTR.Elevation, BinaryResources.GetInt(2)))
                        ReportParts(BinaryResources.GetInt(3)) = MainForm.ProjectInfo.Panel
                        ReportParts(BinaryResources.GetInt(2)) = ""
                        ReportParts(BinaryResources.GetInt(15)) = CStr(StageIndex)
                        InSTR.MyXML(StageIndex).Add_SimpleText(String.Concat(ReportParts))

                        ' The second pass reads the same corner or hanger section as the first, so
                        ' afterwards OverStress holds only the ALL-code results.
                        Select Case InSTR.StrutSectionType
                            Case 0

                                Check_Steel_Strut(StageIndex, OverStress, STR_force, InSTR, InGEO.Corners(InSTR.Index), SteelCodes.CodeRecords(MainForm.MySupportSteelCodeALL), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, CheckType, UnitSystem1, STRUTcount, MainForm.ProjectInfo, BinaryResources.GetInt(0) <> 0, MainForm, InSTR.MyXML(StageIndex), InSTR.IncludeSecondaryPY, BinaryResources.GetDouble(9))

                            Case BinaryResources.GetInt(0)

                                Check_Steel_Strut(StageIndex, OverStress, STR_force, InSTR, InGEO.Hangers(InSTR.Index).MainStrutSection, SteelCodes.CodeRecords(MainForm.MySupportSteelCodeALL), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, CheckType, UnitSystem1, STRUTcount, MainForm.ProjectInfo, BinaryResources.GetInt(0) <> 0, MainForm, InSTR.MyXML(StageIndex), InSTR.IncludeSecondaryPY, BinaryResources.GetDouble(9))
                                InGEO.Hangers(InSTR.Index).CheckAgainstRatedStrengths(OverStress, BinaryResources.GetInt(0) <> 0, InSTR.Lfree, SteelCodes.CodeRecords(MainForm.MySupportSteelCodeALL).IsService, STR_force)


                        End Select

                        InSTR.ResultsExist(StageIndex) = BinaryResources.GetInt(0) <> 0

                        ' In the two-code case FS_ULT records a resource-defined factor. In the
                        ' single-code case below it records FS_STR_max.
                        InSTR.FS_ULT(StageIndex) = BinaryResources.GetDouble(9)

                    Else

                        InSTR.MyXML(StageIndex).Add_SimpleText("      " & Math.Round(FS_STR_max, BinaryResources.GetInt(2)))
                        InSTR.FS_ULT(StageIndex) = FS_STR_max


                        ' Stress_Force keeps the undivided value so the report line can show both
                        ' the original and the divided figure.
                        Dim Stress_Force As Double = OverStress.SlendernessRatio
                        ' Example with FS_STR_max 1.5: SlendernessRatio 30 becomes 20.
                        ' TorsionalDemand and Pa are divided the same way below, so Pa 300 becomes
                        ' 200.
                        OverStress.SlendernessRatio = OverStress.SlendernessRatio / FS_STR_max

                        InSTR.MyXML(StageIndex).Add_TwoParameterFractionExtended("\(Q_{us}/FS",
                                        "\(Q_{us}/FS\)",
                                        "",
                                        "\(Q_{us}\)",
                                        "",
                                        "KN/m",
                                        "",
                                        "",
                                        "" & Math.Round(OverStress.SlendernessRatio, MainForm.ProjectInfo.Flags) & "",
                                        MainForm.ProjectInfo.Packaging,
                                        Stress_Force,
                                        BinaryResources.GetDouble(9),
                                        BinaryResources.GetDouble(9),
                                        FS_STR_max)

                        OverStress.TorsionalDemand = (OverStress.TorsionalDemand / FS_STR_max)
                        OverStress.Pa = (OverStress.Pa / FS_STR_max)
                        Stress_Force = OverStress.Pa
                        InSTR.MyXML(StageIndex).Add_TwoParameterFractionExtended("p'_{p}/FS",
                                        "p'_{p}",
                                        "",
                                        "p'_{p}",
                                        "",
                                        "KN/m",
                                        "",
                                        "",
                                        "" & Math.Round(OverStress.Pa, MainForm.ProjectInfo.Flags) & "",
                                        MainForm.ProjectInfo.Packaging,
                                        Stress_Force,
                                        BinaryResources.GetDouble(9),
                                        BinaryResources.GetDouble(9),
                                        FS_STR_max)
                        ' StressCheck is a demand-over-capacity ratio, as its recomputation below
                        ' shows, so it is multiplied rather than divided. Example: 0.4 with a
                        ' factor of 1.5 becomes 0.6.
                        OverStress.StressCheck *= FS_STR_max


                        ' If the steel check left StressCheck at the resource-defined value and
                        ' this section's hanger has a rated strength, the ratio is rebuilt
                        ' directly from the stage's axial force and the reduced Pa.
                        If OverStress.StressCheck = BinaryResources.GetDouble(8) And InSTR.StrutSectionType = BinaryResources.GetInt(0) Then
                            If InGEO.Hangers(InSTR.Index).HasRatedStrength Then

                                If OverStress.Pa > BinaryResources.GetDouble(8) Then

                                    ' Example: an axial force of 150 over a reduced Pa of 200
                                    ' gives 0.75.
                                    OverStress.StressCheck = (InSTR.AxialForces(StageIndex) / OverStress.Pa)

                                    'pick up the lower of the Pa or the allowable strength from the Code data table
                                    If FS_STR_max > BinaryResources.GetDouble(9) Then
                                        ' With a factor above the resource value, Pa is capped at
                                        ' the hanger's Pall, the rated-strength check is rerun on
                                        ' the capped OverStress, and the ratio is recomputed from
                                        ' whatever Pa the rerun leaves. Example: if Pa ends at
                                        ' 180, the ratio becomes 150 / 180 ≈ 0.83.
                                        OverStress.Pa = Math.Min(OverStress.Pa, InGEO.Hangers(InSTR.Index).Pall)
                                        'recheck
                                        Call InGEO.Hangers(InSTR.Index).CheckAgainstRatedStrengths(OverStress, BinaryResources.GetInt(0) <> 0, InSTR.Lfree, BinaryResources.GetInt(1) <> 0, STR_force)
                                        OverStress.StressCheck = (InSTR.AxialForces(StageIndex) / OverStress.Pa)
                                    End If

                                Else
                                    ' A Pa not above the resource value leaves nothing to divide
                                    ' by, so StressCheck takes a resource-defined value instead.
                                    OverStress.StressCheck = BinaryResources.GetDouble(88)
                                End If

                            End If
                        End If
                        InSTR.MyXML(StageIndex).Add_TwoParameterMultiply("\(Q_{us}/p'_p",
                                                               "\(Q_{us}/p'_p\)",
                                                               "",
                                                               "\(Q_{us}\)",
                                                               "\(p'_p\)",
                                                               "",
                                                               "" & Math.Round(OverStress.StressCheck, BinaryResources.GetInt(2)) & "",
                                                               "")

                        InSTR.ResultsExist(StageIndex) = BinaryResources.GetInt(0) <> 0


                    End If


                Else

                    ' The timber branch scales only when the timber design code is not a service
                    ' code. With a service code, the post's OverStress values stay unscaled and
                    ' FS_ULT is not set for this stage.
                    If Not TimberDesignModule.TimberDesignCodes(MainForm.ConcCodeUlt).IsService Then

                        'run for ULS
                        InSTR.MyXML(StageIndex).Add_SimpleText("      " & Math.Round(FS_STR_max, BinaryResources.GetInt(2)))
                        InSTR.FS_ULT(StageIndex) = FS_STR_max
                        Dim Stress_Force As Double = OverStress.SlendernessRatio
                        ' This is the same scaling as the steel branch: demand terms and Pa are
                        ' divided by FS_STR_max, and StressCheck is multiplied by it. There is no
                        ' rated-strength recheck for posts.
                        OverStress.SlendernessRatio = OverStress.SlendernessRatio / FS_STR_max

                        InSTR.MyXML(StageIndex).Add_TwoParameterFractionExtended("\(Q_{us}/FS",
                                        "\(Q_{us}/FS\)",
                                        "",
                                        "\(Q_{us}\)",
                                        "",
                                        "KN/m",
                                        "",
                                        "",
                                        "" & Math.Round(OverStress.SlendernessRatio, MainForm.ProjectInfo.Flags) & "",
                                        MainForm.ProjectInfo.Packaging,
                                        Stress_Force,
                                        BinaryResources.GetDouble(9),
                                        BinaryResources.GetDouble(9),
                                        FS_STR_max)
                        OverStress.TorsionalDemand = (OverStress.TorsionalDemand / FS_STR_max)
                        OverStress.Pa = (OverStress.Pa / FS_STR_max)
                        Stress_Force = OverStress.Pa
                        InSTR.MyXML(StageIndex).Add_TwoParameterFractionExtended("p'_{p}/FS",
                                        "p'_{p}",
                                        "",
                                        "p'_{p}",
                                        "",
                                        "KN/m",
                                        "",
                                        "",
                                        "" & Math.Round(OverStress.Pa, MainForm.ProjectInfo.Flags) & "",
                                        MainForm.ProjectInfo.Packaging,
                                        Stress_Force,
                                        BinaryResources.GetDouble(9),
                                        BinaryResources.GetDouble(9),
                                        FS_STR_max)
                        OverStress.StressCheck *= FS_STR_max

                        InSTR.MyXML(StageIndex).Add_TwoParameterMultiply("\(Q_{us}/p'_p",
                                                               "\(Q_{us}/p'_p\)",
                                                               "",
                                                               "\(Q_{us}\)",
                                                               "\(p'_p\)",
                                                               "",
                                                               "" & Math.Round(OverStress.StressCheck, BinaryResources.GetInt(2)) & "",
                                                               "")


                        InSTR.ResultsExist(StageIndex) = BinaryResources.GetInt(0) <> 0
                    End If


                End If


                ' The reported moment is the larger of MomentX plus Offset and MomentY plus
                ' Spacing. Example: 40 + 5 and 30 + 20 give 50.
                InSTR.MomentsPrimary(StageIndex) = Math.Max((STR_force.MomentX + STR_force.Offset), (STR_force.MomentY + STR_force.Spacing))
                ' These arrays take OverStress after any scaling or rerun, unlike Pult and Depths,
                ' which were set before it.
                InSTR.LayerForces(StageIndex) = OverStress.SlendernessRatio
                InSTR.OverloadValues(StageIndex) = OverStress.TorsionalDemand
                InSTR.Pall(StageIndex) = OverStress.Pa
                InSTR.PallSTR(StageIndex) = OverStress.Pa
                ' StressCheck is rounded to a resource-defined number of places, and
                ' UtilizationStr copies the rounded value.
                InSTR.StressCheck(StageIndex) = Math.Round(OverStress.StressCheck, BinaryResources.GetInt(2))
                InSTR.UtilizationStr(StageIndex) = InSTR.StressCheck(StageIndex)

                ' Both GEO capacities are set to a resource value, since this routine checks
                ' structural strength only.
                InSTR.PallGEO(StageIndex) = BinaryResources.GetDouble(8)
                InSTR.PultGEO(StageIndex) = BinaryResources.GetDouble(8)

            Catch ex As Exception

            End Try


        End Sub

    End Class


End Module
