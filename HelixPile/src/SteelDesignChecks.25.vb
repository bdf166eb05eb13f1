' Computes a combined axial and bending utilization ratio for a steel beam and writes a text
' report, one line at a time, into the caller's SS_D list. It derives an axial stress and two
' bending stresses from the section properties. It then forms one demand-to-capacity ratio each
' for axial load and the two moments, using the check data. The axial ratio selects one of three
' interaction formulas. Along with the returned ratio, the method sets the ByRef Capacity_Design
' label and SS_Span_Left, then appends a final pass or fail line.
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Results come back through the return value and the ByRef Capacity_Design and
        ''' SS_Span_Left arguments, and report lines are appended to SS_D. A zero area, section
        ''' modulus or capacity yields an infinite or NaN Double rather than an exception.
        ''' </summary>
        Public Function Check_SteelBeam_AISC_360_10(ByRef Steel_Section As SteelBeamXml.SteelBeamSection, ByRef Beam_Section As SteelBeamXml.BeamCheckData, ByRef Material As SteelCodes.SteelCode, ByRef Capacity_Design As String, Pu As Double, Mu2 As Double, Mu3 As Double, ByRef SS_D As List(Of String), ByRef SS_Span_Left As Double) As Double
            SS_D.Add(TextDecoder.Decode("", 57737))
            Dim UnitFactor As Double = BinaryResources.GetDouble(95)


            Dim fa, fb, fb2 As Double

            ' These stresses only feed the report lines below and play no part in the returned
            ' ratio.
            fa = Math.Abs(Pu / Steel_Section.A)

            ' UnitFactor scales only the two moments, not Pu.
            fb = Math.Abs(Mu2 * UnitFactor / Steel_Section.Sxx)
            fb2 = Math.Abs(Mu3 * UnitFactor / Steel_Section.Syy)

            SS_D.Add(TextDecoder.Decode("", 62827) & Math.Round(Pu, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62423))
            SS_D.Add(TextDecoder.Decode("", 61043) & Math.Round(Mu2, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62083))
            SS_D.Add(TextDecoder.Decode("", 62938) & Math.Round(Mu3, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62083))
            SS_D.Add(TextDecoder.Decode("", 60402) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 63721) & Math.Round(fa, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59269))
            SS_D.Add(TextDecoder.Decode("", 60402) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 63347) & Math.Round(fb, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60806))
            SS_D.Add(TextDecoder.Decode("", 60402) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61644) & Math.Round(fb2, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63470))

            Dim UR As Double
            ' Each ratio is demand over the matching capacity field, so Mu2 = 50 with
            ' SlendernessRatio = 200 gives UR2 = 0.25.
            Dim UR1 As Double = Math.Abs(Pu / Beam_Section.Pa)
            Dim UR2 As Double = Math.Abs(Mu2) / Beam_Section.SlendernessRatio
            Dim UR3 As Double = Math.Abs(Mu3) / Beam_Section.TorsionalDemand
            ' Sets SS_Span_Left to the full Mu2 capacity as a default. A branch below replaces it
            ' only when capacity remains after the axial and Mu3 terms.
            SS_Span_Left = Beam_Section.SlendernessRatio
            SS_D.Add(TextDecoder.Decode("", 61135) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63244) & Math.Round(Math.Abs(Pu), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61533) & Math.Round(Beam_Section.Pa, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57347) & Math.Round(UR1, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62238))
            SS_D.Add(TextDecoder.Decode("", 60144) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59850) & Math.Round(Math.Abs(Mu2), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62858) & Math.Round(Beam_Section.SlendernessRatio, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62235) & Math.Round(UR2, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63651))
            SS_D.Add(TextDecoder.Decode("", 57773) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59116) & Math.Round(Math.Abs(Mu3), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62858) & Math.Round(Beam_Section.TorsionalDemand, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62235) & Math.Round(UR3, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61203))


            ' The first branch covers UR1 between the two constants inclusive and the second
            ' covers UR1 below the lower one. Everything else falls to the plain sum, including
            ' UR1 above the upper constant and NaN, because NaN fails every comparison.
            If UR1 >= BinaryResources.GetDouble(82) And UR1 <= BinaryResources.GetDouble(9) Then
                SS_D.Add(TextDecoder.Decode("", 57521) & Math.Round(UR1, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57752))
                UR = UR1 + (BinaryResources.GetDouble(93) * UR2) / BinaryResources.GetDouble(690) + (BinaryResources.GetDouble(93) * UR3) / BinaryResources.GetDouble(690)
                SS_D.Add(TextDecoder.Decode("", 57454) & Math.Round(UR, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59443))
                Capacity_Design = TextDecoder.Decode("", 57865)
                If UR1 + BinaryResources.GetDouble(93) * UR3 / BinaryResources.GetDouble(690) <= BinaryResources.GetDouble(9) Then
                    ' Solves this branch's formula for the UR2 that brings UR exactly to the
                    ' limit, inverting the scaling applied to UR2. Multiplying by the capacity
                    ' turns that ratio back into a remaining Mu2 magnitude.
                    SS_Span_Left = BinaryResources.GetDouble(690) * (BinaryResources.GetDouble(9) - (UR1 + BinaryResources.GetDouble(93) * UR3 / BinaryResources.GetDouble(690))) / BinaryResources.GetDouble(93) * Beam_Section.SlendernessRatio
                End If
            ElseIf UR1 < BinaryResources.GetDouble(82) Then
                SS_D.Add(TextDecoder.Decode("", 57521) & Math.Round(UR1, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63452))
                ' Here the axial ratio is divided by a constant while both moment ratios enter
                ' unscaled.
                UR = UR1 / BinaryResources.GetDouble(11) + UR2 + UR3
                SS_D.Add(TextDecoder.Decode("", 59677) & Math.Round(UR, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59443))
                Capacity_Design = TextDecoder.Decode("", 57777)
                If BinaryResources.GetDouble(17) * UR1 + UR3 < BinaryResources.GetDouble(9) Then
                    ' The remaining Mu2 is the unused ratio times the capacity. It is computed
                    ' only when the leftover is positive, so SS_Span_Left is never negative from
                    ' this step.
                    SS_Span_Left = (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * UR1 - UR3) * Beam_Section.SlendernessRatio
                End If
            Else
                ' The ratios are summed unscaled in this branch.
                UR = UR1 + UR2 + UR3
                SS_D.Add(TextDecoder.Decode("", 57521) & Math.Round(UR1, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61496))
                SS_D.Add(TextDecoder.Decode("", 62624) & Math.Round(UR, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59443))
                Capacity_Design = TextDecoder.Decode("", 62077)
                If UR1 + UR3 < BinaryResources.GetDouble(9) Then
                    SS_Span_Left = (BinaryResources.GetDouble(9) - UR1 - UR3) * Beam_Section.SlendernessRatio
                End If
            End If
            ' The same constant that bounds the first branch decides the pass or fail line. A
            ' ratio exactly equal to it counts as passing.
            If UR <= BinaryResources.GetDouble(9) Then
                SS_D.Add(TextDecoder.Decode("", 59490))
            Else
                SS_D.Add(TextDecoder.Decode("", 60612))
            End If
            Return UR
        End Function
    End Class
End Module
