' Chooses the load factor for one uniform area surcharge, appends a trace of the choice to the
' caller's log string, and returns the factor. The unfavourable and favourable factors come from
' case sun_ of Sequenze, picked by whether the surcharge is permanent, unless neither code option
' is set. A load combination selected on CombList can then fix the factor. Otherwise the factor
' depends on ip_ and on where the load's first X lies against the last left surface point. When
' getCombination is True, the chosen factor is divided by Combination_loadfactor.
Partial Friend Module FootingLoadFactors

    Public Function LoadFactor_UniformAreaSurcharge(ByRef dpm_ As Integer, ByRef targetObj As UniformSurchargeTools.UniformSurcharge, ByRef Pti As Integer, ByRef CombList As SummaryTableBuilder.DesignSection, ByRef SoilAnalysisVariables_Local As StageListHelpers.StageSettings, ByRef Sequenze As SoilCodeDefaults.SoilCodeSet, ByRef sun_ As Integer, ByRef logstring As String, ByRef ip_ As Integer, ByRef getCombination As Boolean, ByRef Combination_loadfactor As Double) As Double

        Dim myLog As String = ""

        Dim FL As Double = BinaryResources.GetDouble(9)
        Dim ComboIndex As Integer = -1
        Dim FL_F As Double = BinaryResources.GetDouble(9)
        Dim r_FL_F As Double = BinaryResources.GetDouble(9)

        Dim idisc_Start As Double
        Dim idisc_Final As Integer

        Dim CodeSTR As String

        ' Clamps dpm_ to the last index of IsActive before Z and LoadValues are read for the log,
        ' so with dpm_ 7 and an upper bound of 4, index 4 is read.
        Dim DPMSUB As Integer = Math.Min(dpm_, targetObj.IsActive.GetUpperBound(0))

        If targetObj.IsPerm Then
            CodeSTR = ""
        Else
            CodeSTR = ""
        End If

        myLog += ""
        myLog += "Checking Area Load " & dpm_ & "" & Pti & "" & System.Math.Round(targetObj.Z(DPMSUB), 3) & "" & System.Math.Round(targetObj.LoadValues(DPMSUB), 3) & ""

        ' Both code branches read the same fields: variable loads take F_LV and F_LVfavor, and
        ' permanent loads take F_LP and F_LPfavor.
        If SoilAnalysisVariables_Local.SoilCode_Use = True Then

            If targetObj.IsPerm = False Then
                FL = Sequenze.Cases(sun_).F_LV
                FL_F = Sequenze.Cases(sun_).F_LVfavor
            Else
                FL = Sequenze.Cases(sun_).F_LP
                FL_F = Sequenze.Cases(sun_).F_LPfavor
            End If

        ElseIf SoilAnalysisVariables_Local.UseMultipleCodes = True Then

            If targetObj.IsPerm = False Then
                FL = Sequenze.Cases(sun_).F_LV
                FL_F = Sequenze.Cases(sun_).F_LVfavor
            Else
                FL = Sequenze.Cases(sun_).F_LP
                FL_F = Sequenze.Cases(sun_).F_LPfavor
            End If

        Else

            FL = BinaryResources.GetDouble(9)

        End If

        ' The unfavourable factor is the starting result; the section rule below may still replace
        ' it.
        r_FL_F = FL

        Dim comboApplied As Boolean = False

        ' A negative LoadCombinationIndex means no combination is selected, so the section rule
        ' decides.
        If CombList.UseLoadCombination = True And (CombList.LoadCombinationIndex < 0) = False Then

            ' Any exception here, such as Pti lying outside AreaLoads, is only logged, and the
            ' section rule then decides.
            Try

                Dim cmbMax = LoadCombinations.GetUpperBound(0)
                ComboIndex = CombList.LoadCombinationIndex
                ' An index above the last combination is logged and falls back to the section
                ' rule.
                If ComboIndex > cmbMax Then

                    myLog += "" & CombList.LoadCombinationIndex & "" & cmbMax & ""
                    myLog += ""

                Else

                    Select Case LoadCombinations(ComboIndex).AreaLoads(Pti).Factor

                        Case -1 'Propria del carico

                            r_FL_F = BinaryResources.GetDouble(8)
                            myLog += "" & ComboIndex & ""
                            comboApplied = True

                        Case 0 'Permanente Sfavorevole

                            r_FL_F = FL
                            myLog += "" & CodeSTR & "" & ComboIndex & "" & r_FL_F & ""
                            comboApplied = True

                        Case 1 'Permanente Favorevole

                            r_FL_F = FL_F
                            myLog += "" & CodeSTR & "" & ComboIndex & "" & r_FL_F & ""
                            comboApplied = True

                        ' This code leaves comboApplied False, so the section rule still sets the
                        ' factor; any unlisted code does the same without logging.
                        Case 2 'Destabilizzante

                            myLog += "" & ComboIndex & ""

                    End Select

                End If

            Catch ex As Exception

                myLog += "" & CombList.LoadCombinationIndex & ""
                myLog += ""

            End Try

        End If

        If Not comboApplied Then

            'Compute section load factor
            idisc_Final = SoilAnalysisVariables_Local.LeftSurface.GetUpperBound(0)
            ' The boundary is the X of the last LeftSurface point.
            idisc_Start = SoilAnalysisVariables_Local.LeftSurface(idisc_Final).X

            ' For ip_ <= 0, a load at or left of the boundary gets FL and one beyond it gets FL_F;
            ' for ip_ > 0 the two are swapped. For example, with ip_ 0, X(0) 3 and boundary 5, the
            ' result is FL.
            If ip_ <= 0 Then

                If (targetObj.X(0) <= idisc_Start) Then

                    r_FL_F = FL
                    myLog += "" & CodeSTR & "" & r_FL_F & ""

                Else

                    r_FL_F = FL_F
                    myLog += "" & CodeSTR & "" & r_FL_F & ""

                End If

            Else

                If (targetObj.X(0) <= idisc_Start) Then

                    r_FL_F = FL_F
                    myLog += "" & CodeSTR & "" & r_FL_F & ""

                Else

                    r_FL_F = FL
                    myLog += "" & CodeSTR & "" & r_FL_F & ""

                End If

            End If

        End If

        If getCombination = True Then

            Dim dummyLF As Double = r_FL_F

            ' For example, 1.35 / 1.5 gives 0.9; a zero divisor gives an infinite or NaN result
            ' under Double arithmetic.
            r_FL_F = r_FL_F / Combination_loadfactor

            myLog += "" & Math.Round(dummyLF, 3) & "" & Math.Round(Combination_loadfactor, 3) & "" & Math.Round(r_FL_F, 3) & ""

        End If

        myLog += "" & Pti & ""

        ' logstring is ByRef, so the trace is appended to the caller's string.
        logstring &= myLog

        Return r_FL_F

    End Function

End Module
