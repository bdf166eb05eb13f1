' Picks the load factor for a strip surcharge's vertical effect on one soil case, and records how
' it was chosen in a text log and, optionally, a report section. The single function starts from
' the permanent and transient factors of the active soil code. A load combination's per-case
' selector can override the choice and return early. Otherwise the sign of the summed vertical
' stage values picks one of the two factors, and that factor may then be divided by a hydrostatic
' reduction factor. The log text is appended to the caller's LCLabel on every return path.
Partial Module FootingLoadFactors


    ''' <summary>
    ''' Returns the chosen factor and appends the log text to LCLabel, so repeated calls with the
    ''' same string accumulate text. SurchargeIndex is used both as a label and as the stage row.
    ''' SoilCaseIndexNo selects the combination's surcharge entry and labels report lines, while
    ''' SoilCaseIndex selects the soil code case.
    ''' </summary>
    Public Function LoadFactor_StripSurchargeVerticalDirection(ByRef SurchargeIndex As Integer, ByRef sfc As SurchargeCalculations.Surcharge, ByRef SoilCaseIndexNo As Integer, ByRef SFC_LC As SummaryTableBuilder.DesignSection, ByRef sc As StageListHelpers.StageSettings, ByRef GUSC As SoilCodeDefaults.SoilCodeSet, ByRef SoilCaseIndex As Integer, ByRef LCLabel As String, ByRef UseLoadRED As Boolean, ByRef UseNetUplift As Boolean, ByRef HydrostaticReductionFactor As Double, ByRef LogString As String, ByRef ByPassAdd As Boolean, ByRef MainReportSection As FormulaFormatting.FractionBuilder) As Double

        ' Both factors start at 1.0, so when no soil code option is set the function picks between
        ' two equal factors.
        Dim LF_Permanent As Double = 1.0
        Dim LoadComboIndex As Integer = -1
        Dim LF_Transient As Double = 1.0
        Dim resLoad As Double = 1.0

        Dim UpperLCIndex As Integer
        Dim RowLimit As Integer
        Dim ShearStrengthLabel_SCLE As String
        Dim LF_TempAfter As Double

        Dim Log As String = ""

        ' Clamps the stage row to the last stage that exists. For example, SurchargeIndex 5 with 3
        ' stages gives row 2, and an empty stage list gives -1.
        RowLimit = Math.Min(SurchargeIndex, sfc.Stages.Count - 1)
        ShearStrengthLabel_SCLE = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(sfc.Type)


        ' Log text is only built while IsEnabled is False. Each block below dumps the four values
        ' of side 0 and side 1 at the clamped row.
        If Not IsEnabled Then
            Log = Log & LogString
            Log = Log & "Surcharge " & SurchargeIndex & " Index " & SoilCaseIndexNo & Environment.NewLine & "                σq =  " & Math.Round(sfc.GetZ(0, RowLimit), 3) & Environment.NewLine & "                τq =  " & Math.Round(sfc.GetX(0), 3) & Environment.NewLine & "                nq =  " & Math.Round(sfc.GetStageX(0, RowLimit), 3) & Environment.NewLine & "                mq =  " & Math.Round(sfc.GetStageZ(0, RowLimit), 3) & Environment.NewLine
            Log = Log & LogString
            Log = Log & "Surcharge Index 1" & Environment.NewLine & "                σq =  " & Math.Round(sfc.GetZ(1, RowLimit), 3) & Environment.NewLine & "                τq =  " & Math.Round(sfc.GetX(1), 3) & Environment.NewLine & "                nq =  " & Math.Round(sfc.GetStageX(1, RowLimit), 3) & Environment.NewLine & "                mq =  " & Math.Round(sfc.GetStageZ(1, RowLimit), 3) & Environment.NewLine
        End If
        If ByPassAdd Then
            MainReportSection.Add_SimpleText(_CWPrefix_ & sfc.Name & _CCaseTheLoadCaseIs & ShearStrengthLabel_SCLE)
        End If

        ' The soil code and multiple-code options make the same call. LF_Permanent and
        ' LF_Transient are handed to it together with the surcharge type and the selected soil
        ' case.
        If sc.SoilCode_Use Then
            Call SoilCodeDefaults.SetSoilCaseLoadFactors(sfc.Type, GUSC.Cases(SoilCaseIndex), LF_Permanent, LF_Transient, False, False)
        ElseIf sc.UseMultipleCodes Then
            Call SoilCodeDefaults.SetSoilCaseLoadFactors(sfc.Type, GUSC.Cases(SoilCaseIndex), LF_Permanent, LF_Transient, False, False)
        Else
            LF_Permanent = 1.0
        End If

        ' This is the fallback result if no later rule changes it.
        LF_TempAfter = LF_Permanent
        ' The combination override is only tried when it is switched on and the index is not
        ' negative. Any path that does not return inside it falls through to the sign rule below.
        If SFC_LC.UseLoadCombination = True And SFC_LC.LoadCombinationIndex >= 0 Then


            Try
                UpperLCIndex = LoadCombinations.GetUpperBound(0)
                LoadComboIndex = SFC_LC.LoadCombinationIndex
                ' An index past the last combination is only logged, so the sign rule decides
                ' instead.
                If LoadComboIndex > UpperLCIndex Then
                    If Not IsEnabled Then
                        Log = Log & LogString
                        Log = Log & _CWarning & "At LOAD CASE COMBINATION  : " & SFC_LC.LoadCombinationIndex & _CThereAreOnlyAAvailableLoadCombinations & UpperLCIndex & Environment.NewLine
                        Log = Log & LogString & _CThereforeProgramWillTakeIntoAccountOnlyOriginalDefinitios & Environment.NewLine
                    End If
                Else
                    ' The stored Factor acts as an integer selector, not a multiplier: -1 ignores
                    ' the surcharge, 0 takes the permanent factor, 1 takes the transient factor,
                    ' and 2 means not defined.
                    Dim RowLCLimit As Integer = LoadCombinations(LoadComboIndex).SurchargeFactors(SoilCaseIndexNo).Factor
                    Select Case RowLCLimit
                        ' Returns 0 right away, so the sign rule and the net uplift division are
                        ' skipped. The report shows the surcharge as ignored.
                        Case -1
                            LF_TempAfter = 0.0
                            If Not IsEnabled Then
                                Log = Log & LogString
                                Log = Log & _CNote & _CAtLoadCaseCombinationNo & LoadComboIndex & _CONotTakenIntoAccount
                            End If
                            If ByPassAdd Then
                                MainReportSection.Add_SimpleEqual(_CIgnoredSurcharge & LoadComboIndex & ")", SoilCaseIndexNo, CStr(0))
                            End If
                            LCLabel = LCLabel & Log
                            Return LF_TempAfter
                        ' Cases 0 and 1 also return early, which bypasses both the sign rule and
                        ' the net uplift division.
                        Case 0
                            LF_TempAfter = LF_Permanent
                            If Not IsEnabled Then
                                Log = Log & LogString
                                Log = Log & _CAtLoadCaseCombination & _CSCLoadIsDefinedAs & ShearStrengthLabel_SCLE & _CTakingIntoAccountForceType & LoadComboIndex & _CEquals & LF_TempAfter & Environment.NewLine
                            End If
                            If ByPassAdd Then
                                MainReportSection.Add_SimpleEqual(_CTakenSurcharge & LoadComboIndex & ")", SoilCaseIndexNo, CStr(Math.Round(LF_TempAfter, 3)), _CSoilClassicCaseWithForceType & ShearStrengthLabel_SCLE & _CEmptyBrackets)
                            End If
                            LCLabel = LCLabel & Log
                            Return LF_TempAfter
                        Case 1
                            LF_TempAfter = LF_Transient
                            If Not IsEnabled Then
                                Log = Log & LogString
                                Log = Log & _CAtLoadCaseCombinationNo & _CSCLoadIsDefinedAs & ShearStrengthLabel_SCLE & _CTakingIntoAccountForceType & LoadComboIndex & _CEquals & LF_TempAfter & Environment.NewLine
                            End If
                            If ByPassAdd Then
                                MainReportSection.Add_SimpleEqual(_CTakenSurcharge & LoadComboIndex & ")", SoilCaseIndexNo, CStr(Math.Round(LF_TempAfter, 3)), _CSoilClassicCaseWithForceType & ShearStrengthLabel_SCLE & _CEmptyBrackets)
                            End If
                            LCLabel = LCLabel & Log
                            Return LF_TempAfter
                        ' Case 2 returns nothing, and neither does any value not listed here. For
                        ' these, control continues to the sign rule after the warning is logged.
                        Case 2
                            If Not IsEnabled Then
                                Log = Log & LogString
                                Log = Log & _CWarning & _CAtLoadCaseCombination & LoadComboIndex & _CTheSurchargeSelectionHasBeenSetTo & LogMessage.NotDefined & _CThusNoSurchargeIsTakenIntoAccount
                            End If
                    End Select
                End If
            Catch ex As Exception
                If Not IsEnabled Then
                    Log = Log & LogString
                    Log = Log & _CWarning & "At LOAD CASE COMBINATION  : " & SFC_LC.LoadCombinationIndex & _CSomethingWentWrong
                    Log = Log & LogString & _CThereforeProgramWillTakeIntoAccountOnlyOriginalDefinitios & Environment.NewLine
                End If
            End Try
        End If

        ' The sign rule uses the sum of the vertical stage values of both sides at the clamped
        ' row. With load reduction on, a sum of zero or more takes the permanent factor and a
        ' negative sum takes the transient one. For example, -2 + 1 = -1 gives the transient
        ' factor.
        If UseLoadRED Then
            Select Case sfc.GetStageZ(0, RowLimit) + sfc.GetStageZ(1, RowLimit)
                Case Is >= 0.0
                    LF_TempAfter = LF_Permanent
                    If Not IsEnabled Then
                        Log = Log & LogString
                        Log = Log & _CDue1ToPositiveSurcharge & ShearStrengthLabel_SCLE & _CMustTakeIntoAccountTheFollowingLoadFactor & LF_TempAfter & Environment.NewLine
                    End If
                    If ByPassAdd Then
                        MainReportSection.Add_SimpleEqual(_CAtLeast1SurchargeLoad, SoilCaseIndexNo, CStr(Math.Round(LF_TempAfter, 3)), _CSoilClassicCaseWithForceType & ShearStrengthLabel_SCLE & _CEmptyBrackets)
                    End If
                Case Else
                    LF_TempAfter = LF_Transient
                    If Not IsEnabled Then
                        Log = Log & LogString
                        Log = Log & _CDue1ToOnlyInFavorOfStabilitySurchargeLoad & ShearStrengthLabel_SCLE & _CMustTakeIntoAccountTheFollowingLoadFactor & LF_TempAfter & Environment.NewLine
                    End If
                    If ByPassAdd Then
                        MainReportSection.Add_SimpleEqual(_CAllLoads, SoilCaseIndexNo, CStr(Math.Round(LF_TempAfter, 3)), _CSoilClassicCaseWithForceType & ShearStrengthLabel_SCLE & _CEmptyBrackets)
                    End If
            End Select
        Else
            ' Without load reduction the choice is inverted for non-zero sums. For example, 3 + 0
            ' = 3 takes the transient factor, while a sum of 0 still takes the permanent factor in
            ' both modes.
            Select Case sfc.GetStageZ(0, RowLimit) + sfc.GetStageZ(1, RowLimit)
                Case Is > 0.0
                    LF_TempAfter = LF_Transient
                    If Not IsEnabled Then
                        Log = Log & LogString
                        Log = Log & _CInitiallyInFavorOfInstabilitySurchargeLoad & ShearStrengthLabel_SCLE & _CMustTakeIntoAccountTheFollowingLoadFactor & LF_TempAfter & Environment.NewLine
                    End If
                    If ByPassAdd Then
                        MainReportSection.Add_SimpleEqual(_CEquals, SoilCaseIndexNo, CStr(Math.Round(LF_TempAfter, 3)), _CSoilClassicCaseWithForceType & ShearStrengthLabel_SCLE & _CEmptyBrackets)
                    End If
                Case Else
                    LF_TempAfter = LF_Permanent
                    If Not IsEnabled Then
                        Log = Log & LogString
                        Log = Log & _CInitiallyAgainstInstabilitySurchargeLoad & ShearStrengthLabel_SCLE & _CMustTakeIntoAccountTheFollowingLoadFactor & LF_TempAfter & Environment.NewLine
                    End If
                    If ByPassAdd Then
                        MainReportSection.Add_SimpleEqual(_CAtLeast1SurchargeLoad, SoilCaseIndexNo, CStr(Math.Round(LF_TempAfter, 3)), _CSoilClassicCaseWithForceType & ShearStrengthLabel_SCLE & _CEmptyBrackets)
                    End If
            End Select
        End If


        ' Net uplift divides the factor chosen so far. For example, 1.35 / 0.9 gives 1.5.
        If UseNetUplift Then
            resLoad = LF_TempAfter
            ' resLoad keeps the undivided factor so that the log and the report can show both
            ' terms of the division.
            LF_TempAfter = resLoad / HydrostaticReductionFactor
            If Not IsEnabled Then
                Log = Log & LogString
                Log = Log & _CDueToApplyingNetUpliftBasePressure & Math.Round(resLoad, 3) & _CASterisk & Math.Round(HydrostaticReductionFactor, 3) & " = " & Math.Round(LF_TempAfter, 3) & Environment.NewLine
            End If
            If ByPassAdd Then
                ' Writes the division as a fraction line, with the undivided factor over the
                ' hydrostatic reduction factor and the rounded result.
                MainReportSection.Add_TwoParameterFractionExtended(_CEmptyParanthesis, "LF", _CEmptyParanthesis, SoilCaseIndexNo, "", _CEmptyParanthesis, " / ", "", CStr(Math.Round(LF_TempAfter, 3)), _CDueToApplyingNetUpliftBasePressureAsterisk, Math.Round(resLoad, 3), 1.0, 1.0, Math.Round(HydrostaticReductionFactor, 3))
            End If
        End If


        If Not IsEnabled Then
            Log = Log & LogString
            Log = Log & _CTherefore & SoilCaseIndexNo & Environment.NewLine
        End If

        ' Same append as on the early returns, so LCLabel ends with this call's log on every path.
        LCLabel = LCLabel & Log


        Return LF_TempAfter

    End Function

End Module
