Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Flange class in compression
        ''' </summary>
        Private Function IS800_Classify_FlangeClass_Compression(ByRef Sect As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef grade As Integer, ByRef rpt As FormulaFormatting.FractionBuilder) As Integer
            ' The local bf, bt and bp hold the three limits computed below, not section
            ' dimensions; the flange width itself is read from Sect.bf.
            Dim bf As Double, bt As Double, bp As Double, beta_f As Double
            Dim r As Double = BinaryResources.GetDouble(619)
            Dim epsilon As Double
            Dim chk As Integer = BinaryResources.GetInt(0)
            rpt.Add_SimpleText("Local buckling requirements")
            If grade <> BinaryResources.GetInt(3) Then
                ' When grade differs from BinaryResources.GetInt(3), r is rescaled by a ratio of
                ' MaterialTable DensityFactor values, so grade minus BinaryResources.GetInt(0)
                ' must be a valid index.
                r *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(grade - BinaryResources.GetInt(0)).DensityFactor
            End If
            epsilon = Math.Sqrt(r / fy)
            ' Welded sections use one set of three multipliers of epsilon and other sections use
            ' another. Each report row shows its coefficient as text beside the rounded computed
            ' limit.
            If Sect.IsWelded Then
                bf = BinaryResources.GetDouble(1620) * epsilon
                bt = BinaryResources.GetDouble(879) * epsilon
                bp = BinaryResources.GetDouble(1621) * epsilon
                rpt.Add_TwoParameterMultiply("Plastic Limit", "81", "ε", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bf, BinaryResources.GetInt(2))), "")
                rpt.Add_TwoParameterMultiply("Limit for Semi-Compact Section", "105", "ε", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bt, BinaryResources.GetInt(2))), "")
                rpt.Add_TwoParameterMultiply("Limit for Slender Section", "126", "ε", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bp, BinaryResources.GetInt(2))), "")
            Else
                bf = BinaryResources.GetDouble(879) * epsilon
                bt = BinaryResources.GetDouble(516) * epsilon
                bp = BinaryResources.GetDouble(1622) * epsilon
                rpt.Add_TwoParameterMultiply("Plastic Limit", "15.7", "ε", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bf, BinaryResources.GetInt(2))), "")
                rpt.Add_TwoParameterMultiply("Limit for Semi-Compact Section", "42", "ε", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bt, BinaryResources.GetInt(2))), "")
                rpt.Add_TwoParameterMultiply("Limit for Slender Section", "73.8", "ε", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(bp, BinaryResources.GetInt(2))), "")
            End If
            ' Sect.Type decides the flange ratio: type BinaryResources.GetInt(2) uses Sect.bf,
            ' Sect.k, Sect.tf and Sect.tw directly, while other types scale Sect.bf and Sect.tw by
            ' BinaryResources.GetDouble(17). A zero tf makes beta_f infinite or NaN.
            If Sect.Type = BinaryResources.GetInt(2) Then
                beta_f = (Sect.bf - (Sect.k - Sect.tf) - Sect.tw) / Sect.tf
                rpt.Add_SimpleText("βf = (B-(k-t)-tw)/t = " & CStr(Math.Round(beta_f, BinaryResources.GetInt(2))))
            Else
                beta_f = (BinaryResources.GetDouble(17) * Sect.bf - (Sect.k - Sect.tf) - BinaryResources.GetDouble(17) * Sect.tw) / Sect.tf
                rpt.Add_SimpleText("βf = (17B-(k-t)-17tw)/t = " & CStr(Math.Round(beta_f, BinaryResources.GetInt(2))))
            End If
            ' The inline If yields 1 only when beta_f is above bt, and this branch needs beta_f
            ' above bf with that number equal to BinaryResources.GetInt(1). A beta_f above bp that
            ' misses the first two tests gets BinaryResources.GetInt(15), and the Else keeps chk
            ' at its starting value.
            If beta_f > bf And If(beta_f <= bt, 0, 1) = BinaryResources.GetInt(1) Then
                chk = BinaryResources.GetInt(3)
                rpt.Add_SimpleText("                      SEMI-COMPACT")
            ElseIf beta_f > bt And If(beta_f <= bp, 0, 1) = BinaryResources.GetInt(1) Then
                chk = BinaryResources.GetInt(2)
                rpt.Add_SimpleText("                      COMPACT")
            ElseIf beta_f > bp Then
                chk = BinaryResources.GetInt(15)
                rpt.Add_SimpleText("                      SLENDER")
            Else
                rpt.Add_SimpleText("                      PLASTIC")
            End If
            Return chk
        End Function
    End Class
End Module
