Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

#Region "AISC 9th Edition"

        ''' <summary>
        ''' Runs one beam-column check for a section and a load. It first picks resistance factors
        ''' from the class code and turns the axial force and two summed moments into stresses. It
        ''' then gets the nominal axial strength from AASHTO_9TH_Pn and the nominal moments from
        ''' AASHTO_9TH_Mnx and AASHTO_9TH_Mny, and scales each by its factor. Each step adds report
        ''' lines to FN, while a plain-text summary grows in Sect2 and is returned through ERRORSTR.
        ''' Part3 carries results in sequence: Pa, ShearDemand, SlendernessRatio, TorsionalDemand
        ''' and StressCheck. The two moment fields are overwritten at the end by
        ''' AASHTO_9TH_COMBINED_CHECKS, and the flags B and E set during the moment calls feed that
        ''' check, so the call order matters.
        ''' </summary>
        Public Sub AASHTO_9TH_LRFD_BeamCheck(ByRef PD_EN As SteelBeamXml.SteelBeamSection, ByRef Code As SteelCodes.SteelCode, ByRef Cf As BeamLoadFunctions.BeamLoad, ByRef Part3 As SteelBeamXml.BeamCheckData, ByRef ERRORSTR As String, ByRef FN As FormulaFormatting.FractionBuilder, ByRef Options As ProjectInfoHelper.ProjectInfo2)
            Dim CheckStr As String, Str As String, Sect2 As String
            Dim Eq As String
            ' These defaults are read from the resource table. The Select below overrides them for
            ' the three listed classes, and any other ClassCode keeps them.
            Dim phc As Double = BinaryResources.GetDouble(248), phv As Double = BinaryResources.GetDouble(248), phb As Double = BinaryResources.GetDouble(9)
            Dim WebSlenderness As Double, FlangeSlenderness As Double, C1 As Double, Value As Double, C2g As Double
            Dim Sb As Boolean, B As Boolean, E As Boolean
            Dim Value1 As Double, Value2 As Double, MnxCheck As Double, MnyCheck As Double

            ' In every listed class phv ends equal to phc. A Type 1 section swaps in another
            ' resource value: for phc in ClassOne and ClassThree, and for phb in ClassTwo.
            Select Case Part3.ClassCode
                Case ClassOne
                    phc = BinaryResources.GetDouble(17)
                    If PD_EN.Type = 1 Then phc = BinaryResources.GetDouble(111)

                    phv = phc
                Case ClassTwo
                    phc = BinaryResources.GetDouble(111)
                    If PD_EN.Type = 1 Then phb = BinaryResources.GetDouble(2)

                    phv = phc
                Case ClassThree
                    phc = BinaryResources.GetDouble(2)
                    If PD_EN.Type = 1 Then phc = BinaryResources.GetDouble(155)
                    phv = phc
            End Select

            Dim mxx As Double = Math.Abs(Cf.MomentX), PuMM As Double = Math.Abs(Cf.Offset), Mx_HSSS As Double = Math.Abs(Cf.MomentY), Mx_HSSL As Double = Math.Abs(Cf.Spacing)

            'Axial Stress
            Dim Fa As Double = Cf.AxialForce / PD_EN.A
            ' Flexural Stress
            Dim mxxS As Double = (Math.Abs(Cf.MomentX) + Math.Abs(Cf.Offset)) * BinaryResources.GetDouble(95) / PD_EN.Sxx
            ' Both bending stresses add the absolute values of two moment terms so the terms
            ' cannot cancel, then apply a resource factor and divide by the section modulus. For
            ' example, MomentY = -30 and Spacing = 10 give (30 + 10) × GetDouble(95) / Syy.
            Dim mxxMM As Double = (Math.Abs(Cf.MomentY) + Math.Abs(Cf.Spacing)) * BinaryResources.GetDouble(95) / PD_EN.Syy

            'Add Roundded values to report
            Eq = "Fa= P / A =" & Math.Round(Cf.AxialForce, Options.Style) & ")" & Math.Round(PD_EN.A, Options.Precision) & " m<sup>3</sup> (" & Math.Round(Fa, Options.Style) & Options.Material & ")" & Options.Texture
            FN.Formulas.Add(Eq)

            ' The two absolute moment terms are shown separately so the summed value used in mxxS
            ' can be traced.
            Eq = "fbxx = McS / Sxx = (" & Math.Round(Math.Abs(Cf.MomentX), Options.Flags) & " + " & Math.Round(Math.Abs(Cf.Offset), Options.Flags) & ")" & Math.Round(PD_EN.Sxx, Options.Decimals) & Options.Pattern & " m<sup>3</sup> (" & Math.Round(mxxS, Options.Style) & Options.Material & ")" & Options.Texture
            FN.Formulas.Add(Eq)

            Eq = "fbyy = McS / Syy = (" & Math.Round(Math.Abs(Cf.MomentY), Options.Flags) & " + " & Math.Round(Math.Abs(Cf.Spacing), Options.Flags) & ")" & Math.Round(PD_EN.Syy, Options.Decimals) & Options.Pattern & " m<sup>3</sup> (" & Math.Round(mxxMM, Options.Style) & Options.Material & ")" & Options.Texture
            FN.Formulas.Add(Eq)

            ' Types 0 and 1 produce the same label. A custom section appends its own suffix after
            ' any type label, so both can appear.
            Str = "<b>" & PD_EN.DES & "</b>"
            If PD_EN.Type = 0 Then Str &= " Section Is IPE"
            If PD_EN.Type = 1 Then Str &= " Section Is IPE"
            If PD_EN.Type = 2 Then Str &= " Section Is W_A992"
            If PD_EN.IsCustom Then Str &= " Section Is Custom"

            ' FN receives the label before the section name is added; only Sect2 gets the extended
            ' version.
            FN.Formulas.Add(Str)
            Str = Str & PD_EN.Section & "</b>"
            Sect2 = Sect2 & Str & "</b>"

            ' Offset is rounded to two places, but Spacing, given no digit count, is rounded to a
            ' whole number.
            Str = "PuMM = " & Math.Round(Cf.Offset, 2) & ", VuMM = " & Math.Round(Cf.Spacing)
            FN.Formulas.Add(Str)
            Sect2 = Sect2 & Str & "</b>"

            Str = Check_KLR(PD_EN, Cf, Part3)
            Sect2 &= Str

            ' The stress passed here is never below GetDouble(8), so any lower Fa, including a
            ' negative one, is raised to that floor. The compactness fields and both slenderness
            ' values are handed over in the same call.
            AASHTO_9TH_IS_SLENDER(PD_EN, Math.Max(Fa, BinaryResources.GetDouble(8)), PD_EN.WebIsCompact, PD_EN.WebIsCompactB, PD_EN.FlangeIsCompact, PD_EN.FlangeIsCompactB, FN, WebSlenderness, FlangeSlenderness)

            ' Types 0, 2, 3, 10 and custom shapes report web and flange separately. A compactness
            ' value of 0 reads as slender and any other value as compact. The web verdict goes
            ' only to Sect2, while the flange verdict also goes to FN.
            If PD_EN.Type = 0 Or PD_EN.Type = 3 Or PD_EN.IsCustom Or PD_EN.Type = 2 Or PD_EN.Type = 10 Then
                If PD_EN.WebIsCompact = 0 Then
                    Str = ">bf/2t= web is Slender"
                Else
                    Str = "<b/t= web is Compact"
                End If
                Sect2 = Sect2 & Str & "</b>"
                If PD_EN.FlangeIsCompact = 0 Then
                    Str = "Flange Is Slender"
                Else
                    Str = "Flange Is Compact"
                End If
                FN.Add_SimpleText(Str)
                Sect2 = Sect2 & Str & "</b>"
            End If

            ' Type 1 gets one verdict for the whole section, taken from WebIsCompact alone.
            If PD_EN.Type = 1 Then
                If PD_EN.WebIsCompact = 0 Then
                    Str = ">bf/2t= Section Is Slender"
                Else
                    Str = "<b/t= Section Is Compact"
                End If
                FN.Add_SimpleText(Str)
                Sect2 = Sect2 & Str & "</b>"
            End If

            If Fa >= BinaryResources.GetDouble(8) Then
                Sect2 = Sect2 & "Fa = " & Math.Round(Math.Abs(Fa), 2) & " ksi"
            Else
                Sect2 = Sect2 & "Fa = " & Math.Round(Math.Abs(Fa), 2) & " ksi"
            End If
            Sect2 = Sect2 & "fBXX = " & Math.Round(Math.Abs(mxxS), 2) & " ksi"
            Sect2 = Sect2 & "fBYY = " & Math.Round(Math.Abs(mxxMM), 2) & " ksi"

            ' Pa holds the nominal axial strength, and ShearDemand stores it as a stress over the
            ' gross area.
            Part3.Pa = AASHTO_9TH_Pn(PD_EN, Part3, Options, FN, PD_EN.WebIsCompact, PD_EN.FlangeIsCompact, WebSlenderness, FlangeSlenderness, C1)
            Part3.ShearDemand = Part3.Pa / PD_EN.A

            'refresh
            Value = Part3.Pa

            ' Value keeps the unfactored Pa for the report. When AxialForce is at least
            ' GetDouble(8), Pa is scaled by phc. Otherwise it is rebuilt as ShearDemand × A × phv,
            ' which equals Pa × phv; for example, Pa = 200 and A = 10 give 20 × 10 × phv.
            If Cf.AxialForce >= BinaryResources.GetDouble(8) Then

                Sect2 = Sect2 & " × " & Math.Round(Part3.Pa, 2) & " = " & CheckStr & "</b>"

                Part3.Pa *= phc

                FN.Add_TwoParameterMultiply("Pn", "PP", GeometryHelpers.ConfigTextTwo, "ϕ<sub>c</sub>", "Pn", "", Math.Round(Part3.Pa, 3), "kip", phc, Math.Round(Value, 3) & " kips")
            Else
                Part3.Pa = Part3.ShearDemand * PD_EN.A * phv
                FN.Add_TwoParameterMultiply("Pn", "PP", GeometryHelpers.ConfigTextTwo, "ϕ<sub>b</sub>", "Pn", "", Math.Round(Part3.Pa, 3), "kip", phc, Math.Round(Value, 3) & " kips")

                Sect2 = Sect2 & " × " & Math.Round(Part3.Pa, 2) & " = "

            End If


            'Nominal Flexural Strength In XX
            Part3.SlendernessRatio = AASHTO_9TH_Mnx(PD_EN, Part3, Options, FN, C2g, B, FlangeSlenderness, WebSlenderness, C1)
            ' SlendernessRatio now holds the nominal x-axis moment. B enters AASHTO_9TH_Mnx as its
            ' ByRef plasticmod, so that routine can set it, and the slenderness values fill its
            ' beta_ft and Cp slots.
            Sect2 = Sect2 & "Mnyy= " & Math.Round(Part3.SlendernessRatio, 2) & " × " & CheckStr & "</b>"

            'Nominal Flexural Strength In YY
            Part3.TorsionalDemand = AASHTO_9TH_Mny(PD_EN, Part3, Options, FN, C2g, E, FlangeSlenderness, WebSlenderness, C1)
            Sect2 = Sect2 & "" & Math.Round(Part3.TorsionalDemand, 2) & " × " & CheckStr & "</b>"

            ' Value1 and Value2 keep the nominal moments so the report can show them beside the
            ' phb-factored ones.
            Value1 = Part3.SlendernessRatio
            Value2 = Part3.TorsionalDemand

            'refresh
            Part3.SlendernessRatio *= phb
            FN.Add_TwoParameterMultiply("Mnx", "MMX", GeometryHelpers.ConfigTextTwo, "ϕ<sub>b</sub>", "Mnx", "", Math.Round(Part3.SlendernessRatio, 3), "k-in", phb, Math.Round(Value1, 3) & "k-in")

            Part3.TorsionalDemand *= phb
            FN.Add_TwoParameterMultiply("Mnx", "MNX", GeometryHelpers.ConfigTextTwo, "ϕ<sub>b</sub>", "Mnx", "", Math.Round(Part3.TorsionalDemand, 3), "k-in", phb, Math.Round(Value2, 3) & "k-in")

            ' Sb becomes True only when both moment routines have set their flag.
            If B And E Then
                Sb = True
            End If

            ' The combined check gets the signed axial force and the same summed absolute moments
            ' used for the stresses. Its MnxCheck and MnyCheck outputs then replace the factored
            ' moments in Part3, and the interaction value is kept to three decimals.
            Part3.StressCheck = Math.Round(AASHTO_9TH_COMBINED_CHECKS(PD_EN, Sb, Part3, Code, CheckStr, Cf.AxialForce, Math.Abs(Cf.MomentX) + Math.Abs(Cf.Offset), Math.Abs(Cf.MomentY) + Math.Abs(Cf.Spacing), FN, MnxCheck, MnyCheck), 3)
            Part3.SlendernessRatio = MnxCheck
            Part3.TorsionalDemand = MnyCheck

            ' The interaction value is compared with GetDouble(9), the same resource as the
            ' default phb. The verdict text and CheckStr are then appended to the summary.
            If Part3.StressCheck > BinaryResources.GetDouble(9) Then
                Str = " > 0.9. Please larger section is required."
            Else
                Str = " <= 0.9"
            End If
            Sect2 = Sect2 & vbNewLine & "Interaction value  = " & Part3.StressCheck & Str & vbNewLine & CheckStr & "</b>"

            ' The full summary leaves through ERRORSTR, not through Part3.
            ERRORSTR = Sect2
        End Sub
#End Region

    End Class
End Module
