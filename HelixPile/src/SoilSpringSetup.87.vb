Partial Module SoilSpringSetup


    ''' <summary>
    ''' Returns FS, the ratio of two moment magnitudes taken about bottomIndex, and writes Res_PLOT,
    ''' res_PLOT2, toeDepth and the StressBd/StressBe entries as further results. It also appends
    ''' text to final_text_res2 and, when calculate_report is True, adds report rows to PTABLE.
    ''' After FS is known, a second pass walks the indices from RES.bb(pbrn) to bottomIndex and
    ''' stops at the first one whose moment ratio reaches GetDouble(9).
    ''' </summary>
    Function FS_Toe_MULTI_NETPRESSURES(pbrn As Integer, ByRef PROJE As WallAnalysis.WallSolver, ByRef section As StageListHelpers.StageSettings, search As Integer, startindex As Integer, ByRef NET_AP() As Double, wparcaligirlik As Double, ByRef toeDepth As Double, ByRef xmax As Double, ByRef ymax As Double, ByRef only_rets_disp As Boolean, ByRef Res_PLOT As Double, ByRef res_PLOT2 As Double, ByRef Res_PLOT3 As Double, ByRef final_text_res2 As String, ByRef temp_text2 As String, ByRef calculate_report As Boolean, ByRef PTABLE As FormulaFormatting.FractionBuilder, ByRef shear_riba As Boolean, ByRef acc As WallAnalysis.RetainingWall, ByRef unt As ProjectInfoHelper.ProjectInfo2, Optional shear As Double = 0) As Double
        Dim res As Double
        Dim max_x_2 As Double
        Dim res_2 As Double
        ' FS keeps this starting value if the Try block below throws before FS is assigned.
        Dim FS As Double = BinaryResources.GetDouble(3)
        ' Every per-node array is sized to the upper bound of RES.EL, so any index from Find_iAtEL
        ' or RES.bb fits without a bounds check.
        Dim lastNode As Integer = PROJE.RES.EL.GetUpperBound(0)
        Dim layerno As Integer = lastNode
        Dim stressE(layerno) As Double
        Dim stressF(layerno) As Double
        Dim stressEmin(layerno) As Double
        Dim stressFmin(layerno) As Double
        Dim MF(layerno) As Double
        Dim MR(layerno) As Double
        ' bottomIndex is the limit for three things: the NET_AP split, the first moment pair and
        ' the scan.
        Dim bottomIndex As Integer = WallDesign.Find_iAtEL(PROJE, section.WallBottomActive)
        Dim max_x As Double
        Dim max_y As Double
        Dim prevDepth As Double
        Dim toe_interp As Double
        Dim prevRatio As Double


        ' The branches differ only in how nodal stresses are split around GetDouble(8). With
        ' search <= 0, stressE/stressF keep the larger side and stressEmin/stressFmin the smaller.
        ' Otherwise the sides are swapped. Entries below startindex stay at the array default of
        ' 0.
        If search <= 0 Then
            For i = startindex To lastNode

                stressE(i) = Math.Max(PROJE.NodalStressE(i, pbrn), BinaryResources.GetDouble(8))
                stressF(i) = Math.Max(PROJE.NodalStressF(i, pbrn), BinaryResources.GetDouble(8))
                stressEmin(i) = Math.Min(PROJE.NodalStressE(i, pbrn), BinaryResources.GetDouble(8))
                stressFmin(i) = Math.Min(PROJE.NodalStressF(i, pbrn), BinaryResources.GetDouble(8))

            Next
            ' MF takes NET_AP clamped from below at GetDouble(8) and MR takes it clamped from
            ' above, so NET_AP needs at least bottomIndex + 1 entries.
            For MF_MR = 0 To bottomIndex

                MF(MF_MR) = Math.Max(NET_AP(MF_MR), BinaryResources.GetDouble(8))
                MR(MF_MR) = Math.Min(NET_AP(MF_MR), BinaryResources.GetDouble(8))

            Next
            ' MR is paired with stressE/stressF and sign 1, and MF with the minimum stresses and
            ' sign -1. Only the magnitudes are kept, so the sign of each result has no effect on
            ' FS.
            max_x = Mbot_about_iTOE(startindex, bottomIndex, PROJE, MR, stressE, stressF, BinaryResources.GetDouble(8), 1, acc)
            max_x = Math.Abs(max_x)
            max_y = Mbot_about_iTOE(startindex, bottomIndex, PROJE, MF, stressEmin, stressFmin, BinaryResources.GetDouble(8), -1, acc)
            max_y = Math.Abs(max_y)
        Else
            For i = startindex To lastNode

                stressE(i) = Math.Min(PROJE.NodalStressE(i, pbrn), BinaryResources.GetDouble(8))
                stressF(i) = Math.Min(PROJE.NodalStressF(i, pbrn), BinaryResources.GetDouble(8))
                stressEmin(i) = Math.Max(PROJE.NodalStressE(i, pbrn), BinaryResources.GetDouble(8))
                stressFmin(i) = Math.Max(PROJE.NodalStressF(i, pbrn), BinaryResources.GetDouble(8))

            Next
            For MF_MR = 0 To bottomIndex

                MF(MF_MR) = Math.Max(NET_AP(MF_MR), BinaryResources.GetDouble(8))
                MR(MF_MR) = Math.Min(NET_AP(MF_MR), BinaryResources.GetDouble(8))

            Next
            max_x = Mbot_about_iTOE(startindex, bottomIndex, PROJE, MR, stressE, stressF, BinaryResources.GetDouble(8), 1, acc)
            max_x = Math.Abs(max_x)
            max_y = Mbot_about_iTOE(startindex, bottomIndex, PROJE, MF, stressEmin, stressFmin, BinaryResources.GetDouble(8), -1, acc)
            max_y = Math.Abs(max_y)
        End If


        Try

            ' Res_PLOT adds the caller's Res_PLOT3 to max_x, and Res_PLOT is the denominator of FS
            ' below. res_PLOT2 adds the magnitude of the optional shear to max_y.
            Res_PLOT = max_x + Res_PLOT3
            res_PLOT2 = max_y + Math.Abs(shear)
            ' Each text line is prefixed with temp_text2 so the caller controls indentation.
            final_text_res2 = final_text_res2 & temp_text2 & TextDecoder.Decode("", 57418)

            final_text_res2 = final_text_res2 & temp_text2 & TextDecoder.Decode("", 57396) & Math.Round(PROJE.RES.EL(startindex), 3) & unt.Panel & TextDecoder.Decode("", 59533)
            final_text_res2 = final_text_res2 & temp_text2 & TextDecoder.Decode("", 62086) & Math.Round(PROJE.RES.EL(bottomIndex), 3) & unt.Panel & TextDecoder.Decode("", 59533)
            final_text_res2 = final_text_res2 & temp_text2 & TextDecoder.Decode("", 60252) & Math.Round(max_x, 3) & unt.Packaging & TextDecoder.Decode("", 59533)
            final_text_res2 = final_text_res2 & temp_text2 & TextDecoder.Decode("", 62944) & Math.Round(max_y, 3) & unt.Packaging & TextDecoder.Decode("", 59533)

            If calculate_report = True Then
                With PTABLE
                    .Add_SimpleText(TextDecoder.Decode("", 58340) & Math.Round(PROJE.RES.EL(startindex), 3) & unt.Panel)
                    .Add_SimpleEqual(TextDecoder.Decode("", 62323), TextDecoder.Decode("", 60957), Math.Round(PROJE.RES.EL(bottomIndex), 3), unt.Panel)
                    .Add_SimpleEqual(TextDecoder.Decode("", 60186), TextDecoder.Decode("", 58519), Math.Round(max_x, unt.Flags), unt.Packaging & TextDecoder.Decode("", 58945))
                    .Add_SimpleEqual(TextDecoder.Decode("", 60186), TextDecoder.Decode("", 58298), Math.Round(max_y, unt.Flags), unt.Packaging & TextDecoder.Decode("", 59645))
                    .Add_SimpleEqual(TextDecoder.Decode("", 60186), TextDecoder.Decode("", 62588), Math.Round(Res_PLOT3, unt.Flags), unt.Packaging & TextDecoder.Decode("", 58750))
                    .Add_TwoParameterAdd(TextDecoder.Decode("", 60186), TextDecoder.Decode("", 63134), TextDecoder.Decode("", 60186), TextDecoder.Decode("", 58519), TextDecoder.Decode("", 60186), TextDecoder.Decode("", 62588), Math.Round(Res_PLOT, unt.Flags), unt.Packaging & TextDecoder.Decode("", 58305))
                End With

            End If

            ' Example: max_y 300, max_x 100 and Res_PLOT3 50 give Res_PLOT 150 and FS = |300 /
            ' 150| = 2.0.
            If max_x <> BinaryResources.GetDouble(8) Then

                FS = Math.Abs(max_y / Res_PLOT)

                final_text_res2 = final_text_res2 & temp_text2 & TextDecoder.Decode("", 61969) & Math.Round(FS, 3) & TextDecoder.Decode("", 59533)
                If calculate_report = True Then
                    With PTABLE

                        .Add_TwoParameterFraction(TextDecoder.Decode("", 63601), TextDecoder.Decode("", 59678), TextDecoder.Decode("", 60186), TextDecoder.Decode("", 58298), TextDecoder.Decode("", 60186), TextDecoder.Decode("", 63134), Math.Round(FS, 3), TextDecoder.Decode("", 63381))

                    End With

                End If
            Else
                ' Both remaining cases set FS to GetDouble(86) and differ only in the text and
                ' report row. These PTABLE rows are added whatever calculate_report is.
                If max_x = BinaryResources.GetDouble(8) And max_y <> BinaryResources.GetDouble(8) Then
                    FS = BinaryResources.GetDouble(86)
                    final_text_res2 = final_text_res2 & temp_text2 & TextDecoder.Decode("", 61203)
                    With PTABLE

                        .Add_SimpleEqual(TextDecoder.Decode("", 59280), TextDecoder.Decode("", 59678), TextDecoder.Decode("", 60909), TextDecoder.Decode("", 63225))

                    End With
                Else
                    FS = BinaryResources.GetDouble(86)
                    final_text_res2 = final_text_res2 & temp_text2 & TextDecoder.Decode("", 59027)
                    With PTABLE

                        .Add_SimpleEqual(TextDecoder.Decode("", 59280), TextDecoder.Decode("", 59678), TextDecoder.Decode("", 60909), TextDecoder.Decode("", 61682))

                    End With
                End If

            End If

        Catch ex As Exception


        End Try

        ' The scan runs only when FS exceeds GetDouble(8). NodeForceBf(pbrn) is set to bottomIndex
        ' before any index is tested.
        If FS > BinaryResources.GetDouble(8) Then
            PROJE.NodeForceBf(pbrn) = bottomIndex
            ' Moments are recomputed about each candidate index i. search = -1 swaps which
            ' net-pressure and stress arrays pair with each sign. Every other search value,
            ' including 0, uses the same pairing as the first pass.
            For i = PROJE.RES.bb(pbrn) To bottomIndex

                If search = -1 Then
                    max_x = Mbot_about_iTOE(startindex, i, PROJE, MF, stressE, stressF, BinaryResources.GetDouble(8), -1, acc)
                    max_x = Math.Abs(max_x)
                    max_y = Mbot_about_iTOE(startindex, i, PROJE, MR, stressEmin, stressFmin, BinaryResources.GetDouble(8), 1, acc)
                    max_y = Math.Abs(max_y)
                Else
                    max_x = Mbot_about_iTOE(startindex, i, PROJE, MR, stressE, stressF, BinaryResources.GetDouble(8), 1, acc)
                    max_x = Math.Abs(max_x)
                    max_y = Mbot_about_iTOE(startindex, i, PROJE, MF, stressEmin, stressFmin, BinaryResources.GetDouble(8), -1, acc)
                    max_y = Math.Abs(max_y)
                End If

                ' A max_x equal to GetDouble(8) gives res = GetDouble(86) instead of a division.
                Try

                    If max_x <> BinaryResources.GetDouble(8) Then
                        res = max_y / max_x

                    Else
                        If max_x = BinaryResources.GetDouble(8) And max_y <> BinaryResources.GetDouble(8) Then
                            res = BinaryResources.GetDouble(86)
                        Else
                            res = BinaryResources.GetDouble(86)
                        End If
                    End If
                Catch ex As Exception

                End Try

                ' Both moments are stored for every index visited, so StressBd/StressBe are filled
                ' from RES.bb(pbrn) up to the stopping index.
                PROJE.StressBd(i, pbrn) = max_y

                PROJE.StressBe(i, pbrn) = max_x


                ' toeDepth is measured as the RES.EL difference between RES.bb(pbrn) and the first
                ' index reaching the threshold.
                If res >= BinaryResources.GetDouble(9) Then

                    toeDepth = PROJE.RES.EL(PROJE.RES.bb(pbrn)) - PROJE.RES.EL(i)
                    ' The previous ratio is rebuilt from res_2 / max_x_2, the moments saved at the
                    ' end of the last iteration. The ratio/depth pairs of the previous and current
                    ' index and the target GetDouble(9) go to Find_VALinBetweenX, and its result
                    ' replaces toeDepth.
                    If max_x_2 <> BinaryResources.GetDouble(8) And i > 0 Then
                        prevDepth = PROJE.RES.EL(PROJE.RES.bb(pbrn)) - PROJE.RES.EL(i - 1)
                        prevRatio = res_2 / max_x_2
                        Dim ddtt As Double = BinaryResources.GetDouble(9)
                        toe_interp = GeometryHelpers.Find_VALinBetweenX(ddtt, prevRatio, prevDepth, res, toeDepth)
                        toeDepth = toe_interp
                    End If

                    final_text_res2 = final_text_res2 & temp_text2 & TextDecoder.Decode("", 57843) & Math.Round(PROJE.RES.EL(i), 3) & unt.Panel & TextDecoder.Decode("", 59533)
                    final_text_res2 = final_text_res2 & temp_text2 & TextDecoder.Decode("", 59354) & Math.Round(max_y, 3) & unt.Packaging & TextDecoder.Decode("", 60514) & Math.Round(max_x, 3) & unt.Packaging & TextDecoder.Decode("", 59533)

                    If calculate_report = True Then
                        With PTABLE

                            .Add_SimpleEqual(TextDecoder.Decode("", 58681), TextDecoder.Decode("", 58303), Math.Round(PROJE.RES.EL(i), 3), unt.Panel & TextDecoder.Decode("", 61617))

                            .Add_SimpleEqual(TextDecoder.Decode("", 60186), TextDecoder.Decode("", 62941), Math.Round(max_x, unt.Flags), unt.Packaging & TextDecoder.Decode("", 58945))
                            .Add_SimpleEqual(TextDecoder.Decode("", 60186), TextDecoder.Decode("", 61606), Math.Round(max_y, unt.Flags), unt.Packaging & TextDecoder.Decode("", 59645))
                            .Add_SimpleEqual(TextDecoder.Decode("", 61415), TextDecoder.Decode("", 63045), Math.Round(toeDepth, 3), unt.Panel & TextDecoder.Decode("", 60972))

                        End With

                    End If
                    ' The returned value is still the FS at bottomIndex, not the ratio at the
                    ' stopping index.
                    Return FS
                End If
                ' These are kept only so the next iteration can interpolate between two
                ' neighbouring indices.
                res_2 = max_y
                max_x_2 = max_x


            Next
            ' No index reached the threshold, so toeDepth is reset to GetDouble(3) and FS is
            ' returned unchanged.
            toeDepth = BinaryResources.GetDouble(3)
            If calculate_report = True Then
                With PTABLE
                    .Add_SimpleText(TextDecoder.Decode("", 61010))
                End With

            End If
        End If
        Return FS
    End Function
End Module
