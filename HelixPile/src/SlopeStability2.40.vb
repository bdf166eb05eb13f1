Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Chooses a building's slope load factor from F_LP and F_LPfavor. A combination setting
        ''' can override the choice; otherwise Building.X0 is compared with GroundElevation. The
        ''' result is optionally divided by an overstrength factor, and the trace is appended to
        ''' AnalysisReport.
        ''' </summary>
        Public Function LoadFactorSlope_Building(
    ByRef StoryIndex As Integer,
    ByRef Building As BuildingModel.Building,
    ByRef BuildingIndex As Integer,
    ByRef DesignSection As SummaryTableBuilder.DesignSection,
    ByRef UseCodeFactors As Boolean,
    ByRef CodeSet As SoilCodeDefaults.SoilCodeSet,
    ByRef CaseIndex As Integer,
    ByRef AnalysisReport As String,
    ByRef stripindex As Integer,
    ByRef ApplyOverstrength_Slope As Boolean,
    ByRef OverstrengthFactor_Slope As Double,
    ByRef GroundElevation As Double) As Double


            Dim strati As String
            Dim DesignLoadFactor_Slope As Double = BinaryResources.GetDouble(9)

            Dim loadComboIdx As Integer = -1

            Dim straf As Double = BinaryResources.GetDouble(9)
            Dim SF_factor_Slope As Double = BinaryResources.GetDouble(9)


            Dim combobeginindex As Integer = Math.Min(StoryIndex, Building.IsActive.GetUpperBound(0))

            strati += vbTab & ""

            strati = strati & "" & StoryIndex & "" & BuildingIndex & "" & Building.Name & ""


            Dim i1 As Integer
            Dim groundElev As Double
            Dim stratiB As String = ""

            ' Without code factors, straf keeps its GetDouble(9) start value, so both candidates
            ' become equal.
            If UseCodeFactors = True Then

                DesignLoadFactor_Slope = CodeSet.Cases(CaseIndex).F_LP
                straf = CodeSet.Cases(CaseIndex).F_LPfavor

            Else

                DesignLoadFactor_Slope = BinaryResources.GetDouble(9)

            End If

            SF_factor_Slope = DesignLoadFactor_Slope

            Dim gesSF_Slope As Double

            If DesignSection.UseLoadCombination And DesignSection.LoadCombinationIndex >= 0 Then

                Try

                    i1 = FootingLoadFactors.LoadCombinations.GetUpperBound(0)
                    loadComboIdx = DesignSection.LoadCombinationIndex
                    ' An index past the last combination jumps to the label at the end of the Try,
                    ' so control still reaches the ground-elevation test.
                    If loadComboIdx > i1 Then 'this should not happen, but in case it does, we will handle it gracefully

                        strati += vbTab & "" & DesignSection.LoadCombinationIndex & "" & i1 & ""
                        strati += vbTab

                        GoTo Load_Combination_Not_Available
                    End If

                    ' The building's factor in the combination decides the result. A value of -1
                    ' gives GetDouble(8), 0 gives the design factor and 1 gives straf, and each of
                    ' these skips the ground test. A value of 2, or any other value, continues to
                    ' the ground test.
                    Select Case FootingLoadFactors.LoadCombinations(loadComboIdx).BuildingFactors(BuildingIndex).Factor

                        Case -1
                            SF_factor_Slope = BinaryResources.GetDouble(8)
                            strati += vbTab & "" & loadComboIdx & ""
                            GoTo Apply_Overstrength

                        Case 0
                            SF_factor_Slope = DesignLoadFactor_Slope
                            strati += vbTab & "" & loadComboIdx & "" & SF_factor_Slope & ""
                            GoTo Apply_Overstrength

                        Case 1
                            SF_factor_Slope = straf
                            strati += vbTab & "" & loadComboIdx & "" & SF_factor_Slope & ""
                            GoTo Apply_Overstrength

                        Case 2
                            strati += vbTab & "" & loadComboIdx & ""

                    End Select

Load_Combination_Not_Available:

                Catch ex As Exception
                    strati += vbTab & "" & DesignSection.LoadCombinationIndex & ""
                    strati += vbTab

                End Try
            End If

            groundElev = GroundElevation


            ' With stripindex ≤ 0, an X0 at or below GroundElevation gives the design factor and a
            ' higher X0 gives straf. Any stripindex > 0 reverses this. For example, X0 3 with
            ' ground 5 gives the design factor for stripindex 0 and straf for stripindex 1.
            If stripindex <= 0 Then

                If Building.X0 <= groundElev Then

                    SF_factor_Slope = DesignLoadFactor_Slope

                    strati += "" & stratiB & "" & SF_factor_Slope & ""

                Else

                    SF_factor_Slope = straf

                    strati += "" & stratiB & "" & SF_factor_Slope & ""

                End If


            Else 'not first band

                If Building.X0 <= groundElev Then

                    SF_factor_Slope = straf

                    strati += "" & stratiB & "" & SF_factor_Slope & ""

                Else

                    SF_factor_Slope = DesignLoadFactor_Slope

                    strati += "" & stratiB & "" & SF_factor_Slope & ""

                End If
            End If

Apply_Overstrength:

            ' gesSF_Slope keeps the factor before division for the report; a factor excluded by
            ' the combination passes through here as well.
            If ApplyOverstrength_Slope = True Then

                gesSF_Slope = SF_factor_Slope
                SF_factor_Slope /= OverstrengthFactor_Slope

                strati += "" & Math.Round(gesSF_Slope, 3) & "" & Math.Round(OverstrengthFactor_Slope, 3) & "" & Math.Round(SF_factor_Slope, 3) & ""

            End If


            strati += "" & BuildingIndex & ""

            ' AnalysisReport is passed ByRef and accumulates one block per building call.
            AnalysisReport = AnalysisReport & strati

            Return SF_factor_Slope

        End Function
    End Class
End Module
