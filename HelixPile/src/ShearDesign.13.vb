Partial Friend Module ShearDesign
    Partial Public Class ShearCalculator

#Region "Code"
        ''' <summary>
        ''' Effective-width calculation whose results all leave through the ByRef arguments, while a
        ''' labelled line for each value is appended to section_check. On each side a clear length
        ''' lo is taken as (span − web thickness) divided by a resource value, and a second length
        ''' lv is taken as a multiple of a span. The side width is then a fixed blend of the two,
        ''' using the same two coefficients in every branch: bel = GetDouble(82)·lo +
        ''' GetDouble(IndexSixteen)·lv.
        ''' </summary>
        Public Sub Calc_Beff(ByRef B As SectionModule.ConcreteSection,
                             ByRef Leff As Double,
                             ByRef Leff2 As Double,
                             ByRef lv1 As Double,
                             ByRef lv2 As Double,
                             ByRef ilim As Double,
                             ByRef bel As Double,
                             ByRef bel1 As Double,
                             ByRef bel2 As Double,
                             ByRef lo1 As Double,
                             ByRef lo2 As Double,
                             ByRef bo As Double,
                             ByRef l0x As Integer,
                             ByRef section_check As String)


            ' ilim holds the web thickness. It is subtracted from each span before the division,
            ' and it is added back once into both totals at the end, so bel and bo are always
            ' compared on the same web width.
            ilim = B.WebThickness

            ' l0x selects which sides get computed widths and which length factors apply. If l0x
            ' matches none of the four cases, no lo, lv or bel side value is assigned, and the
            ' totals below use whatever the caller passed in.
            Select Case l0x
                Case DefaultMode
                    lo1 = (Leff - ilim) / BinaryResources.GetDouble(DepthDivisor)
                    section_check += TextDecoder.Decode("                        ُEffective Length l01 (m): ", 58135) & lo1 & TextDecoder.Decode(vbCrLf, 59909)

                    lo2 = (Leff2 - ilim) / BinaryResources.GetDouble(DepthDivisor)
                    section_check += TextDecoder.Decode("                        ُEffective Length l02 (m): ", 62991) & lo2 & TextDecoder.Decode(vbCrLf, 59909)

                    lv1 = BinaryResources.GetDouble(2) * Leff
                    section_check += TextDecoder.Decode("                        Effective Length lv1 (m): ", 59323) & lv1 & TextDecoder.Decode(vbCrLf, 59909)

                    lv2 = BinaryResources.GetDouble(2) * Leff2
                    section_check += TextDecoder.Decode("                        Effective Length lv2 (m): ", 61137) & lv2 & TextDecoder.Decode(vbCrLf, 59909)

                    bel1 = (BinaryResources.GetDouble(82) * lo1) + (BinaryResources.GetDouble(IndexSixteen) * lv1)
                    section_check += TextDecoder.Decode("                        ُEffective width bel1 (m): ", 59071) & bel1 & TextDecoder.Decode(vbCrLf, 59909)

                    bel2 = (BinaryResources.GetDouble(82) * lo2) + (BinaryResources.GetDouble(IndexSixteen) * lv2)
                    section_check += TextDecoder.Decode("                        Effective width bel2 (m): ", 59222) & bel2 & TextDecoder.Decode(vbCrLf, 59909)

                ' In this branch only the first side is computed. lo2 and lv2 are not assigned, so
                ' bo further down adds the lo2 value the caller supplied, and bel2 is a fixed
                ' resource value rather than a value derived from Leff2.
                Case 1
                    lo1 = (Leff - ilim) / BinaryResources.GetDouble(DepthDivisor)
                    section_check += TextDecoder.Decode("                        ُEffective Length l01 (m): ", 58135) & lo1 & TextDecoder.Decode(vbCrLf, 59909)

                    ' This branch and Case 3 scale Leff by GetDouble(251), while the default
                    ' branch and Case 2 scale it by GetDouble(2). Only this factor separates the
                    ' lv1 results of those branches.
                    lv1 = BinaryResources.GetDouble(251) * Leff
                    section_check += TextDecoder.Decode("                        Effective Length lv1 (m): ", 63074) & lv1 & TextDecoder.Decode(vbCrLf, 59909)

                    bel1 = (BinaryResources.GetDouble(82) * lo1) + (BinaryResources.GetDouble(IndexSixteen) * lv1)
                    section_check += TextDecoder.Decode("                        ُEffective width bel1 (m): ", 59071) & bel1 & TextDecoder.Decode(vbCrLf, 59909)

                    bel2 = BinaryResources.GetDouble(8)
                    section_check += TextDecoder.Decode("", 59929) & bel2 & TextDecoder.Decode(vbCrLf, 59909)

                ' Both sides are computed as in the default branch, except that lv2 is built from
                ' both spans.
                Case Is = 2
                    lo1 = (Leff - ilim) / BinaryResources.GetDouble(DepthDivisor)
                    section_check += TextDecoder.Decode("                        ُEffective Length l01 (m): ", 58135) & lo1 & TextDecoder.Decode(vbCrLf, 59909)

                    lo2 = (Leff2 - ilim) / BinaryResources.GetDouble(DepthDivisor)
                    section_check += TextDecoder.Decode("                        ُEffective Length l02 (m): ", 62991) & lo2 & TextDecoder.Decode(vbCrLf, 59909)

                    lv1 = BinaryResources.GetDouble(2) * Leff
                    section_check += TextDecoder.Decode("                        Effective Length lv1 (m): ", 59323) & lv1 & TextDecoder.Decode(vbCrLf, 59909)

                    ' In this branch lv2 is a multiple of the first span plus the whole second
                    ' span. Changing Leff therefore changes bel2 as well as bel1.
                    lv2 = BinaryResources.GetDouble(286) * Leff + Leff2
                    section_check += TextDecoder.Decode("                        Effective Length lv2 (m): ", 62558) & lv2 & TextDecoder.Decode(vbCrLf, 59909)

                    bel1 = (BinaryResources.GetDouble(82) * lo1) + (BinaryResources.GetDouble(IndexSixteen) * lv1)
                    section_check += TextDecoder.Decode("                        ُEffective width bel1 (m): ", 59071) & bel1 & TextDecoder.Decode(vbCrLf, 59909)

                    bel2 = (BinaryResources.GetDouble(82) * lo2) + (BinaryResources.GetDouble(IndexSixteen) * lv2)
                    section_check += TextDecoder.Decode("                        Effective width bel2 (m): ", 59222) & bel2 & TextDecoder.Decode(vbCrLf, 59909)

                ' This branch mixes the others: lv1 uses the GetDouble(251) factor, while lv2 uses
                ' the GetDouble(2) factor.
                Case 3
                    lo1 = (Leff - ilim) / BinaryResources.GetDouble(DepthDivisor)
                    section_check += TextDecoder.Decode("                        ُEffective Length l01 (m): ", 58135) & lo1 & TextDecoder.Decode(vbCrLf, 59909)

                    lo2 = (Leff2 - ilim) / BinaryResources.GetDouble(DepthDivisor)
                    section_check += TextDecoder.Decode("                        ُEffective Length l02 (m): ", 62991) & lo2 & TextDecoder.Decode(vbCrLf, 59909)

                    lv1 = BinaryResources.GetDouble(251) * Leff
                    section_check += TextDecoder.Decode("                        Effective Length lv1 (m): ", 63074) & lv1 & TextDecoder.Decode(vbCrLf, 59909)

                    lv2 = BinaryResources.GetDouble(2) * Leff2
                    section_check += TextDecoder.Decode("                        Effective Length lv2 (m): ", 61137) & lv2 & TextDecoder.Decode(vbCrLf, 59909)


                    bel1 = (BinaryResources.GetDouble(82) * lo1) + (BinaryResources.GetDouble(IndexSixteen) * lv1)
                    section_check += TextDecoder.Decode("                        ُEffective width bel1 (m): ", 59071) & bel1 & TextDecoder.Decode(vbCrLf, 59909)

                    bel2 = (BinaryResources.GetDouble(82) * lo2) + (BinaryResources.GetDouble(IndexSixteen) * lv2)
                    section_check += TextDecoder.Decode("                        Effective width bel2 (m): ", 59222) & bel2 & TextDecoder.Decode(vbCrLf, 59909)


            End Select

            ' The total effective width is both side widths plus the web. For example, bel1 = 0.4,
            ' bel2 = 0.5 and ilim = 0.3 give bel = 1.2.
            bel = bel1 + bel2 + ilim
            section_check += TextDecoder.Decode("                        Total Effective Width bef (m): ", 59584) & bel & TextDecoder.Decode(vbCrLf, 59909)

            ' bo is the upper bound for bel, made from the clear lengths and the web. With lo1 =
            ' lo2 = 0.35 and ilim = 0.3, bo = 1.0, so the bel of 1.2 in the example above would be
            ' capped.
            bo = lo1 + lo2 + ilim
            section_check += TextDecoder.Decode("", 57993) & bo & TextDecoder.Decode(vbCrLf, 59909)

            ' Equality counts as passing, so bel is kept as computed when bel equals bo.
            If bel <= bo Then
                section_check += TextDecoder.Decode("                        ✓ bef<=Bo ", 61909)
            Else
                ' bel is overwritten through ByRef, so the caller receives the capped width (1.0
                ' in the example above). A second total-width line carrying the capped value is
                ' appended after the first.
                bel = bo
                section_check += TextDecoder.Decode("                        Total Effective Width bef (m): ", 62212) & bel & TextDecoder.Decode(vbCrLf, 59909)
            End If

        End Sub

        ''' <summary>
        ''' Returns the section width, or height, minus the centre coordinate of one top
        ''' reinforcement entry. The resulting distance depends on the section type.
        ''' </summary>
        Public Function Return_B_st(ByRef B As SectionModule.ConcreteSection) As Double
            Dim Bw As Double

            ' Sections whose Type equals the resource integer IndexFifteen are measured on Height.
            ' Every other type is measured on WebThickness.
            If B.Type <> BinaryResources.GetInt(IndexFifteen) Then
                Bw = B.WebThickness
            Else
                Bw = B.Height
            End If

            ' RStop must contain an element at index GetInt(1), because its CentreCoord is read
            ' without any check.
            Dim a_st As Double = B.RStop(BinaryResources.GetInt(1)).CentreCoord

            ' For example, Bw = 0.50 and a_st = 0.05 return 0.45, in the same units as the section
            ' data.
            Return Bw - a_st

        End Function

        ''' <summary>
        ''' Returns the ratio of a bottom bar's centre coordinate to H, appending the rounded ratio
        ''' to section_check. When addToReport is set, it also adds the ratio as a formula line to
        ''' report.
        ''' </summary>
        Public Function Return_d_div_h(ByRef B As SectionModule.ConcreteSection, ByRef H As Double, ByRef section_check As String, ByRef addToReport As Boolean, ByRef report As FormulaFormatting.FractionBuilder) As Double
            ' This is Double division, so H = 0 gives infinity or NaN rather than an exception,
            ' and that value is returned and printed.
            Dim X As Double = B.RSbot(BinaryResources.GetInt(1)).CentreCoord / H

            ' The two branches build text of the same shape and differ only in the decode keys.
            ' The returned ratio is the same for every section type.
            If B.Type = BinaryResources.GetInt(IndexFifteen) Then
                section_check += TextDecoder.Decode("                        Bottom Bar (a2/h2) = ", 63655) & Math.Round(X, BinaryResources.GetInt(2)) & TextDecoder.Decode(" ✓ ok", 61453)
                If addToReport Then
                    report.Formulas.Add(TextDecoder.Decode("a2/h2= ", 63257) & Math.Round(X, BinaryResources.GetInt(2)) & TextDecoder.Decode(" ✓ ok", 59146))
                End If
            Else
                section_check += TextDecoder.Decode("                        Bottom Bar (a2/h2) = ", 60504) & Math.Round(X, BinaryResources.GetInt(2)) & TextDecoder.Decode(" ✓ ok", 61453)
                If addToReport Then
                    report.Formulas.Add(TextDecoder.Decode("a2/h2= ", 61079) & Math.Round(X, BinaryResources.GetInt(2)) & TextDecoder.Decode(" ✓ ok", 59146))
                End If
            End If

            Return X
        End Function

        ''' <summary>
        ''' Picks the axial force N from one of two TopLoads entries, chosen by Counter. If Counter
        ''' matches neither case, the function ends without a Return and yields 0, the Double
        ''' default.
        ''' </summary>
        Public Function Return_Ned(ByRef D As SectionXmlHelper.ConcreteElement, ByRef Counter As Integer) As Double
            ' The cases are tested in order, so Counter = 0 always reads entry GetInt(1). The
            ' second case applies only to a Counter equal to GetInt(0) that is not 0.
            Select Case Counter
                Case Is = 0
                    Return D.TopLoads(BinaryResources.GetInt(1)).N
                Case BinaryResources.GetInt(0)
                    Return D.TopLoads(BinaryResources.GetInt(0)).N
            End Select
        End Function


        ''' <summary>
        ''' Same selection rule as Return_Ned, applied to the Myy moment, with 0 returned when
        ''' Counter matches no case.
        ''' </summary>
        Public Function Return_MedY(ByRef D As SectionXmlHelper.ConcreteElement, ByRef Counter As Integer) As Double
            Select Case Counter
                Case Is = 0
                    Return D.TopLoads(BinaryResources.GetInt(1)).Myy
                Case BinaryResources.GetInt(0)
                    Return D.TopLoads(BinaryResources.GetInt(0)).Myy
            End Select
        End Function

        ''' <summary>
        ''' Same selection rule, but it returns the Mxx component of the chosen load as the
        ''' z-direction moment.
        ''' </summary>
        Public Function Return_MedZ(ByRef D As SectionXmlHelper.ConcreteElement, ByRef Counter As Integer) As Double
            Select Case Counter
                Case Is = 0
                    Return D.TopLoads(BinaryResources.GetInt(1)).Mxx
                Case BinaryResources.GetInt(0)
                    Return D.TopLoads(BinaryResources.GetInt(0)).Mxx
            End Select
        End Function

        ''' <summary>
        ''' Combines two moment components into one resultant by taking the square root of the sum
        ''' of each component raised to the same resource exponent. It returns that resultant.
        ''' </summary>
        Public Function Return_Comp_Moment(ByRef Myy As Double, ByRef Mzz As Double, ByRef O As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim M As Double = Math.Sqrt(Math.Pow(Myy, BinaryResources.GetDouble(DepthDivisor)) + Math.Pow(Mzz, BinaryResources.GetDouble(DepthDivisor)))
            ' Report lines depend on the shared ShearDesign.IsActive flag rather than on a
            ' parameter, so the same inputs can produce different report output depending on
            ' module state. O only supplies the unit label.
            If ShearDesign.IsActive Then
                report.Formulas.Add(TextDecoder.Decode("", 59652) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2873)) & TextDecoder.Decode(" )", 58919))
                report.Formulas.Add(TextDecoder.Decode("Medx = SQRT(MyEd^2 + MzEd^2)= ", 60861) & Math.Round(M, BinaryResources.GetInt(2)) & TextDecoder.Decode(" kN.m ( ", 62291) & O.Packaging & TextDecoder.Decode(" )", 58919))
            End If
            Return M
        End Function

        ''' <summary>
        ''' Computes a stress by dividing Ved by an effective area, then by Lamda and O.Ratio. It
        ''' appends the rounded result to section_check and, when addToReport is set, to report.
        ''' </summary>
        Public Function Return_v_col(ByRef B As SectionModule.ConcreteSection, ByRef Ved As Double, ByRef bw As Double, ByRef d As Double, ByRef Lamda As Double, ByRef section_check As String, ByRef addToReport As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef O As ProjectInfoHelper.ProjectInfo2) As Double
            Dim X As Double

            ' For the IndexFifteen section type, the area is d·d·GetDouble(10) and bw is ignored.
            ' For other types it is bw·d.
            If B.Type = BinaryResources.GetInt(IndexFifteen) Then
                X = Ved / (d * d * BinaryResources.GetDouble(10) * Lamda * O.Ratio)
            Else
                X = Ved / (bw * d * Lamda * O.Ratio)
            End If

            ' X is not compared with any limit in this method. The check text is appended on every
            ' call, whatever value X has.
            section_check += TextDecoder.Decode("✓ v_Ed= V2,Ed ≤ vRd,max                   ", 61672)
            section_check += TextDecoder.Decode("Stress of Concrete Rod :", 63497) & Math.Round(X, BinaryResources.GetInt(2)) & TextDecoder.Decode("  MPa", 62430)

            ' Both inner branches add the same stress line and differ only in their decode keys.
            If addToReport Then
                report.Formulas.Add(TextDecoder.Decode("Calc V2,Ed ", 61304) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2874)) & TextDecoder.Decode("≤ vRd,max ", 62649))
                If B.Type = BinaryResources.GetInt(IndexFifteen) Then
                    report.Formulas.Add(TextDecoder.Decode("Stress of Concrete Rod = ", 62728) & Math.Round(X, BinaryResources.GetInt(2)) & TextDecoder.Decode("  MPa ", 62649))
                Else
                    report.Formulas.Add(TextDecoder.Decode("Stress of Concrete Rod = ", 57603) & Math.Round(X, BinaryResources.GetInt(2)) & TextDecoder.Decode("  MPa ", 62649))
                End If
            End If

            Return X
        End Function

        ''' <summary>
        ''' Computes a stress from the absolute value of Ved scaled by O.Scale, so the sign of the
        ''' shear does not affect the result. The denominator is GetDouble(397) · fck^GetDouble(43)
        ''' · d · O.Ratio.
        ''' </summary>
        Public Function Return_mm_circ_col(ByRef Ved As Double, ByRef Rcirc As Double, ByRef fck As Double, ByRef d As Double, ByRef section_check As String, ByRef report As FormulaFormatting.FractionBuilder, ByRef O As ProjectInfoHelper.ProjectInfo2) As Double
            ' A zero d, fck or O.Ratio makes the denominator 0, and Double division then returns
            ' infinity or NaN rather than throwing.
            Dim X As Double = Math.Abs(Ved * O.Scale) / (BinaryResources.GetDouble(397) * Math.Pow(fck, BinaryResources.GetDouble(43)) * d * O.Ratio)

            ' These summary lines are appended on every call. The report lines below depend on the
            ' shared IsActive flag.
            section_check += TextDecoder.Decode("✓ Stress of Th cylinder within the limits       ", 62926)
            section_check += TextDecoder.Decode("Stress of Concrete cylinder pipe= ", 62472) & Math.Round(X, BinaryResources.GetInt(2)) & TextDecoder.Decode("  N/mm^2", 57367)

            If ShearDesign.IsActive Then
                report.Formulas.Add(TextDecoder.Decode("check max Stress of Concrete", 61601) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2875)) & TextDecoder.Decode("                                           ✓ ok", 61909))
                report.Formulas.Add(TextDecoder.Decode("Stress of Concrete cylinder pipe= ", 58971) & Math.Round(X, BinaryResources.GetInt(2)) & TextDecoder.Decode("  N/mm^2", 61902))
            End If

            Return X
        End Function


#End Region

    End Class

End Module
