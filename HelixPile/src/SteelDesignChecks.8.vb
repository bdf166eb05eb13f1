Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        Private Shared ReadOnly Message As New MessageStringTable

        ''' <summary>
        ''' Runs the combined axial and flexure check for one section and load, and returns the
        ''' report text through Output. Results are stored in d: ShearDemand and Pa for axial,
        ''' SlendernessRatio and TorsionalDemand for moment, and StressCheck for the interaction
        ''' ratio. The order of steps matters. LRFD_2_IsCompact writes Section.WebIsCompact,
        ''' FlangeIsCompact and FlangeIsCompactB. Fu_Comp_LRFD_2 and WeakAxisMomentCapacity read
        ''' those values afterwards.
        ''' </summary>
        Public Sub LRFD_2_BeamCheck(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef BeamLength As SteelCodes.SteelCode, ByRef Effect As BeamLoadFunctions.BeamLoad, ByRef d As SteelBeamXml.BeamCheckData, ByRef Output As String)
            Dim ImportantNote As String = ""
            Dim ActionOutput As String = ""

            Dim SectionName As String = ""

            ' Pr is axial force over area, so it is a stress and not a force. Its value against
            ' the stored threshold decides the compression or tension branch further down.
            Dim Pr As Double = Effect.AxialForce / Section.A
            ' The required moment adds the absolute moment to the absolute Offset (Spacing for the
            ' y axis), then scales by a stored factor and divides by the section modulus. For
            ' example, MomentX = -500 and Offset = 100 give 600 before scaling. Because of the
            ' absolute values, sign never reduces the demand.
            Dim Mrx As Double = (Math.Abs(Effect.MomentX) + Math.Abs(Effect.Offset)) * BinaryResources.GetDouble(95) / Section.Sxx
            Dim Mry As Double = (Math.Abs(Effect.MomentY) + Math.Abs(Effect.Spacing)) * BinaryResources.GetDouble(95) / Section.Syy

            'Print Section Properties
            ActionOutput = Message.PROPERTIES_OF + Section.DES + Message.Eq
            ' Type codes 0, 1 and 2 each add one shape label. IsCustom is tested separately, so a
            ' custom section of type 0 gets both labels.
            If Section.Type = 0 Then ActionOutput = ActionOutput + Message.CIRCULAR_HOLLOW_SECTION
            If Section.Type = 1 Then ActionOutput = ActionOutput + Message.TUBE_SECTION
            If Section.Type = 2 Then ActionOutput = ActionOutput + Message.WT_SECTION
            If Section.IsCustom Then ActionOutput = ActionOutput + Message.USER_DEFINED
            ActionOutput = ActionOutput + Section.Section + Message.Eq
            ' SectionName gathers the whole report, and each block below is appended in order.
            SectionName = SectionName + ActionOutput + Message.Eq

            ActionOutput = Message.L_X_PARAMETER & Math.Round(Effect.Offset, 2) & Message.CM _
                            & Message.L_Y_PARAMETER & Math.Round(Effect.Spacing) & Message.CM
            SectionName += ActionOutput + Message.Eq

            'Check Lb
            ActionOutput = Check_KLR(Section, Effect, d)
            ' Check_KLR's text is appended as is, without an added separator.
            SectionName += ActionOutput

            'Check Compact
            LRFD_2_IsCompact(Section, Math.Max(Pr, BinaryResources.GetDouble(8)), Section.WebIsCompact, Section.FlangeIsCompact, Section.FlangeIsCompactB)
            ' These are the same type codes that take the I-shape branch in LRFD_2_IsCompact. Here
            ' code 0 prints non-compact, 1 prints compact and 2 prints slender for web, flange and
            ' buckling flange.
            If Section.Type = 0 Or Section.Type = 3 Or Section.IsCustom Or Section.Type = BinaryResources.GetInt(21) Then
                Select Case Section.WebIsCompact
                    Case 0
                        ActionOutput = Message.Web_is_non_compact_section
                    Case 1
                        ActionOutput = Message.Web_is_compact_section
                    Case 2
                        ActionOutput = Message.Web_is_slender_section
                End Select
                SectionName += ActionOutput + Message.Eq

                Select Case Section.FlangeIsCompact
                    Case 0
                        ActionOutput = Message.Flange_is_non_compact_section
                    Case 1
                        ActionOutput = Message.Flange_is_compact_section
                    Case 2
                        ActionOutput = Message.Flange_is_slender_section
                End Select
                SectionName += ActionOutput + Message.Eq

                Select Case Section.FlangeIsCompactB
                    Case 0
                        ActionOutput = Message.Buckling_Flange_is_non_compact_section
                    Case 1
                        ActionOutput = Message.Buckling_Flange_is_compact_section
                    Case 2
                        ActionOutput = Message.Buckling_Flange_is_slender_section
                End Select
                SectionName += ActionOutput + Message.Eq
            End If

            ' For type 1 the web code is printed with a different mapping: 0 is slender, 1 is
            ' non-compact and 2 is compact.
            If Section.Type = 1 Then
                Select Case Section.WebIsCompact
                    Case 0
                        ActionOutput = Message.Web_is_slender_section
                    Case 1
                        ActionOutput = Message.Web_is_non_compact_section
                    Case 2
                        ActionOutput = Message.Web_is_compact_section
                End Select
                SectionName += ActionOutput + Message.Eq
            End If

            If Section.Type = 2 Then
                Select Case Section.WebIsCompact
                    Case 0
                        ActionOutput = Message.Web_is_slender_section
                    Case 1
                        ActionOutput = Message.Web_is_non_compact_section
                    Case 2
                        ActionOutput = Message.Web_is_compact_section
                End Select
                SectionName += ActionOutput + Message.Eq
            End If

            'Pr
            If Pr >= BinaryResources.GetDouble(8) Then
                SectionName = SectionName & Message.CALCULATION_Pr & Math.Round(Math.Abs(Pr), 2) & Message.Pound
            Else
                SectionName = SectionName & Message.CALCULATION_Pr_WHEN_PR_LESS_THAN_0_2_Pc & Math.Round(Math.Abs(Pr), 2) & Message.Pound
            End If
            'Mrx
            SectionName = SectionName & Message.CALCULATION_Mrx & Math.Round(Math.Abs(Mrx), 2) & Message.KgCm

            'Mry
            SectionName = SectionName & Message.CALCULATION_Mry & Math.Round(Math.Abs(Mry), 2) & Message.KgCm

            '====================================================================
            'Chapter E: Design of Members for Compression

            If Pr >= BinaryResources.GetDouble(8) Then
                'AISC 360-10 E3
                d.ShearDemand = Fu_Comp_LRFD_2(Section, d, BeamLength, ImportantNote)

                ' Fu_Comp_LRFD_2 returns a stress. Multiplying it by area gives the axial capacity
                ' Pa. That call also sets ImportantNote to name the governing mode, which is
                ' printed here.
                d.Pa = d.ShearDemand * Section.A

                'Print
                SectionName = SectionName _
                                & Message.Allowable_Compression_Strength & Math.Round(d.Pa, 2) & Message.Pound & Message.CompressionCheck _
                                & ImportantNote & Message.Eq
            Else
                'AISC 360-10 D2
                d.ShearDemand = Fu_Tens_LRFD_2(Section)

                'Print
                d.Pa = d.ShearDemand * Section.A
                ' Tension capacity is also stress times area. No note is appended because
                ' Fu_Tens_LRFD_2 does not receive ImportantNote.
                SectionName = SectionName _
                                & Message.Allowable_Tension_Strength & Math.Round(d.Pa, 2) & Message.Pound & Message.Eq
            End If

            '====================================================================
            'Chapter F: Design of Members for Flexure

            'AISC 360-10 F2
            d.SlendernessRatio = StrongAxisMomentCapacity2(Section, d, BeamLength, ImportantNote)
            ' The strong-axis capacity is kept in d.SlendernessRatio and printed as the allowable
            ' moment, together with whatever note the call leaves.
            SectionName = SectionName & Message.Allowable_Moment & Math.Round(d.SlendernessRatio, 2) & Message.KgCm _
                            & Message.MomentXCheck _
                            & ImportantNote & Message.Eq
            'AISC 360-10 F2
            d.TorsionalDemand = WeakAxisMomentCapacity(Section, d, BeamLength, ImportantNote, Section.WebIsCompact, Section.FlangeIsCompactB)
            ' The weak-axis capacity is kept in d.TorsionalDemand. It receives the web and
            ' buckling-flange codes set by LRFD_2_IsCompact.
            SectionName = SectionName & Message.Allowable_Moment_Major & Math.Round(d.TorsionalDemand, 2) & Message.KgCm _
                            & Message.MomentXCheck _
                            & ImportantNote & Message.Eq

            '====================================================================
            'Check Axial and Flexural Strength
            d.StressCheck = Math.Round(Check_SteelBeam_LRFD_2(Section, d, BeamLength, ImportantNote, Effect.AxialForce, Math.Abs(Effect.MomentX) + Math.Abs(Effect.Offset), Math.Abs(Effect.MomentY) + Math.Abs(Effect.Spacing)), 3)
            ' The ratio was rounded to three places before this test. A raw ratio that exceeds the
            ' limit by less than 0.0005 can therefore round down to it and pass.
            If d.StressCheck > BinaryResources.GetDouble(9) Then
                ActionOutput = Message.BEAM_FAILS_IN_COMBINED_AXIAL_BENDING
            Else
                ActionOutput = Message.BEAM_PASSES_IN_COMBINED_AXIAL_BENDING
            End If
            ' The verdict line carries the rounded ratio, the pass or fail text and the last
            ' ImportantNote set by the interaction check.
            SectionName = SectionName _
                               & Message.VERIFICATION_OF_COMBINED_LOADING_STRENGTH & CStr(d.StressCheck) _
                               & Message.LRFDOverAllowableRatio & ActionOutput _
                               & TextDecoder.Decode("", 62063) _
                               & ImportantNote & Message.Eq

            ' Output is assigned only here, so if an earlier step throws, the caller's Output
            ' stays unchanged.
            Output = SectionName
        End Sub
        ''' <summary>
        ''' Classifies flange, buckling flange and web into codes 0, 1 or 2, written through the
        ''' ByRef arguments. It returns the largest of the three codes. FC is the axial stress, and
        ''' it changes the web limit. Sections that match neither branch keep web and flange at the
        ''' reset value 0.
        ''' </summary>
        Public Function LRFD_2_IsCompact(ByRef Section As SteelBeamXml.SteelBeamSection,
                            ByVal FC As Double,
                            ByRef WebIsCompact As Integer,
                            ByRef FlangeIsCompact As Integer,
                            ByRef FlangeIsCompactB As Integer) As Integer

            ' FlangeIsCompactB is not reset here. For types outside the first branch it keeps
            ' whatever the caller passed, and it still takes part in the returned maximum.
            FlangeIsCompact = 0
            WebIsCompact = 0
            Dim Ratio As Double
            Dim LimitRatio As Double
            Dim LimitRatioP As Double
            Dim LimitRatioR As Double

            '==========================================
            'TABLE B4.1 Flange of I Section
            If Section.Type = 0 Or Section.Type = 3 Or Section.IsCustom Or Section.Type = BinaryResources.GetInt(21) Then
                'Flange
                Ratio = Section.bf / (BinaryResources.GetDouble(11) * Section.tf)
                ' All three limits divide a stored constant by a power of Fy, so a higher Fy
                ' lowers every limit. LimitRatioR first subtracts a stored value from Fy.
                LimitRatio = BinaryResources.GetDouble(317) / Section.Fy ^ BinaryResources.GetDouble(17)
                LimitRatioP = BinaryResources.GetDouble(201) / Section.Fy ^ BinaryResources.GetDouble(17)
                LimitRatioR = BinaryResources.GetDouble(954) / (Section.Fy - BinaryResources.GetDouble(85)) ^ BinaryResources.GetDouble(17)

                'flange
                If Ratio <= LimitRatio Then
                    FlangeIsCompact = 0
                ElseIf Ratio > LimitRatio And Ratio <= LimitRatioP Then
                    FlangeIsCompact = 1
                ElseIf Ratio > LimitRatioP Then
                    FlangeIsCompact = 2
                End If

                'flange for buckling
                If Ratio <= LimitRatio Then
                    FlangeIsCompactB = 0
                ElseIf Ratio > LimitRatio And Ratio <= LimitRatioR Then
                    FlangeIsCompactB = 1
                ElseIf Ratio > LimitRatioR Then
                    FlangeIsCompactB = 2
                End If
                '==========================================
                'Table B4.1 Web
                Ratio = (Section.D - BinaryResources.GetDouble(11) * Section.k) / Section.tw
                LimitRatioR = FC / Section.Fy

                ' At low axial ratio the web limit shrinks linearly as FC/Fy grows. Only codes 0
                ' or 1 can result here, so a slender web (2) is reachable only in the high-axial
                ' branch.
                If LimitRatioR <= BinaryResources.GetDouble(460) Then
                    LimitRatio = BinaryResources.GetDouble(935) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(936) * FC / Section.Fy) / Section.Fy ^ BinaryResources.GetDouble(17)
                    If Ratio <= LimitRatio Then
                        WebIsCompact = 0
                    Else
                        WebIsCompact = 1
                    End If
                ElseIf LimitRatioR > BinaryResources.GetDouble(460) Then
                    LimitRatio = BinaryResources.GetDouble(937) / Section.Fy ^ BinaryResources.GetDouble(17)
                    If Ratio <= LimitRatio Then
                        WebIsCompact = 0
                    Else
                        WebIsCompact = 1
                    End If

                    ' In the high-axial branch this second test overwrites the earlier result.
                    ' WebIsCompact therefore depends only on T/tw against LimitRatioP.
                    Ratio = Section.T / Section.tw
                    LimitRatioP = BinaryResources.GetDouble(938) / Section.Fy ^ BinaryResources.GetDouble(17)
                    If Ratio <= LimitRatioP Then
                        WebIsCompact = 0
                    Else
                        WebIsCompact = 2
                    End If
                End If
            End If

            ' For types 1 and 2 a code is assigned only when D/tP is within the limit. Otherwise
            ' the reset values of 0 stand.
            If Section.Type = 1 Or Section.Type = 2 Then
                Ratio = Section.D / Section.tP
                LimitRatio = BinaryResources.GetDouble(939) / Section.Fy
                If Ratio <= LimitRatio Then
                    WebIsCompact = 0
                    FlangeIsCompact = 0
                End If
            End If

            Return Math.Max(Math.Max(WebIsCompact, FlangeIsCompact), FlangeIsCompactB)
        End Function
        ''' <summary>
        ''' Returns a design compressive stress. It first takes the governing slenderness, then the
        ''' flexural buckling stress, and then lowers it if a local or lateral form gives less. For
        ''' slender sections of I-shape codes, it also applies an alpha reduction. ImportantNote
        ''' ends up naming the mode that governed.
        ''' </summary>
        Public Function Fu_Comp_LRFD_2(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef d As SteelBeamXml.BeamCheckData, ByRef BeamLength As SteelCodes.SteelCode, ByRef ImportantNote As String) As Double

            Dim MaxL As Double = Math.Max(Math.Max(d.Lx, d.Ly), d.Lb)
            Dim LbySy As Double = d.Kx * d.Lb * BinaryResources.GetDouble(95) / Section.rX
            Dim LxySx As Double = d.Ky * d.Ly * BinaryResources.GetDouble(95) / Section.rY
            Dim LzySz As Double = d.Kx * d.Lx * BinaryResources.GetDouble(95) / Section.rX
            ' The governing slenderness is the largest of the three KL/r values, which pair Kx
            ' with Lb and Lx, and Ky with Ly. For example, values of 80, 120 and 60 give LySz =
            ' 120.
            Dim LySz As Double = Math.Max(Math.Max(LbySy, LxySx), LzySz)
            Dim R As Double = BinaryResources.GetDouble(955) * (Section.E / Section.Fy) ^ BinaryResources.GetDouble(17)
            Dim Fcr1 As Double
            Dim Fcr2 As Double

            ' Up to the transition slenderness R, an exponential form in Fy applies. Beyond R, an
            ' elastic form proportional to E over slenderness squared applies.
            If LySz <= R Then
                Fcr1 = BinaryResources.GetDouble(956) ^ (BinaryResources.GetDouble(957) * (Section.Fy / Section.E) * LySz * LySz) * Section.Fy
                ImportantNote = Message.CompressionCheckForFlexural
            Else
                Fcr1 = BinaryResources.GetDouble(958) * Section.E / (LySz ^ BinaryResources.GetDouble(11))
                ImportantNote = Message.TorsionalFlexuralBuckling
            End If

            ' For sections with neither web nor flange slender, LzySz is reused as a normalized
            ' slenderness. Fcr2 replaces Fcr1 only when it is not larger, and the note then
            ' changes to LLB or LTB.
            If Section.WebIsCompact > 1 = False And Section.FlangeIsCompact > 1 = False Then
                LzySz = LySz / BinaryResources.GetDouble(10) * (Section.Fy / Section.E) ^ BinaryResources.GetDouble(17)
                If LzySz <= BinaryResources.GetDouble(83) Then
                    Fcr2 = BinaryResources.GetDouble(959) ^ (LzySz ^ BinaryResources.GetDouble(11)) * Section.Fy

                    If Fcr2 <= Fcr1 Then
                        Fcr1 = Fcr2
                        ImportantNote = Message.LLB
                    End If
                Else
                    Fcr2 = BinaryResources.GetDouble(960) / (LzySz ^ BinaryResources.GetDouble(11)) * Section.Fy
                    If Fcr2 <= Fcr1 Then
                        Fcr1 = Fcr2
                        ImportantNote = Message.LTB
                    End If
                End If
            End If

            ' This condition is the exact complement of the one above, so exactly one of the two
            ' blocks runs. This block repeats the same Fcr2 comparison before the alpha step.
            If Section.WebIsCompact > 1 Or Section.FlangeIsCompact > 1 Then
                LzySz = LySz / BinaryResources.GetDouble(10) * (Section.Fy / Section.E) ^ BinaryResources.GetDouble(17)
                If LzySz <= BinaryResources.GetDouble(83) Then
                    Fcr2 = BinaryResources.GetDouble(959) ^ (LzySz ^ BinaryResources.GetDouble(11)) * Section.Fy

                    If Fcr2 <= Fcr1 Then
                        Fcr1 = Fcr2
                        ImportantNote = Message.LLB
                    End If
                Else
                    Fcr2 = BinaryResources.GetDouble(960) / (LzySz ^ BinaryResources.GetDouble(11)) * Section.Fy

                    If Fcr2 <= Fcr1 Then
                        Fcr1 = Fcr2
                        ImportantNote = Message.LTB
                    End If
                End If

                If Section.Type = 0 Or Section.Type = 3 Or Section.IsCustom = True Or Section.Type = BinaryResources.GetInt(21) Then
                    Dim Lamda As Double
                    ' Lamda is web clear-height slenderness scaled by the square root of Fy/E.
                    ' Alpha falls linearly as Lamda grows, and so does the reduced Fcr1.
                    Lamda = (Section.D - BinaryResources.GetDouble(11) * Section.k) / Section.tw * Math.Sqrt(Section.Fy / Section.E)
                    Dim Alpha As Double
                    Alpha = (BinaryResources.GetDouble(9) - Lamda / BinaryResources.GetDouble(445)) / BinaryResources.GetDouble(961)
                    Fcr1 = Fcr1 * Alpha
                    ' The alpha text is appended to whichever mode note was last chosen, rather
                    ' than replacing it.
                    ImportantNote = ImportantNote + Message.With_Alpha_Reduction_Factor
                End If
            End If

            ' The governing stress is scaled by a stored factor before it is returned.
            Return Fcr1 * BinaryResources.GetDouble(251)
        End Function
    End Class
End Module
