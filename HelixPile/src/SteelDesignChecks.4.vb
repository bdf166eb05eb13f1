Partial Module SteelDesignChecks
    Partial Public Class BeamChecker


        ''' <summary>
        ''' بررسی فشردگی سطح مقطع
        ''' </summary>
        ''' <param name="SteelSection">اطلاعات سطح مقطع</param>
        ''' <param name="Eu_str_prov">گزارش</param>
        Public Function ASD_IsCompact(ByRef SteelSection As SteelBeamXml.SteelBeamSection, beta_terms As Double, ByRef Esu_v As Integer, ByRef Euu_v As Integer, ByRef Eu_str_prov As List(Of String)) As Integer

            ' E is reassigned to each compact limit in turn: flange, web, tube and box. Esu_v and
            ' Euu_v are ByRef outputs reset just below to GetInt(1). A section matching none of
            ' the blocks keeps those starting codes.
            Dim E As Double
            Dim lambday As Double 'لاندا
            Dim lambdarf As Double
            Dim E_str As String
            Euu_v = BinaryResources.GetInt(1)
            Esu_v = BinaryResources.GetInt(1)

            ' Flange and web checks run for Types GetInt(1), GetInt(2) and GetInt(21), and for any
            ' custom section whatever its Type. The tube and box blocks further down are separate
            ' Ifs, so a custom section of those types runs both, and the later block overwrites
            ' both codes.
            If SteelSection.Type = BinaryResources.GetInt(1) Or SteelSection.Type = BinaryResources.GetInt(2) Or SteelSection.IsCustom = True Or SteelSection.Type = BinaryResources.GetInt(21) Then

                ' Type GetInt(2) scales bf/tf by GetDouble(9) and the other types by
                ' GetDouble(17), so the flange ratio differs by that factor between them.
                If SteelSection.Type = BinaryResources.GetInt(2) Then

                    lambday = BinaryResources.GetDouble(9) * SteelSection.bf / SteelSection.tf
                Else

                    lambday = BinaryResources.GetDouble(17) * SteelSection.bf / SteelSection.tf

                End If
                ' Both flange limits are stored constants divided by Fy raised to the
                ' GetDouble(17) power, so a higher Fy lowers both limits.
                E = BinaryResources.GetDouble(317) / (SteelSection.Fy ^ BinaryResources.GetDouble(17))

                lambdarf = BinaryResources.GetDouble(201) / (SteelSection.Fy ^ BinaryResources.GetDouble(17))
                'F3-1
                E_str = SteelReportText.Formula_2
                ' Each report line is wrapped in ChapF and ChapL and appended to Eu_str_prov. The
                ' list is not cleared here, so the caller's earlier lines stay ahead of these.
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)
                If SteelSection.Type = BinaryResources.GetInt(2) = True Then

                    E_str = SteelReportText.Formula_1 + GeometryHelpers.ConfigTextOne + SteelReportText.SteelBBI + CStr(Math.Round(SteelSection.bf, BinaryResources.GetInt(2))) + ReportColumns.ColumnBBOZ + CStr(Math.Round(SteelSection.tf, BinaryResources.GetInt(2))) + ReportColumns.ColumnBOZ + CStr(Math.Round(lambday, BinaryResources.GetInt(2)))
                Else
                    E_str = SteelReportText.Formula_1 + GeometryHelpers.ConfigTextOne + SteelReportText.BI + CStr(Math.Round(SteelSection.bf, BinaryResources.GetInt(2))) + ReportColumns.ColumnBBOZ + CStr(Math.Round(SteelSection.tf, BinaryResources.GetInt(2))) + ReportColumns.ColumnBOZ + CStr(Math.Round(lambday, BinaryResources.GetInt(2)))
                End If

                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)
                E_str = GeometryHelpers.ConfigTextOne + SteelReportText.Formula_4 + CStr(Math.Round(E, BinaryResources.GetInt(2)))
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

                E_str = GeometryHelpers.ConfigTextOne + SteelReportText.Formula_5 + CStr(Math.Round(lambdarf, BinaryResources.GetInt(2)))
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

                'شرط دسته بندی
                If (lambday <= E) Then
                    ' The flange is classified three ways into Euu_v: at or under E gives
                    ' GetInt(1), between E and lambdarf gives GetInt(0), and above lambdarf gives
                    ' GetInt(3). A finite lambday falls into exactly one branch. A NaN ratio
                    ' matches none, and Euu_v keeps its starting value.
                    Euu_v = BinaryResources.GetInt(1)

                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.EditBi + GeometryHelpers.ConfigTextOne + ReportNotes.Compact

                ElseIf (lambday > E And lambday <= lambdarf) = True Then
                    Euu_v = BinaryResources.GetInt(0)

                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.BBI + GeometryHelpers.ConfigTextOne + ReportNotes.NonCompact + GeometryHelpers.ConfigTextOne + ReportNotes.Note

                ElseIf lambday > lambdarf = True Then
                    Euu_v = BinaryResources.GetInt(3)

                    E_str = SteelReportText.SteelBI
                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.NotSatisfied + GeometryHelpers.ConfigTextOne + ReportNotes.Slender

                End If
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)


                '---------------------------------For Web-------------------------------------------------------
                lambday = (SteelSection.D - SteelSection.k * BinaryResources.GetDouble(11)) / SteelSection.tw

                ' The web ratio is D less a multiple of k, divided by tw. It sets Esu_v; Euu_v
                ' stays with the flange result.
                E_str = SteelReportText.OB

                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)
                E_str = SteelReportText.Formula_1 + GeometryHelpers.ConfigTextOne + SteelReportText.WebBI + CStr(Math.Round(SteelSection.D, BinaryResources.GetInt(2))) + ReportColumns.ColumnK + CStr(Math.Round(SteelSection.k, BinaryResources.GetInt(2))) + ReportColumns.ColumnTw + CStr(Math.Round(SteelSection.tw, BinaryResources.GetInt(2))) + ReportColumns.ColumnBOZ + CStr(Math.Round(lambday, BinaryResources.GetInt(2)))
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)
                ' axialRatio is beta_terms/Fy. It picks the web limit formula, and above the
                ' GetDouble(460) threshold it also brings in the stem check.
                Dim axialRatio As Double = beta_terms / SteelSection.Fy

                If axialRatio <= BinaryResources.GetDouble(460) Then
                    E_str = SteelReportText.Formula_8
                    Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)
                    ' Below the threshold, the web limit falls linearly as beta_terms/Fy grows,
                    ' and is divided by the same Fy power as the flange limits. A web over this
                    ' limit sets Esu_v to GetInt(0).
                    E = BinaryResources.GetDouble(935) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(936) * beta_terms / SteelSection.Fy) / (SteelSection.Fy ^ BinaryResources.GetDouble(17))
                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.Formula_7 + CStr(Math.Round(E, BinaryResources.GetInt(2)))
                    Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

                    If (lambday <= E) = True Then
                        Esu_v = BinaryResources.GetInt(1)
                        E_str = GeometryHelpers.ConfigTextOne + SteelReportText.EditBi + GeometryHelpers.ConfigTextOne + SteelReportText.B
                    Else
                        Esu_v = BinaryResources.GetInt(0)
                        E_str = GeometryHelpers.ConfigTextOne + SteelReportText.NotSatisfied + GeometryHelpers.ConfigTextOne + SteelReportText.Ke1

                    End If
                    Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

                ElseIf axialRatio > BinaryResources.GetDouble(460) = True Then

                    E_str = SteelReportText.Formula_9
                    Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

                    ' Above the threshold, the web limit no longer depends on beta_terms.
                    E = BinaryResources.GetDouble(937) / (SteelSection.Fy ^ BinaryResources.GetDouble(17))
                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.Formula_10 + CStr(Math.Round(E, BinaryResources.GetInt(2)))
                    Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

                    If (lambday <= E) = True Then
                        Esu_v = BinaryResources.GetInt(1)
                        E_str = GeometryHelpers.ConfigTextOne + SteelReportText.EditBi + GeometryHelpers.ConfigTextOne + SteelReportText.B
                    Else
                        Esu_v = BinaryResources.GetInt(0)
                        E_str = GeometryHelpers.ConfigTextOne + SteelReportText.NotSatisfied + GeometryHelpers.ConfigTextOne + SteelReportText.Ke1
                    End If
                    Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)
                    'B2.b
                    lambday = SteelSection.T / SteelSection.tw
                    ' The stem check compares T/tw with its own limit. It changes Esu_v only when
                    ' it fails, setting GetInt(3); a passing stem leaves the web result in place.
                    lambdarf = BinaryResources.GetDouble(938) / (SteelSection.Fy ^ BinaryResources.GetDouble(17))

                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.Formula_11 + CStr(Math.Round(lambdarf, BinaryResources.GetInt(2)))
                    Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)
                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.StemBBI + CStr(Math.Round(lambday, BinaryResources.GetInt(2)))
                    Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

                    If (lambday <= lambdarf) Then
                        E_str = GeometryHelpers.ConfigTextOne + SteelReportText.EditBi + GeometryHelpers.ConfigTextOne + SteelReportText.StemCompact
                    Else
                        Esu_v = BinaryResources.GetInt(3)
                        E_str = GeometryHelpers.ConfigTextOne + SteelReportText.NotSatisfied + GeometryHelpers.ConfigTextOne + SteelReportText.StemSlender
                    End If
                    Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)


                End If

            End If

            '-----------------------------------------------------
            If SteelSection.Type = BinaryResources.GetInt(0) Then
                ' Type GetInt(0) compares D/tP with a limit divided by Fy itself rather than a
                ' power of Fy. It sets both codes together, replacing any flange or web result a
                ' custom section of this type already produced.
                lambday = SteelSection.D / SteelSection.tP
                E_str = GeometryHelpers.ConfigTextOne + SteelReportText.RCLol + CStr(Math.Round(lambday, BinaryResources.GetInt(2)))
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)
                E = BinaryResources.GetDouble(939) / SteelSection.Fy
                E_str = GeometryHelpers.ConfigTextOne + SteelReportText.Formula_19 + CStr(Math.Round(E, BinaryResources.GetInt(2)))
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

                If (lambday <= E) Then
                    Esu_v = BinaryResources.GetInt(1)
                    Euu_v = BinaryResources.GetInt(1)


                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.EditBi + GeometryHelpers.ConfigTextOne + SteelReportText.B
                Else
                    Esu_v = BinaryResources.GetInt(0)
                    Euu_v = BinaryResources.GetInt(0)


                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.NotSatisfied + GeometryHelpers.ConfigTextOne + ReportNotes.TubeSlender
                End If
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

            End If
            If SteelSection.Type = BinaryResources.GetInt(3) Then

                ' The box ratio uses the larger of bf and D over tP, so the wider wall governs.
                lambday = SteelSection.bf
                lambday = Math.Max(lambday, SteelSection.D)
                lambday = lambday / SteelSection.tP

                E_str = GeometryHelpers.ConfigTextOne + SteelReportText.RCEl + CStr(Math.Round(lambday, BinaryResources.GetInt(2)))
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

                ' E and lambdarf are the compact and noncompact box limits. The classification
                ' below gives Esu_v and Euu_v the same code: GetInt(1), GetInt(0) or GetInt(3).
                E = BinaryResources.GetDouble(119) / (SteelSection.Fy ^ BinaryResources.GetDouble(17))
                E_str = GeometryHelpers.ConfigTextOne + SteelReportText.Formula_6 + CStr(Math.Round(E, BinaryResources.GetInt(2)))
                lambdarf = BinaryResources.GetDouble(940) / (SteelSection.Fy ^ BinaryResources.GetDouble(17))
                E_str = GeometryHelpers.ConfigTextOne + SteelReportText.Formula_6F + CStr(Math.Round(E, BinaryResources.GetInt(2)))
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)

                If (lambday <= E) Then
                    Esu_v = BinaryResources.GetInt(1)
                    Euu_v = BinaryResources.GetInt(1)

                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.EditBi + GeometryHelpers.ConfigTextOne + SteelReportText.B

                ElseIf (lambday > E And lambday <= lambdarf) = True Then
                    Esu_v = BinaryResources.GetInt(0)
                    Euu_v = BinaryResources.GetInt(0)

                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.NotSatisfied + GeometryHelpers.ConfigTextOne + ReportNotes.BoxNonCompact + GeometryHelpers.ConfigTextOne + ReportNotes.BoxNote

                ElseIf lambday > lambdarf = True Then
                    Esu_v = BinaryResources.GetInt(3)
                    Euu_v = BinaryResources.GetInt(3)

                    E_str = GeometryHelpers.ConfigTextOne + SteelReportText.NotSatisfied + GeometryHelpers.ConfigTextOne + ReportNotes.BoxSlender

                End If
                Eu_str_prov.Add(SteelReportText.ChapF + E_str + SteelReportText.ChapL)
            End If
            ' The result is the larger numeric code of the two, so whichever of the flange side
            ' and the web side holds the higher code decides the return value.
            Return Math.Max(Esu_v, Euu_v)
        End Function

    End Class
End Module
