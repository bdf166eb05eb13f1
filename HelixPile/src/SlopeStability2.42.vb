Imports System.Math

Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis
        ''' <summary>
        ''' Chooses the load factor for one point load in a slope case and appends an explanation of
        ''' that choice to pasReport_x, the only ByRef argument it writes. The starting pair of
        ''' factors, normal and Favor, comes from the code set's permanent or variable values when
        ''' IsMainCase is set. A load combination named by the design section can then fix the
        ''' factor. When the combination does not decide it, the load's X coordinate compared with
        ''' BoundaryX, together with the sign of CaseCount, picks one of the pair. An optional FS
        ''' then divides whichever factor was chosen.
        ''' </summary>
        Function LoadFactorSlope_PointLoad(ByRef LCIndex_i As Integer, ByRef pasLC As LoadCalculator.PointLoad, ByRef pointLoad_i As Integer,
                                           ByRef Case_i As SummaryTableBuilder.DesignSection, ByRef IsMainCase As Boolean, ByRef CaseLoadFactors_x As SoilCodeDefaults.SoilCodeSet, ByRef idx As Integer,
                                           ByRef pasReport_x As String, ByRef CaseCount As Integer, ByRef ApplyFS As Boolean, ByRef FS As Double,
                                           ByRef BoundaryX As Double) As Double
            'Application de la charge

            'Variable locale
            Dim PointLoad_final As Double = BinaryResources.GetDouble(9)
            ' When IsMainCase is False this keeps the same GetDouble(9) default as
            ' PointLoad_initial, so both sides of the position rule below give the same factor.
            Dim PointLoad_final_favor As Double = BinaryResources.GetDouble(9)
            Dim PointLoad_initial As Double = BinaryResources.GetDouble(9)

            Dim LCountermemberIndex As Integer = -1
            Dim LCcombCount As Integer
            Dim LCcombApplied As Boolean = False
            Dim LimitX As Double
            Dim PermSign = ""

            Dim LoadLegend As String = ""

            ' Clamps the load-case index to IsActive's upper bound, so the Depths and LoadValues
            ' reads in the legend never go past that index; for example, LCIndex_i 7 with an
            ' IsActive bound of 4 reads entry 4.
            Dim LCoundOUD = Min(LCIndex_i, pasLC.IsActive.GetUpperBound(0))

            If pasLC.IsPerm Then
                PermSign = "perm."
            Else
                PermSign = "surch."
            End If

            LoadLegend = LoadLegend & vbCrLf

            ' The legend puts in the unclamped case index and the load index, then the depth,
            ' coordinates and load value at the clamped index, each rounded to 3 places.
            LoadLegend = LoadLegend & vbCrLf & ChrW(61504) + ChrW(61473) + ChrW(61475) + ChrW(61524) + ChrW(61487) + ChrW(61475) + ChrW(61525) + ChrW(61492) + ChrW(61468) + ChrW(61508) + ChrW(61497) + ChrW(61479) + ChrW(61456) + ChrW(61516) + ChrW(61532) + ChrW(61457) + CStr(LCIndex_i) + ChrW(61511) + ChrW(61473) + ChrW(61517) + ChrW(61533) + ChrW(61523) + ChrW(61505) + ChrW(61479) + ChrW(61456) + CStr(pointLoad_i) + ChrW(61511) + vbCrLf +
                ChrW(61459) + ChrW(61486) + ChrW(61480) + ChrW(61523) + ChrW(61492) + ChrW(61470) + ChrW(61519) + ChrW(61491) + ChrW(61456) + CStr(Round(pasLC.Depths(LCoundOUD), 3)) + ChrW(61528) + ChrW(61508) + ChrW(61472) + ChrW(61497) + ChrW(61456) + CStr(Round(pasLC.XCoord, 3)) + ChrW(61564) + ChrW(61487) + ChrW(61536) + ChrW(61521) + ChrW(61456) + CStr(Round(pasLC.YCoord, 3)) + ChrW(61484) + ChrW(61456) + ChrW(61515) + ChrW(61492) + ChrW(61470) + ChrW(61472) + ChrW(61473) + ChrW(61456) + CStr(Round(pasLC.LoadValues(LCoundOUD), 3)) + vbCrLf


            ' Main cases read entry idx of the code set and take the permanent pair (F_LP,
            ' F_LPfavor) or the variable pair (F_LV, F_LVfavor), according to IsPerm.
            If IsMainCase Then
                If pasLC.IsPerm Then
                    PointLoad_initial = CaseLoadFactors_x.Cases(idx).F_LP
                    PointLoad_final_favor = CaseLoadFactors_x.Cases(idx).F_LPfavor
                Else
                    PointLoad_initial = CaseLoadFactors_x.Cases(idx).F_LV
                    PointLoad_final_favor = CaseLoadFactors_x.Cases(idx).F_LVfavor
                End If

            Else
                PointLoad_initial = BinaryResources.GetDouble(9)
            End If

            ' This default is used when no combination factor applies and the position rule is not
            ' reached, and it is overwritten by every branch that decides the factor.
            PointLoad_final = PointLoad_initial

            ' The combination lookup runs only when the section enables combinations and gives a
            ' non-negative index; otherwise LCcombApplied stays False and the position rule
            ' decides.
            If Case_i.UseLoadCombination And Case_i.LoadCombinationIndex >= 0 Then

                Try
                    LCcombCount = LoadCombinations.GetUpperBound(0)

                    LCountermemberIndex = Case_i.LoadCombinationIndex

                    ' An index past the last combination only adds two message lines; the factor
                    ' then falls to the position rule.
                    If LCountermemberIndex > LCcombCount Then
                        LoadLegend = LoadLegend + ChrW(61524) + ChrW(61504) + ChrW(61473) + ChrW(61475) + ChrW(61524) + ChrW(61492) + ChrW(61468) + ChrW(61508) + ChrW(61497) + ChrW(61470) + ChrW(61515) + ChrW(61479) + ChrW(61456) + CStr(Case_i.LoadCombinationIndex) + ChrW(61501) + ChrW(61456) + ChrW(61467) + ChrW(61508) + ChrW(61479) + ChrW(61472) + ChrW(61500) + ChrW(61456) + CStr(LCcombCount) + vbCrLf
                        LoadLegend = LoadLegend + ChrW(61508) + ChrW(61504) + ChrW(61496) + ChrW(61472) + vbCrLf
                    Else
                        ' Factors -1, 0 and 1 fix the result and set LCcombApplied, which skips
                        ' the position rule; factor 2 and any other value leave it False.
                        Select Case LoadCombinations(LCountermemberIndex).PointLoads(pointLoad_i).Factor

                            ' Forces GetDouble(8) whatever pair IsMainCase produced, and FS still
                            ' divides it below.
                            Case -1
                                PointLoad_final = BinaryResources.GetDouble(8)
                                LoadLegend = LoadLegend + ChrW(61496) + ChrW(61489) + ChrW(61465) + ChrW(61466) + ChrW(61469) + ChrW(61479) + ChrW(61456) + CStr(LCountermemberIndex) + ChrW(61502) + ChrW(61500) + ChrW(61473) + ChrW(61524) + ChrW(61460) + ChrW(61525) + ChrW(61504) + vbCrLf
                                LCcombApplied = True
                            Case 0
                                PointLoad_final = PointLoad_initial
                                LoadLegend = LoadLegend + ChrW(61505) + ChrW(61463) + ChrW(61471) + ChrW(61531) + ChrW(61465) + ChrW(61481) + ChrW(61464) + ChrW(61525) + ChrW(61472) + PermSign + ChrW(61481) + ChrW(61512) + ChrW(61479) + ChrW(61456) + CStr(LCountermemberIndex) + ChrW(61454) + ChrW(61456) + ChrW(61460) + ChrW(61524) + ChrW(61528) + ChrW(61525) + ChrW(61482) + ChrW(61454) + ChrW(61456) + CStr(PointLoad_final) + vbCrLf
                                LCcombApplied = True
                            Case 1
                                PointLoad_final = PointLoad_final_favor
                                LoadLegend = LoadLegend + ChrW(61469) + ChrW(61471) + ChrW(61467) + ChrW(61478) + ChrW(61521) + ChrW(61481) + ChrW(61464) + ChrW(61512) + PermSign + ChrW(61481) + ChrW(61512) + ChrW(61479) + ChrW(61456) + CStr(LCountermemberIndex) + ChrW(61454) + ChrW(61456) + ChrW(61460) + ChrW(61524) + ChrW(61528) + ChrW(61525) + ChrW(61482) + ChrW(61454) + ChrW(61456) + CStr(PointLoad_final) + vbCrLf
                                LCcombApplied = True
                            ' Factor 2 only writes a message, so the position rule still picks the
                            ' factor.
                            Case 2
                                LoadLegend = LoadLegend + ChrW(61496) + ChrW(61478) + ChrW(61475) + ChrW(61525) + ChrW(61497) + ChrW(61479) + ChrW(61456) + CStr(LCountermemberIndex) + ChrW(61500) + ChrW(61456) + ChrW(61500) + ChrW(61524) + ChrW(61504) + ChrW(61529) + ChrW(61457) + vbCrLf

                        End Select
                    End If
                Catch ex As Exception
                    ' Any exception in the lookup, such as pointLoad_i outside the combination's
                    ' PointLoads, is logged and then handled like an out-of-range index.
                    LoadLegend = LoadLegend + ChrW(61524) + ChrW(61504) + ChrW(61473) + ChrW(61475) + ChrW(61524) + ChrW(61492) + ChrW(61468) + ChrW(61508) + ChrW(61497) + ChrW(61470) + ChrW(61515) + ChrW(61479) + ChrW(61456) + CStr(Case_i.LoadCombinationIndex) + ChrW(61477) + ChrW(61472) + ChrW(61456) + ChrW(61498) + ChrW(61474) + ChrW(61479) + ChrW(61456) + ChrW(61500) + ChrW(61516) + ChrW(61522) + ChrW(61500) + ChrW(61469) + ChrW(61515) + ChrW(61504) + ChrW(61528) + ChrW(61493) + vbCrLf
                    LoadLegend = LoadLegend + ChrW(61508) + ChrW(61504) + ChrW(61496) + ChrW(61472) + vbCrLf
                End Try
            End If

            If Not LCcombApplied Then
                LimitX = BoundaryX

                ' With CaseCount zero or negative, loads at or left of BoundaryX get the initial
                ' factor and loads to the right get the Favor factor; a positive CaseCount swaps
                ' the sides. Example: BoundaryX 5 and XCoord 3 give the initial factor when
                ' CaseCount is 0 and the Favor factor when it is 2; XCoord exactly 5 counts as the
                ' left side.
                If CaseCount <= 0 Then
                    If pasLC.XCoord <= LimitX Then
                        PointLoad_final = PointLoad_initial
                        LoadLegend = LoadLegend & ChrW(61496) + ChrW(61474) + ChrW(61470) + ChrW(61525) + PermSign + ChrW(61464) + ChrW(61519) + ChrW(61500) + ChrW(61456) + CStr(PointLoad_final) & vbCrLf
                    Else
                        PointLoad_final = PointLoad_final_favor
                        LoadLegend = LoadLegend & ChrW(61524) + ChrW(61510) + ChrW(61522) + ChrW(61480) + PermSign + ChrW(61464) + ChrW(61519) + ChrW(61500) + ChrW(61456) + CStr(PointLoad_final) & vbCrLf
                    End If

                Else
                    If pasLC.XCoord <= LimitX Then
                        PointLoad_final = PointLoad_final_favor
                        LoadLegend = LoadLegend & ChrW(61504) + ChrW(61519) + ChrW(61523) + ChrW(61480) + PermSign + ChrW(61464) + ChrW(61519) + ChrW(61500) + ChrW(61456) + CStr(PointLoad_final) & vbCrLf
                    Else
                        PointLoad_final = PointLoad_initial
                        LoadLegend = LoadLegend + ChrW(61491) + ChrW(61532) + ChrW(61529) + ChrW(61531) + PermSign + ChrW(61464) + ChrW(61519) + ChrW(61500) + ChrW(61456) + CStr(PointLoad_final) + vbCrLf
                    End If
                End If
            End If

            Dim PointLoad_Initial_F As Double
            If ApplyFS Then
                PointLoad_Initial_F = PointLoad_final

                ' FS scales the chosen factor whichever path set it; for example, a factor of 1.5
                ' with FS 1.25 gives 1.2, and FS 0 gives Infinity or NaN under Double division
                ' rather than an exception.
                PointLoad_final = PointLoad_final / FS

                LoadLegend = LoadLegend & ChrW(61525) + ChrW(61469) + ChrW(61527) + ChrW(61532) + ChrW(61456) + CStr(Round(PointLoad_Initial_F, 3)) & ChrW(61528) + ChrW(61534) + ChrW(61498) + ChrW(61500) + ChrW(61478) + ChrW(61481) + ChrW(61456) + CStr(Round(FS, 3)) & ChrW(61519) + ChrW(61463) + ChrW(61466) + ChrW(61484) + ChrW(61481) + ChrW(61512) + ChrW(61479) + ChrW(61456) + CStr(Round(PointLoad_final, 3)) + vbCrLf

            End If

            LoadLegend = LoadLegend & ChrW(61496) + ChrW(61474) + ChrW(61529) + ChrW(61514) + ChrW(61504) + ChrW(61526) + ChrW(61469) + ChrW(61481) + ChrW(61512) + ChrW(61479) + ChrW(61456) + CStr(pointLoad_i) + ChrW(61467) + ChrW(61531) + ChrW(61504) + ChrW(61492) + ChrW(61533) + ChrW(61531) + ChrW(61499) + vbCrLf


            ' Appends rather than replaces, so the caller's report grows by one block per call.
            pasReport_x = pasReport_x + LoadLegend

            Return PointLoad_final
        End Function
    End Class
End Module
