Imports Clipper2Lib
Imports System.Math

Partial Module FootingModule

    Partial Public Class Footing

        ''' <summary>
        ''' These integer codes fall into overlapping groups with shared values: ModeZero,
        ''' FirstPhase and Drained are all 0; ModeOne, LateralGroupMultiple and SideFirst are all 1;
        ''' DesignCase2, PartialSafety and FullSafety are all 2. A bare value therefore does not
        ''' tell which group it came from.
        ''' </summary>
        Public Const ModeZero As Integer = 0
        Public Const ModeOne As Integer = 1
        Public Const DesignCase2 As Integer = 2
        Public Const DesignCase3 As Integer = 3
        Public Const DesignCase4 As Integer = 4
        Public Const DesignCase5 As Integer = 5
        Public Const FirstPhase As Integer = 0
        Public Const LateralGroupMultiple As Integer = 1
        Public Const NoDirection As Integer = -1
        Public Const Drained As Integer = 0
        Public Const SideFirst As Integer = 1
        Public Const PartialSafety As Integer = 2
        Public Const FullSafety As Integer = 2

#Region "Bearing Capacity"
        ''' <summary>
        ''' Returns the ultimate bearing capacity as the sum of three terms: cohesion (Nc, Cm),
        ''' surcharge (Nq, qm) and self-weight (Nγ, hz, B). Each term is multiplied by its shape,
        ''' depth and inclination factors. The eccentricity reductions bq and bg are computed here
        ''' from laMax. TextMsg may be Nothing, and every write to it is guarded, so the calculation
        ''' runs the same with or without a report.
        ''' </summary>
        Public Function BearingCapacityEquation_qU(ByRef TextMsg As FormulaFormatting.FractionBuilder,
                                                    ByVal B As Double,
                                                    ByRef L As Double,
                                                    ByVal bIsRectangle As Boolean,
                                                    ByVal bIsUsingSand As Boolean,
                                                    ByRef gamma_m As Double,
                                                    ByRef gamma_qm As Double,
                                                    ByRef hz As Double,
                                                    ByRef Cm As Double,
                                                    ByRef phi As Double,
                                                    ByRef qm As Double,
                                                    ByRef laMax As Double,
                                                    ByRef KN As Double,
                                                    ByRef A As Double,
                                                    ByRef Z As Double,
                                                    ByRef iSandType As Integer) As Double

            Dim NC As Double
            Dim NQ As Double
            Dim Ngg As Double
            Dim Fcs As Double
            Dim Fqs As Double
            Dim Fgs As Double
            Dim Fcd As Double
            Dim Fqd As Double
            Dim Fgd As Double
            Dim Fqi As Double
            Dim Fci As Double
            Dim Fgi As Double

            ' Both reductions start at the value at resource index 9. They keep it unless the
            ' eccentric branch below replaces them.
            Dim bq As Double = BinaryResources.GetDouble(9)
            Dim bg As Double = BinaryResources.GetDouble(9)

            ' LIs is the length passed to the three inclination-factor calls. It is B for a
            ' non-rectangular footing and a fixed resource value for a rectangular one.
            Dim LIs As Double = B
            If bIsRectangle = True Then LIs = BinaryResources.GetDouble(8)
            ' The load angle comes from the ratio |A| / (|Z| + KN) and is in radians. For example,
            ' A = 3, Z = 4 and KN = 0 give Atan(0.75), about 0.6435.
            Dim beta_m As Double = Atan(Abs(A) / (Abs(Z) + KN))

            Dim laCm As Double = KN * Tan(phi)

            '調整砂土摩擦角計算型態
            Dim is_phi As Integer = iSandType
            ' NQ and NC must exist before Fcs is computed, because FOOT_Fcs consumes both. is_phi
            ' (the sand type) selects the formula variant in every factor call that takes it.
            NC = FOOT_Nc(phi)
            NQ = FOOT_Nq(phi)
            Ngg = FOOT_Ng(is_phi, phi)

            ' Each shape factor gets B, L and the rectangle flag, so the footing geometry reaches
            ' the result only through these calls and the B in the weight term.
            Fcs = FOOT_Fcs(is_phi, B, L, bIsRectangle, phi, NQ, NC)
            Fqs = FOOT_Fqs(is_phi, B, L, bIsRectangle, phi)
            Fgs = FOOT_Fgs(is_phi, B, L, bIsRectangle, phi)

            ' With the sand option set, the computed Fgs is discarded and replaced by a fixed
            ' resource value. The FOOT_Fgs result then has no effect.
            If bIsUsingSand = True Then
                Fgs = BinaryResources.GetDouble(111)
            End If
            'krey (1993年版)
            Fcd = FOOT_Fcd(is_phi, B, gamma_m, bIsRectangle, phi, NQ, NC)
            ' The depth factors depend on B and gamma_m, not on L.
            Fqd = FOOT_Fqd(is_phi, B, gamma_m, phi)
            Fgd = FOOT_Fgd(is_phi, B, gamma_m, phi)

            'Krey (1993年版)

            Fqi = FOOT_Fqi(is_phi, gamma_qm, beta_m, LIs, L, A, Z, KN)
            ' Fci takes the already computed Fqi and NQ as inputs, so Fqi must be evaluated first.
            Fci = FOOT_Fci(is_phi, gamma_qm, Fqi, NQ, phi, laCm, A, LIs, L, NC)
            Fgi = FOOT_Fgi(is_phi, gamma_qm, phi, LIs, L, beta_m, A, Z, KN)

            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("")
            ' bq and bg are recomputed only when laMax differs from the value at resource index 8.
            ' Foot_bq and Foot_bg receive phi converted to radians. Otherwise the log records a
            ' centred concentrated load and both reductions keep their defaults.
            If laMax <> BinaryResources.GetDouble(8) Then

                If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("偏心分析時")
                bq = Foot_bq(laMax, GeometryHelpers.ToRadians(phi))
                bg = Foot_bg(laMax, GeometryHelpers.ToRadians(phi))
                If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("bq式=" & Math.Round(bq, BinaryResources.GetInt(2)) & "( m )")
                If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("bγ式=" & Math.Round(bg, BinaryResources.GetInt(2)) & "( m )")
            Else
                If Not TextMsg Is Nothing Then TextMsg.Add_SimpleText("中心原點集中載重")
            End If


            ' Every logged figure is rounded to the number of decimals read from integer resource
            ' 2. The rounding affects only the report, never the returned value.
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("")
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Nc：" & Math.Round(NC, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Fcs：" & Math.Round(Fcs, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Fcd：" & Math.Round(Fcd, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Fci：" & Math.Round(Fci, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Cm：" & Math.Round(Cm, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Nq：" & Math.Round(NQ, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("qm：" & Math.Round(qm, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Fqs：" & Math.Round(Fqs, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Fqd：" & Math.Round(Fqd, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Fqi：" & Math.Round(Fqi, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Nr：" & Math.Round(Ngg, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("hz：" & Math.Round(hz, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("B：" & Math.Round(B, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Fgs：" & Math.Round(Fgs, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Fgd：" & Math.Round(Fgd, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("Fgi：" & Math.Round(Fgi, BinaryResources.GetInt(2)))

            ' Each term is a product, so a zero factor anywhere removes that whole term. For
            ' example, NC = 30 and Cm = 10 with Fcs, Fcd and Fci all 1 contribute 300 to the
            ' cohesion term. The weight term also carries a constant from resource index 17.
            BearingCapacityEquation_qU = NC * Fcs * Fcd * Fci * Cm + NQ * qm * Fqs * Fqd * Fqi * bq + Ngg * BinaryResources.GetDouble(17) * hz * B * Fgs * Fgd * Fgi * bg
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("")
            If TextMsg IsNot Nothing Then TextMsg.Add_SimpleText("承載容量：" & Math.Round(BearingCapacityEquation_qU, BinaryResources.GetInt(2)))

        End Function

        ''' <summary>
        ''' Follows the same factor sequence as the overload above but writes to a log file. It also
        ''' hands every N and F value back through ByRef parameters, so the caller sees the
        ''' intermediate factors. It does not compute eccentricity reductions from laMax. The
        ''' optional bgmaIR and bqmaIR multiply the surcharge and weight terms directly, and both
        ''' default to 1, which leaves those terms unreduced.
        ''' </summary>
        Public Function BearingCapacityEquation_qU(ByRef TextMsg As FileUtilities.LogFile,
                                                    ByVal B As Double,
                                                    ByVal L As Double,
                                                    ByVal bIsRectangle As Boolean,
                                                    ByVal bIsUsingSand As Boolean,
                                                    ByRef gamma_m As Double,
                                                    ByRef gamma_qm As Double,
                                                    ByRef hz As Double,
                                                    ByRef Cm As Double,
                                                    ByRef phi As Double,
                                                    ByRef qm As Double,
                                                    ByRef NC As Double,
                                                    ByRef NQ As Double,
                                                    ByRef Ngg As Double,
                                                    ByRef Fcs As Double,
                                                    ByRef Fqs As Double,
                                                    ByRef Fgs As Double,
                                                    ByRef Fcd As Double,
                                                    ByRef Fqd As Double,
                                                    ByRef Fgd As Double,
                                                    ByRef Fci As Double,
                                                    ByRef Fqi As Double,
                                                    ByRef Fgi As Double,
                                                    ByRef KN As Double,
                                                    ByRef A As Double,
                                                    ByRef Z As Double,
                                                    ByRef iSandType As Integer, ByRef textMsg2 As FormulaFormatting.FractionBuilder, Optional bgmaIR As Double = 1, Optional bqmaIR As Double = 1) As Double
            ' LIs follows the same rule as in the FractionBuilder overload.
            Dim LIs As Double = B
            If bIsRectangle = True Then LIs = BinaryResources.GetDouble(8)
            'krey (1993年版)

            Dim beta_m As Double = Atan(Abs(A) / (Abs(Z) + KN))
            Dim laCm As Double = KN * Tan(phi)

            ' 調整砂土摩擦角計算型態
            Dim is_phi As Integer = iSandType

            ' The N values are assigned straight into the caller's ByRef variables. Any values the
            ' caller passes in are overwritten, not read.
            NC = FOOT_Nc(phi)
            NQ = FOOT_Nq(phi)
            Ngg = FOOT_Ng(is_phi, phi)
            Fcs = FOOT_Fcs(is_phi, B, L, bIsRectangle, phi, NQ, NC)
            Fqs = FOOT_Fqs(is_phi, B, L, bIsRectangle, phi)
            Fgs = FOOT_Fgs(is_phi, B, L, bIsRectangle, phi)

            ' The sand override replaces the returned Fgs as well, so the caller sees the fixed
            ' value.
            If bIsUsingSand = True Then Fgs = BinaryResources.GetDouble(111)

            ' Depth factors are computed after the shape factors, and the inclination factors come
            ' last. Fci depends on the Fqi computed just before it.
            Fcd = FOOT_Fcd(is_phi, B, gamma_m, bIsRectangle, phi, NQ, NC)
            Fqd = FOOT_Fqd(is_phi, B, gamma_m, phi)
            Fgd = FOOT_Fgd(is_phi, B, gamma_m, phi)

            'Krey (1993年版)

            Fqi = FOOT_Fqi(is_phi, gamma_qm, beta_m, LIs, L, A, Z, KN)
            Fci = FOOT_Fci(is_phi, gamma_qm, Fqi, NQ, phi, laCm, A, LIs, L, NC)
            Fgi = FOOT_Fgi(is_phi, gamma_qm, phi, LIs, L, beta_m, A, Z, KN)

            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("")

            ' The eccentric-analysis header is written unconditionally in this overload, whatever
            ' multipliers were passed.
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("偏心分析時")
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("")

            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Nc：" & Math.Round(NC, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Fcs：" & Math.Round(Fcs, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Fcd：" & Math.Round(Fcd, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Fci：" & Math.Round(Fci, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Cm：" & Math.Round(Cm, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Φ：" & Math.Round(phi, BinaryResources.GetInt(2)) & "°")

            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Nq：" & Math.Round(NQ, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("qm：" & Math.Round(qm, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Fqs：" & Math.Round(Fqs, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Fqd：" & Math.Round(Fqd, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Fqi：" & Math.Round(Fqi, BinaryResources.GetInt(2)))

            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Nr：" & Math.Round(Ngg, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("hz：" & Math.Round(hz, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("B：" & Math.Round(B, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Fgs：" & Math.Round(Fgs, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Fgd：" & Math.Round(Fgd, BinaryResources.GetInt(2)))
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("Fgi：" & Math.Round(Fgi, BinaryResources.GetInt(2)))

            ' The two multipliers are logged with a length unit, in the same format as the bq and
            ' bg lines of the other overload.
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("bgmaIR：" & Math.Round(bgmaIR, BinaryResources.GetInt(2)) & "( m )")
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("bqmaIR：" & Math.Round(bqmaIR, BinaryResources.GetInt(2)) & "( m )")

            ' The result has the same three-term structure as the other overload. The only
            ' difference is that caller-supplied multipliers stand in the places where the
            ' computed bq and bg went.
            BearingCapacityEquation_qU = NC * Fcs * Fcd * Fci * Cm + NQ * qm * Fqs * Fqd * Fqi * bgmaIR + Ngg * BinaryResources.GetDouble(17) * hz * B * Fgs * Fgd * Fgi * bqmaIR
            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("")

            If TextMsg IsNot Nothing Then TextMsg.WriteMSG("承載容量：" & Math.Round(BearingCapacityEquation_qU, BinaryResources.GetInt(2)))

        End Function

#End Region


#Region "Base Values"

        ''' <summary>
        ''' Nq first scales Phi by the ratio of two resource constants to get NP. It then raises the
        ''' tangent of an offset plus a fraction of NP to a resource power, and multiplies by an
        ''' exponential of a multiple of tan(NP).
        ''' </summary>
        Public Function FOOT_Nq(ByRef Phi As Double) As Double
            Dim NP As Double = Phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            Return (Tan(BinaryResources.GetDouble(231) + NP / BinaryResources.GetDouble(11))) ^ BinaryResources.GetDouble(11) _
                    * Exp(BinaryResources.GetDouble(10) * Tan(NP))
        End Function

        ''' <summary>
        ''' Same computation as the single-argument Nq, but it also appends an "Nq = value" line.
        ''' textMsg is used without a Nothing check, so passing Nothing raises a
        ''' NullReferenceException.
        ''' </summary>
        Public Function FOOT_Nq(ByRef Phi As Double, ByRef textMsg As FormulaFormatting.FractionBuilder) As Double
            Dim NP As Double = Phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            Dim p1 As Double = (Tan(BinaryResources.GetDouble(231) + NP / BinaryResources.GetDouble(11))) ^ BinaryResources.GetDouble(11) _
                    * Exp(BinaryResources.GetDouble(10) * Tan(NP))
            textMsg.Add_SimpleEqual("Nq", "=", Math.Round(p1, BinaryResources.GetInt(2)), "")
            Return p1
        End Function
        ''' <summary>
        ''' For general Phi, Nc is (Nq − c)·cos(NP)/sin(NP), with c the value at resource index 9.
        ''' Nq is recomputed from Phi on each call.
        ''' </summary>
        Public Function FOOT_Nc(ByRef Phi As Double) As Double

            Dim NP As Double = Phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' A Phi exactly equal to the value at resource index 8 returns the fixed value at
            ' index 446. The cotangent step is skipped for that angle.
            If Phi = BinaryResources.GetDouble(8) Then Return BinaryResources.GetDouble(446)
            Return (FOOT_Nq(Phi) - BinaryResources.GetDouble(9)) * Cos(NP) / Sin(NP)

        End Function

        ''' <summary>
        ''' The reporting variant calls the reporting Nq, so the Nq line appears before the Nc
        ''' fraction. On the special-Phi branch Nq is not evaluated, so only the Nc line is written.
        ''' textMsg must not be Nothing.
        ''' </summary>
        Public Function FOOT_Nc(ByRef Phi As Double, ByRef textMsg As FormulaFormatting.FractionBuilder) As Double
            Dim NP As Double = Phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            If Phi = BinaryResources.GetDouble(8) Then
                FOOT_Nc = BinaryResources.GetDouble(446)
            Else
                FOOT_Nc = (FOOT_Nq(Phi, textMsg) - BinaryResources.GetDouble(9)) * Cos(NP) / Sin(NP)
            End If
            ' The fraction shows the symbolic form (Nq − 1) over tanΦ next to the rounded numeric
            ' result. The display label does not change on the special-Phi branch.
            textMsg.Add_FractionTwoByOne("Nc=", "", "Nq-1", "", "", "tanΦ" & GeometryHelpers.ConfigTextTwo, "", "", GeometryHelpers.ConfigTextTwo, "", "", Math.Round(FOOT_Nc, BinaryResources.GetInt(2)), "")
        End Function

        ''' <summary>
        ''' Nγ is computed from Nq and NP, and the formula variant is chosen by the integer a (the
        ''' sand type passed as is_phi). The function has no declared return type.
        ''' </summary>
        Public Function FOOT_Ng(ByVal a As Integer, ByRef Phi As Double)
            Dim NP As Double = Phi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim Nq As Double = FOOT_Nq(Phi)

            Dim Ng As Double
            ' Case 0 uses (Nq + c)·tan(NP) scaled by a constant. Case 1 uses (Nq − c)·tan(k·NP).
            ' Case 2 uses (Nq − c)·tan(NP) scaled by another constant. Any other value of a
            ' matches no case, and Ng stays at its default of 0.
            Select Case a
                Case 0
                    Ng = BinaryResources.GetDouble(11) *
                            (Nq + BinaryResources.GetDouble(9)) * Tan(NP)
                Case 1
                    Ng = (Nq - BinaryResources.GetDouble(9)) * Tan(BinaryResources.GetDouble(52) * NP)
                Case 2
                    Ng = BinaryResources.GetDouble(83) * (Nq - BinaryResources.GetDouble(9)) * Tan(NP)
            End Select
            ' A zero Ng from an unmatched a makes the whole weight term vanish in both
            ' BearingCapacityEquation_qU overloads.
            FOOT_Ng = Ng
        End Function

#End Region

    End Class

End Module
