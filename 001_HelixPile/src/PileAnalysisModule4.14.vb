Partial Friend Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        Public Sub CalculateStressPointDesignShearNH(ByRef profile As CountryLookup.ProjectModel,
                                                                         ByVal profileIndex As Integer,
                                                                         ByVal pilePoints As BoringHelpers.Boring,
                                                                         ByVal pilePointsIndex As Integer,
                                                                         ByRef PYpileRES As List(Of EarthPressure.SoilLayer2),
                                                                         ByRef WEDGEeffect As SoilCodeDefaults.SoilCodeSet,
                                                                         ByRef Stage As SummaryTableBuilder.DesignSection,
                                                                         ByRef Verbose_output As Boolean,
                                                                         ByRef IsComb_episodic_Event As Boolean,
                                                                         ByRef IsFatigue As Boolean,
                                                                         ByRef errString As String,
                                                                         ByRef HPILE As MOD_HelicalPileResults.StressPoint,
                                                                         ByRef results As FormulaFormatting.FractionBuilder,
                                                                         ByRef material As MOD_Helical.Helical_Pile,
                                                                         ByRef AnalysisOptions As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                                         ByRef switches As MOD_HelicalPileResults.HelicalPileResults,
                                                                         ByVal PlasticSettings As Boolean,
                                                                         ByRef havePYerror As Boolean,
                                                                         Optional ByRef messageDoNotShowAgain As Boolean = False)

            'determine index
            Dim SPTIndex As Integer = -1
            Dim DCPIndex As Integer = -1

            If profile.SptRecords IsNot Nothing AndAlso Stage.SPTindex >= BinaryResources.GetInt(1) Then
                If Stage.SPTindex <= profile.SptRecords.Count - BinaryResources.GetInt(0) Then
                    SPTIndex = Math.Min(Stage.SPTindex, profile.SptRecords.Count - BinaryResources.GetInt(0))
                    AdjustStressPointsFromSPTrecord(profileIndex, Stage, profile.SptRecords(Stage.SPTindex), WEDGEeffect, HPILE, AnalysisOptions.SoilFrictionFromSPT, AnalysisOptions, material, switches)

                End If
                If Stage.SPTindex <= profile.SptRecords.Count - BinaryResources.GetInt(0) Then
                    If AnalysisOptions.LateralAssume.EstimatePropertiesFromSPTOrCPT Then
                        AdjustStressPointsLateralAnalysisParameters(profileIndex, Stage, profile.SptRecords(Stage.SPTindex), HPILE, AnalysisOptions)

                    End If
                End If
            End If

            If Stage.DCP_Index >= BinaryResources.GetInt(1) AndAlso profile.DCP_Records IsNot Nothing Then
                If Stage.DCP_Index <= profile.DCP_Records.Count - BinaryResources.GetInt(0) Then
                    AdjustStressPointsFromDCPrecord(profileIndex, Stage, profile.DCP_Records(Stage.DCP_Index), WEDGEeffect, HPILE, AnalysisOptions.SoilFrictionFromSPT, AnalysisOptions, material, switches)
                    DCPIndex = Stage.DCP_Index
                    If AnalysisOptions.LateralAssume.EstimatePropertiesFromSPTOrCPT Then

                        AdjustStressPointsLateralAnalysisParametersDCP(profileIndex, Stage, profile.DCP_Records(Stage.DCP_Index), HPILE, AnalysisOptions)

                    End If
                End If
            End If

            If If(Stage.CPTindex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(AnalysisOptions.IgnoreCPTsoilStrengths, 1, 0) = BinaryResources.GetInt(1) AndAlso profile.CptRecords IsNot Nothing Then
                If Stage.CPTindex <= profile.CptRecords.Count - BinaryResources.GetInt(0) Then
                    AdjustStressPointsFromCPTlog(profileIndex, Stage, profile.CptRecords(Stage.CPTindex), WEDGEeffect, HPILE, AnalysisOptions.SoilFrictionFromSPT, material, AnalysisOptions, profile)
                End If
            End If

            SetStressPointSHeffect(profileIndex, pilePoints, PYpileRES, WEDGEeffect, Stage, Verbose_output, IsComb_episodic_Event, IsFatigue, errString, HPILE, material.IsHelical, SPTIndex, material, AnalysisOptions, DCPIndex)

            'update effects
            Select Case material.GeneralType

                Case 0
                    Set_Dshaft_AtStressPointsNH(HPILE, material)
                    Set_XYwidthsStressPointsNH(HPILE, material, Stage.ProjectInfo)
                Case BinaryResources.GetInt(3)
                    Set_Dshaft_AtStressPointsStoneColumns(HPILE, material)
                    Set_XYwidthsStressPointsStoneColumns(HPILE, material, Stage.ProjectInfo)
            End Select


            'update design shear
            SetStressPointDesignShearNH(profileIndex, HPILE, Verbose_output, Stage, AnalysisOptions, errString, CountryLookup.HelicalAnchors(material.Index), results, material)


            If Stage.SPTindex >= BinaryResources.GetInt(1) Then

                Try
                    If AnalysisOptions.UseTexasDOTcone AndAlso profile.SptRecords(Stage.SPTindex).IsTexasCone Then 'Texas cone and torque cone
                        Select Case AnalysisOptions.TXdotMethod
                            Case 0 'cone
                                SetStressPointDesignShearTexasCone(profileIndex, HPILE, Stage, AnalysisOptions, errString, CountryLookup.HelicalAnchors(material.Index), results, material, profile.SptRecords(Stage.SPTindex))
                            Case 1
                                SetStressPointDesignShearTexasConeSalman(profileIndex, HPILE, Stage, AnalysisOptions, errString, CountryLookup.HelicalAnchors(material.Index), results, material, profile.SptRecords(Stage.SPTindex))
                            Case 2
                                SetStressPointDesignShearTexasConeSalman2024(profileIndex, HPILE, Stage, AnalysisOptions, errString, CountryLookup.HelicalAnchors(material.Index), results, material, profile.SptRecords(Stage.SPTindex))
                        End Select
                    End If
                Catch ex As Exception

                End Try
            End If

            If Stage.DCP_Index >= BinaryResources.GetInt(1) Then

                Try
                    If AnalysisOptions.DCP_Method > BinaryResources.GetInt(1) Then


                        Select Case AnalysisOptions.DCP_Method
                            Case BinaryResources.GetInt(0)

                                'update design shear 
                                SetStressPointDesignShearTRM_DIP(profileIndex, HPILE, Stage, AnalysisOptions, errString, CountryLookup.HelicalAnchors(material.Index), results, material, profile.DCP_Records(Stage.DCP_Index))

                        End Select
                    End If
                Catch ex As Exception
                End Try
            End If

            If Stage.CPTindex >= BinaryResources.GetInt(1) AndAlso profile.CptRecords IsNot Nothing Then
                If Stage.CPTindex <= profile.CptRecords.Count - BinaryResources.GetInt(0) Then
                    If AnalysisOptions.CPT_fsSideMethod > BinaryResources.GetInt(1) Then
                        AdjustStressPointDesignShearFromCPTlog(AnalysisOptions.CPT_fsSideMethod, profileIndex, Stage, profile.CptRecords(Stage.CPTindex), WEDGEeffect, HPILE, AnalysisOptions.CPT_fs_PercentToUpper, material, AnalysisOptions, havePYerror, messageDoNotShowAgain, BinaryResources.GetInt(1) <> 0)
                    End If
                End If
            End If

            'nonredundant effects
            AdjustDesignShearForNonRedundantPiles(profileIndex, HPILE, material, WEDGEeffect, results)

        End Sub

        Public Sub PassSectionTypeToStressPoints(ByRef HPILE As MOD_HelicalPileResults.StressPoint, ByRef profileIndex As Integer, ByRef SLE As MOD_Helical.Helical_Anchor, ByRef material As MOD_Helical.Helical_Pile)

            Dim lastIndex As Integer = HPILE.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))

            'Set Default PY profile for shaft in grout zone
            Dim Pysection_type_for_Shaft_in_GroutZone As Integer = BinaryResources.GetInt(1)

            If (SLE.SectionType = BinaryResources.GetInt(1) Or SLE.SectionType = BinaryResources.GetInt(3)) AndAlso material.ShaftIsGrouted Then
                Pysection_type_for_Shaft_in_GroutZone = BinaryResources.GetInt(0)
                If material.ShaftGroutDiameter > SLE.Dp Then
                    'SHAFT GROUTED AND PILE IS GROUTED, USE LATERAL ASSESSMENT FOR GROUT
                    Pysection_type_for_Shaft_in_GroutZone = BinaryResources.GetInt(3)
                End If
            End If
            For i = BinaryResources.GetInt(1) To lastIndex
                HPILE.PYpileRES(i).SECTION_TYPE = Pysection_type_for_Shaft_in_GroutZone
            Next

            Dim XYsect1 As Integer
            Dim XYsect2 As Integer
            Dim distance As Double
            If material.ShaftGroutLimitLength And material.ShaftIsGrouted Then
                distance = material.Lfree + material.Lfix - material.ShaftGrout_Offset
                For i = BinaryResources.GetInt(1) To lastIndex
                    XYsect2 = BinaryResources.GetInt(1)
                    If StressPointDistanceFromNodes(XYsect2, i, HPILE) > distance Then
                        HPILE.PYpileRES(i).SECTION_TYPE = BinaryResources.GetInt(1)
                    End If
                Next

            End If

            If SLE.HasExternalPipe Then
                distance = material.Lexternal
                'SET PROFILE FOR EXTERNAL PIPE 
                Dim external_Pipe_section_type As Integer = BinaryResources.GetInt(2)
                If material.ShaftIsGrouted Then
                    external_Pipe_section_type = BinaryResources.GetInt(15)
                End If

                For i = BinaryResources.GetInt(1) To lastIndex

                    XYsect2 = BinaryResources.GetInt(1)
                    If StressPointDistanceFromNodes(XYsect2, i, HPILE) <= distance Then
                        HPILE.PYpileRES(i).SECTION_TYPE = external_Pipe_section_type
                    End If

                Next
            End If

            If SLE.HasExternalRC Then

                'Exterior reinforcement
                Pysection_type_for_Shaft_in_GroutZone = BinaryResources.GetInt(16)
                XYsect1 = BinaryResources.GetInt(17)

                distance = material.Lexternal
                Dim bondlength As Double = material.LrcONLY
                If bondlength = BinaryResources.GetDouble(8) Then bondlength = BinaryResources.GetDouble(3)

                For i = BinaryResources.GetInt(1) To lastIndex

                    XYsect2 = BinaryResources.GetInt(1)
                    Dim tempD As Double = StressPointDistanceFromNodes(XYsect2, i, HPILE)
                    If tempD <= distance Then
                        'exterior concrete casing
                        HPILE.PYpileRES(i).SECTION_TYPE = Pysection_type_for_Shaft_in_GroutZone
                    End If

                    If tempD <= bondlength Then
                        HPILE.PYpileRES(i).SECTION_TYPE = XYsect1
                    End If
                Next

            End If

        End Sub

        Public Function Return_DesignPileWeight(ByRef stageIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef loadDirection As Integer, ByRef results As FormulaFormatting.FractionBuilder, ByRef defaultFactor As Double, ByRef material As MOD_Helical.Helical_Pile) As Double

            Dim codeSet As New SoilCodeDefaults.SoilCodeSet
            codeSet.ResetCases(BinaryResources.GetInt(1))
            Dim codeIndex As Integer = design.Return_UserCodeIndex()
            design.Return_TempUserCode(stageIndex, codeIndex, codeSet)
            Return Return_DesignPileWeightBase(stageIndex, design, loadDirection, results, defaultFactor, codeSet, material)

        End Function

        Public Function Return_DesignPileWeightBase(ByRef stageIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef loadDirection As Integer, ByRef results As FormulaFormatting.FractionBuilder, ByRef defaultFactor As Double, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef material As MOD_Helical.Helical_Pile) As Double

            Dim weight As Double = material.PileWeight
            Dim factorUnfavourable As Double = defaultFactor
            Dim factorFavourable As Double = defaultFactor

            If design.Stages(stageIndex).SoilCode_Use Or design.Stages(stageIndex).UseMultipleCodes Then
                factorUnfavourable = codeSet.Cases(BinaryResources.GetInt(1)).F_LP
                factorFavourable = codeSet.Cases(BinaryResources.GetInt(1)).F_LPfavor
                If codeSet.IsActive6 Then
                    factorUnfavourable = codeSet.Cases(BinaryResources.GetInt(1)).FS_DeadLoad.ValMax
                    factorFavourable = codeSet.Cases(BinaryResources.GetInt(1)).FS_DeadLoad.ValMin
                End If
            End If

            results.Add_SimpleEqual(TextDecoder.Decode("", 61548), TextDecoder.Decode("", 57949), CStr(Math.Round(material.PileWeight, design.ProjectInfo.RoundingDigits)), design.ProjectInfo.BaseIndex)

            If loadDirection >= BinaryResources.GetInt(1) Then
                weight *= factorUnfavourable
                results.Add_TwoParameterMultiply(TextDecoder.Decode("", 62389), TextDecoder.Decode("", 63219), TextDecoder.Decode("", 61548), TextDecoder.Decode("", 57949), TextDecoder.Decode("", 63460), TextDecoder.Decode("", 62118), CStr(Math.Round(weight, design.ProjectInfo.RoundingDigits)), design.ProjectInfo.BaseIndex)
            Else
                weight *= factorFavourable
                results.Add_TwoParameterMultiply(TextDecoder.Decode("", 62389), TextDecoder.Decode("", 61946), TextDecoder.Decode("", 61548), TextDecoder.Decode("", 57949), TextDecoder.Decode("", 63460), TextDecoder.Decode("", 63166), CStr(Math.Round(weight, design.ProjectInfo.RoundingDigits)), design.ProjectInfo.BaseIndex)
            End If

            Return weight

        End Function

    End Class

End Module
