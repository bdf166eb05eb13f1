Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Returns a critical stress for the governing ratio Lc. It reports an elastic stress HTF
        ''' from E and Lc, then picks one of two formulas by comparing Lc with the limit FYMd. For
        ''' some section types it also computes a torsional elastic stress and keeps the lower
        ''' result. Only byttxt and formulaReport are written back; Lc, MFy, FTF and Fyz are only
        ''' read, despite being ByRef. ofY is inserted into the byttxt label and defaults to "22".
        ''' </summary>
        Public Function AISC_360_22_Fcr_E3_E4(ByRef Lc As Double, ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef mbr As SteelBeamXml.BeamCheckData, ByRef byttxt As String, ByRef formulaReport As FormulaFormatting.FractionBuilder, ByRef MFy As Double, ByRef FTF As Double, ByRef Fyz As Double, Optional ByVal ofY As String = "22") As Double
            Dim checkTorsion As Boolean, MFe As Double, MFcrc As Double, strAppend As String, HTF As Double, FYMd As Double
            ' FYMd is a stored coefficient times E/Fy raised to a stored power. It is the dividing
            ' value for both formula choices, here and again in the torsional branch.
            FYMd = BinaryResources.GetDouble(955) * Math.Pow((Sec.E / Sec.Fy), BinaryResources.GetDouble(17))
            ' HTF is a stored constant raised to the stored power GetDouble(11), times E, over Lc
            ' raised to the same power, so it falls steeply as Lc grows. An Lc of zero gives an
            ' infinite Double.
            HTF = Math.Pow(BinaryResources.GetDouble(10), BinaryResources.GetDouble(11)) * Sec.E / Math.Pow(Lc, BinaryResources.GetDouble(11))
            ' String.Concat joins the array in index order, so the order of the assignments below
            ' does not matter. Unassigned slots are Nothing and add no text.
            Dim feParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
            feParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63179)
            feParts(BinaryResources.GetInt(0)) = GeometryHelpers.SecondaryLabel
            feParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59277)
            feParts(BinaryResources.GetInt(2)) = CStr(Math.Round(HTF, BinaryResources.GetInt(3)))
            feParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57522)
            formulaReport.Formulas.Add(String.Concat(feParts))
            ' At or below FYMd, the stress is Fy times a stored base raised to Fy/HTF; above it,
            ' the stress is a stored multiple of HTF. Lc exactly equal to FYMd takes the first
            ' formula.
            If Lc <= FYMd Then
                strAppend = TextDecoder.Decode("", 63439) & CStr(Math.Round(FYMd, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58928)
                formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                MFcrc = Math.Pow(BinaryResources.GetDouble(959), Sec.Fy / HTF) * Sec.Fy
                formulaReport.Formulas.Add(TextDecoder.Decode("", 57501) & CStr(Math.Round(HTF, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58575))
                byttxt = TextDecoder.Decode("", 62216) & ofY & TextDecoder.Decode("", 61462)
            Else
                strAppend = TextDecoder.Decode("", 57725) & CStr(Math.Round(FYMd, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 62954)
                formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                MFcrc = BinaryResources.GetDouble(960) * HTF
                strAppend = TextDecoder.Decode("", 60418) & CStr(Math.Round(MFcrc, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 60056)
                formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                byttxt = TextDecoder.Decode("", 62216) & ofY & TextDecoder.Decode("", 57542)
            End If


            ' checkTorsion is set only for these four Type values, from the low byte of a stored
            ' integer. Any other type leaves it False, and the flexural stress is returned
            ' unchanged.
            If Sec.Type = 0 Then
                checkTorsion = (BinaryResources.GetInt(0) And 255) <> 0
            End If
            If Sec.Type = BinaryResources.GetInt(2) Then
                checkTorsion = (BinaryResources.GetInt(0) And 255) <> 0
            End If
            If Sec.Type = BinaryResources.GetInt(15) Then
                checkTorsion = (BinaryResources.GetInt(0) And 255) <> 0
            End If
            If Sec.Type = BinaryResources.GetInt(18) Then
                checkTorsion = (BinaryResources.GetInt(0) And 255) <> 0
            End If
            If checkTorsion Then
                strAppend = TextDecoder.Decode("", 60438)
                formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                Dim MFcrcTorsion As Double
                ' effLength repeats the caller's Kx·Lb product with the same GetDouble(95) factor.
                ' It therefore equals Lamx_Orig times rX in Fu_Comp_AISC_360_22.
                Dim effLength As Double = mbr.Kx * mbr.Lb * BinaryResources.GetDouble(95)
                Dim GJFactor As Double = Sec.E * BinaryResources.GetDouble(962) / BinaryResources.GetDouble(624)
                Select Case Sec.Type
                    Case 0
                        ' For Type 0, the stress adds a warping term in Cw and a twisting term in
                        ' J, then multiplies by a stored value over the sum of Ixx and Iyy.
                        MFe = (Math.Pow(BinaryResources.GetDouble(10), BinaryResources.GetDouble(11)) * Sec.E * Sec.Cw / Math.Pow(effLength, BinaryResources.GetDouble(11)) + GJFactor * Sec.J) * (BinaryResources.GetDouble(9) / (Sec.Ixx + Sec.Iyy))
                        Dim torsionParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        torsionParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59658)
                        torsionParts(BinaryResources.GetInt(0)) = GeometryHelpers.SecondaryLabel
                        torsionParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62534)
                        torsionParts(BinaryResources.GetInt(2)) = CStr(Math.Round(MFe, BinaryResources.GetInt(3)))
                        torsionParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61594)
                        strAppend = String.Concat(torsionParts)
                        formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                    Case BinaryResources.GetInt(2)
                        ' FeX, FeY and FeZ come from MFy, FTF and Fyz, which Fu_Comp_AISC_360_22
                        ' passes as its Kx·Lx, Ky·Ly and Kx·Lb ratios. FeZ also divides by A times
                        ' rT raised to the stored power.
                        Dim FeX As Double = Math.Pow(BinaryResources.GetDouble(10), BinaryResources.GetDouble(11)) * Sec.E / Math.Pow(MFy, BinaryResources.GetDouble(11))
                        Dim FeY As Double = Math.Pow(BinaryResources.GetDouble(10), BinaryResources.GetDouble(11)) * Sec.E / Math.Pow(FTF, BinaryResources.GetDouble(11))
                        Dim FeZ As Double = (Math.Pow(BinaryResources.GetDouble(10), BinaryResources.GetDouble(11)) * Sec.E * Sec.Cw / Math.Pow(Fyz, BinaryResources.GetDouble(11)) + GJFactor * Sec.J) * BinaryResources.GetDouble(9) / (Sec.A * Math.Pow(Sec.rT, BinaryResources.GetDouble(11)))
                        Dim factorH As Double = BinaryResources.GetDouble(9)
                        MFe = (FeY + FeZ) / (BinaryResources.GetDouble(11) * factorH) * (BinaryResources.GetDouble(9) - Math.Sqrt(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(15) * FeY * FeZ * factorH / Math.Pow(FeX + FeZ, BinaryResources.GetDouble(11))))
                        strAppend = TextDecoder.Decode("", 63011) & CStr(Math.Round(MFe, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 63285)
                        formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                End Select
                strAppend = TextDecoder.Decode("", 58799)
                ' HTF is overwritten with the torsional stress so that the two formulas below
                ' reuse it. The choice between them still compares Lc with FYMd, not the torsional
                ' stress.
                HTF = MFe
                formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                If Lc <= FYMd Then
                    strAppend = TextDecoder.Decode("", 63439) & CStr(Math.Round(FYMd, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58928)
                    formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                    MFcrcTorsion = Math.Pow(BinaryResources.GetDouble(959), Sec.Fy / HTF) * Sec.Fy
                    formulaReport.Formulas.Add(TextDecoder.Decode("", 61670) & CStr(Math.Round(HTF, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 58575))
                    byttxt = TextDecoder.Decode("", 62216) & ofY & TextDecoder.Decode("", 61462)
                Else
                    strAppend = TextDecoder.Decode("", 57725) & CStr(Math.Round(FYMd, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 62954)
                    formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                    MFcrcTorsion = BinaryResources.GetDouble(960) * HTF
                    strAppend = TextDecoder.Decode("", 63422) & CStr(Math.Round(MFcrcTorsion, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 60056)
                    formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                    byttxt = TextDecoder.Decode("", 62216) & ofY & TextDecoder.Decode("", 57542)
                End If
                ' The lower stress governs, and on a tie the flexural value stays. byttxt keeps
                ' the label set in the torsional branch, whichever value is returned.
                If MFcrcTorsion < MFcrc Then
                    MFcrc = MFcrcTorsion
                    strAppend = TextDecoder.Decode("", 62670)
                    formulaReport.Formulas.Add(TextDecoder.Decode("", 61377) & strAppend & TextDecoder.Decode("", 61534))
                End If
            End If
            Return MFcrc
        End Function
    End Class
End Module
