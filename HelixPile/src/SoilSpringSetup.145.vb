Partial Module SoilSpringSetup
    Partial Public Class MseCalculator
        ''' <summary>
        ''' Returns the factor for one strip surcharge at one soil case and position. It first takes
        ''' PSF and SSF from the soil code. An entry in the section's load combination may then fix
        ''' the result outright. Otherwise the surcharge geometry picks PSF or SSF. Qult division
        ''' comes last. Log text goes to debugString only when IsDefaultMode is off, and formula
        ''' rows go to ms only when WriteFormula is set.
        ''' </summary>
        Public Shared Function LoadFactor_StripSurcharge(ByRef SoilCaseNumber As Integer, ByRef msc As SurchargeCalculations.Surcharge, ByRef PositionNumber As Integer, ByRef msd As SummaryTableBuilder.DesignSection, ByRef ssd As StageListHelpers.StageSettings, ByRef cp As SoilCodeDefaults.SoilCodeSet, ByRef msdIArea As Integer, ByRef debugString As String, ByRef msdAreaType As Integer, ByRef Is_Qult As Boolean, ByRef QultFactor As Double, ByRef QultAreaName As String, ByRef WriteFormula As Boolean, ByRef ms As FormulaFormatting.FractionBuilder) As Double
            Dim Comment As String, LoadFactor As Double = 1.0#, LoadCombinationIndex As Integer = -1
            Dim PSF As Double = 1.0#, SSF As Double = 1.0#, FinalFactor As Double
            Dim msc_NumberOfSurcharges As Integer, csd_Offset_Serviceability As Integer
            Dim Offset_Serviceability As Double
            Dim StripSurCat As String
            Dim SSFPLF As Double
            ' Clamps the stage so stage lookups on msc never go past the section's stage count.
            ' For example, SoilCaseNumber 7 with 4 stages reads stage 4.
            Dim msdStageIndex As Integer = Math.Min(SoilCaseNumber, msd.GetNumberOfStages())
            ' The load-type description is fetched once and reused in every log and formula line
            ' as the surcharge label.
            StripSurCat = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(msc.Type)
            If Not IsDefaultMode Then
                ' The rounded Z, X, stage X and stage Z of end 0 are concatenated with no
                ' separators between the numbers. The next line does the same for end 1.
                Comment = Comment & QultAreaName & "Soil Case:" & CStr(SoilCaseNumber) & "  Position:" & CStr(PositionNumber) & "  Chosen Factors -  at Qx:" & Math.Round(msc.GetZ(0, msdStageIndex), 3) & Math.Round(msc.GetX(0), 3) & Math.Round(msc.GetStageX(0, msdStageIndex), 3) & Math.Round(msc.GetStageZ(0, msdStageIndex), 3) & vbNewLine
                Comment = Comment & QultAreaName & "   at Qz:" & Math.Round(msc.GetZ(1, msdStageIndex), 3) & Math.Round(msc.GetX(1), 3) & Math.Round(msc.GetStageX(1, msdStageIndex), 3) & Math.Round(msc.GetStageZ(1, msdStageIndex), 3) & vbNewLine
            End If
            If WriteFormula Then
                ms.Add_SimpleText("Surcharge Case:" & msc.Name & vbTab & StripSurCat)
            End If
            ' Both code modes ask SetSoilCaseLoadFactors for the factors of area msdIArea. Without
            ' either mode, PSF is set to 1.0 again and SSF keeps its starting 1.0.
            If ssd.SoilCode_Use Then
                SoilCodeDefaults.SetSoilCaseLoadFactors(msc.Type, cp.Cases(msdIArea), PSF, SSF, False, False)
            ElseIf ssd.UseMultipleCodes Then
                SoilCodeDefaults.SetSoilCaseLoadFactors(msc.Type, cp.Cases(msdIArea), PSF, SSF, False, False)
            Else
                PSF = 1.0#
            End If
            ' PSF is the result if nothing later changes it. The geometric choice below reassigns
            ' it on every path that reaches it.
            LoadFactor = PSF
            ' The combination lookup runs only with a non-negative index. `And` evaluates both
            ' operands here.
            If msd.UseLoadCombination And Not (msd.LoadCombinationIndex < 0) Then
                Try
                    ' The table's upper bound is compared with the section index. An index above
                    ' it is logged and jumps to the geometric choice instead of raising an error.
                    msc_NumberOfSurcharges = FootingLoadFactors.LoadCombinations.GetUpperBound(0)
                    LoadCombinationIndex = msd.LoadCombinationIndex
                    If LoadCombinationIndex > msc_NumberOfSurcharges Then
                        If Not IsDefaultMode Then
                            Comment = Comment & QultAreaName & "LoadCombinationIndex:" & CStr(msd.LoadCombinationIndex) & "  Max index:" & CStr(msc_NumberOfSurcharges) & vbNewLine
                            Comment = Comment & QultAreaName & "JUMP to next Case." & vbNewLine
                        End If
                        GoTo continueFor
                    End If
                    ' This is the combination's code for this position. -1 forces a zero factor, 0
                    ' takes PSF and 1 takes SSF. All three jump past the geometric choice straight
                    ' to the Qult step. Code 2, any other value, and any exception while indexing
                    ' (such as PositionNumber outside SurchargeFactors) continue to the geometric
                    ' choice.
                    Select Case FootingLoadFactors.LoadCombinations(LoadCombinationIndex).SurchargeFactors(PositionNumber).Factor
                        Case -1
                            ' The Qult division still runs on a zero factor. The result stays 0
                            ' unless QultFactor is also 0, which gives NaN.
                            LoadFactor = 0.0#
                            If Not IsDefaultMode Then Comment = Comment & QultAreaName & CStr(LoadCombinationIndex) & " - Impossible to get the Earth Pressure* Load Factor. JUMP to next Case." & vbNewLine
                            If WriteFormula Then
                                ms.Add_SimpleEqual("Load Factor for Load Combination " & CStr(LoadCombinationIndex) & " getting strip surcharge load factor", PositionNumber, ",", "")
                            End If
                            GoTo applyQult
                        Case 0
                            LoadFactor = PSF
                            If Not IsDefaultMode Then Comment = Comment & QultAreaName & " - " & StripSurCat & " selected from Load Combination " & CStr(LoadCombinationIndex) & LoadFactor & vbNewLine
                            If WriteFormula Then
                                ms.Add_SimpleEqual("Load Factor for Load Combination " & CStr(LoadCombinationIndex) & " getting strip surcharge load factor", PositionNumber, Math.Round(LoadFactor, 3), StripSurCat & " load factor")
                            End If
                            GoTo applyQult
                        Case 1
                            LoadFactor = SSF
                            If Not IsDefaultMode Then Comment = Comment & QultAreaName & " - Selected factor: " & StripSurCat & " selected from Load Combination " & CStr(LoadCombinationIndex) & LoadFactor & vbNewLine
                            If WriteFormula Then
                                ms.Add_SimpleEqual("Load Factor for Load Combination " & CStr(LoadCombinationIndex) & " getting strip surcharge load factor", PositionNumber, Math.Round(LoadFactor, 3), StripSurCat & " load factor")
                            End If
                            GoTo applyQult
                        Case 2
                            ' Code 2 only starts a log line. It is completed by the geometric
                            ' branch that follows.
                            If Not IsDefaultMode Then Comment = Comment & QultAreaName & "Load Factor for Load Combination " & CStr(LoadCombinationIndex) & " set to 1 -  "
                    End Select
                Catch ex As Exception
                    ' The exception is swallowed. LoadFactor is still PSF, and the geometric
                    ' choice below decides the result.
                    If Not IsDefaultMode Then
                        Comment = Comment & QultAreaName & "LoadCombinationIndex:" & CStr(msd.LoadCombinationIndex) & ". Impossible to get the Load Factor for Load Combination." & vbNewLine
                        Comment = Comment & QultAreaName & "JUMP to next Case." & vbNewLine
                    End If
                End Try
            End If
continueFor:
            ' On-wall surcharges decide by the sign of the summed stage X of both ends. For area
            ' type <= 0, a non-negative sum picks PSF and a negative sum picks SSF. For other area
            ' types, a positive sum picks SSF and anything else picks PSF. A zero sum therefore
            ' gives PSF in both cases. For example, stage X values 2.0 and -3.0 sum to -1.0, which
            ' with area type 0 selects SSF.
            If msc.IsOnWall Then
                SSFPLF = msc.GetStageX(0, msdStageIndex) + msc.GetStageX(1, msdStageIndex)
                If msdAreaType <= 0 Then
                    If SSFPLF >= 0.0# Then
                        LoadFactor = PSF
                        If Not IsDefaultMode Then Comment = Comment & QultAreaName & "Qx>=0:" & vbTab & StripSurCat & " load factor is:" & vbTab & LoadFactor & vbNewLine
                        If WriteFormula Then ms.Add_SimpleEqual("Qx>=0:  Strip surcharge load factor is", PositionNumber, Math.Round(LoadFactor, 3), StripSurCat & " load factor")
                    Else
                        LoadFactor = SSF
                        If Not IsDefaultMode Then Comment = Comment & QultAreaName & "Qx<0:" & vbTab & StripSurCat & " load factor is:" & vbTab & LoadFactor & vbNewLine
                        If WriteFormula Then ms.Add_SimpleEqual("Qx<0:  Strip surcharge load factor is", PositionNumber, Math.Round(LoadFactor, 3), StripSurCat & " load factor")
                    End If
                Else
                    If SSFPLF > 0.0# Then
                        LoadFactor = SSF
                        If Not IsDefaultMode Then Comment = Comment & QultAreaName & "Qx>0:" & vbTab & StripSurCat & " load factor is:" & vbTab & LoadFactor & vbNewLine
                        If WriteFormula Then ms.Add_SimpleEqual("Qx>0:  Strip surcharge load factor is", PositionNumber, Math.Round(LoadFactor, 3), StripSurCat & " load factor")
                    Else
                        LoadFactor = PSF
                        If Not IsDefaultMode Then Comment = Comment & QultAreaName & "Qx<=0:" & vbTab & StripSurCat & " load factor is:" & vbTab & LoadFactor & vbNewLine
                        If WriteFormula Then ms.Add_SimpleEqual("Qx<=0:  Strip surcharge load factor is", PositionNumber, Math.Round(LoadFactor, 3), StripSurCat & " load factor")
                    End If
                End If
            Else
                ' Other surcharges compare the X of end 0 with the X of the last LeftSurface
                ' vertex. An X equal to that offset counts as inside. For area type <= 0, inside
                ' gives PSF and outside gives SSF; other area types swap the two. LeftSurface
                ' needs at least one vertex here.
                csd_Offset_Serviceability = ssd.LeftSurface.GetUpperBound(0)
                Offset_Serviceability = ssd.LeftSurface(csd_Offset_Serviceability).X
                If msdAreaType <= 0 Then
                    If msc.GetX(0) <= Offset_Serviceability Then
                        LoadFactor = PSF
                        If Not IsDefaultMode Then Comment = Comment & QultAreaName & "Is the Offset inside the WALL:" & vbTab & StripSurCat & " load factor is:" & vbTab & LoadFactor & vbNewLine
                        If WriteFormula Then ms.Add_SimpleEqual("Is the Offset inside the WALL: X1:  Strip surcharge load factor is", PositionNumber, Math.Round(LoadFactor, 3), StripSurCat & " load factor")
                    Else
                        LoadFactor = SSF
                        If Not IsDefaultMode Then Comment = Comment & QultAreaName & "Is the Offset outside the WALL:" & vbTab & StripSurCat & " load factor is:" & vbTab & LoadFactor & vbNewLine
                        If WriteFormula Then ms.Add_SimpleEqual("Is the Offset outside the WALL:Q2L*CosAlpha ", PositionNumber, Math.Round(LoadFactor, 3), StripSurCat & " load factor")
                    End If
                Else
                    If msc.GetX(0) <= Offset_Serviceability Then
                        LoadFactor = SSF
                        If Not IsDefaultMode Then Comment = Comment & QultAreaName & "Is the Offset inside the WALL (Q1L):" & vbTab & StripSurCat & " load factor is:" & vbTab & LoadFactor & vbNewLine
                        If WriteFormula Then ms.Add_SimpleEqual("Is the Offset inside the WALL (Q1L):  Strip surcharge load factor is", PositionNumber, Math.Round(LoadFactor, 3), StripSurCat & " load factor")
                    Else
                        LoadFactor = PSF
                        If Not IsDefaultMode Then Comment = Comment & QultAreaName & "Is the Offset outside the WALL (Q1L):" & vbTab & StripSurCat & " load factor is:" & vbTab & LoadFactor & vbNewLine
                        If WriteFormula Then ms.Add_SimpleEqual("Qx<=0:  Strip surcharge load factor is", PositionNumber, Math.Round(LoadFactor, 3), StripSurCat & " load factor")
                    End If
                End If
            End If
applyQult:
            ' For Qult the chosen factor is divided by QultFactor; for example, 1.5 with
            ' QultFactor 1.2 gives 1.25. This is Double division, so a zero QultFactor yields
            ' infinity or NaN rather than an exception.
            If Is_Qult Then
                FinalFactor = LoadFactor
                LoadFactor = FinalFactor / QultFactor
                If Not IsDefaultMode Then Comment = Comment & QultAreaName & vbTab & vbTab & vbTab & Math.Round(FinalFactor, 3) & "/" & Math.Round(QultFactor, 3) & "=" & Math.Round(LoadFactor, 3) & vbNewLine
                ' The fraction row shows the factor before division over QultFactor, with the
                ' rounded quotient as the result.
                If WriteFormula Then ms.Add_TwoParameterFractionExtended("", "Strip Surcharge Load Factor", "", PositionNumber, "", "", "/", "", Math.Round(LoadFactor, 3), "Summation of inclined surcharge loads on foundation base, QL", Math.Round(FinalFactor, 3), 1.0#, 1.0#, Math.Round(QultFactor, 3))
            End If
            If Not IsDefaultMode Then
                Comment = Comment & QultAreaName & "END       -       End of Strip surcharge load factor calculation, result:" & CStr(PositionNumber) & vbNewLine & vbNewLine
            End If
            ' debugString is ByRef and collects text across calls. Every path, including the early
            ' jumps, reaches this single append.
            debugString = debugString & Comment
            Return LoadFactor
        End Function

    End Class
End Module
