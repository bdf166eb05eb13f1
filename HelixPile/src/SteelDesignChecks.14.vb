' Computes a compressive strength for a steel beam section and appends a step-by-step trace of the
' calculation to the caller's output list as HTML-style rows. Fu_Comp_LRFD_13 takes the governing
' slenderness as the largest of three K·L/r ratios. It then follows exactly one of two paths,
' chosen by the section's WebIsCompact and FlangeIsCompact flags: plain flexural buckling, or
' combined local and flexural buckling, which first derives a reduction factor from a
' width-to-thickness ratio. Either path sets Fcr and the ByRef Describe text, and the return value
' is Fcr scaled by a fixed factor. Numeric constants, rounding digits and label text come from
' BinaryResources, TextDecoder and GeometryHelpers.
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        Public Function Fu_Comp_LRFD_13(ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef MemberInfo As SteelBeamXml.BeamCheckData, ByRef Forces As SteelCodes.SteelCode, ByVal KL_ As Double, ByRef Describe As String, ByRef output As List(Of String)) As Double

            ' L takes the largest of the member's Lx, Ly and Lb lengths.
            Dim L = Math.Max(Math.Max(MemberInfo.Lx, MemberInfo.Ly), MemberInfo.Lb)
            Dim phyMax, phc1, phc2, phyMax1 As Double
            Dim phc_, phyMax2 As Double
            Dim Fcr As Double

            Dim strDesign As String
            '-----------------------------------------------------------
            'Step 1 Determine flexural buckling stress, Fcr, as follows:
            '. For KL_/r_ ≤ 4.71 / Sqrt (Fy / E):
            'Fcr = 0.658 ^ (Fy / Fe) * Fy
            'where
            'Fe = π2E / KL r_ 2
            '. For KL_/r_ > 4.71 / Sqrt (Fy / E):
            'Fcr = 0.877Fe
            '-----------------------------------------------------------
            '-----------------------------------------------------------
            'Checking Slenderness Ratio
            '-----------------------------------------------------------

            strDesign = "Checking slenderness ratio "
            ' Rows are appended in calculation order, so the list reads as a report; each starts
            ' with a "&nbsp;" indent and ends with a decoded suffix.
            output.Add("&nbsp;&nbsp;&nbsp;" + strDesign + TextDecoder.Decode("", 62638))

            ' phc1 pairs Kx with Lb over rX, phc2 pairs Ky with Ly over rY, and phc_ pairs Kx with
            ' Lx over rX; the same GetDouble(95) factor scales every length. A zero radius gives
            ' an infinite or NaN ratio rather than an exception, and either one makes the later ≤
            ' comparisons false.
            phc1 = (MemberInfo.Kx * MemberInfo.Lb * BinaryResources.GetDouble(95)) / Sec.rX
            phc2 = (MemberInfo.Ky * MemberInfo.Ly * BinaryResources.GetDouble(95)) / Sec.rY

            phc_ = (MemberInfo.Kx * MemberInfo.Lx * BinaryResources.GetDouble(95)) / Sec.rX

            ' Values are rounded only for display; every comparison below uses the unrounded
            ' ratios.
            output.Add("&nbsp;&nbsp;&nbsp;KcrX =" + CStr(Math.Round(phc1, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62638))
            output.Add("&nbsp;&nbsp;&nbsp;KcrY =" + CStr(Math.Round(phc2, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62638))
            output.Add("&nbsp;&nbsp;&nbsp;KcrZ =" + CStr(Math.Round(phc_, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62638))

            ' Example: phc1 = 80, phc2 = 95 and phc_ = 60 give phyMax = 95, which governs
            ' everything that follows.
            phyMax = Math.Max(phc1, phc2)
            phyMax = Math.Max(phyMax, phc_)

            ' phyMax2 keeps the governing slenderness for both λr comparisons and for Lambda,
            ' while phyMax1 is reused for λr.
            phyMax2 = phyMax


            strDesign = "KL_/r_ ≤ " + CStr(Math.Round(phyMax, BinaryResources.GetInt(2)))
            output.Add("&nbsp;&nbsp;&nbsp;" + strDesign + TextDecoder.Decode("", 62638))

            'Limiting width-to-thickness ratios of compression elements
            strDesign = "Limiting width-to-thickness ratios of compression elements"
            output.Add("&nbsp;&nbsp;&nbsp;" + strDesign + TextDecoder.Decode("", 62638))

            'λr
            phyMax1 = BinaryResources.GetDouble(955) * (Sec.E / Sec.Fy) ^ BinaryResources.GetDouble(17)

            ' Lambda is built from Sec.E over the governing slenderness raised to the
            ' GetDouble(11) power, and it feeds the Fcr formulas on both paths.
            Dim Lambda = (BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11)) * Sec.E / (phyMax2 ^ BinaryResources.GetDouble(11))

            ' Lambda is printed before the path is chosen, so it appears in every report.
            output.Add(TextDecoder.Decode("", 59635) + GeometryHelpers.SecondaryLabel + TextDecoder.Decode("", 63054) + CStr(Math.Round(Lambda, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 57826))

            ' This block runs only when neither compactness flag exceeds GetInt(0); the block
            ' further down is its exact complement, so exactly one of them assigns Fcr and
            ' Describe.
            If Not (Sec.WebIsCompact > BinaryResources.GetInt(0)) And Not (Sec.FlangeIsCompact > BinaryResources.GetInt(0)) Then
                output.Add("&nbsp;&nbsp;&nbsp;λr = " + CStr(Math.Round(phyMax1, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62638))

                ' If the slenderness is at or below λr, the exponential formula applies; otherwise
                ' the linear formula in Lambda is used.
                If phyMax2 <= phyMax1 Then

                    strDesign = "Since KL_/r_ ≤ λr = " + CStr(Math.Round(phyMax1, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 59175)
                    output.Add("&nbsp;&nbsp;&nbsp;" + strDesign + TextDecoder.Decode("", 62638))

                    Fcr = (BinaryResources.GetDouble(959) ^ (Sec.Fy / Lambda)) * Sec.Fy
                    output.Add("&nbsp;&nbsp;&nbsp;Since Entire section = A(Flexural Buckling), So Fn = Fy, KL_/r_ ≤ λ = " + CStr(Math.Round(Lambda, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 60966))

                    Describe = "Flexural Buckling"
                Else
                    strDesign = TextDecoder.Decode("", 59335) + CStr(Math.Round(phyMax1, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 60391)
                    output.Add("&nbsp;&nbsp;&nbsp;" + strDesign + TextDecoder.Decode("", 62638))

                    ' The elastic branch scales Lambda alone; the section's Fy does not enter
                    ' here.
                    Fcr = BinaryResources.GetDouble(960) * Lambda

                    strDesign = TextDecoder.Decode("", 59330) + CStr(Math.Round(Fcr, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 57951)
                    output.Add("&nbsp;&nbsp;&nbsp;" + strDesign + TextDecoder.Decode("", 62638))

                    Describe = "Flexural Buckling"
                End If
            End If

            '-----------------------------------------------------------
            ' Combined local buckling and flexural buckling
            '-----------------------------------------------------------
            If Sec.WebIsCompact > BinaryResources.GetInt(0) Or Sec.FlangeIsCompact > BinaryResources.GetInt(0) Then
                strDesign = "Checking combined local buckling and flexural buckling "
                output.Add("&nbsp;&nbsp;&nbsp;" + strDesign + TextDecoder.Decode("", 62638))

                ' Every branch of the flange check below reassigns phc_s_, so this starting value
                ' matters only as a default.
                Dim phc_s_ As Double = BinaryResources.GetDouble(9)

                Dim LamdbaP As Double = BinaryResources.GetDouble(967) * Math.Sqrt(Sec.E / Sec.Fy)
                Dim LamdbaR As Double = BinaryResources.GetDouble(976) * Math.Sqrt(Sec.E / Sec.Fy)

                output.Add("&nbsp;&nbsp;&nbsp;" + GeometryHelpers.ConfigTextOne + "p = " + CStr(Math.Round(LamdbaP, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62638))
                output.Add("&nbsp;&nbsp;&nbsp;" + GeometryHelpers.ConfigTextOne + "r = " + CStr(Math.Round(LamdbaR, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 62638))

                ' The section type selects the width-to-thickness ratio: bf/tf for three type
                ' codes, D/tP for one and (D − k·tP)/tP for another. For any other type, phc_
                ' still holds the Lx-based slenderness computed earlier.
                If Sec.Type = BinaryResources.GetInt(1) Or Sec.Type = BinaryResources.GetInt(2) Or Sec.Type = BinaryResources.GetInt(21) Then
                    phc_ = Sec.bf / Sec.tf
                    strDesign = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 62932) + CStr(Math.Round(phc_, BinaryResources.GetInt(3)))
                    output.Add("&nbsp;&nbsp;&nbsp;" + GeometryHelpers.ConfigTextOne + "=" + CStr(Math.Round(phc_, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62638))
                ElseIf Sec.Type = BinaryResources.GetInt(0) Then
                    phc_ = Sec.D / Sec.tP
                    strDesign = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 61791) + CStr(Math.Round(phc_, BinaryResources.GetInt(3)))
                    output.Add("&nbsp;&nbsp;&nbsp;" + GeometryHelpers.ConfigTextOne + "=" + CStr(Math.Round(phc_, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62638))
                ElseIf Sec.Type = BinaryResources.GetInt(3) Then
                    phc_ = (Sec.D - BinaryResources.GetDouble(15) * Sec.tP) / Sec.tP
                    strDesign = GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 57520) + CStr(Math.Round(phc_, BinaryResources.GetInt(3)))
                    output.Add("&nbsp;&nbsp;&nbsp;" + GeometryHelpers.ConfigTextOne + "=" + CStr(Math.Round(phc_, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62638))
                End If

                strDesign = "Checking flanges local buckling "
                output.Add("&nbsp;&nbsp;&nbsp;" + strDesign + TextDecoder.Decode("", 62638))

                ' Example: with LamdbaP = 9 and LamdbaR = 15, a ratio of 10 takes the middle
                ' branch, 8 the first and 15 or more the last.
                If phc_ <= LamdbaP Then
                    phc_s_ = BinaryResources.GetDouble(9)
                    output.Add(TextDecoder.Decode("", 61790))
                ElseIf phc_ > LamdbaP And phc_ < LamdbaR Then
                    ' In the middle range, the factor falls linearly with the ratio, normalised by
                    ' Sqrt(Fy/E).
                    phc_s_ = BinaryResources.GetDouble(977) - BinaryResources.GetDouble(961) * phc_ * Math.Sqrt(Sec.Fy / Sec.E)

                    strDesign = TextDecoder.Decode("", 60322) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 62996) + CStr(Math.Round(phc_s_, BinaryResources.GetInt(2))) + "="
                    output.Add(TextDecoder.Decode("", 63522) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 61147) + CStr(Math.Round(phc_s_, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59128))
                Else
                    ' At or above LamdbaR, or for a NaN ratio, the factor follows an inverse-power
                    ' form in the ratio, using the same exponent as Lambda.
                    phc_s_ = BinaryResources.GetDouble(972) * Sec.E / (Sec.Fy * phc_ ^ BinaryResources.GetDouble(11))

                    output.Add(TextDecoder.Decode("", 59741) + GeometryHelpers.ConfigTextOne + TextDecoder.Decode("", 57953) + CStr(Math.Round(phc_s_, BinaryResources.GetInt(2))) + TextDecoder.Decode("", 59263))

                End If

                ' λr is recomputed with Fy scaled by the reduction factor, replacing the value
                ' from the flexural-only path.
                phyMax1 = BinaryResources.GetDouble(955) * (Sec.E / (phc_s_ * Sec.Fy)) ^ BinaryResources.GetDouble(17)
                output.Add(TextDecoder.Decode("", 63063) + CStr(Math.Round(phyMax1, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 62638))

                If phyMax2 <= phyMax1 Then
                    strDesign = "Since KL_/r_ ≤ λr = " + CStr(Math.Round(phyMax1, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 63346)
                    output.Add("&nbsp;&nbsp;&nbsp;" + strDesign + TextDecoder.Decode("", 62638))

                    ' The reduction factor scales Fy both inside the exponent and in the result,
                    ' so a factor below one lowers Fcr twice.
                    Fcr = phc_s_ * (BinaryResources.GetDouble(959) ^ (phc_s_ * Sec.Fy / Lambda)) * Sec.Fy
                    output.Add(TextDecoder.Decode("", 61770) + CStr(Math.Round(Fcr, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 59863))

                    Describe = "Local-Flexural Buckling"
                Else
                    strDesign = TextDecoder.Decode("", 59335) + CStr(Math.Round(phyMax1, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 59707)
                    output.Add("&nbsp;&nbsp;&nbsp;" + strDesign + TextDecoder.Decode("", 62638))

                    ' As on the flexural-only path, the elastic branch ignores the reduction
                    ' factor.
                    Fcr = BinaryResources.GetDouble(960) * Lambda
                    output.Add(TextDecoder.Decode("", 61565) + CStr(Math.Round(Fcr, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61828))

                    Describe = "Local-Flexural Buckling"
                End If
            End If

            '-----------------------------------------------------------
            'Step 2 Determine nominal compressive strength
            '-----------------------------------------------------------
            output.Add(TextDecoder.Decode("", 57595) + CStr(Math.Round(BinaryResources.GetDouble(247) * Fcr, BinaryResources.GetInt(3))) + TextDecoder.Decode("", 61697))

            'return the governing compressive strength
            Fu_Comp_LRFD_13 = Fcr * BinaryResources.GetDouble(247)

        End Function

    End Class
End Module
