' Computes the load factor for one footing in the overturning and sliding check and appends a
' trace of each decision to the caller's report string. The factor starts from the stage's
' construction and favourable factors. A selected load combination may fix it directly; otherwise
' it is chosen by which side of the left surface's end point the footing's X lies, for the given
' zone. It is finally divided by the EC7 design factor when that is enabled.
Partial Module FootingLoadFactors
#Region "LoadFactor"

    Function LoadFactor_Footing(ByRef count_ As Integer, _
                                ByRef footing As FootingModule.Footing, _
                                ByRef footingNo As Integer, _
                                ByRef section As SummaryTableBuilder.DesignSection, _
                                ByRef stage As StageListHelpers.StageSettings, _
                                ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, _
                                ByRef soilIndex As Integer, _
                                ByRef report As String, _
                                ByRef zone As Integer, _
                                ByRef Use_EC7 As Boolean, _
                                ByRef EC7_gamma As Double, _
                                ByVal X_pos As Double) As Double

        Dim msg As String = Nothing
        Dim i As Integer = -1
        Dim LoadFactor As Double = BinaryResources.GetDouble(9)
        Dim constructionFactor As Double = BinaryResources.GetDouble(9)
        Dim favorFactor As Double = BinaryResources.GetDouble(9)
        Dim lastIndex As Integer, boundaryX As Double
        Dim baseFactor As Double
        Dim header As String
        ' Clamps the footing counter to the last index of IsActive, so that index is used for
        ' Pressures; e.g. count_ 7 with upper bound 4 reads Pressures(4).
        Dim w As Integer = Math.Min(count_, footing.IsActive.GetUpperBound(0))
        msg += vbCrLf
        msg += "Footing " & count_ & "   | No. " & footingNo & "   | Name:" & _
                   footing.Name & "   | Bottom level z:" & _
Math.Round(footing.BaseElevation, 3) & "   | X:" & _
Math.Round(footing.CenterX, 3) & "   | Y:" & _
Math.Round(footing.CenterY, 3) & "   | vertical load P:" & _
Math.Round(footing.Pressures(w), 3) & _
vbCrLf
        header = "Name  | level Z | lift Zmax | sliding Fmax | Pass"
        ' Soil-code and multiple-code stages both read the case at soilIndex; otherwise
        ' favorFactor keeps its initial resource value and only constructionFactor is reset.
        If stage.SoilCode_Use Then
            constructionFactor = soilCodes.Cases(soilIndex).F_LP
            favorFactor = soilCodes.Cases(soilIndex).F_LPfavor
        ElseIf stage.UseMultipleCodes Then
            constructionFactor = soilCodes.Cases(soilIndex).F_LP
            favorFactor = soilCodes.Cases(soilIndex).F_LPfavor
        Else
            constructionFactor = BinaryResources.GetDouble(9)
        End If
        LoadFactor = constructionFactor
        ' Only a non-negative combination index is looked up; a negative one goes straight to the
        ' zone rule.
        If section.UseLoadCombination And (section.LoadCombinationIndex < 0) = False Then
            Try
                Dim upperCombination As Integer = LoadCombinations.GetUpperBound(0)
                i = section.LoadCombinationIndex
                ' An index past the last combination is reported, and control skips to the zone
                ' rule instead of indexing out of range.
                If i > upperCombination Then
                    msg += "Tổ hợp tải " & section.LoadCombinationIndex & " không tồn tại. Tổ hợp tải cao nhất là " & upperCombination & vbCrLf _
                    & "-------------------------------------------------" & vbCrLf
                    GoTo NextCode
                End If
                ' Factors -1, 0 and 1 settle the result and jump past the zone rule to ApplyEC7; 2
                ' or any other value falls through, so the zone rule decides.
                Select Case LoadCombinations(i).FootingFactors(footingNo).Factor
                    Case -1
                        LoadFactor = BinaryResources.GetDouble(8)
                        msg += "Tổ hợp tải " & i & " được bỏ qua trong kiểm toán chống lật và trượt" & vbCrLf
                        GoTo ApplyEC7
                    Case 0
                        LoadFactor = constructionFactor
                        msg += "Áp dụng hệ số tải trọng khi thi công, tổ hợp tải " & i & ":" & LoadFactor & vbCrLf
                        GoTo ApplyEC7
                    Case 1
                        LoadFactor = favorFactor
                        msg += "Áp dụng hệ số tải trọng đất bám dính, tổ hợp tải " & i & ":" & LoadFactor & vbCrLf
                        GoTo ApplyEC7
                    Case 2
                        msg += "Kiểm toán lật trước: hệ số tải trọng tổ hợp tải " & i & " không áp dụng trực tiếp." & vbCrLf

                End Select
            Catch ex As Exception
                ' Any exception in the lookup, such as footingNo outside FootingFactors, is logged
                ' and the zone rule then applies.
                msg += "Tổ hợp tải " & section.LoadCombinationIndex & " không áp dụng trực tiếp." & vbCrLf
                msg += "-------------------------------------------------" & vbCrLf
            End Try
        End If
NextCode:
        ' The X of the last point of the stage's left surface is the boundary between the two
        ' factor regions.
        lastIndex = stage.LeftSurface.GetUpperBound(0)
        boundaryX = stage.LeftSurface(lastIndex).X
        ' For zone 0 or below, a footing at or left of the boundary gets the construction factor
        ' and one to its right the favourable factor; a positive zone swaps them. E.g. X_pos 3
        ' with boundary 5 gives constructionFactor in zone 0 and favorFactor in zone 1.
        If zone <= 0 Then
            If X_pos <= boundaryX Then
                LoadFactor = constructionFactor
                msg += "Nằm trong vùng kích hoạt đất yếu, hệ số khi thi công " & header & ": Áp dụng hệ số tải trọng:" & LoadFactor & vbCrLf
            Else
                LoadFactor = favorFactor
                msg += "Nằm ngoài vùng kích hoạt đất yếu, hệ số đất bám dính " & header & ": Áp dụng hệ số tải trọng:" & LoadFactor & vbCrLf
            End If
        Else
            If X_pos <= boundaryX Then
                LoadFactor = favorFactor
                msg += "Nằm trong ảnh hưởng đất yếu sau tường, hệ số đất bám dính " & header & ": Áp dụng hệ số tải trọng:" & LoadFactor & vbCrLf
            Else
                LoadFactor = constructionFactor
                msg += "Nằm ngoài đất yếu sau tường, hệ số khi thi công " & header & ": Áp dụng hệ số tải trọng:" & LoadFactor & vbCrLf
            End If
        End If
ApplyEC7:
        If Use_EC7 Then
            baseFactor = LoadFactor
            ' E.g. 1.2 with EC7_gamma 1.5 gives 0.8; as Double division, a zero gamma yields
            ' infinity or NaN rather than an exception.
            LoadFactor = LoadFactor / EC7_gamma
            msg += "Hệ số tải trọng " & Math.Round(baseFactor, 3) & " được chia cho hệ số tải trọng thiết kế " & Math.Round(EC7_gamma, 3) & ". Hệ số tải trọng dùng để tính =" & Math.Round(LoadFactor, 3) & vbCrLf
        End If
        msg += "Hoàn Tất kiểm toán móng " & footingNo & vbCrLf & "------------------------------------------------------------------------------------------------------"
        ' report is ByRef, so each call appends its block to the caller's accumulated text.
        report += msg
        Return LoadFactor
    End Function
#End Region

End Module
