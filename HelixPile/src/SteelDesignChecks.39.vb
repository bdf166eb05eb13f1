Partial Module SteelDesignChecks
    Partial Public Class BeamChecker


        ''' <summary>
        ''' Combines the axial load P with moments M2 and M3 into one unity ratio, and returns
        ''' through k and L the remaining capacities for M2 and M3. When P is at or above the
        ''' GetDouble(8) threshold, IsLRFD chooses the block. When P is below it, the last block
        ''' runs whatever IsLRFD is, so every case assigns the ratio, k and L. The divisors come
        ''' from PositiveSectionType: Pa for P, SlendernessRatio for M2 and TorsionalDemand for M3.
        ''' </summary>
        Public Function AASHTO_9TH_COMBINED_CHECKS(ByRef fc As SteelBeamXml.SteelBeamSection, ByRef IsLRFD As Boolean, ByRef PositiveSectionType As SteelBeamXml.BeamCheckData, ByRef SH As SteelCodes.SteelCode, ByRef ShapeCode As String, ByVal P As Double, ByVal M2 As Double, ByVal M3 As Double,
                                                   ByRef LogText As FormulaFormatting.FractionBuilder, ByRef k As Double, ByRef L As Double) As Double
            Dim TotalUnityCheck As Double
            ' The same threshold on P decides both which clause text is logged here and which
            ' calculation block runs below.
            If P >= BinaryResources.GetDouble(8) Then
                LogText.Add_SimpleText(TextDecoder.Decode("האיחוד בין מרכיבי העומס נעשה על פי סעיף ", 59314))
            Else
                LogText.Add_SimpleText(TextDecoder.Decode("האיחוד בין מרכיבי העומס נעשה על פי סעיף ", 59930))
            End If

            If IsLRFD = True Then
                If P >= BinaryResources.GetDouble(8) Then
                    LogText.Add_SimpleText(TextDecoder.Decode("הבדיקה מושפעת מעומס לחיץ. לפיכך, הבדיקה הנוכחית נעשית מול איחוד עומסים זה לפי החלופה המורחבת.", 63238))
                    ' ActualPsi is the axial demand ratio. Below the GetDouble(82) limit, the
                    ' axial term is divided by a further stored factor and the moment terms are
                    ' added unchanged. At or above the limit, the moment terms are multiplied by
                    ' the GetDouble(1013) factor instead. The same split point later picks the k
                    ' and L formulas.
                    Dim ActualPsi As Double = P / PositiveSectionType.Pa
                    If ActualPsi < BinaryResources.GetDouble(82) Then
                        ' Moments enter as absolute values, so the sign of M2 and M3 does not
                        ' change the ratio on this path.
                        TotalUnityCheck = P / (BinaryResources.GetDouble(11) * PositiveSectionType.Pa) + System.Math.Abs(M2) / PositiveSectionType.SlendernessRatio + System.Math.Abs(M3) / PositiveSectionType.TorsionalDemand
                        LogText.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 58107), "", "", BinaryResources.GetInt(1), TextDecoder.Decode("", 57888), TextDecoder.Decode("", 58830), "", TextDecoder.Decode("", 62582), TextDecoder.Decode("", 60413), "", TextDecoder.Decode("", 59308), BinaryResources.GetInt(1), TextDecoder.Decode("", 60775), TextDecoder.Decode("", 59801), "", TextDecoder.Decode("", 60775), TextDecoder.Decode("", 58669), "", TextDecoder.Decode("", 59308), BinaryResources.GetInt(1), TextDecoder.Decode("", 60775), TextDecoder.Decode("", 58506), "", TextDecoder.Decode("", 60775), TextDecoder.Decode("", 57909), "", System.Math.Round(TotalUnityCheck, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58431))

                    Else
                        TotalUnityCheck = P / PositiveSectionType.Pa + BinaryResources.GetDouble(1013) * (System.Math.Abs(M2) / PositiveSectionType.SlendernessRatio + System.Math.Abs(M3) / PositiveSectionType.TorsionalDemand)
                        LogText.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 58107), "", "", BinaryResources.GetInt(1), TextDecoder.Decode("", 57888), TextDecoder.Decode("", 58830), "", TextDecoder.Decode("", 57888), TextDecoder.Decode("", 60413), "", TextDecoder.Decode("", 59308), BinaryResources.GetInt(1), TextDecoder.Decode("", 62705), TextDecoder.Decode("", 59801), "", TextDecoder.Decode("", 61061), TextDecoder.Decode("", 58669), "", TextDecoder.Decode("", 59308), BinaryResources.GetInt(1), TextDecoder.Decode("", 62705), TextDecoder.Decode("", 58506), "", TextDecoder.Decode("", 61061), TextDecoder.Decode("", 57909), "", System.Math.Round(TotalUnityCheck, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59199))
                    End If
                    'Extended Capacities
                    '****************************
                    'Extended Compression Capacity
                    If TotalUnityCheck <= BinaryResources.GetDouble(9) Then
                        If ActualPsi < BinaryResources.GetDouble(82) Then
                            ' When the ratio passes, k is the M2 that would use up what the axial
                            ' and M3 terms leave of the GetDouble(9) limit. It is found by solving
                            ' the same interaction for M2 and multiplying back by its divisor. L
                            ' does the same for M3 with M2 fixed.
                            k = (BinaryResources.GetDouble(9) - (P / (BinaryResources.GetDouble(11) * PositiveSectionType.Pa)) - System.Math.Abs(M3) / PositiveSectionType.TorsionalDemand) * PositiveSectionType.SlendernessRatio
                            L = (BinaryResources.GetDouble(9) - (P / (BinaryResources.GetDouble(11) * PositiveSectionType.Pa)) - System.Math.Abs(M2) / PositiveSectionType.SlendernessRatio) * PositiveSectionType.TorsionalDemand
                        Else
                            ' On the high-axial branch, the leftover is also scaled by
                            ' GetDouble(690)/GetDouble(93). The opposite moment term carries the
                            ' same GetDouble(1013) factor as in the ratio.
                            k = (BinaryResources.GetDouble(9) - (P / PositiveSectionType.Pa) - (BinaryResources.GetDouble(1013) * System.Math.Abs(M3) / PositiveSectionType.TorsionalDemand)) * BinaryResources.GetDouble(690) * PositiveSectionType.SlendernessRatio / BinaryResources.GetDouble(93)
                            L = (BinaryResources.GetDouble(9) - (P / PositiveSectionType.Pa) - (BinaryResources.GetDouble(1013) * System.Math.Abs(M2) / PositiveSectionType.SlendernessRatio)) * BinaryResources.GetDouble(690) * PositiveSectionType.TorsionalDemand / BinaryResources.GetDouble(93)
                        End If

                    Else
                        ' When the ratio fails there is no leftover to share, so k and L fall back
                        ' to the full M2 and M3 divisors.
                        k = PositiveSectionType.SlendernessRatio
                        L = PositiveSectionType.TorsionalDemand
                    End If

                End If
            Else
                If P >= BinaryResources.GetDouble(8) Then
                    LogText.Add_SimpleText(TextDecoder.Decode("הבדיקה מושפעת מעומס לחיץ. לפיכך, הבדיקה הנוכחית נעשית מול איחוד עומסים זה לפי החלופה המקורית.", 62077))
                    ' Here the ratio is a plain sum of the three terms with M2 and M3 keeping
                    ' their signs, while k and L below use absolute values. A negative moment
                    ' therefore lowers the ratio on this path.
                    TotalUnityCheck = P / PositiveSectionType.Pa + M2 / PositiveSectionType.SlendernessRatio + M3 / PositiveSectionType.TorsionalDemand
                    LogText.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 58107), "", "", BinaryResources.GetInt(1), TextDecoder.Decode("", 57888), TextDecoder.Decode("", 58830), "", TextDecoder.Decode("", 57888), TextDecoder.Decode("", 60413), "", TextDecoder.Decode("", 59308), BinaryResources.GetInt(1), TextDecoder.Decode("", 60775), TextDecoder.Decode("", 59801), "", TextDecoder.Decode("", 60775), TextDecoder.Decode("", 58669), "", TextDecoder.Decode("", 59308), BinaryResources.GetInt(1), TextDecoder.Decode("", 60775), TextDecoder.Decode("", 58506), "", TextDecoder.Decode("", 60775), TextDecoder.Decode("", 57909), "", System.Math.Round(TotalUnityCheck, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58431))
                    If TotalUnityCheck <= BinaryResources.GetDouble(9) Then
                        k = (BinaryResources.GetDouble(9) - P / PositiveSectionType.Pa - System.Math.Abs(M3) / PositiveSectionType.TorsionalDemand) * PositiveSectionType.SlendernessRatio
                        L = (BinaryResources.GetDouble(9) - P / PositiveSectionType.Pa - System.Math.Abs(M2) / PositiveSectionType.SlendernessRatio) * PositiveSectionType.TorsionalDemand
                    Else
                        k = PositiveSectionType.SlendernessRatio
                        L = PositiveSectionType.TorsionalDemand
                    End If

                End If
            End If
            ' This block runs for P below the threshold on both IsLRFD paths. P is taken in
            ' absolute value, so its sign does not change the result.
            If P < BinaryResources.GetDouble(8) Then
                Dim Pn As Double = System.Math.Abs(P / PositiveSectionType.Pa)
                If Pn < BinaryResources.GetDouble(82) Then
                    ' On this lower branch M2 and M3 keep their signs, while the upper branch
                    ' below uses their absolute values.
                    TotalUnityCheck = System.Math.Abs(P / (BinaryResources.GetDouble(11) * PositiveSectionType.Pa)) + M2 / PositiveSectionType.SlendernessRatio + M3 / PositiveSectionType.TorsionalDemand
                    LogText.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 58107), "", "", BinaryResources.GetInt(1), TextDecoder.Decode("", 57888), TextDecoder.Decode("", 58830), "", TextDecoder.Decode("", 62582), TextDecoder.Decode("", 57909), "", TextDecoder.Decode("", 59308), "", TextDecoder.Decode("", 60775), TextDecoder.Decode("", 59801), "", TextDecoder.Decode("", 60775), TextDecoder.Decode("", 58669), "", TextDecoder.Decode("", 59308), "", TextDecoder.Decode("", 60775), TextDecoder.Decode("", 58506), "", TextDecoder.Decode("", 60775), TextDecoder.Decode("", 57909), "", System.Math.Round(TotalUnityCheck, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63237))
                Else
                    TotalUnityCheck = System.Math.Abs(P / PositiveSectionType.Pa) + BinaryResources.GetDouble(1013) * (System.Math.Abs(M2) / PositiveSectionType.SlendernessRatio + System.Math.Abs(M3) / PositiveSectionType.TorsionalDemand)
                    LogText.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 58107), "", "", BinaryResources.GetInt(1), TextDecoder.Decode("", 57888), TextDecoder.Decode("", 58830), "", TextDecoder.Decode("", 57888), TextDecoder.Decode("", 60413), "", TextDecoder.Decode("", 59308), "", TextDecoder.Decode("", 62705), TextDecoder.Decode("", 59801), "", TextDecoder.Decode("", 61061), TextDecoder.Decode("", 58669), "", TextDecoder.Decode("", 59308), "", TextDecoder.Decode("", 62705), TextDecoder.Decode("", 58506), "", TextDecoder.Decode("", 61061), TextDecoder.Decode("", 57909), "", System.Math.Round(TotalUnityCheck, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58622))
                End If

                If TotalUnityCheck <= BinaryResources.GetDouble(9) Then
                    If Pn < BinaryResources.GetDouble(82) Then
                        ' Uses the same leftover-capacity rule as the LRFD block, with |P| in
                        ' place of P.
                        k = (BinaryResources.GetDouble(9) - System.Math.Abs(P) / (BinaryResources.GetDouble(11) * PositiveSectionType.Pa) - System.Math.Abs(M3) / PositiveSectionType.TorsionalDemand) * PositiveSectionType.SlendernessRatio
                        L = (BinaryResources.GetDouble(9) - System.Math.Abs(P) / (BinaryResources.GetDouble(11) * PositiveSectionType.Pa) - System.Math.Abs(M2) / PositiveSectionType.SlendernessRatio) * PositiveSectionType.TorsionalDemand
                    Else
                        k = (BinaryResources.GetDouble(9) - System.Math.Abs(P) / PositiveSectionType.Pa - (BinaryResources.GetDouble(1013) * System.Math.Abs(M3) / PositiveSectionType.TorsionalDemand)) * BinaryResources.GetDouble(690) * PositiveSectionType.SlendernessRatio / BinaryResources.GetDouble(93)
                        L = (BinaryResources.GetDouble(9) - System.Math.Abs(P) / PositiveSectionType.Pa - (BinaryResources.GetDouble(1013) * System.Math.Abs(M2) / PositiveSectionType.SlendernessRatio)) * BinaryResources.GetDouble(690) * PositiveSectionType.TorsionalDemand / BinaryResources.GetDouble(93)
                    End If

                Else
                    k = PositiveSectionType.SlendernessRatio
                    L = PositiveSectionType.TorsionalDemand
                End If
            End If

            ' The closing message compares the ratio from whichever block ran with the
            ' GetDouble(9) limit. The ratio is returned unrounded, while the log shows it rounded
            ' to GetInt(2) digits.
            If TotalUnityCheck <= BinaryResources.GetDouble(9) Then
                LogText.Add_SimpleText(TextDecoder.Decode("הבדיקה עוברת, בדיקת יחס העומסים והמומנטים", 61158))
            Else
                LogText.Add_SimpleText(TextDecoder.Decode("הבדיקה אינה עוברת, בדיקת יחס העומסים והמומנטים", 59101))
            End If


            Return TotalUnityCheck
        End Function

    End Class

End Module
