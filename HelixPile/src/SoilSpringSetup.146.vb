Partial Module SoilSpringSetup
    '--------------------------------------------------------------------------------------------'
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Tải trọng đất hoặc hệ số tải trọng đất theo phương đứng không có đơn vị, từ hoạt tải đường bộ, tải trọng tường đặt trên giá hoặc các tải trọng lân cận khác.
        ''' </summary>
        Public Shared Function LoadFactor_StripSurchargeVerticalDirection(ByRef SoilLayerIndex As Integer, ByRef SoilLayer As SurchargeCalculations.Surcharge, ByRef SurchargeFactorIndex As Integer,
                                                                          ByRef Section As SummaryTableBuilder.DesignSection, ByRef StageSetting As StageListHelpers.StageSettings,
                                                                          ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef LoadCaseIndex As Integer,
                                                                          ByRef WreportString As String, ByRef ApplyMinimumLoad As Boolean,
                                                                          ByRef ConvertToDisplayUnit As Boolean, ByRef ConversionFactor As Double, ByRef NewLineString As String,
                                                                          ByRef ApplyDetailTable As Boolean, ByRef DetailTable As FormulaFormatting.FractionBuilder) As Double

            ' ReportString holds only this call's log text. It is added to WreportString only on
            ' the path that reaches the end of the method. The early jumps to Return_and_exit skip
            ' that append.
            Dim ReportString As String = Nothing
            ' All three factors start from the same resource value. LoadFactor_Soil and
            ' LoadFactor_Surcharge_Special_Construction are the two candidates that the branches
            ' below choose between.
            Dim LoadFactor_Soil As Double = BinaryResources.GetDouble(9)
            Dim LoadFactor_Surcharge As Double = BinaryResources.GetDouble(9)
            Dim LoadFactor_Surcharge_Special_Construction As Double = BinaryResources.GetDouble(9)
            ' A value of -1 marks that no load combination has been read yet. It keeps that value
            ' whenever the combination branch is skipped.
            Dim LoadCombinationEnumeration As Integer = -1

            ' Clamps the requested stage against the layer's stage count, less a resource offset.
            ' A SoilLayerIndex beyond the available stages therefore reads the last allowed stage
            ' in every GetZ, GetStageX and GetStageZ call below.
            Dim LastAvailableGeoTypeInArray As Integer = System.Math.Min(SoilLayerIndex, SoilLayer.Stages.Count - BinaryResources.GetInt(0))
            Dim LoadCaseString As String = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(SoilLayer.Type)

            ' When not in default mode, two log lines record the rounded Z, X, stage X and stage Z
            ' of each of the two surcharge ends for the clamped stage. Their labels are produced
            ' by TextDecoder.
            If Not IsDefaultMode Then
                ReportString = ReportString & NewLineString & TextDecoder.Decode("", 57682) & SoilLayerIndex & TextDecoder.Decode("", 59688) & SurchargeFactorIndex & TextDecoder.Decode("", 62003) & System.Math.Round(SoilLayer.GetZ(BinaryResources.GetInt(1), LastAvailableGeoTypeInArray), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62303) & System.Math.Round(SoilLayer.GetX(BinaryResources.GetInt(1)), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60739) & System.Math.Round(SoilLayer.GetStageX(BinaryResources.GetInt(1), LastAvailableGeoTypeInArray), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63361) & System.Math.Round(SoilLayer.GetStageZ(BinaryResources.GetInt(1), LastAvailableGeoTypeInArray), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59828)
                ReportString = ReportString & NewLineString & TextDecoder.Decode("", 62847) & System.Math.Round(SoilLayer.GetZ(BinaryResources.GetInt(0), LastAvailableGeoTypeInArray), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62303) & System.Math.Round(SoilLayer.GetX(BinaryResources.GetInt(0)), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60739) & System.Math.Round(SoilLayer.GetStageX(BinaryResources.GetInt(0), LastAvailableGeoTypeInArray), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63361) & System.Math.Round(SoilLayer.GetStageZ(BinaryResources.GetInt(0), LastAvailableGeoTypeInArray), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59828)
            End If

            ' When ApplyDetailTable is set, the detail table gets a header line with the layer
            ' name and its load-type description, which is also used in every later table row.
            If ApplyDetailTable Then DetailTable.Add_SimpleText(TextDecoder.Decode("", 62055) & SoilLayer.Name & TextDecoder.Decode("", 59409) & LoadCaseString)

            'Lấy thông tin Tải trọng đất theo điều kiện
            If (StageSetting.SoilCode_Use = True) Then
                ' In either code mode, the soil factor and the special-construction factor are
                ' requested from SetSoilCaseLoadFactors for the LoadCaseIndex case. Without a
                ' code, only LoadFactor_Soil is reset to the resource value and the special factor
                ' keeps its initial value.
                SoilCodeDefaults.SetSoilCaseLoadFactors(SoilLayer.Type, CodeSet.Cases(LoadCaseIndex),
                                          LoadFactor_Soil, LoadFactor_Surcharge_Special_Construction, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
            ElseIf (StageSetting.UseMultipleCodes = True) Then
                SoilCodeDefaults.SetSoilCaseLoadFactors(SoilLayer.Type, CodeSet.Cases(LoadCaseIndex),
                                          LoadFactor_Soil, LoadFactor_Surcharge_Special_Construction, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
            Else
                LoadFactor_Soil = BinaryResources.GetDouble(9)
            End If
            LoadFactor_Surcharge = LoadFactor_Soil

            'Lấy hệ số tải trọng ngoài lớp đất
            If Section.UseLoadCombination And Section.LoadCombinationIndex >= BinaryResources.GetInt(1) Then        'có tổ hợp tải theo tiêu chuẩn
                ' The combination table is read only when the section uses load combinations and
                ' its index passes the resource lower limit. An index above the table's upper
                ' bound, or any exception, is logged and falls through to the total-surcharge
                ' rule.
                Try
                    Dim LoadCombinationMaxAvailableIndex As Integer
                    ' The upper bound is taken on the dimension given by the resource index. It is
                    ' then compared with the section's combination index before any element is
                    ' read.
                    LoadCombinationMaxAvailableIndex = FootingLoadFactors.LoadCombinations.GetUpperBound(BinaryResources.GetInt(1))
                    LoadCombinationEnumeration = Section.LoadCombinationIndex
                    If LoadCombinationEnumeration > LoadCombinationMaxAvailableIndex Then
                        If Not IsDefaultMode Then
                            ReportString = ReportString & NewLineString & TextDecoder.Decode("", 61113) & Section.LoadCombinationIndex & TextDecoder.Decode("", 62344) & LoadCombinationMaxAvailableIndex & TextDecoder.Decode("", 59828)
                            ReportString = ReportString & NewLineString & TextDecoder.Decode("", 60986)
                        End If
                        GoTo SkipLoadFactorRetrieval
                    Else
                        'Bắt đầu lấy hệ số tải trọng ngoài
                        Select Case FootingLoadFactors.LoadCombinations(LoadCombinationEnumeration).SurchargeFactors(SurchargeFactorIndex).Factor
                            ' A -1 code sets the factor to a resource value and returns at once.
                            ' The same is true for codes 0 and 1. On these three paths the
                            ' ConversionFactor division, the closing log line and the append to
                            ' WreportString are not performed, so the caller's report receives
                            ' nothing from this call.
                            Case -1 '-1. Dừng phép tính.
                                LoadFactor_Surcharge = BinaryResources.GetDouble(8)
                                If Not IsDefaultMode Then ReportString = ReportString & NewLineString & TextDecoder.Decode("", 59963) & LoadCombinationEnumeration & TextDecoder.Decode("", 61925)
                                If ApplyDetailTable Then DetailTable.Add_SimpleEqual(TextDecoder.Decode("", 59769) & LoadCombinationEnumeration & TextDecoder.Decode("", 58697), SurchargeFactorIndex, TextDecoder.Decode("", 60708), TextDecoder.Decode("", 61144))
                                GoTo Return_and_exit
                            ' The soil factor is returned unconverted. The log line and the table
                            ' row show it rounded to the resource precision.
                            Case 0 '0. Khi đó hệ số 'Hệ số tải trọng đất'.
                                LoadFactor_Surcharge = LoadFactor_Soil

                                If Not IsDefaultMode Then ReportString = ReportString & NewLineString & TextDecoder.Decode("", 62664) & LoadCaseString & TextDecoder.Decode("", 59924) & LoadCombinationEnumeration & TextDecoder.Decode("", 59464) & LoadFactor_Surcharge & TextDecoder.Decode("", 59828)
                                If ApplyDetailTable Then DetailTable.Add_SimpleEqual(TextDecoder.Decode("", 59429) & LoadCombinationEnumeration & TextDecoder.Decode("", 58697), SurchargeFactorIndex, System.Math.Round(LoadFactor_Surcharge, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61133) & LoadCaseString & TextDecoder.Decode("", 61670))
                                GoTo Return_and_exit
                            ' The special-construction factor is returned unconverted. Its log and
                            ' table rows use the same layout as code 0.
                            Case 1 '1. Khi đó hệ số 'Hệ số tải trọng đất đặc biệt'.
                                LoadFactor_Surcharge = LoadFactor_Surcharge_Special_Construction

                                If Not IsDefaultMode Then ReportString = ReportString & NewLineString & TextDecoder.Decode("", 63419) & LoadCaseString & TextDecoder.Decode("", 59924) & LoadCombinationEnumeration & TextDecoder.Decode("", 59464) & LoadFactor_Surcharge & TextDecoder.Decode("", 59828)
                                If ApplyDetailTable Then DetailTable.Add_SimpleEqual(TextDecoder.Decode("", 59299) & LoadCombinationEnumeration & TextDecoder.Decode("", 58697), SurchargeFactorIndex, System.Math.Round(LoadFactor_Surcharge, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61133) & LoadCaseString & TextDecoder.Decode("", 61670))
                                GoTo Return_and_exit
                            ' Code 2 only writes a log line. Code 2, and any code not listed,
                            ' continues to the total-surcharge rule below, exactly as an
                            ' out-of-range index does.
                            Case 2 '2. HS tải trọng đất đc nhập vào từng điểm thiết lập.
                                If Not IsDefaultMode Then ReportString = ReportString & NewLineString & TextDecoder.Decode("", 58973) & LoadCombinationEnumeration & TextDecoder.Decode("", 62660)
                        End Select
                    End If

                Catch ex As Exception
                    ' The exception is swallowed. Nothing is rethrown, so a missing combination
                    ' entry or a SurchargeFactorIndex outside SurchargeFactors only adds two log
                    ' lines. The factor is then chosen by the total-surcharge rule.
                    If Not IsDefaultMode Then
                        ReportString = ReportString & NewLineString & TextDecoder.Decode("", 61113) & Section.LoadCombinationIndex & TextDecoder.Decode("", 58506)
                        ReportString = ReportString & NewLineString & TextDecoder.Decode("", 60986)
                    End If
                End Try

            End If
SkipLoadFactorRetrieval:

            ' TotalSurcharge adds the stage Z components of both surcharge ends for the clamped
            ' stage. Only this sum decides between the two candidate factors below.
            Dim TotalSurcharge As Double = SoilLayer.GetStageZ(BinaryResources.GetInt(1), LastAvailableGeoTypeInArray) + SoilLayer.GetStageZ(BinaryResources.GetInt(0), LastAvailableGeoTypeInArray)

            ' With ApplyMinimumLoad set, a total at or above the resource threshold takes the soil
            ' factor and a smaller total takes the special factor. Without it, a total strictly
            ' above the threshold takes the special factor and anything else takes the soil
            ' factor. A total exactly at the threshold therefore gets the soil factor either way,
            ' while totals on either side get opposite factors under the two settings.
            If ApplyMinimumLoad Then
                If TotalSurcharge >= BinaryResources.GetDouble(8) Then
                    LoadFactor_Surcharge = LoadFactor_Soil

                    If Not IsDefaultMode Then ReportString = ReportString & NewLineString & TextDecoder.Decode("", 61105) & LoadCaseString & TextDecoder.Decode("", 57942) & LoadFactor_Surcharge & TextDecoder.Decode("", 59828)
                    If ApplyDetailTable Then DetailTable.Add_SimpleEqual(TextDecoder.Decode("", 62350), SurchargeFactorIndex, System.Math.Round(LoadFactor_Surcharge, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60505) & LoadCaseString & TextDecoder.Decode("", 61670))

                Else
                    LoadFactor_Surcharge = LoadFactor_Surcharge_Special_Construction

                    If Not IsDefaultMode Then ReportString = ReportString & NewLineString & TextDecoder.Decode("", 57471) & LoadCaseString & TextDecoder.Decode("", 57942) & LoadFactor_Surcharge & TextDecoder.Decode("", 59828)
                    If ApplyDetailTable Then DetailTable.Add_SimpleEqual(TextDecoder.Decode("", 61694), SurchargeFactorIndex, System.Math.Round(LoadFactor_Surcharge, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62188) & LoadCaseString & TextDecoder.Decode("", 61670))

                End If
            Else
                If TotalSurcharge > BinaryResources.GetDouble(8) Then
                    LoadFactor_Surcharge = LoadFactor_Surcharge_Special_Construction

                    If Not IsDefaultMode Then ReportString = ReportString & NewLineString & TextDecoder.Decode("", 61618) & LoadCaseString & TextDecoder.Decode("", 57942) & LoadFactor_Surcharge & TextDecoder.Decode("", 59828)
                    If ApplyDetailTable Then DetailTable.Add_SimpleEqual(TextDecoder.Decode("", 58466), SurchargeFactorIndex, System.Math.Round(LoadFactor_Surcharge, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62188) & LoadCaseString & TextDecoder.Decode("", 61670))
                Else
                    LoadFactor_Surcharge = LoadFactor_Soil

                    If Not IsDefaultMode Then ReportString = ReportString & NewLineString & TextDecoder.Decode("", 61829) & LoadCaseString & TextDecoder.Decode("", 57942) & LoadFactor_Surcharge & TextDecoder.Decode("", 59828)
                    If ApplyDetailTable Then DetailTable.Add_SimpleEqual(TextDecoder.Decode("", 58183), SurchargeFactorIndex, System.Math.Round(LoadFactor_Surcharge, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60505) & LoadCaseString & TextDecoder.Decode("", 61670))

                End If
            End If

            ' The chosen factor is divided by ConversionFactor, with the value before division
            ' kept for the log and the fraction row. This is Double division, so a zero
            ' ConversionFactor gives infinity or NaN rather than an exception.
            If ConvertToDisplayUnit Then
                Dim LoadFactorBeforeConversion As Double = LoadFactor_Surcharge
                LoadFactor_Surcharge = LoadFactorBeforeConversion / ConversionFactor
                If Not IsDefaultMode Then ReportString = ReportString & NewLineString & TextDecoder.Decode("", 59848) & System.Math.Round(LoadFactorBeforeConversion, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61397) & System.Math.Round(ConversionFactor, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60689) & System.Math.Round(LoadFactor_Surcharge, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59828)
                ' The fraction row shows the factor before conversion over ConversionFactor, with
                ' the converted, rounded result on the right.
                If ApplyDetailTable Then DetailTable.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 58948), TextDecoder.Decode("", 60166), TextDecoder.Decode("", 58948), SurchargeFactorIndex, "", TextDecoder.Decode("", 58948), TextDecoder.Decode("", 63577), "", System.Math.Round(LoadFactor_Surcharge, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57706), System.Math.Round(LoadFactorBeforeConversion, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), System.Math.Round(ConversionFactor, BinaryResources.GetInt(2)))
            End If

            ' The closing log line carries SurchargeFactorIndex so the blocks of successive calls
            ' can be told apart in the accumulated report.
            If Not IsDefaultMode Then ReportString = ReportString & NewLineString & TextDecoder.Decode("", 63058) & SurchargeFactorIndex & TextDecoder.Decode("", 59724)
            ' WreportString is ByRef and accumulates across calls. This is the only place this
            ' method adds to it.
            WreportString = WreportString & ReportString

' This is the target of the combination codes -1, 0 and 1, which return their factor directly.
Return_and_exit:
            Return LoadFactor_Surcharge
        End Function
    End Class
End Module
