Partial Module SteelDesignChecks
    Partial Class BeamChecker

        ''' <summary>
        ''' Computes the x-axis nominal moment by comparing web slenderness with a compact limit
        ''' derived from Mp/My. The result is Mp, an interpolated value or My, each scaled by a
        ''' stored factor. Rpc and CompactionCheck are ByRef outputs. Rpc starts as Zxx/Sxx and is
        ''' replaced only on the interpolated path. CompactionCheck is written only on the compact
        ''' path; on the other paths the caller's value is left as it was.
        ''' </summary>
        Public Function AASHTO_9TH_H_Mnx(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef CheckData As SteelBeamXml.BeamCheckData, ByRef Material As ProjectInfoHelper.ProjectInfo2, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Rpc As Double, ByRef CompactionCheck As Boolean) As Double

            With Report

                .Add_SimpleText(TextDecoder.Decode("", 60021))

                Dim DoGL_Beam As Double
                Dim WebDepth, LamdaRw, Awc, YieldMoment, PlasticMoment, Rh, LamdaPw, LamdaPwLimit As Double

                ' DoGL_Beam and WebDepth come from the same expression in D and tf, so the ratio
                ' WebDepth / DoGL_Beam used below equals 1 for any nonzero depth.
                DoGL_Beam = BinaryResources.GetDouble(17) * Section.D - Section.tf
                WebDepth = BinaryResources.GetDouble(17) * Section.D - Section.tf
                ' YieldMoment is My = Fy·Sxx and PlasticMoment is Mp = Fy·Zxx. Their ratio drives
                ' both the compact limit and the interpolation below.
                YieldMoment = Section.Fy * Section.Sxx
                PlasticMoment = Section.Fy * Section.Zxx
                Rh = BinaryResources.GetDouble(9)
                ' Rpc is first set to Zxx/Sxx. The caller gets this value back when the section is
                ' compact or falls to My.
                Rpc = Section.Zxx / Section.Sxx


                ' Awc relates the web area (depth times tw) to the flange area bf·tf. It feeds
                ' only the LamdaRw limit, and a zero bf or tf makes it infinite, which
                ' AASHTO_9TH_LAMDA_rw then clamps.
                Awc = BinaryResources.GetDouble(11) * WebDepth * Section.tw / (Section.bf * Section.tf)
                LamdaRw = AASHTO_9TH_LAMDA_rw(Section, Awc)

                ' The compact web limit is sqrt(E/Fy) divided by a stored power of a linear
                ' function of Mp/(Rh·My), so the limit shrinks as that ratio grows. If the base is
                ' negative and the exponent is not whole, Math.Pow returns NaN and the compact
                ' test below cannot pass.
                LamdaPw = Math.Sqrt(Section.E / Section.Fy) / Math.Pow(BinaryResources.GetDouble(1009) * PlasticMoment / (Rh * YieldMoment) - BinaryResources.GetDouble(1010), BinaryResources.GetDouble(11))
                LamdaPwLimit = LamdaRw * DoGL_Beam / WebDepth

                ' LamdaPw is capped at LamdaRw scaled by WebDepth/DoGL_Beam, so the compact limit
                ' does not exceed the noncompact limit.
                LamdaPw = Math.Min(LamdaPw, LamdaPwLimit)

                Dim Lamda, Mnx, Fc As Double
                ' The compact test scales DoGL_Beam/tw by the same stored factor used for Awc and
                ' the other slenderness ratios. A section that passes gets Mnx = Mp.
                If BinaryResources.GetDouble(11) * DoGL_Beam / Section.tw <= LamdaPw Then
                    CompactionCheck = CBool(BinaryResources.GetInt(0))

                    .Add_SimpleText(TextDecoder.Decode("", 61137))
                    Mnx = PlasticMoment

                Else
                    .Add_SimpleText(TextDecoder.Decode("", 61560))
                    ' Lamda is the web slenderness from WebDepth. Below LamdaRw it selects
                    ' interpolation; otherwise Mnx falls back to My.
                    Lamda = BinaryResources.GetDouble(11) * WebDepth / Section.tw
                    If Lamda < LamdaRw Then

                        ' Fc is the lower end of the interpolation range: the compact limit
                        ' rescaled by WebDepth/DoGL_Beam and capped at LamdaRw.
                        Fc = LamdaPw * (WebDepth / DoGL_Beam)

                        Fc = Math.Min(Fc, LamdaRw)
                        ' This is linear interpolation on Lamda. At Lamda = Fc the factor equals
                        ' the stored cap, giving Mnx = cap × Mp. At Lamda = LamdaRw the factor
                        ' reaches Rh·My/Mp, giving Mnx = Rh·My. The Min stops the factor from
                        ' exceeding the cap. Multiplying by Mp/My turns the factor into an Rpc
                        ' applied to My, and this overwrites the earlier Zxx/Sxx.
                        Rpc = Math.Min(BinaryResources.GetDouble(9) - (BinaryResources.GetDouble(9) - Rh * YieldMoment / PlasticMoment) * (Lamda - Fc) / (LamdaRw - Fc), BinaryResources.GetDouble(9)) * PlasticMoment / YieldMoment
                        Mnx = Rpc * YieldMoment
                    Else
                        .Add_SimpleText(TextDecoder.Decode("", 59122))
                        ' Webs at or beyond LamdaRw get only the yield moment My.
                        Mnx = YieldMoment

                    End If
                End If


                ' All three paths share this stored multiplier. It is applied after the branch
                ' choice, so the report shows the scaled value.
                Mnx *= BinaryResources.GetDouble(304)

                .Add_SimpleEqual(TextDecoder.Decode("", 60999), TextDecoder.Decode("", 61613), CStr(Math.Round(Mnx, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63421))

                Return Mnx


            End With

        End Function

        ''' <summary>
        ''' Returns the noncompact web limit (c1 + c2/awc)·sqrt(E/Fy). The Max raises it to at least
        ''' LamdaR, then the Min holds it to at most LamdaP, so LamdaP wins if the two bounds cross.
        ''' An awc of zero gives an infinite middle term, which the Min reduces to LamdaP.
        ''' </summary>
        Public Function AASHTO_9TH_LAMDA_rw(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef awc As Double) As Double
            Dim LamdaR, LamdaP As Double


            LamdaR = BinaryResources.GetDouble(1005) * Math.Sqrt(Section.E / Section.Fy)
            LamdaP = BinaryResources.GetDouble(445) * Math.Sqrt(Section.E / Section.Fy)

            Return Math.Min(Math.Max((BinaryResources.GetDouble(1004) + BinaryResources.GetDouble(60) / awc) * Math.Sqrt(Section.E / Section.Fy), LamdaR), LamdaP)

        End Function

        ''' <summary>
        ''' Computes the reduction factor Rb. Within LamdaRw it is the stored cap. Beyond it, Rb is
        ''' the cap minus a term that grows with the excess over LamdaRw and depends on Awc, then
        ''' capped at the same value. LamdaRw comes from fi, except for the Type GetInt(3) section
        ''' with ConnectionLocation False, where bP is used.
        ''' </summary>
        Public Function AASHTO_9TH_Rb(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef ConnectionLocation As Boolean, ByRef gc As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef fi As Double, ByRef bP As Double) As Double
            Dim Rb, Dc, WebThickness As Double
            Dim LamdaRw As Double = fi

            With Report
                Dim Ratio As Double
                .Add_SimpleText(TextDecoder.Decode("", 57640))

                ' For the Type GetInt(3) section, tP serves as the web thickness and
                ' ConnectionLocation picks whether D or bf sets the compressed depth. Other types
                ' use D with tf and tw.
                If Section.Type = BinaryResources.GetInt(3) Then
                    If ConnectionLocation Then
                        Dc = BinaryResources.GetDouble(17) * Section.D - Section.tP
                    Else
                        Dc = BinaryResources.GetDouble(17) * Section.bf - Section.tP
                        LamdaRw = bP
                    End If
                    WebThickness = Section.tP
                Else
                    Dc = BinaryResources.GetDouble(17) * Section.D - Section.tf
                    WebThickness = Section.tw
                End If

                .Add_SimpleEqual(TextDecoder.Decode("", 60193), TextDecoder.Decode("", 61878), CStr(Math.Round(Dc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62880))
                .Add_SimpleEqual(TextDecoder.Decode("", 57948), TextDecoder.Decode("", 61972), CStr(Math.Round(WebThickness, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62880))

                ' Ratio is the same quantity tested in the If below, kept here only for the
                ' report.
                Ratio = BinaryResources.GetDouble(11) * Dc / WebThickness
                .Add_FractionSimple(TextDecoder.Decode("", 62173), "", "", TextDecoder.Decode("", 60193), TextDecoder.Decode("", 61878), "", "", TextDecoder.Decode("", 57948), TextDecoder.Decode("", 61972), "", "", CStr(Math.Round(Ratio, BinaryResources.GetInt(15))), TextDecoder.Decode("", 57438))
                .Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61698), CStr(Math.Round(LamdaRw, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59186))

                If BinaryResources.GetDouble(11) * Dc / WebThickness <= LamdaRw Then
                    Rb = BinaryResources.GetDouble(9)
                    .Add_SimpleEqual(TextDecoder.Decode("", 62148), TextDecoder.Decode("", 58661), TextDecoder.Decode("", 61809), TextDecoder.Decode("", 60333) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58862))
                Else
                    .Add_SimpleText(TextDecoder.Decode("", 57683) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58862))
                    ' Awc is needed only on this path. fi and bP are passed in the positions
                    ' AASHTO_9TH_Awc names fc and bP.
                    Dim Awc As Double = AASHTO_9TH_Awc(Section, ConnectionLocation, gc, Report, fi, bP)
                    ' The subtracted term grows linearly with the excess of the ratio over
                    ' LamdaRw, with a slope of Awc over a linear function of Awc. The uncapped Rb
                    ' is reported first; the Min then caps it, and the capped value is reported
                    ' and returned.
                    Rb = BinaryResources.GetDouble(1011) - BinaryResources.GetDouble(469) * Awc / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * Awc) * (BinaryResources.GetDouble(11) * Dc / WebThickness - LamdaRw)
                    .Add_SimpleEqual(TextDecoder.Decode("", 62148), TextDecoder.Decode("", 58661), TextDecoder.Decode("", 63249) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59009) & CStr(Math.Round(Rb, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61453))
                    Rb = Math.Min(Rb, BinaryResources.GetDouble(9))
                    .Add_SimpleEqual(TextDecoder.Decode("", 62148), TextDecoder.Decode("", 58661), CStr(Math.Round(Rb, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62147))
                End If
            End With

            Return Rb

        End Function

        ''' <summary>
        ''' Computes the web area ratio Awc. For the Type GetInt(3) section the denominator is Rpt,
        ''' built from tP and a width be returned by AASHTO_9TH_be. The plate dimension passed to
        ''' AASHTO_9TH_be (bf when ConnectionLocation is True, D otherwise) is the opposite of the
        ''' one used for tc. Other sections use the flange area bf·tf, matching the Awc expression
        ''' in AASHTO_9TH_H_Mnx.
        ''' </summary>
        Public Function AASHTO_9TH_Awc(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef ConnectionLocation As Boolean, ByRef gc As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef fc As Double, ByRef bP As Double) As Double
            Dim tc, Rpt, Awc As Double
            Dim be, C1, C2, C3, bh, PlateThickness As Double
            Dim WarningCheck As Boolean

            If Section.Type = BinaryResources.GetInt(3) Then
                ' Fills C1, C2 and C3 for AASHTO_9TH_be. bh, PlateThickness and WarningCheck land
                ' in locals and are not passed on.
                AASHTO_9TH_SET_C1C2C3(Section, ConnectionLocation, C1, C2, C3, bh, PlateThickness, WarningCheck)
                If ConnectionLocation Then
                    be = AASHTO_9TH_be(Section.bf, Section.tP, bP, Section.Fy, gc, C1, C2, C3, Report)
                Else
                    be = AASHTO_9TH_be(Section.D, Section.tP, fc, Section.Fy, gc, C1, C2, C3, Report)

                End If
                Rpt = BinaryResources.GetDouble(17) * be * Section.tP

                If ConnectionLocation Then
                    tc = BinaryResources.GetDouble(17) * Section.D - Section.tP
                Else
                    tc = BinaryResources.GetDouble(17) * Section.bf - Section.tP
                End If
                ' A be of zero makes Rpt zero, and the Double division then yields infinity or NaN
                ' instead of throwing.
                Awc = BinaryResources.GetDouble(11) * tc * Section.tP / Rpt
            Else
                tc = BinaryResources.GetDouble(17) * Section.D - Section.tf
                Awc = BinaryResources.GetDouble(11) * tc * Section.tw / (Section.bf * Section.tf)
            End If

            Return Awc

        End Function

        ''' <summary>
        ''' Sets C1–C3 and the width bh by Section.Type; ConnectionLocation True measures bh from D
        ''' and False from bf. All outputs are ByRef, so a Type not listed leaves every output as
        ''' the caller passed it. Only Type 2 writes Bp (as tP) and WarningCheck, and C3 receives
        ''' the same stored value in every case.
        ''' </summary>
        Public Sub AASHTO_9TH_SET_C1C2C3(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef ConnectionLocation As Boolean, ByRef C1 As Double, ByRef C2 As Double, ByRef C3 As Double, ByRef bh As Double, ByRef Bp As Double, ByRef WarningCheck As Boolean)
            If ConnectionLocation = True Then

                Select Case Section.Type
                    Case 0, 3, 8, 10
                        ' Welded sections deduct a multiple of tf; rolled ones deduct the same
                        ' multiple of k.
                        If Section.IsWelded = True Then
                            bh = Section.D - BinaryResources.GetDouble(11) * Section.tf
                        Else
                            bh = Section.D - BinaryResources.GetDouble(11) * Section.k
                        End If

                        C1 = BinaryResources.GetDouble(1012)
                        C2 = BinaryResources.GetDouble(969)
                        C3 = BinaryResources.GetDouble(8)

                    Case 2
                        Bp = Section.tP
                        ' Type 2 deducts its own multiple of tP, and IsColdFormed selects its C1
                        ' and C2 pair.
                        bh = Section.D - BinaryResources.GetDouble(43) * Section.tP
                        If Section.IsColdFormed = True Then
                            C1 = BinaryResources.GetDouble(7)
                            C2 = BinaryResources.GetDouble(1006)
                            C3 = BinaryResources.GetDouble(8)
                        Else
                            C1 = BinaryResources.GetDouble(82)
                            C2 = BinaryResources.GetDouble(1007)
                            C3 = BinaryResources.GetDouble(8)
                        End If
                        WarningCheck = CBool(BinaryResources.GetInt(0))

                    Case 7
                        ' Type 7 uses the full depth with no deduction.
                        bh = Section.D
                        C1 = BinaryResources.GetDouble(1012)
                        C2 = BinaryResources.GetDouble(969)
                        C3 = BinaryResources.GetDouble(8)

                    Case 4
                        If Section.IsWelded = True Then
                            bh = Section.D - BinaryResources.GetDouble(11) * Section.tf
                        Else
                            bh = Section.D - BinaryResources.GetDouble(11) * Section.k
                        End If
                        C1 = BinaryResources.GetDouble(1012)
                        C2 = BinaryResources.GetDouble(969)
                        C3 = BinaryResources.GetDouble(8)

                End Select

            Else

                Select Case Section.Type
                    Case 0, 3, 8, 10
                        ' About the other axis, types 0, 3, 8 and 10 take the full flange width,
                        ' while Type 4 still deducts the tf or k term.
                        bh = Section.bf
                        C1 = BinaryResources.GetDouble(1012)
                        C2 = BinaryResources.GetDouble(969)
                        C3 = BinaryResources.GetDouble(8)

                    Case 2
                        Bp = Section.tP
                        bh = Section.bf - BinaryResources.GetDouble(43) * Section.tP
                        If Section.IsColdFormed = True Then
                            C1 = BinaryResources.GetDouble(7)
                            C2 = BinaryResources.GetDouble(1006)
                            C3 = BinaryResources.GetDouble(8)
                        Else
                            C1 = BinaryResources.GetDouble(82)
                            C2 = BinaryResources.GetDouble(1007)
                            C3 = BinaryResources.GetDouble(8)
                        End If
                        WarningCheck = CBool(BinaryResources.GetInt(0))

                    Case 7
                        bh = Section.bf
                        C1 = BinaryResources.GetDouble(1012)
                        C2 = BinaryResources.GetDouble(969)
                        C3 = BinaryResources.GetDouble(8)

                    Case 4
                        If Section.IsWelded = True Then
                            bh = Section.bf - Section.tf * BinaryResources.GetDouble(11)
                        Else
                            bh = Section.bf - BinaryResources.GetDouble(11) * Section.k
                        End If
                        C1 = BinaryResources.GetDouble(1012)
                        C2 = BinaryResources.GetDouble(969)
                        C3 = BinaryResources.GetDouble(8)

                End Select

            End If

        End Sub

    End Class

End Module
