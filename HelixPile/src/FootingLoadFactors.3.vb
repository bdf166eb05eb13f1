' Works out the load factor for one strip surcharge at one stage and side, and appends an
' explanation to a report string the caller owns. The starting pair of factors comes from the soil
' code case when the stage uses soil codes; otherwise both keep a resource default. A selected
' load combination can then force a fixed value or pick one of the pair. If it does not, the
' surcharge's position decides: on the wall, or against the last point of the left surface. Every
' path ends at a shared step that may divide the factor by a reduction value before the report
' text is committed and the factor returned.
Partial Module FootingLoadFactors

#Region "Case Functions"    'توابع مربوط به حالت بار گذاری و نتایج ترکیبات بار

    ''' <summary>
    ''' Gets the load factor of a strip surcharge from the soil code case, the load combination or its position
    ''' </summary>
    ''' <returns>Load factor of the strip surcharge</returns>
    ''' <remarks></remarks>
    Public Function LoadFactor_StripSurcharge(ByRef StageIndex As Integer, ByRef StripLoad As SurchargeCalculations.Surcharge,
                                              ByRef SurchargeIndex As Integer, ByRef Section As SummaryTableBuilder.DesignSection,
                                              ByRef Stage As StageListHelpers.StageSettings, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet,
                                              ByRef CaseIndex As Integer, ByRef Report As String, ByRef SideIndex As Integer,
                                              ByRef DivideByFactor As Boolean, ByRef ReductionFactor As Double,
                                              ByRef LineBreak As String, ByRef ShowFormulas As Boolean,
                                              ByRef Formula As FormulaFormatting.FractionBuilder) As Double
        ' Report lines are gathered here and appended to Report only once, at the end, so the
        ' caller's string is extended in a single step.
        Dim ReportText As String
        ' Both factors and the result start from the same resource value, so any branch that does
        ' not overwrite them keeps that default.
        Dim PrimaryFactor As Double = BinaryResources.GetDouble(9)
        Dim ComboIndex As Integer = -1
        Dim SecondaryFactor As Double = BinaryResources.GetDouble(9)
        Dim ResultFactor As Double = BinaryResources.GetDouble(9)
        Dim MaxComboIndex, LastPointIndex As Integer
        Dim LastPointX As Double
        Dim TypeDescription As String
        Dim ForceSum As Double
        ' Clamps the requested stage to the surcharge's last stage: with 3 stages and StageIndex
        ' 5, StageNo becomes 2. Smaller indices pass through unchanged.
        Dim StageNo As Integer = Math.Min(StageIndex, StripLoad.Stages.Count - 1)
        TypeDescription = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(StripLoad.Type)
        Dim FactorBeforeReduction As Double

        ' Report text is built only when IsEnabled is false; the same guard wraps every report
        ' line below.
        If Not IsEnabled Then
            ReportText = ReportText & LineBreak & TextDecoder.Decode("", 57858) & StageIndex & TextDecoder.Decode("", 58449) & SurchargeIndex &
                TextDecoder.Decode("", 58461) & Math.Round(StripLoad.GetZ(0, StageNo), 3) &
                TextDecoder.Decode("", 60112) & Math.Round(StripLoad.GetX(0), 3) &
                TextDecoder.Decode("", 59598) & Math.Round(StripLoad.GetStageX(0, StageNo), 3) &
                TextDecoder.Decode("", 62342) & Math.Round(StripLoad.GetStageZ(0, StageNo), 3) & TextDecoder.Decode("", 61071)
            ReportText = ReportText & LineBreak & TextDecoder.Decode("", 61973) & Math.Round(StripLoad.GetZ(1, StageNo), 3) &
                TextDecoder.Decode("", 60112) & Math.Round(StripLoad.GetX(1), 3) &
                TextDecoder.Decode("", 59598) & Math.Round(StripLoad.GetStageX(1, StageNo), 3) &
                TextDecoder.Decode("", 62342) & Math.Round(StripLoad.GetStageZ(1, StageNo), 3) & TextDecoder.Decode("", 61071)
        End If

        ' Formula output is independent of the report flag and is only written when ShowFormulas
        ' is set.
        If ShowFormulas Then
            Formula.Add_SimpleText(TextDecoder.Decode("", 58924) & StripLoad.Name & TextDecoder.Decode("", 60982) & TypeDescription)
        End If

        ' When either soil code flag is set, both factors are handed to SetSoilCaseLoadFactors
        ' along with the load type and the case selected by CaseIndex.
        If Stage.SoilCode_Use Then
            SoilCodeDefaults.SetSoilCaseLoadFactors(StripLoad.Type, CodeSet.Cases(CaseIndex), PrimaryFactor, SecondaryFactor, False, False)
        ElseIf Stage.UseMultipleCodes Then
            SoilCodeDefaults.SetSoilCaseLoadFactors(StripLoad.Type, CodeSet.Cases(CaseIndex), PrimaryFactor, SecondaryFactor, False, False)
        Else
            ' Without soil codes, PrimaryFactor is reset to its starting resource value and
            ' SecondaryFactor keeps its initial one.
            PrimaryFactor = BinaryResources.GetDouble(9)
        End If
        ' This default result is replaced by every later branch, so it is what a combination
        ' lookup that fails would otherwise leave.
        ResultFactor = PrimaryFactor

        ' A combination is consulted only when it is enabled and its index is zero or more; both
        ' tests are always evaluated because the code uses And rather than AndAlso.
        If Section.UseLoadCombination And (Section.LoadCombinationIndex < 0) = False Then
            Try
                ' This sits inside the Try, so a combination array that cannot be read lands in
                ' the Catch below.
                MaxComboIndex = UBound(LoadCombinations)
                ComboIndex = Section.LoadCombinationIndex
                ' An index past the last combination is reported. Control then leaves the Try and
                ' falls through to the position rules, as if no combination had been chosen.
                If ComboIndex > MaxComboIndex Then
                    If Not IsEnabled Then
                        ReportText = ReportText & LineBreak & TextDecoder.Decode("", 58613) & Section.LoadCombinationIndex &
                            TextDecoder.Decode("", 60412) & MaxComboIndex & TextDecoder.Decode("", 61071)
                        ReportText = ReportText & LineBreak & TextDecoder.Decode("", 62678)
                    End If
                    Exit Try
                End If

                ' Reads the per-surcharge selector from the chosen combination. An out-of-range
                ' SurchargeIndex throws here and is handled by the Catch.
                Select Case LoadCombinations(ComboIndex).SurchargeFactors(SurchargeIndex).Factor
                    ' Selector -1 sets the resource value at index 8 as the final factor,
                    ' bypassing both the code factors and the position rules.
                    Case -1
                        ResultFactor = BinaryResources.GetDouble(8)
                        If Not IsEnabled Then
                            ReportText = ReportText & LineBreak & TextDecoder.Decode("", 63142) & ComboIndex & TextDecoder.Decode("", 62579)
                        End If
                        If ShowFormulas Then
                            Formula.Add_SimpleEqual(TextDecoder.Decode("", 63327) & ComboIndex & TextDecoder.Decode("", 59329), SurchargeIndex,
                                                    TextDecoder.Decode("", 58449), TextDecoder.Decode("", 57998))
                        End If
                        ' Each matched selector from -1 to 1 jumps past the position rules, so the
                        ' combination's choice is final apart from the reduction step.
                        GoTo ApplyReduction
                    Case 0
                        ResultFactor = PrimaryFactor
                        If Not IsEnabled Then
                            ReportText = ReportText & LineBreak & TextDecoder.Decode("", 58955) & TypeDescription & TextDecoder.Decode("", 58599) & ComboIndex &
                                TextDecoder.Decode("", 63574) & ResultFactor & TextDecoder.Decode("", 61071)
                        End If
                        If ShowFormulas Then
                            Formula.Add_SimpleEqual(TextDecoder.Decode("", 58377) & ComboIndex & TextDecoder.Decode("", 59329), SurchargeIndex,
                                                    CStr(Math.Round(ResultFactor, 3)), TextDecoder.Decode("", 62367) & TypeDescription & TextDecoder.Decode("", 61473))
                        End If
                        GoTo ApplyReduction
                    ' Selector 1 picks SecondaryFactor, mirroring selector 0, which picks
                    ' PrimaryFactor.
                    Case 1
                        ResultFactor = SecondaryFactor
                        If Not IsEnabled Then
                            ReportText = ReportText & LineBreak & TextDecoder.Decode("", 57586) & TypeDescription & TextDecoder.Decode("", 58599) & ComboIndex &
                                TextDecoder.Decode("", 63574) & ResultFactor & TextDecoder.Decode("", 61071)
                        End If
                        If ShowFormulas Then
                            Formula.Add_SimpleEqual(TextDecoder.Decode("", 62681) & ComboIndex & TextDecoder.Decode("", 59329), SurchargeIndex,
                                                    CStr(Math.Round(ResultFactor, 3)), TextDecoder.Decode("", 62367) & TypeDescription & TextDecoder.Decode("", 61473))
                        End If
                        GoTo ApplyReduction
                    ' Selector 2 only writes a report line and then falls through, leaving the
                    ' position rules to choose. Any other selector value does the same silently.
                    Case 2
                        If Not IsEnabled Then
                            ReportText = ReportText & LineBreak & TextDecoder.Decode("", 60105) & ComboIndex & TextDecoder.Decode("", 59971)
                        End If
                End Select
            Catch ex As Exception
                ' Any exception inside the combination lookup is reported and swallowed. The
                ' position rules then decide the factor as though no combination applied.
                If Not IsEnabled Then
                    ReportText = ReportText & LineBreak & TextDecoder.Decode("", 58613) & Section.LoadCombinationIndex & TextDecoder.Decode("", 58197)
                    ReportText = ReportText & LineBreak & TextDecoder.Decode("", 62678)
                End If
            End Try
        End If

        ' For a surcharge on the wall, the factor is chosen by the sign of the summed stage X
        ' values of its two points, compared with the resource value at index 8.
        If StripLoad.IsOnWall Then
            ForceSum = StripLoad.GetStageX(0, StageNo) + StripLoad.GetStageX(1, StageNo)
            ' Side 0 or below takes PrimaryFactor when the sum is at or above the threshold. A
            ' positive side takes SecondaryFactor only when the sum is strictly above it. So a sum
            ' exactly at the threshold gives PrimaryFactor on both sides.
            If SideIndex <= 0 Then
                If ForceSum >= BinaryResources.GetDouble(8) Then
                    ResultFactor = PrimaryFactor
                    If Not IsEnabled Then
                        ReportText = ReportText & LineBreak & TextDecoder.Decode("", 59515) & TypeDescription & TextDecoder.Decode("", 58157) & ResultFactor & TextDecoder.Decode("", 61071)
                    End If
                    If ShowFormulas Then
                        Formula.Add_SimpleEqual(TextDecoder.Decode("", 58359), SurchargeIndex, CStr(Math.Round(ResultFactor, 3)),
                                                TextDecoder.Decode("", 58833) & TypeDescription & TextDecoder.Decode("", 61473))
                    End If
                Else
                    ResultFactor = SecondaryFactor
                    If Not IsEnabled Then
                        ReportText = ReportText & LineBreak & TextDecoder.Decode("", 59813) & TypeDescription & TextDecoder.Decode("", 58157) & ResultFactor & TextDecoder.Decode("", 61071)
                    End If
                    If ShowFormulas Then
                        Formula.Add_SimpleEqual(TextDecoder.Decode("", 59265), SurchargeIndex, CStr(Math.Round(ResultFactor, 3)),
                                                TextDecoder.Decode("", 57835) & TypeDescription & TextDecoder.Decode("", 61473))
                    End If
                End If
            ElseIf ForceSum > BinaryResources.GetDouble(8) Then
                ResultFactor = SecondaryFactor
                If Not IsEnabled Then
                    ReportText = ReportText & LineBreak & TextDecoder.Decode("", 61754) & TypeDescription & TextDecoder.Decode("", 58157) & ResultFactor & TextDecoder.Decode("", 61071)
                End If
                If ShowFormulas Then
                    Formula.Add_SimpleEqual(TextDecoder.Decode("", 60178), SurchargeIndex, CStr(Math.Round(ResultFactor, 3)),
                                            TextDecoder.Decode("", 57835) & TypeDescription & TextDecoder.Decode("", 61473))
                End If
            Else
                ResultFactor = PrimaryFactor
                If Not IsEnabled Then
                    ReportText = ReportText & LineBreak & TextDecoder.Decode("", 58172) & TypeDescription & TextDecoder.Decode("", 58157) & ResultFactor & TextDecoder.Decode("", 61071)
                End If
                If ShowFormulas Then
                    Formula.Add_SimpleEqual(TextDecoder.Decode("", 61137), SurchargeIndex, CStr(Math.Round(ResultFactor, 3)),
                                            TextDecoder.Decode("", 58833) & TypeDescription & TextDecoder.Decode("", 61473))
                End If
            End If
        Else
            ' Off the wall, the first point's X is compared with the X of the last point of
            ' Stage.LeftSurface. The surface must hold at least one point, and this step is
            ' outside the Try.
            LastPointIndex = UBound(Stage.LeftSurface)
            LastPointX = Stage.LeftSurface(LastPointIndex).X
            ' For side 0 or below, a load at or before the surface's last X gets PrimaryFactor and
            ' one beyond it gets SecondaryFactor.
            If SideIndex <= 0 Then
                If StripLoad.GetX(0) <= LastPointX Then
                    ResultFactor = PrimaryFactor
                    If Not IsEnabled Then
                        ReportText = ReportText & LineBreak & TextDecoder.Decode("", 58797) & TypeDescription & TextDecoder.Decode("", 58157) & ResultFactor & TextDecoder.Decode("", 61071)
                    End If
                    If ShowFormulas Then
                        Formula.Add_SimpleEqual(TextDecoder.Decode("", 62153), SurchargeIndex, CStr(Math.Round(ResultFactor, 3)),
                                                TextDecoder.Decode("", 58833) & TypeDescription & TextDecoder.Decode("", 61473))
                    End If
                Else
                    ResultFactor = SecondaryFactor
                    If Not IsEnabled Then
                        ReportText = ReportText & LineBreak & TextDecoder.Decode("", 59408) & TypeDescription & TextDecoder.Decode("", 58157) & ResultFactor & TextDecoder.Decode("", 61071)
                    End If
                    If ShowFormulas Then
                        Formula.Add_SimpleEqual(TextDecoder.Decode("", 58261), SurchargeIndex, CStr(Math.Round(ResultFactor, 3)),
                                                TextDecoder.Decode("", 57835) & TypeDescription & TextDecoder.Decode("", 61473))
                    End If
                End If
            Else
                ' For a positive side the choice is reversed: at or before the last X gives
                ' SecondaryFactor, beyond it gives PrimaryFactor.
                If StripLoad.GetX(0) <= LastPointX Then
                    ResultFactor = SecondaryFactor
                    If Not IsEnabled Then
                        ReportText = ReportText & LineBreak & TextDecoder.Decode("", 61219) & TypeDescription & TextDecoder.Decode("", 58157) & ResultFactor & TextDecoder.Decode("", 61071)
                    End If
                    If ShowFormulas Then
                        Formula.Add_SimpleEqual(TextDecoder.Decode("", 60694), SurchargeIndex, CStr(Math.Round(ResultFactor, 3)),
                                                TextDecoder.Decode("", 57835) & TypeDescription & TextDecoder.Decode("", 61473))
                    End If
                Else
                    ResultFactor = PrimaryFactor
                    If Not IsEnabled Then
                        ReportText = ReportText & LineBreak & TextDecoder.Decode("", 63442) & TypeDescription & TextDecoder.Decode("", 58157) & ResultFactor & TextDecoder.Decode("", 61071)
                    End If
                    If ShowFormulas Then
                        Formula.Add_SimpleEqual(TextDecoder.Decode("", 61137), SurchargeIndex, CStr(Math.Round(ResultFactor, 3)),
                                                TextDecoder.Decode("", 58833) & TypeDescription & TextDecoder.Decode("", 61473))
                    End If
                End If
            End If
        End If

' Every path reaches this point, either by falling through from the position rules or by a GoTo
' from the combination selectors.
ApplyReduction:
        If DivideByFactor Then
            FactorBeforeReduction = ResultFactor
            ' Worked example: a factor of 1.35 with ReductionFactor 1.5 becomes 0.9. A
            ' ReductionFactor of zero gives an infinite or NaN Double rather than an exception.
            ResultFactor = FactorBeforeReduction / ReductionFactor
            If Not IsEnabled Then
                ReportText = ReportText & LineBreak & TextDecoder.Decode("", 59048) & Math.Round(FactorBeforeReduction, 3) &
                    TextDecoder.Decode("", 61051) & Math.Round(ReductionFactor, 3) &
                    TextDecoder.Decode("", 59015) & Math.Round(ResultFactor, 3) & TextDecoder.Decode("", 61071)
            End If
            If ShowFormulas Then
                ' The unreduced factor and ReductionFactor are rounded to three places for display
                ' only; ResultFactor itself keeps full precision.
                Formula.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 58484), TextDecoder.Decode("", 62043), TextDecoder.Decode("", 58484),
                                                         SurchargeIndex, "", TextDecoder.Decode("", 58484), TextDecoder.Decode("", 62564), "",
                                                         CStr(Math.Round(ResultFactor, 3)), TextDecoder.Decode("", 58680),
                                                         Math.Round(FactorBeforeReduction, 3), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9),
                                                         Math.Round(ReductionFactor, 3))
            End If
        End If

        If Not IsEnabled Then
            ReportText = ReportText & LineBreak & TextDecoder.Decode("", 63343) & SurchargeIndex & TextDecoder.Decode("", 59775)
        End If
        ' Appends this call's text to the caller's accumulated report, because Report is passed
        ' ByRef.
        Report = Report & ReportText
        ' The returned factor is the reduced value when DivideByFactor is set, and the selected
        ' one otherwise.
        Return ResultFactor
    End Function

#End Region

End Module
