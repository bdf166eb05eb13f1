' Classifies a steel section's width-to-thickness ratios against limiting ratios and records each
' step of the working in the caller's DoingDetails list. The single method chooses one or more
' independent blocks by HSS.Type, or by HSS.IsCustom for the first block. Each block computes a
' slenderness ratio c3 from the section's dimensions and derives limits RL and RP from HSS.E /
' HSS.Fy, scaled by constants read from BinaryResources. It then writes integer class codes into
' the ByRef arguments web, flange, PresentValue and RecentValue. Report text is assembled from
' TextDecoder strings and GeometryHelpers.ConfigTextOne. The caller gets back the larger of the
' final web and PresentValue codes.
Partial Friend Module SteelDesignChecks

    Partial Public Class BeamChecker

        ''' <summary>
        ''' AISC 360_16 5ed (2022)- TABLE B4.1b - Width-to-thickness ratios:flanges,webs of hss sections
        ''' </summary>
        Public Function AISC_36_10_IsCompact(ByRef HSS As SteelBeamXml.SteelBeamSection, ByVal Fy As Double, ByRef web As Integer, ByRef flange As Integer, ByRef PresentValue As Integer, ByRef RecentValue As Integer, ByRef DoingDetails As List(Of String)) As Integer
            ' PresentValue and web are seeded before any block runs, so a section matching no
            ' block returns the larger of these two seeds. flange and RecentValue are not seeded
            ' here: if no branch assigns them, they keep whatever values the caller passed in.
            PresentValue = BinaryResources.GetInt(1)
            web = BinaryResources.GetInt(1)
            Dim c3, RL, RP As Double
            Dim IsCompact As String
            ' The three type tests are separate If statements, not ElseIf. A custom section whose
            ' Type also matches a later block therefore runs both blocks, and the later block
            ' overwrites the shared ByRef outputs.
            If HSS.Type = BinaryResources.GetInt(1) Or HSS.Type = BinaryResources.GetInt(2) Or HSS.IsCustom Or HSS.Type = BinaryResources.GetInt(21) Then
                '--------------------------------Table B4.1b------------------------------------
                IsCompact = TextDecoder.Decode("", 61212)
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))


                ' kc starts as the double resource at index 17 and is replaced only when Type
                ' matches integer resource 2. As a result, the c3 value reported on either branch
                ' below is scaled differently for that one type.
                Dim kc As Double = BinaryResources.GetDouble(17)
                If HSS.Type = BinaryResources.GetInt(2) Then kc = BinaryResources.GetDouble(9)
                ' c3 is the scaled flange ratio bf / tf. The first two classifications below both
                ' compare against this same c3, so it must be set before either of them runs.
                c3 = kc * HSS.bf / HSS.tf
                If HSS.Type = BinaryResources.GetInt(2) Then
                    IsCompact = TextDecoder.Decode("", 60273) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59502) & Math.Round(c3, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58972)
                    DoingDetails.Add(TextDecoder.Decode("", 59527) + IsCompact + TextDecoder.Decode("", 59843))
                Else
                    IsCompact = TextDecoder.Decode("", 60273) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57924) & Math.Round(c3, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58972)
                    DoingDetails.Add(TextDecoder.Decode("", 59527) + IsCompact + TextDecoder.Decode("", 59843))
                End If
                ' Every limit in this block has the form constant × (E / Fy) raised to the double
                ' resource at index 17. Only the leading constant changes between checks, and E
                ' and Fy are both read from HSS rather than from the Fy argument.
                RL = BinaryResources.GetDouble(967) * (HSS.E / HSS.Fy) ^ BinaryResources.GetDouble(17)

                DoingDetails.Add(TextDecoder.Decode("", 62456) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58249) & Math.Round(RL, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62184))
                ' Two-way split: ratios at or below RL set PresentValue to integer resource 1;
                ' anything above RL sets it to integer resource 3.
                If c3 <= RL Then
                    PresentValue = BinaryResources.GetInt(1)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 60171)
                Else
                    PresentValue = BinaryResources.GetInt(3)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59989) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 61312)
                End If
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))

                IsCompact = TextDecoder.Decode("", 60648)
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))


                ' This is a second, three-way classification of the same flange ratio c3, using a
                ' new RL and an upper limit RP. Its result goes to RecentValue rather than
                ' PresentValue.
                RL = BinaryResources.GetDouble(968) * (HSS.E / HSS.Fy) ^ BinaryResources.GetDouble(17)
                RP = BinaryResources.GetDouble(9) * (HSS.E / HSS.Fy) ^ BinaryResources.GetDouble(17)
                DoingDetails.Add(TextDecoder.Decode("", 62456) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58428) & Math.Round(RL, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62002))
                DoingDetails.Add(TextDecoder.Decode("", 62456) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62558) & Math.Round(RP, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57507))

                ' The middle case needs c3 > RL and also needs the inline If result (0 when c3 <=
                ' RP, 1 otherwise) to equal integer resource 1. If neither the middle test nor c3
                ' > RP holds, no branch runs. In that case RecentValue keeps its incoming value,
                ' and IsCompact still holds the heading text, which is then appended to the report
                ' a second time.
                If c3 <= RL Then
                    RecentValue = BinaryResources.GetInt(1)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58215)
                ElseIf c3 > RL And If(c3 <= RP, 0, 1) = BinaryResources.GetInt(1) Then
                    RecentValue = BinaryResources.GetInt(0)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 60556) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 57574)

                ElseIf c3 > RP Then
                    RecentValue = BinaryResources.GetInt(3)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59989) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 61890)
                End If
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))

                IsCompact = TextDecoder.Decode("", 57385)
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))


                ' c3 is overwritten here with the web ratio (D − k × double resource 11) / tw.
                ' From this point on, the flange ratio from above is gone.
                c3 = (HSS.D - HSS.k * BinaryResources.GetDouble(11)) / HSS.tw
                RL = BinaryResources.GetDouble(969) * (HSS.E / HSS.Fy) ^ BinaryResources.GetDouble(17)
                IsCompact = TextDecoder.Decode("", 61691) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58258) & Math.Round(c3, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58972)
                DoingDetails.Add(TextDecoder.Decode("", 59527) + IsCompact + TextDecoder.Decode("", 59843))

                DoingDetails.Add(TextDecoder.Decode("", 62456) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61655) & Math.Round(RL, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63628))
                ' The web class is two-way: web gets integer resource 1 at or below RL and integer
                ' resource 3 above it. That result feeds directly into the return value.
                If c3 <= RL Then
                    web = BinaryResources.GetInt(1)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 62978)
                Else
                    web = BinaryResources.GetInt(3)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59989) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 62254)
                End If
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))


                IsCompact = TextDecoder.Decode("", 58555)
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))

                ' The following three-way test that sets flange still compares c3, which at this
                ' point holds the web ratio computed just above, not the bf / tf ratio.
                RP = BinaryResources.GetDouble(445) * (HSS.E / HSS.Fy) ^ BinaryResources.GetDouble(17)
                RL = BinaryResources.GetDouble(973) * (HSS.E / HSS.Fy) ^ BinaryResources.GetDouble(17)
                DoingDetails.Add(TextDecoder.Decode("", 62456) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60946) & Math.Round(RL, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61297))
                DoingDetails.Add(TextDecoder.Decode("", 62456) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59226) & Math.Round(RP, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61297))
                ' This uses the same inline-If condition as the RecentValue test above. At c3 = RP
                ' exactly, the inline If yields 0, so that boundary falls into the middle branch
                ' only when resource 1 matches it.
                If c3 <= RL Then
                    flange = BinaryResources.GetInt(1)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59449)
                ElseIf c3 > RL And If(c3 <= RP, 0, 1) = BinaryResources.GetInt(1) Then
                    flange = BinaryResources.GetInt(0)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 60556) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 62498)
                ElseIf c3 > RP Then
                    flange = BinaryResources.GetInt(3)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59989) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 62254)
                End If
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
            End If

            ' This block handles round sections, where both checks use the single ratio c3 = D /
            ' tP. Its limits scale linearly with E / Fy, with no exponent applied.
            If HSS.Type = BinaryResources.GetInt(0) Then
                '--------------------------------Table B4.1a------------------------------------
                IsCompact = TextDecoder.Decode("", 58140)
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                c3 = HSS.D / HSS.tP
                RL = BinaryResources.GetDouble(970) * HSS.E / HSS.Fy
                IsCompact = TextDecoder.Decode("", 59481) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61222) & Math.Round(HSS.D, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63504) & Math.Round(HSS.tP, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63161) & Math.Round(c3, BinaryResources.GetInt(2))
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                IsCompact = TextDecoder.Decode("", 59256) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62860) & Math.Round(RL, BinaryResources.GetInt(2))
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                ' This test has no Else. When c3 exceeds RL, web and PresentValue keep the values
                ' seeded at the top of the method, and no classification line is written for this
                ' check.
                If c3 <= RL Then
                    web = BinaryResources.GetInt(0)
                    PresentValue = BinaryResources.GetInt(0)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 61332)
                End If
                ' The IsCompact value assigned here is replaced on the next assignment before it
                ' is ever used. Only RL and RP carry over into the flange test.
                IsCompact = TextDecoder.Decode("", 63332)
                RL = BinaryResources.GetDouble(827) * HSS.E / HSS.Fy
                RP = BinaryResources.GetDouble(146) * HSS.E / HSS.Fy
                IsCompact = TextDecoder.Decode("", 60308) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63350) & Math.Round(RL, BinaryResources.GetInt(2))
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                IsCompact = TextDecoder.Decode("", 60308) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59653) & Math.Round(RP, BinaryResources.GetInt(2))
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                ' The middle test uses a strict c3 < RP, so c3 = RP falls to the Else branch. For
                ' example, with c3 = 50, RL = 40 and RP = 60, the first test fails, 40 < 50 < 60
                ' holds, and flange becomes integer resource 0.
                If c3 <= RL Then
                    flange = BinaryResources.GetInt(1)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 63727)
                ElseIf c3 > RL And c3 < RP Then
                    flange = BinaryResources.GetInt(0)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 60556) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 60970)

                Else
                    flange = BinaryResources.GetInt(3)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59989) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59672)
                End If
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                ' RecentValue mirrors the flange code here, whereas the first block computes it
                ' independently.
                RecentValue = flange
            End If
            '----------------------------------------------------------------------------
            If HSS.Type = BinaryResources.GetInt(3) Then
                '--------------------------------Table D14.1 Case 22------------------------------------
                IsCompact = TextDecoder.Decode("", 58477)
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))

                ' This block's limits scale with the square root of E / Fy. The same c3 = D / tP
                ' feeds both the web check and the flange check below.
                c3 = HSS.D / HSS.tP
                RL = BinaryResources.GetDouble(974) * Math.Sqrt(HSS.E / HSS.Fy)
                RP = BinaryResources.GetDouble(52) * Math.Sqrt(HSS.E / HSS.Fy)

                IsCompact = TextDecoder.Decode("", 59481) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61222) & Math.Round(HSS.D, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63504) & Math.Round(HSS.tP, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63161) & Math.Round(c3, BinaryResources.GetInt(2))
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                IsCompact = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62839) & Math.Round(RL, BinaryResources.GetInt(2))
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                IsCompact = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59535) & Math.Round(RP, BinaryResources.GetInt(2))
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                ' Any ratio not at or below RL and not strictly between RL and RP lands in the
                ' Else branch. This includes c3 = RP exactly, which sets web to integer resource
                ' 3.
                If c3 <= RL Then
                    web = BinaryResources.GetInt(1)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 59661)
                ElseIf c3 > RL And c3 < RP Then
                    web = BinaryResources.GetInt(0)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 60556) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58930)
                Else
                    web = BinaryResources.GetInt(3)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 61183)
                End If
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                ' PresentValue copies the web code, so for this type the return value
                ' Math.Max(web, PresentValue) equals web.
                PresentValue = web
                '--------------------------------Table B5.1------------------------------------
                IsCompact = TextDecoder.Decode("", 58006)

                ' Only the limits are recomputed for the flange check. c3 is still D / tP from the
                ' web check above.
                RL = BinaryResources.GetDouble(975) * Math.Sqrt(HSS.E / HSS.Fy)
                RP = BinaryResources.GetDouble(445) * Math.Sqrt(HSS.E / HSS.Fy)
                IsCompact = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61605) & Math.Round(RL, BinaryResources.GetInt(2))
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                IsCompact = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60976) & Math.Round(RP, BinaryResources.GetInt(2))
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                ' This follows the same three-way split as the web check, with the boundary at RP
                ' going to the Else branch. The flange result is also copied into RecentValue
                ' below.
                If c3 <= RL Then
                    flange = BinaryResources.GetInt(1)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58808)
                ElseIf c3 > RL And c3 < RP Then
                    flange = BinaryResources.GetInt(0)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 60556) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 61862)
                Else
                    flange = BinaryResources.GetInt(3)
                    IsCompact = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58596) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 58628)
                End If
                DoingDetails.Add(TextDecoder.Decode("", 62456) + IsCompact + TextDecoder.Decode("", 62184))
                RecentValue = flange
            End If
            ' Only web and PresentValue determine the result. flange and RecentValue reach the
            ' caller solely through their ByRef arguments.
            Return Math.Max(web, PresentValue)
        End Function

    End Class

End Module
