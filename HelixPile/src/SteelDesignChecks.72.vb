Option Strict Off

Partial Module SteelDesignChecks

    Partial Public Class BeamChecker

        ''' <summary>
        ''' Classifies the slenderness of the flange and web for flexure and for axial load, writes
        ''' each step to lines, and returns the flags through the four ByRef integers. The Select
        ''' blocks in AISC_360_16_BeamCheck show the mapping: pi1 and pi2 are the web flags and pi3
        ''' and pi4 the flange flags, with flexure first and axial second. The return value is the
        ''' larger of pi1 and pi3.
        ''' </summary>
        Public Function AISC_36_16_IsCompact(ByRef section As SteelBeamXml.SteelBeamSection, ByRef pi1 As Integer, ByRef pi2 As Integer, ByRef pi3 As Integer, ByRef pi4 As Integer, ByRef lines As List(Of String), Optional mode As Integer = -1) As Integer
            ' Only pi1 and pi3 are reset here. pi2 and pi4 keep the caller's values unless a block
            ' below sets them. That happens for types 0 to 3 and for custom sections, provided no
            ' ratio or limit is NaN.
            pi3 = 0
            pi1 = 0
            Dim lamdaF, lamdah, lamdap, lamdar As Double
            Dim hoptxt As String
            ' This block also runs for a custom section of type 1 or 2. Such a section then enters
            ' its shape block further down, which overwrites all four flags.
            If section.Type = 0 Or section.Type = 3 Or section.IsCustom Then 'wide flange
                hoptxt = "For major axis (S3x.x)"
                lines.Add(tb2 + hoptxt + ":")
                ' The flange ratio is a resource coefficient times bf/tf, and type 3 uses a
                ' different coefficient. This lamdaF is reused for both flange checks that follow.
                Dim lamdaF1 As Double = BinaryResources.GetDouble(17)
                If section.Type = 3 Then
                    lamdaF1 = BinaryResources.GetDouble(9)
                End If
                lamdaF = lamdaF1 * section.bf / section.tf
                If section.Type = 3 Then
                    hoptxt = TextDecoder.Decode("", 63404) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62617) & Math.Round(lamdaF, 3) & mto
                    lines.Add(tb3 + hoptxt & ".")
                Else
                    hoptxt = TextDecoder.Decode("", 63404) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61834) & Math.Round(lamdaF, 3) & mto
                    lines.Add(tb3 + hoptxt & ".")
                End If

                hoptxt = "λh"
                lines.Add(tb2 + hoptxt + ":")

                ' Kc starts from a resource constant and is recomputed only for rolled sections.
                ' The welded lamdah below does not use Kc, but the welded lamdar further down uses
                ' this initial value.
                Dim Kc As Double = BinaryResources.GetDouble(9)
                If section.IsWelded Then
                    lamdah = BinaryResources.GetDouble(926) * (section.E / section.Fy) ^ BinaryResources.GetDouble(17)
                    lines.Add(tb2 & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63430) & Math.Round(lamdah, 3) & TextDecoder.Decode("", 59515))
                Else 'rolled
                    ' For rolled sections, Kc is a resource constant divided by the square root of
                    ' (D − c·tf)/tw, then clamped by Math.Max and then Math.Min between two
                    ' resource bounds. If the term under the root is negative, Sqrt returns NaN,
                    ' and NaN passes through both clamps. lamdah is then NaN, every comparison is
                    ' false, and pi3 becomes 2.
                    Kc = BinaryResources.GetDouble(15) / Math.Sqrt((section.D - BinaryResources.GetDouble(11) * section.tf) / section.tw)
                    Kc = Math.Max(Kc, BinaryResources.GetDouble(103))
                    Kc = Math.Min(Kc, BinaryResources.GetDouble(979))
                    lamdah = BinaryResources.GetDouble(967) * (Kc * section.E / section.Fy) ^ BinaryResources.GetDouble(17)
                    lines.Add(TextDecoder.Decode("", 60061) & Math.Round(Kc, 3) & ":")
                    lines.Add(tb2 & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62945) & Math.Round(lamdah, 3) & ":")
                End If
                ' The flexural flange decision has two outcomes: a ratio at or below lamdah gives
                ' pi3 = 1, and anything larger gives 2. This step never produces 0.
                If lamdaF <= lamdah Then
                    pi3 = 1
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58414)
                Else
                    pi3 = 2
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57652) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58862)
                End If
                lines.Add(tb2 + hoptxt + ":")

                hoptxt = hob1
                lines.Add(tb2 + hoptxt + ":")

                ' The axial flange check keeps lamdaF from the flexural step and computes new
                ' limits. lamdap0 is used only as a printed coefficient.
                lamdah = BinaryResources.GetDouble(968) * (section.E / section.Fy) ^ BinaryResources.GetDouble(17)
                Dim lamdap0 As Double = BinaryResources.GetDouble(9)
                If section.IsWelded Then
                    lamdar = BinaryResources.GetDouble(248) * (Kc * section.E / section.Fy) ^ BinaryResources.GetDouble(17)
                    lamdap0 = BinaryResources.GetDouble(248)
                Else 'rolled
                    lamdar = BinaryResources.GetDouble(9) * (section.E / section.Fy) ^ BinaryResources.GetDouble(17)
                End If
                lines.Add(tb2 & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63740) & Math.Round(lamdah, 3) & TextDecoder.Decode("", 61802))
                lines.Add(tb2 & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57834) & lamdap0 & TextDecoder.Decode("", 59248) & Math.Round(lamdar, 3) & TextDecoder.Decode("", 59996))
                ' The ratio is at or below lamdah gives 0, above lamdah up to and including lamdar
                ' gives 1, and above lamdar gives 2. If lamdar were below lamdah, the middle case
                ' could not occur.
                If lamdaF <= lamdah Then
                    pi4 = 0
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59745)
                ElseIf lamdaF > lamdah And lamdaF <= lamdar Then
                    pi4 = 1
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58711)
                ElseIf lamdaF > lamdar Then
                    pi4 = 2
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57652) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57751)
                End If
                lines.Add(tb2 + hoptxt + ":")

                hoptxt = "For major axis (Sx.xW)"
                lines.Add(tb2 + hoptxt + ":")

                ' lamdaF now becomes the web ratio (D − c·k)/tw. The axial web check below reuses
                ' this value, not the flange ratio.
                lamdaF = (section.D - section.k * BinaryResources.GetDouble(11)) / section.tw
                lamdah = BinaryResources.GetDouble(969) * (section.E / section.Fy) ^ BinaryResources.GetDouble(17)
                hoptxt = TextDecoder.Decode("", 59531) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63044) & Math.Round(lamdaF, 3) & mto
                lines.Add(tb3 + hoptxt & ".")
                lines.Add(tb2 & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57831) & Math.Round(lamdah, 3) & TextDecoder.Decode("", 63032))
                ' Like the flexural flange step, the flexural web decision has two outcomes: at or
                ' below the limit gives pi1 = 1, above gives 2.
                If lamdaF <= lamdah Then
                    pi1 = 1
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62953)
                Else
                    pi1 = 2
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57652) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58305)
                End If
                lines.Add(tb2 + hoptxt + ":")

                hoptxt = hob1 & "/" & ns1
                lines.Add(tb2 + hoptxt + ":")
                ' The axial web limits use the same resource exponent as the rest of this block.
                ' lamdah is the lower bound and lamdar the upper one.
                lamdar = BinaryResources.GetDouble(445) * (section.E / section.Fy) ^ BinaryResources.GetDouble(17)
                lamdah = BinaryResources.GetDouble(973) * (section.E / section.Fy) ^ BinaryResources.GetDouble(17)
                lines.Add(tb2 & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60901) & Math.Round(lamdah, 3) & TextDecoder.Decode("", 62403))
                lines.Add(tb2 & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58239) & Math.Round(lamdar, 3) & TextDecoder.Decode("", 62403))
                ' pi2 follows the same inclusive three-way rule as pi4 above.
                If lamdaF <= lamdah Then
                    pi2 = 0
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63529)
                ElseIf lamdaF > lamdah And lamdaF <= lamdar Then
                    pi2 = 1
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59442)
                ElseIf lamdaF > lamdar Then
                    pi2 = 2
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57652) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58280)
                End If
                lines.Add(tb2 + hoptxt + ":")
            End If

            ' For round HSS, the ratio is D/tP and the limits are linear in E/Fy with no exponent.
            ' The box block below uses Math.Sqrt(E/Fy) instead.
            If section.Type = 1 Then 'hss round shape
                hoptxt = "For round end shape(S7.x)"
                lines.Add(tb2 + hoptxt + ":")
                lamdaF = section.D / section.tP
                hoptxt = TextDecoder.Decode("", 62051) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60960) & Math.Round(section.D, 3) & TextDecoder.Decode("", 61152) & Math.Round(section.tP, 3) & TextDecoder.Decode("", 59770) & Math.Round(lamdaF, 3)
                lines.Add(tb2 + hoptxt + ":")

                If Not section.IsComposite Then 'for HSS round
                    lamdah = BinaryResources.GetDouble(970) * section.E / section.Fy
                    hoptxt = TextDecoder.Decode("", 62897) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59709) & Math.Round(lamdah, 3)
                Else 'composite
                    lamdah = BinaryResources.GetDouble(1592) * section.E / section.Fy
                    hoptxt = TextDecoder.Decode("", 62897) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58364) & Math.Round(lamdah, 3) & TextDecoder.Decode("", 58412)
                End If
                lines.Add(tb2 + hoptxt + ":")

                ' Non-composite round sections have a single limit, so both flexural flags become
                ' 0 or 2. Composite sections add lamdap and test the upper limit first: a ratio
                ' above lamdah gives 2 regardless of lamdap, a ratio above lamdap up to lamdah
                ' gives 1, and anything else gives 0.
                If Not section.IsComposite Then 'for HSS round
                    If lamdaF <= lamdah Then
                        pi1 = 0
                        pi3 = 0
                        hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62678)
                        lines.Add(tb2 + hoptxt + ":")
                    Else
                        pi1 = 2
                        pi3 = 2
                        hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57652) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58699)
                        lines.Add(tb2 + hoptxt + ":")
                    End If

                Else

                    lamdap = BinaryResources.GetDouble(286) * section.E / section.Fy
                    hoptxt = TextDecoder.Decode("", 62897) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59319) & Math.Round(lamdap, 3) & TextDecoder.Decode("", 62880)
                    lines.Add(tb2 + hoptxt + ":")

                    If lamdaF > lamdah Then
                        pi1 = 2
                        pi3 = 2
                        hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57652) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58699)
                        lines.Add(tb2 + hoptxt + ":")
                    ElseIf lamdaF > lamdap And lamdaF <= lamdah Then
                        pi1 = 1
                        pi3 = 1
                        hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62175) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63268) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58995)
                        lines.Add(tb2 + hoptxt + ":")
                    Else
                        pi1 = 0
                        pi3 = 0
                        hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57932)
                        lines.Add(tb2 + hoptxt + ":")
                    End If
                End If

                ' The axial limit lamdah depends on the composite flag, while lamdap uses the same
                ' coefficient in both branches.
                If Not section.IsComposite Then
                    hoptxt = TextDecoder.Decode("", 58203)
                    lines.Add(tb2 + hoptxt + ":")
                    lamdah = BinaryResources.GetDouble(827) * section.E / section.Fy
                    lamdap = BinaryResources.GetDouble(146) * section.E / section.Fy
                    hoptxt = TextDecoder.Decode("", 60674) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57459) & Math.Round(lamdah, 3)
                    lines.Add(tb2 + hoptxt + ":")
                    hoptxt = TextDecoder.Decode("", 60674) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60373) & Math.Round(lamdap, 3)
                    lines.Add(tb2 + hoptxt + ":")
                Else
                    hoptxt = TextDecoder.Decode("", 58968)
                    lines.Add(tb2 + hoptxt + ":")
                    lamdah = BinaryResources.GetDouble(1010) * section.E / section.Fy
                    lamdap = BinaryResources.GetDouble(146) * section.E / section.Fy
                    hoptxt = TextDecoder.Decode("", 60674) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62414) & Math.Round(lamdah, 3)
                    lines.Add(tb2 + hoptxt + ":")
                    hoptxt = TextDecoder.Decode("", 60674) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60373) & Math.Round(lamdap, 3)
                    lines.Add(tb2 + hoptxt + ":")
                End If

                ' The middle case here uses a strict < lamdap, so a ratio exactly equal to lamdap
                ' falls into the else branch and gives 2.
                If lamdaF <= lamdah Then
                    pi2 = 0
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61593)
                ElseIf lamdaF > lamdah And lamdaF < lamdap Then
                    pi2 = 1
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58171)
                Else
                    pi2 = 2
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57652) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60417)
                End If
                lines.Add(tb2 + hoptxt + ":")
                ' pi4 copies pi2, so round sections always carry the same axial flag for web and
                ' flange.
                pi4 = pi2
            End If

            ' For box HSS, the first ratio is (bf − c·tP)/tP. Its limits use Math.Sqrt(E/Fy) with
            ' coefficients chosen by the composite flag.
            If section.Type = 2 Then 'hss box shape
                If Not section.IsComposite Then
                    hoptxt = "For HSS ends(S4.x)"
                    lines.Add(tb2 + hoptxt + ":")
                    lamdaF = (section.bf - BinaryResources.GetDouble(11) * section.tP) / section.tP
                    lamdah = BinaryResources.GetDouble(974) * Math.Sqrt(section.E / section.Fy)
                    lamdap = BinaryResources.GetDouble(52) * Math.Sqrt(section.E / section.Fy)
                    hoptxt = TextDecoder.Decode("", 62051) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59037) & Math.Round(section.D, 3) & TextDecoder.Decode("", 61152) & Math.Round(section.tP, 3) & TextDecoder.Decode("", 59770) & Math.Round(lamdaF, 3)
                    lines.Add(tb2 + hoptxt + ":")
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59641) & Math.Round(lamdah, 3)
                    lines.Add(tb2 + hoptxt + ":")
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58623) & Math.Round(lamdap, 3)
                    lines.Add(tb2 + hoptxt + ":")
                Else
                    hoptxt = TextDecoder.Decode("", 62026)
                    lines.Add(tb2 + hoptxt + ":")
                    lamdaF = (section.bf - BinaryResources.GetDouble(11) * section.tP) / section.tP
                    lamdah = BinaryResources.GetDouble(1593) * Math.Sqrt(section.E / section.Fy)
                    lamdap = BinaryResources.GetDouble(43) * Math.Sqrt(section.E / section.Fy)
                    hoptxt = TextDecoder.Decode("", 62051) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59037) & Math.Round(section.D, 3) & TextDecoder.Decode("", 61152) & Math.Round(section.tP, 3) & TextDecoder.Decode("", 59770) & Math.Round(lamdaF, 3)
                    lines.Add(tb2 + hoptxt + ":")
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61528) & Math.Round(lamdah, 3)
                    lines.Add(tb2 + hoptxt + ":")
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59329) & Math.Round(lamdap, 3)
                    lines.Add(tb2 + hoptxt + ":")
                End If

                ' The flexural flange flag is tested against lamdap, not lamdah: at or below it
                ' gives 1, above it gives 2.
                If lamdaF <= lamdap Then
                    pi3 = 1
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60365)
                Else
                    pi3 = 2
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57652) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63386)
                End If
                lines.Add(tb2 + hoptxt + ":")

                ' endTxt is only a printed suffix, and the composite flag selects which one.
                Dim endTxt As String = TextDecoder.Decode("", 63692)
                If section.IsComposite Then
                    endTxt = TextDecoder.Decode("", 62880)
                End If
                ' This check uses the same ratio and limits as pi3, but its middle band is strict.
                ' A ratio exactly equal to lamdap therefore gives pi3 = 1 but pi4 = 2 when lamdah
                ' is below lamdap.
                If lamdaF <= lamdah Then
                    pi4 = 0
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58698) & endTxt
                ElseIf lamdaF > lamdah And lamdaF < lamdap Then
                    pi4 = 1
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57422) & endTxt
                Else
                    pi4 = 2
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58940) & endTxt
                End If
                lines.Add(tb2 + hoptxt + ":")

                ' lamdaF is recomputed from D for the web step, so pi1 and pi2 depend on D while
                ' pi3 and pi4 depend on bf. endTxt is reset here, and the composite branch
                ' replaces it again.
                endTxt = TextDecoder.Decode("", 63353)
                If Not section.IsComposite Then
                    hoptxt = TextDecoder.Decode("", 59211)
                    lines.Add(tb2 + hoptxt + ":")
                    lamdaF = (section.D - BinaryResources.GetDouble(11) * section.tP) / section.tP
                    hoptxt = TextDecoder.Decode("", 62051) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59388) & Math.Round(section.D, 3) & TextDecoder.Decode("", 61152) & Math.Round(section.tP, 3) & TextDecoder.Decode("", 59770) & Math.Round(lamdaF, 3)
                    lines.Add(tb2 + hoptxt + ":")
                    lamdah = BinaryResources.GetDouble(975) * Math.Sqrt(section.E / section.Fy)
                    lamdap = BinaryResources.GetDouble(445) * Math.Sqrt(section.E / section.Fy)
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63649) & Math.Round(lamdah, 3)
                    lines.Add(tb2 + hoptxt + ":")
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57799) & Math.Round(lamdap, 3)
                    lines.Add(tb2 + hoptxt + ":")
                Else
                    hoptxt = TextDecoder.Decode("", 59994)
                    endTxt = TextDecoder.Decode("", 58718)
                    lines.Add(tb2 + hoptxt + ":")
                    lamdaF = (section.D - BinaryResources.GetDouble(11) * section.tP) / section.tP
                    hoptxt = TextDecoder.Decode("", 62051) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59388) & Math.Round(section.D, 3) & TextDecoder.Decode("", 61152) & Math.Round(section.tP, 3) & TextDecoder.Decode("", 59770) & Math.Round(lamdaF, 3)
                    lines.Add(tb2 + hoptxt + ":")
                    lamdah = BinaryResources.GetDouble(43) * Math.Sqrt(section.E / section.Fy)
                    lamdap = BinaryResources.GetDouble(445) * Math.Sqrt(section.E / section.Fy)
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62160) & Math.Round(lamdah, 3)
                    lines.Add(tb2 + hoptxt + ":")
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57799) & Math.Round(lamdap, 3)
                    lines.Add(tb2 + hoptxt + ":")
                End If

                ' pi1 has two outcomes against lamdap: at or below it gives 1, above it gives 2.
                If lamdaF <= lamdap Then
                    pi1 = 1
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61731) & endTxt
                Else
                    pi1 = 2
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57652) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58496) & endTxt
                End If
                lines.Add(tb2 + hoptxt + ":")

                ' pi2 has three outcomes: at or below lamdah gives 0, strictly between lamdah and
                ' lamdap gives 1, and anything else gives 2, including a ratio exactly equal to
                ' lamdap.
                If lamdaF <= lamdah Then
                    pi2 = 0
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58539)
                ElseIf lamdaF > lamdah And lamdaF < lamdap Then
                    pi2 = 1
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61187) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60635)
                Else
                    pi2 = 2
                    hoptxt = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61450) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60556)
                End If
                lines.Add(tb2 + hoptxt + ":")
            End If
            ' Example: pi1 = 1 and pi3 = 2 returns 2. The axial flags pi2 and pi4 do not affect
            ' the return value.
            Return Math.Max(pi1, pi3)
        End Function

    End Class

End Module
