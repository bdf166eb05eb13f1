Partial Module SoilReinforcement

    Partial Public Class StrutChecker

        ''' <summary>
        ''' Runs the same per-support structural check as the single-case routine, but over every
        ''' load case in MyLoadCases, paired by position with MySoils. Each case is checked and
        ''' optionally rescaled. The case with the largest stress ratio so far supplies the stage's
        ''' stored results, while the stored moment ends as the largest over all cases.
        ''' </summary>
        Public Sub PerformStrutSTRchecks(ByRef this As Support, ByRef Stage1 As Integer, ByRef TotalNumberOfLoadCases As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef GeneralOverstress As Boolean, ByRef GeneralOverstressFactor As Double, ByRef MyLoadCases As List(Of SteelBeamXml.BeamCheckData), ByRef MySoils As List(Of BeamLoadFunctions.BeamLoad), ByRef MyModel As CountryLookup.ProjectModel)

            Dim i As Integer
            Dim Stage2 As Integer
            Dim Fs_STR As Double
            Dim TempMessage As String
            Dim UnitSystem As Integer
            Dim Overstress_STR As Double
            Dim FS_STR_WALL As Double
            Dim TempMultiplier As Double
            Dim TempMomentRatio As Double
            Dim ThisIsSeismicStage As Boolean
            Dim PWa_1 As Double
            Dim PWa_2 As Double
            Dim PWa As Double
            Dim MaxMoment As Double
            Dim MaxStressCheck As Double
            Dim TempValue As Double

            ' Fs_STR defaults to 1. It is replaced by the wall-stage factor when UseWallFS is set,
            ' and by GeneralOverstressFactor when GeneralOverstress is set, with the latter taking
            ' priority.
            UnitSystem = designSection.ProjectInfo.UnitSystem
            Fs_STR = 1

            ' Stage2 caps the stage at the stage count and is used only for wall-stage lookups.
            ' Stage1 itself indexes the seismic flag, the code lookup and every result array.
            Stage2 = Math.Min(Stage1, designSection.GetNumberOfStages)

            ThisIsSeismicStage = designSection.IsSeismic(Stage1)
            If designSection.Walls(0).Stages(Stage2).UseWallFS Then
                Fs_STR = designSection.Walls(0).Stages(Stage2).FS_STR_Wall
            End If

            If GeneralOverstress Then
                Fs_STR = GeneralOverstressFactor
            End If


            '#################
            'STRENGTH
            '#################
            Overstress_STR = 1

            '--------------------------------------------------------------------------------
            'Step 2: Check the structural capacity of the row (as a whole, not each member)
            '--------------------------------------------------------------------------------

            '_____________________________
            'Get Structural Overstress
            If designSection.Walls(0).Stages(Stage2).SoilCode_Use Or designSection.Walls(0).Stages(Stage2).UseMultipleCodes Then
                Dim tempsoilcode As New SoilCodeDefaults.SoilCodeSet
                Call SoilCodeDefaults.Reset_SoilCode(tempsoilcode)
                ' The code set is looked up with the wall stage's SoilCode_Index. Its first case
                ' supplies FS_STR_WALL, which is passed to the ULT strength check, and the ASD
                ' overstress applied to every load case. Without a soil code, both stay at 1.
                Call designSection.Return_TempUserCode(Stage1, designSection.Walls(0).Stages(Stage2).SoilCode_Index, tempsoilcode)

                FS_STR_WALL = tempsoilcode.Cases(0).F_LV
                Overstress_STR = designSection.ReturnSteelCheckASDOverstress(tempsoilcode.Cases(0))
            Else
                FS_STR_WALL = 1
            End If

            '_____________________________
            'Start LC cycle
            i = -1

            ' Both maxima start at 0, so a case whose StressCheck is 0 still passes the >= test
            ' and fills the stored results if no larger ratio has appeared.
            MaxStressCheck = 0
            MaxMoment = 0
            For Each temploadcase In MyLoadCases
                i = i + 1

                this.MyXML(Stage1).Add_SimpleText("Load Case #" & i)

                ' Overstress and the seismic buckling flag are set on each case before its
                ' strength check reads them.
                temploadcase.Overstress = Overstress_STR
                temploadcase.IsLocalBuckling = ThisIsSeismicStage

                Dim tempsoil = MySoils.Item(i)

                Call this.MyXML(Stage1).Add_SimpleEqual("Moment Arm, a", "=", System.Math.Round(temploadcase.Lx, 3), designSection.ProjectInfo.Panel)
                Call this.MyXML(Stage1).Add_SimpleEqual("Moment Arm, b", "=", System.Math.Round(temploadcase.Ly, 3), designSection.ProjectInfo.Panel)
                Call this.MyXML(Stage1).Add_SimpleEqual("Moment Arm, c", "=", System.Math.Round(temploadcase.Lb, 3), designSection.ProjectInfo.Panel)

                Call this.MyXML(Stage1).Add_SimpleEqual("Horizontal Moment, Mx", "=", System.Math.Round(tempsoil.MomentX, 3), designSection.ProjectInfo.Packaging)
                Call this.MyXML(Stage1).Add_SimpleEqual("Axial Force, P", "=", System.Math.Round(tempsoil.AxialForce, 3), designSection.ProjectInfo.Packaging)
                Call this.MyXML(Stage1).Add_SimpleEqual("Vertical Moment, Myy", "=", System.Math.Round(tempsoil.MomentY, 3), designSection.ProjectInfo.Packaging)

                ' The Try covers one load case. An exception skips the rest of that case,
                ' including the maximum update, and the loop moves on to the next case.
                Try
                    Call this.MyXML(Stage1).Add_SimpleText("Anchor Rod Spacing, " & System.Math.Round(this.Elevation, 3) & designSection.ProjectInfo.Panel & "Stage #" & Stage1)

                    'Calculate the Strength of the Section
                    Select Case this.StrutSectionType

                        ' Types 0 and 1 check the corner section and the hanger's main section
                        ' against the ULT steel code, with FS_STR_WALL passed in. Type 1 then
                        ' checks rated strengths on those results. Type 2 analyses the stiffener
                        ' as a timber post. Other types run no check.
                        Case 0
                            'HP Section
                            'Check Strength
                            Call Check_Steel_Strut(Stage1, temploadcase, tempsoil, this, MyModel.Corners(this.Index), SteelCodes.CodeRecords(designSection.MySupportSteelCodeULT), False, False, TempMessage, UnitSystem, TotalNumberOfLoadCases, designSection.ProjectInfo, False, designSection, this.MyXML(Stage1), this.IncludeSecondaryPY, FS_STR_WALL)
                        Case 1
                            'W Section
                            'Check Strength 
                            Call Check_Steel_Strut(Stage1, temploadcase, tempsoil, this, MyModel.Hangers(this.Index).MainStrutSection, SteelCodes.CodeRecords(designSection.MySupportSteelCodeULT), False, False, TempMessage, UnitSystem, TotalNumberOfLoadCases, designSection.ProjectInfo, False, designSection, this.MyXML(Stage1), this.IncludeSecondaryPY, FS_STR_WALL)

                            'Check Member
                            MyModel.Hangers(this.Index).CheckAgainstRatedStrengths(temploadcase, False, this.Lfree, SteelCodes.CodeRecords(designSection.MySupportSteelCodeULT).IsService, tempsoil)

                        Case 2
                            'PBR Post
                            Dim TempTimbDesign As New TimberDesignModule.DesignCalculator

                            Call TempTimbDesign.AnalyzePost(MyModel.Stiffeners(this.Index), tempsoil, temploadcase, designSection.ProjectInfo, MyModel.StructuralMaterials(MyModel.Stiffeners(this.Index).TimbMatIndex), TimberDesignModule.TimberDesignCodes(designSection.ConcCodeUlt), True, True, this.MyXML(Stage1))
                    End Select

                    this.ResultsExist(Stage1) = True

                    ' The unscaled capacity and demand terms are saved here because the scaling
                    ' below divides them in place. They are stored as Pult, PultSTR, Depths and
                    ' AxialForces2 for the governing case.
                    PWa_1 = temploadcase.Pa
                    PWa_2 = temploadcase.Pa
                    TempMultiplier = temploadcase.SlendernessRatio
                    TempMomentRatio = temploadcase.TorsionalDemand

                    If this.StrutSectionType <> 2 Then
                        '2) Perform an ASD Check
                        If designSection.MySupportSteelCodeULT <> designSection.MySupportSteelCodeALL Then
                            Call this.MyXML(Stage1).Add_SimpleText("")
                            Call this.MyXML(Stage1).Add_SimpleText("Seismic Anchor Rod Spacing, " & System.Math.Round(this.Elevation, 3) & designSection.ProjectInfo.Panel & "Stage #" & Stage1)

                            Select Case this.StrutSectionType
                                Case 0
                                    'HP Section
                                    'Check Strength
                                    Call Check_Steel_Strut(Stage1, temploadcase, tempsoil, this, MyModel.Corners(this.Index), SteelCodes.CodeRecords(designSection.MySupportSteelCodeALL), False, False, TempMessage, UnitSystem, TotalNumberOfLoadCases, designSection.ProjectInfo, True, designSection, this.MyXML(Stage1), this.IncludeSecondaryPY, 1)
                                Case 1
                                    'W Section
                                    'Check Strength 
                                    Call Check_Steel_Strut(Stage1, temploadcase, tempsoil, this, MyModel.Hangers(this.Index).MainStrutSection, SteelCodes.CodeRecords(designSection.MySupportSteelCodeALL), True, True, TempMessage, UnitSystem, TotalNumberOfLoadCases, designSection.ProjectInfo, True, designSection, this.MyXML(Stage1), this.IncludeSecondaryPY, 1)

                                    'Check Member
                                    MyModel.Hangers(this.Index).CheckAgainstRatedStrengths(temploadcase, True, this.Lfree, SteelCodes.CodeRecords(designSection.MySupportSteelCodeALL).IsService, tempsoil)
                            End Select

                            this.ResultsExist(Stage1) = True

                            this.FS_ULT(Stage1) = 1

                        Else
                            this.MyXML(Stage1).Add_SimpleText("Factor of Safety = " & System.Math.Round(Fs_STR, 3))

                            'Stage #2 might not have "seismic" loads - so to calculate a design FOS, we will divide the axial and moment loads by the 
                            'global FOS to have design loads, resistance, and a LS check and compare this to the ULS design value
                            this.FS_ULT(Stage1) = Fs_STR

                            'First, calculate & save the earth pressures and other loads
                            TempValue = temploadcase.SlendernessRatio
                            ' Example with Fs_STR 1.5: SlendernessRatio 30 becomes 20, Pa 300
                            ' becomes 200, and TorsionalDemand is divided likewise. StressCheck
                            ' 0.4 becomes 0.6, since capacity dropped by the same factor.
                            temploadcase.SlendernessRatio = temploadcase.SlendernessRatio / Fs_STR

                            Call this.MyXML(Stage1).Add_TwoParameterFractionExtended("Lateral Force, Pa", "=", "", "", "", "", "", "", System.Math.Round(temploadcase.SlendernessRatio, designSection.ProjectInfo.Flags), designSection.ProjectInfo.Packaging, TempValue, 1, 1, Fs_STR)

                            'Now, Divide Moment Arms
                            temploadcase.TorsionalDemand = temploadcase.TorsionalDemand / Fs_STR
                            temploadcase.Pa = temploadcase.Pa / Fs_STR
                            TempValue = temploadcase.Pa

                            Call this.MyXML(Stage1).Add_TwoParameterFractionExtended("Lateral Force, Pa", "=", "", "", "", "", "", "", System.Math.Round(temploadcase.Pa, designSection.ProjectInfo.Flags), designSection.ProjectInfo.Packaging, TempValue, 1, 1, Fs_STR)

                            'Third, MUltiply all stresses out by the Global Factor of Safety
                            temploadcase.StressCheck *= Fs_STR

                            ' A zero ratio after scaling, for a type-1 section whose hanger has a
                            ' rated strength, is rebuilt as the stage axial force over the reduced
                            ' Pa. Example: 150 / 200 = 0.75.
                            If temploadcase.StressCheck = 0 And this.StrutSectionType = 1 Then
                                'Calculate steel member check at this maximum load, with 1 FS
                                If MyModel.Hangers(this.Index).HasRatedStrength Then
                                    ' A Pa of zero or less cannot be divided into, so the ratio is
                                    ' set to 999 instead.
                                    If temploadcase.Pa > 0 Then
                                        temploadcase.StressCheck = this.AxialForces(Stage1) / temploadcase.Pa

                                        ' When Fs_STR exceeds 1, Pa is capped at the hanger's Pall
                                        ' and the rated-strength check is rerun before the ratio
                                        ' is recomputed. Example: if Pa ends at 180, the ratio
                                        ' becomes 150 / 180 ≈ 0.83.
                                        If Fs_STR > 1 Then
                                            temploadcase.Pa = Math.Min(temploadcase.Pa, MyModel.Hangers(this.Index).Pall)
                                            Call MyModel.Hangers(this.Index).CheckAgainstRatedStrengths(temploadcase, True, this.Lfree, False, tempsoil)

                                            temploadcase.StressCheck = this.AxialForces(Stage1) / temploadcase.Pa
                                        End If

                                    Else
                                        'Will need to resolve on site with scaled loads
                                        temploadcase.StressCheck = 999
                                    End If
                                End If
                            End If

                            '3: Pa and Pult Checks
                            Call this.MyXML(Stage1).Add_TwoParameterMultiply("Allowable Stress Ratio", "=", "", "%", "", "", System.Math.Round(temploadcase.StressCheck, 3), "")

                            this.ResultsExist(Stage1) = True
                        End If
                    Else
                        ' Timber posts are scaled the same way only when the timber code is not a
                        ' service code. Otherwise the case keeps its unscaled results and FS_ULT
                        ' is not set by it.
                        If Not TimberDesignModule.TimberDesignCodes(designSection.ConcCodeUlt).IsService Then
                            Call this.MyXML(Stage1).Add_SimpleText("Factor of Safety = " & System.Math.Round(Fs_STR, 3))

                            'Stage #2 might not have "seismic" loads - so to calculate a design FOS, we will divide the axial and moment loads by the 
                            'global FOS to have design loads, resistance, and a LS check and compare this to the ULS design value
                            this.FS_ULT(Stage1) = Fs_STR

                            'First, calculate & save the earth pressures and other loads
                            TempValue = temploadcase.SlendernessRatio
                            temploadcase.SlendernessRatio = temploadcase.SlendernessRatio / Fs_STR

                            Call this.MyXML(Stage1).Add_TwoParameterFractionExtended("Lateral Force, Pa", "=", "", "", "", "", "", "", System.Math.Round(temploadcase.SlendernessRatio, designSection.ProjectInfo.Flags), designSection.ProjectInfo.Packaging, TempValue, 1, 1, Fs_STR)

                            'Now, Divide Moment Arms
                            temploadcase.TorsionalDemand = temploadcase.TorsionalDemand / Fs_STR
                            temploadcase.Pa = temploadcase.Pa / Fs_STR
                            TempValue = temploadcase.Pa

                            Call this.MyXML(Stage1).Add_TwoParameterFractionExtended("Lateral Force, Pa", "=", "", "", "", "", "", "", System.Math.Round(temploadcase.Pa, designSection.ProjectInfo.Flags), designSection.ProjectInfo.Packaging, TempValue, 1, 1, Fs_STR)

                            'Third, MUltiply all stresses out by the Global Factor of Safety
                            temploadcase.StressCheck *= Fs_STR

                            Call this.MyXML(Stage1).Add_TwoParameterMultiply("Allowable Stress Ratio", "=", "", "%", "", "", System.Math.Round(temploadcase.StressCheck, 3), "")

                            this.ResultsExist(Stage1) = True
                        End If
                    End If

                    'Update Master String for each stress check
                    PWa = System.Math.Max(System.Math.Abs(tempsoil.MomentX) + tempsoil.Offset, System.Math.Abs(tempsoil.MomentY) + tempsoil.Spacing)
                    ' PWa is the larger of |MomentX| + Offset and |MomentY| + Spacing. Example:
                    ' moments of -40 and 30, with Offset 5 and Spacing 20, give max(45, 50) = 50.
                    ' MaxMoment keeps the largest PWa across cases.
                    MaxMoment = System.Math.Max(MaxMoment, PWa)

                    ' Ties go to the later case, because the test is >=. The stored StressCheck is
                    ' first the raw maximum, then overwritten with the value rounded to three
                    ' places, which UtilizationStr copies.
                    If temploadcase.StressCheck >= MaxStressCheck Then
                        MaxStressCheck = temploadcase.StressCheck

                        this.StressCheck(Stage1) = MaxStressCheck
                        this.MomentsPrimary(Stage1) = PWa
                        this.LayerForces(Stage1) = temploadcase.SlendernessRatio
                        this.OverloadValues(Stage1) = temploadcase.TorsionalDemand
                        this.Pall(Stage1) = temploadcase.Pa
                        this.PallSTR(Stage1) = temploadcase.Pa
                        this.StressCheck(Stage1) = System.Math.Round(temploadcase.StressCheck, 3)

                        this.UtilizationStr(Stage1) = this.StressCheck(Stage1)

                        ' The GEO values are zeroed because only structural strength is checked
                        ' here.
                        this.PallGEO(Stage1) = 0
                        this.PultGEO(Stage1) = 0
                        ' Pult, PultSTR, Depths and AxialForces2 take the values saved before
                        ' scaling, so they stay unscaled even when Fs_STR is above 1.
                        this.Pult(Stage1) = PWa_1
                        this.PultSTR(Stage1) = PWa_2
                        this.Depths(Stage1) = TempMultiplier
                        this.AxialForces2(Stage1) = TempMomentRatio

                    End If
                Catch ex As Exception
                End Try
            Next

            ' After the loop the stored moment is the maximum over all cases, replacing the
            ' governing case's moment that was written inside the loop.
            this.MomentsPrimary(Stage1) = MaxMoment

        End Sub

    End Class

End Module
