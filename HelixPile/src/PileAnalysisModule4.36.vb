Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Fills one weight-per-length value for each stress point from the first helicalPile.Li
        ''' entry whose NonHelicalIndex matches the point's NHsectionID, then integrates those
        ''' values along the pile with the trapezoidal rule. A point with no matching entry, or
        ''' whose matching shape code is neither 4 nor 2, keeps 0. Example: neighbouring values 2
        ''' and 4 that lie 3 apart add (2 + 4) * 3 / 2 = 9 to the total.
        ''' </summary>
        Public Shared Function CalculatePileWeightOnStressPoints(ByRef MyPile As MOD_HelicalPileResults.StressPoint, ByVal PileLengths As List(Of Double), ByRef PileAxialLengths_Number As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByRef VerticalRebars As MaterialRoutines.Material(), ByRef HorizontalRebars As MaterialRoutines.Material(), ByRef ConfiningRebars As MaterialRoutines.Material(), ByRef helicalPile As MOD_Helical.Helical_Pile, ByRef ProExtraInfo As CountryLookup.ProjectModel) As Double
            ' The array has one slot per stress point because its upper bound is taken from
            ' MyPile.X.
            Dim StressPointStructurePile_Weight(MyPile.X.GetUpperBound(0)) As Double
            Dim myCurrentPile_Weight As Double
            ' Both loops count from 1, so every array access subtracts 1 to use 0-based positions.
            For i = 1 To MyPile.X.GetUpperBound(0) + 1
                For j = 1 To helicalPile.Li.Count
                    If helicalPile.Li(j - 1).NonHelicalIndex = MyPile.NHsectionID(i - 1) Then
                        ' dL equals (ArcLength - distance) / Increment. Example: ArcLength 10,
                        ' distance 4 and Increment 2 give (4 - 10) / -2 = 3. It is held as a
                        ' Single, so it carries less precision than the Double inputs.
                        Dim dL As Single = (StressPointDistanceFromStart(i - 1, MyPile) - helicalPile.Li(j - 1).ArcLength) / -helicalPile.Li(j - 1).Increment
                        If helicalPile.Li(j - 1).IsTampered Then
                            ' Calling ShapeExcav with no arguments yields the shape code used to
                            ' choose the branch. Codes other than 4 and 2 leave this point's
                            ' weight at 0.
                            If CountryLookup.NonHelicalSections(helicalPile.Li(j - 1).NonHelicalIndex).ShapeExcav() = 4 Then
                                ' The two areas are taken at offset 0 and at offset dL, and the
                                ' results are late-bound Objects. Their ratio scales the entry's
                                ' PileLengths value. Example: PileLengths 5 with areas 0.2 and 0.1
                                ' gives 5 * 0.1 / 0.2 = 2.5.
                                Dim MyAxialArea As Object = CountryLookup.NonHelicalSections(helicalPile.Li(j - 1).NonHelicalIndex).ShapeExcav(helicalPile.PileTipIsPlugged, 0, True, helicalPile.Li(j - 1).PreviousSection)
                                Dim MyCurrentAxialArea As Object = CountryLookup.NonHelicalSections(helicalPile.Li(j - 1).NonHelicalIndex).ShapeExcav(helicalPile.PileTipIsPlugged, dL, True, helicalPile.Li(j - 1).PreviousSection)
                                StressPointStructurePile_Weight(i - 1) = PileLengths(j - 1) * MyCurrentAxialArea / MyAxialArea
                            ElseIf CountryLookup.NonHelicalSections(helicalPile.Li(j - 1).NonHelicalIndex).ShapeExcav() = 2 Then
                                Dim RoundShawft As SectionModule.ConcreteSection = CountryLookup.NonHelicalSections(helicalPile.Li(j - 1).NonHelicalIndex).RoundTube_Concrete
                                ' The weight comes from the round concrete section with the three
                                ' rebar sets and the project's rebar steel, so it does not depend
                                ' on dL.
                                StressPointStructurePile_Weight(i - 1) = RoundShawft.GetWeight(projectInfo, VerticalRebars, ConfiningRebars, HorizontalRebars, ProExtraInfo.RebarSteel)
                            End If
                        Else
                            ' An entry not flagged IsTampered takes its PileLengths value
                            ' unchanged.
                            StressPointStructurePile_Weight(i - 1) = PileLengths(j - 1)
                        End If
                        ' Only the first matching Li entry is used, so later entries with the same
                        ' NonHelicalIndex are ignored.
                        Exit For
                    End If
                Next
            Next
            ' This loop visits consecutive pairs (i, i + 1). With a single stress point it never
            ' runs and the function returns 0.
            For i = 0 To MyPile.X.GetUpperBound(0) - 1
                Dim dXStressPoints As Double = StressPointDistanceFromNodes(i, i + 1, MyPile)
                myCurrentPile_Weight += (StressPointStructurePile_Weight(i) + StressPointStructurePile_Weight(i + 1)) * dXStressPoints / 2
            Next
            Return myCurrentPile_Weight
        End Function

        ''' <summary>
        ''' Runs the structural capacity check once per stage, only when the pile is helical and
        ''' active in that stage. Stages beyond the end of SettingsList reuse its last entry, so
        ''' SettingsList must hold at least one item.
        ''' </summary>
        Public Sub CalculateStructuralCapAllStages(ByRef MyPile As MOD_Helical.Helical_Pile, ByRef MySection As SummaryTableBuilder.DesignSection, ByRef Anchors As MOD_Helical.Helical_Anchor(), ByRef Analysis As MOD_HelicalPileResults.HelicalPileResults, ByRef LoadGroups As Loads.LoadGroup, ByRef SettingsList As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings))
            For Stage = 0 To MyPile.IsActive.GetUpperBound(0)
                If MyPile.IsHelical() AndAlso MyPile.IsActive(Stage) Then
                    Dim SettingsIndex As Integer = Math.Min(Stage, SettingsList.Count - 1)
                    ' Each stage writes its results into its own report, Analysis.MyXML(Stage).
                    CalculateStructuralCapacityWithCodes(Stage, MyPile, MySection, Anchors, Analysis.MyXML(Stage), LoadGroups, Analysis, SettingsList(SettingsIndex))
                End If
            Next
        End Sub

        Public Sub CalculateStructuralCapacityWithCodes(ByRef Stage As Integer, ByRef MyPile As MOD_Helical.Helical_Pile, ByRef MySection As SummaryTableBuilder.DesignSection, ByRef Anchors As MOD_Helical.Helical_Anchor(), ByRef Report As FormulaFormatting.FractionBuilder, ByRef LoadGroups As Loads.LoadGroup, ByRef Analysis As MOD_HelicalPileResults.HelicalPileResults, ByRef Settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            Dim MyBeamLoad As BeamLoadFunctions.BeamLoad
            Dim BeamCheck As SteelBeamXml.BeamCheckData
            Dim BeamSection As SteelBeamXml.SteelBeamSection
            ' Builds the steel beam section from the anchor found at MyPile.Index.
            PassToSteelBeam(BeamSection, Anchors(MyPile.Index), Stage, Analysis, MyPile)
            Dim ErrorMessage As String
            ' A positive axial load is passed as compression (False), and zero or a negative load
            ' as tension (True). In both cases the report shows the magnitude.
            If LoadGroups.AxialPrimary(Stage) > 0 Then
                Report.Add_SimpleText("" & CStr(Stage))
                Report.Add_SimpleEqual("", "", CStr(Math.Round(LoadGroups.AxialPrimary(Stage), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                PassLoadToBeamLoad(LoadGroups, MyBeamLoad, Stage, False)
            Else
                Report.Add_SimpleText("" & CStr(Stage))
                Report.Add_SimpleEqual("", "", CStr(Math.Round(-LoadGroups.AxialPrimary(Stage), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                PassLoadToBeamLoad(LoadGroups, MyBeamLoad, Stage, True)
            End If
            ' The first ratio is |axial force| / PallSTR. Example: 50 / 100 = 0.5. A non-positive
            ' PallSTR stores 999, which then wins the Math.Max below.
            If Analysis.PallSTR(Stage) > 0 Then
                Analysis.StressCheckSTRcomp(Stage) = Math.Abs(MyBeamLoad.AxialForce) / Analysis.PallSTR(Stage)
                Report.Add_TwoParameterFractionExtended("", "", "", "", "", "", "", "", CStr(Math.Round(Analysis.StressCheckSTRcomp(Stage), 2)), "", Math.Round(Math.Abs(MyBeamLoad.AxialForce), CountryLookup.Project3D.GeneralInfo.RoundingDigits), 1, 1, Math.Round(Analysis.PallSTR(Stage), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                If Analysis.StressCheckSTRcomp(Stage) > 1 Then
                    Report.Add_SimpleText("")
                End If
            Else
                Analysis.StressCheckSTRcomp(Stage) = 999
                Report.Add_SimpleText("")
            End If
            Dim FS As Double = 1
            ' The wall factor scales the loads before the code check only when the code record is
            ' enabled and the stage asks for it. Because `And` is used, both conditions are
            ' evaluated every time.
            If SteelCodes.CodeRecords(MySection.SteelCodeIndex).IsEnabled And MySection.Stages(Stage).UseWallFS Then
                FS = MySection.Stages(Stage).FS_STR_Wall
                MultiplyBeamLoadsByFactor(MyBeamLoad, FS)
                Report.Add_SimpleEqual("", "", CStr(Math.Round(FS, 2)), "")
            End If
            PassBeamCheckOptions(BeamCheck, Stage, MySection, Analysis)
            Dim EmptyReport As New FormulaFormatting.FractionBuilder()
            Dim Checker As New SteelDesignChecks.BeamChecker()
            ' Fills BeamCheck, including StressCheck and Pa, using the section's own steel code.
            Checker.Analyze_SteelBeamComb(BeamSection, MyBeamLoad, BeamCheck, ErrorMessage, SteelCodes.CodeRecords(MySection.SteelCodeIndex), MySection.ProjectInfo.UnitSystem, 0, False, Report, MySection.ProjectInfo, Nothing)
            ' Under compression, when the code check gives the larger ratio, PallSTR is reduced in
            ' proportion. Example: ratio 0.5, StressCheck 0.8 and PallSTR 100 give 100 * 0.5 / 0.8
            ' = 62.5.
            If LoadGroups.AxialPrimary(Stage) > 0 AndAlso Analysis.StressCheckSTRcomp(Stage) < BeamCheck.StressCheck Then
                If Analysis.PallSTR(Stage) > 0 Then
                    Analysis.PallSTR(Stage) *= Analysis.StressCheckSTRcomp(Stage) / BeamCheck.StressCheck
                    Report.Add_TwoParameterFraction("", "", "", "", CStr(Math.Round(BeamCheck.StressCheck, 2)), "", CStr(Math.Round(Analysis.PallSTR(Stage), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b)
                Else
                    Analysis.PallSTR(Stage) = Math.Min(Analysis.PallSTR(Stage), BeamCheck.Pa)
                End If
            End If
            ' The governing ratio is the larger of the allowable-load ratio and the code ratio.
            Analysis.StressCheckSTRcomp(Stage) = Math.Max(Analysis.StressCheckSTRcomp(Stage), BeamCheck.StressCheck)
            Report.Add_SimpleEqual("", "", CStr(Math.Round(Analysis.StressCheckSTRcomp(Stage), 2)), "")
            Report.Add_SimpleText("")
            ' A section code flagged IsService is replaced by record 3 for the ultimate run. Any
            ' other code is used as is.
            Dim CodeIndex As Integer = 3
            If Not SteelCodes.CodeRecords(MySection.SteelCodeIndex).IsService Then
                CodeIndex = MySection.SteelCodeIndex
            End If
            ' The second run reuses MyBeamLoad, already multiplied by any wall factor, and
            ' overwrites BeamCheck.
            Checker.Analyze_SteelBeamComb(BeamSection, MyBeamLoad, BeamCheck, ErrorMessage, SteelCodes.CodeRecords(CodeIndex), MySection.ProjectInfo.UnitSystem, 0, False, Report, MySection.ProjectInfo, Nothing)
            ' Math.Min means Pa can only lower PultSTR.
            Analysis.PultSTR(Stage) = Math.Min(Analysis.PultSTR(Stage), BeamCheck.Pa)
            Report.Add_SimpleEqual("", "", CStr(Math.Round(Analysis.PultSTR(Stage), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b & "")
            CheckMechanicalStrength(MyPile, Anchors(MyPile.Index), Stage, MySection, SteelCodes.CodeRecords(MySection.SteelCodeIndex), Report, Analysis, Settings)
        End Sub
    End Class
End Module
