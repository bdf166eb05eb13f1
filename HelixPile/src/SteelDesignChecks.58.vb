Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

#Region "ASNZ4100"
#Region "Version 3"

        ''' <summary>
        ''' Runs one member check and writes it both to ReportTable, as formatted report lines, and
        ''' to ReportCHK, as a plain-text summary gathered in SS. It reads the section and loads,
        ''' then gets the slenderness class and limits from AS4100_Check_Slenderness_Is_Compact. It
        ''' then works out the axial capacity for compression or tension, gets the two bending
        ''' values from AS4100_Return_Used_Section_Modulus, and scales them by AS4100_alpha_s for
        ''' some section types. Check_SteelBeam_AS4100 combines these into a utilisation ratio. The
        ''' steps have to run in this order because each one reads values the previous one stored on
        ''' Mz or in locals.
        ''' </summary>
        Private Sub AS4100_Analyze(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Fx As SteelCodes.SteelCode, ByRef Fy As BeamLoadFunctions.BeamLoad, ByRef Mz As SteelBeamXml.BeamCheckData, ByRef spars As ProjectInfoHelper.ProjectInfo2, ByRef ReportTable As FormulaFormatting.FractionBuilder, ByRef ReportCHK As String)
            'Preparing Values
            Dim StressCheck As String
            Dim SS As String = ""
            Dim Plastic_Section_Is_Checked As Boolean = BinaryResources.GetInt(1) <> 0

            ' Each bending demand adds the absolute moment to the absolute Fy.Offset or
            ' Fy.Spacing, so signs never reduce it. For example, MomentX = -40 and Offset = 5 give
            ' Mx = 45.
            Dim Mx As Double = Math.Abs(Fy.MomentX) + Math.Abs(Fy.Offset)
            Dim My_y As Double = Math.Abs(Fy.MomentY) + Math.Abs(Fy.Spacing)
            Dim Ps As Double = Fy.AxialForce / Section.A
            Dim Fyc As Double = Section.Fy
            ' The heading is built from fragments for the matching section types, so a section can
            ' collect more than one type fragment, for example a type fragment plus the custom
            ' fragment.
            StressCheck = TextDecoder.Decode("", 58067) & Section.DES & TextDecoder.Decode("", 62456)
            If Section.Type = 0 Then StressCheck &= TextDecoder.Decode("", 57893)
            If Section.Type = BinaryResources.GetInt(0) Then
                Plastic_Section_Is_Checked = BinaryResources.GetInt(0) <> 0
                StressCheck &= TextDecoder.Decode("", 57355)
            End If
            If Section.Type = BinaryResources.GetInt(3) Then StressCheck &= TextDecoder.Decode("", 62866)
            If Section.IsCustom Then StressCheck &= TextDecoder.Decode("", 62689)
            StressCheck &= Section.Section & TextDecoder.Decode("", 62456)

            'Reporting
            ReportTable.Add_SimpleText(StressCheck)
            ' SS gets every piece followed by the same separator text, and it becomes ReportCHK at
            ' the end. ReportTable lines are added separately and can differ in wording and units.
            SS &= StressCheck & TextDecoder.Decode("", 62456)
            ' This line goes only into SS. The report table never shows the Offset and Spacing
            ' values.
            StressCheck = TextDecoder.Decode("", 58286) & Math.Round(Fy.Offset, BinaryResources.GetInt(3)) & spars.Packaging & TextDecoder.Decode("", 57810) & Math.Round(Fy.Spacing) & TextDecoder.Decode("", 58096) & spars.Packaging
            SS &= StressCheck & TextDecoder.Decode("", 62456)
            'Calculating the Coefficient for LTB Assessment
            Dim Kϕ_y As Double, Kϕ_LTB As Double
            ' AS4100_Check_Slenderness_Is_Compact, called just below, fills phi_bar with the
            ' governing slenderness, phi_x_bar with its lower limit and phi_y_bar with its upper
            ' limit. Through ByRef it also writes the four class fields on Section. Its return
            ' value is discarded.
            Dim phi_bar As Double, phi_x_bar As Double, phi_y_bar As Double

            'Assessing the Compactness

            AS4100_Check_Slenderness_Is_Compact(Section, Fyc, phi_bar, phi_x_bar, phi_y_bar, Section.WebIsCompact, Section.WebIsCompactB, Section.FlangeIsCompact, Section.FlangeIsCompactB, spars, ReportTable)
            ' The lower and upper limits found by the classification are reported here, before any
            ' capacity is worked out.
            ReportTable.Add_SimpleText(TextDecoder.Decode("", 58861))
            ReportTable.Add_SimpleText(TextDecoder.Decode("", 59329) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61776) & phi_x_bar)
            ReportTable.Add_SimpleText(TextDecoder.Decode("", 58286) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63627) & phi_y_bar)

            'Check the capacity
            If (Section.Type = BinaryResources.GetInt(1) Or Section.Type = BinaryResources.GetInt(2) Or Section.IsCustom Or Section.Type = BinaryResources.GetInt(21)) Then
                ' The cases are the literals 0, 1 and 2. If the class holds any other value,
                ' StressCheck keeps its previous text and that text is reported and appended to SS
                ' again.
                Select Case Section.WebIsCompact
                    Case 0
                        StressCheck = TextDecoder.Decode("", 58636)
                    Case 1
                        StressCheck = TextDecoder.Decode("", 60608)
                    Case 2
                        StressCheck = TextDecoder.Decode("", 61128)
                End Select
                ReportTable.Add_SimpleText(StressCheck)
                SS &= StressCheck & TextDecoder.Decode("", 62456)

                Select Case Section.FlangeIsCompact
                    Case 0
                        StressCheck = TextDecoder.Decode("", 60506)
                    Case 1
                        StressCheck = TextDecoder.Decode("", 63519)
                    Case 2
                        StressCheck = TextDecoder.Decode("", 62723)
                End Select
                ReportTable.Add_SimpleText(StressCheck)
                SS &= StressCheck & TextDecoder.Decode("", 62456)

            End If
            ' For this section type only the web class is reported. Each case writes the same text
            ' to StressCheck and to the report table.
            If Section.Type = BinaryResources.GetInt(0) Then
                Select Case Section.WebIsCompact
                    Case 0
                        StressCheck = TextDecoder.Decode("", 60770)
                        ReportTable.Add_SimpleText(TextDecoder.Decode("", 60770))
                    Case 1
                        StressCheck = TextDecoder.Decode("", 60283)
                        ReportTable.Add_SimpleText(TextDecoder.Decode("", 60283))
                    Case 2
                        StressCheck = TextDecoder.Decode("", 59232)
                        ReportTable.Add_SimpleText(TextDecoder.Decode("", 59232))
                End Select
                SS &= StressCheck & TextDecoder.Decode("", 62456)
            End If

            If Ps >= BinaryResources.GetDouble(8) Then
                SS &= TextDecoder.Decode("", 58303) & Math.Round(Math.Abs(Ps), BinaryResources.GetInt(3)) & spars.Solvent & TextDecoder.Decode("", 62456)
                ReportTable.Add_SimpleText(TextDecoder.Decode("", 58303) & Math.Round(Math.Abs(Ps), BinaryResources.GetInt(3)) & spars.Material & TextDecoder.Decode("", 60137) & spars.Texture)
            Else
                SS &= TextDecoder.Decode("", 58686) & Math.Round(Math.Abs(Ps), BinaryResources.GetInt(3)) & spars.Solvent & TextDecoder.Decode("", 62456)
                ReportTable.Add_SimpleText(TextDecoder.Decode("", 58686) & Math.Round(Math.Abs(Ps), BinaryResources.GetInt(3)) & spars.Material & TextDecoder.Decode("", 60137) & spars.Texture)
            End If

            Dim Nc As Double, Ns_Compression As Double
            If Ps >= BinaryResources.GetDouble(8) Then
                ' AS4100_Ns_Compression returns a value per Section.A, so multiplying by Section.A
                ' turns it into a force. It is then compared with the member value from
                ' MemberCompressionCapacity.
                Dim Nd As Double = AS4100_Ns_Compression(Section, Mz, Fx, phi_bar, phi_y_bar, spars) * Section.A
                Nc = MemberCompressionCapacity(Nd, Section, Mz, Section.Fy, ReportTable, spars, phi_bar, phi_y_bar)
                ' The smaller of the section value and the member value governs. For example, Nd =
                ' 500 and Nc = 420 give 420.
                Ns_Compression = Math.Min(Nc, Nd)
                Mz.Pa = Ns_Compression
                ' Dividing back by Section.A keeps the rule that, after either branch, Mz.Pa is a
                ' force and Mz.ShearDemand is that force per Section.A.
                Mz.ShearDemand = Mz.Pa / Section.A
                SS &= TextDecoder.Decode("", 59280) & Math.Round(Mz.Pa, BinaryResources.GetInt(3)) & spars.Material & TextDecoder.Decode("", 62456)
                ReportTable.Add_SimpleText(TextDecoder.Decode("", 59280) & Math.Round(Mz.Pa, BinaryResources.GetInt(3)) & spars.Material)
            Else
                'only for Tension
                Mz.ShearDemand = CDbl(AS4100_NS_Tension(Section, spars))
                ' In the tension branch the order is reversed: the per-Section.A value comes first
                ' and Mz.Pa is derived from it by multiplying.
                Mz.Pa = Mz.ShearDemand * Section.A
                SS &= TextDecoder.Decode("", 60187) & Math.Round(Mz.Pa, BinaryResources.GetInt(3)) & spars.Material
                ReportTable.Add_SimpleText(TextDecoder.Decode("", 60670) & Math.Round(Mz.Pa, BinaryResources.GetInt(3)) & spars.Material)
            End If

            'Calculating of Ms---->it needs the Section Modulus
            Dim Zx_eff As Double = AS4100_Return_Used_Section_Modulus(Section.Sxx, Section.Zxx, phi_bar, phi_x_bar, phi_y_bar, Plastic_Section_Is_Checked, BinaryResources.GetInt(0) <> 0, ReportTable, TextDecoder.Decode("", 59417))
            ' Zx_eff comes from the call above, with Section.Sxx passed as Z and Section.Zxx as S.
            ' The x value is Zx_eff × Fy × spars.Ratio × spars.Span. For example, 1000 × 300 × 0.9
            ' × 1 gives 270000.
            Mz.SlendernessRatio = Zx_eff * Section.Fy * spars.Ratio * spars.Span
            SS &= TextDecoder.Decode("", 61111) & Math.Round(Mz.SlendernessRatio, BinaryResources.GetInt(3)) & spars.Packaging & TextDecoder.Decode("", 62456)

            Select Case Section.Type
                ' The Case list mixes the literal 0 with a range whose bounds are read at run
                ' time. Only these types get the first AS4100_alpha_s reduction.
                Case 0, BinaryResources.GetInt(3) To BinaryResources.GetInt(3) + BinaryResources.GetInt(3)
                    ReportTable.Add_SimpleText(TextDecoder.Decode("", 59696))
                    'Lateral Torsional Buckling
                    Kϕ_y = AS4100_alpha_s(Section, Mz, spars, Mz.SlendernessRatio, ReportTable, BinaryResources.GetDouble(3))
                    ReportTable.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62188), Math.Round(Kϕ_y, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58312))
                    ' The factor is logged before it is applied, so the report shows the factor
                    ' and then the reduced value.
                    Mz.SlendernessRatio *= Kϕ_y
                    ReportTable.Add_TwoParameterMultiply(TextDecoder.Decode("", 58833), TextDecoder.Decode("", 62050), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62188), TextDecoder.Decode("", 58833), TextDecoder.Decode("", 62050), Math.Round(Mz.SlendernessRatio, BinaryResources.GetInt(3)) & spars.Packaging, TextDecoder.Decode("", 58089))
            End Select
            ReportTable.Add_SimpleText(TextDecoder.Decode("", 57778) & Math.Round(Mz.SlendernessRatio, BinaryResources.GetInt(3)) & spars.Packaging)

            Dim Zy_Eff As Double = AS4100_Return_Used_Section_Modulus(Section.Syy, Section.Zyy, phi_bar, phi_x_bar, phi_y_bar, Plastic_Section_Is_Checked, BinaryResources.GetInt(0) <> 0, ReportTable, TextDecoder.Decode("", 61081))
            ' The y value is built the same way as the x value, from Syy and Zyy, and is stored in
            ' Mz.TorsionalDemand.
            Mz.TorsionalDemand = Zy_Eff * Section.Fy * spars.Span * spars.Ratio
            SS &= TextDecoder.Decode("", 58712) & Math.Round(Mz.TorsionalDemand, BinaryResources.GetInt(3)) & spars.Packaging & TextDecoder.Decode("", 62456)
            ReportTable.Add_SimpleText(TextDecoder.Decode("", 58712) & Math.Round(Mz.TorsionalDemand, BinaryResources.GetInt(3)) & spars.Packaging)

            Select Case Section.Type
                Case BinaryResources.GetInt(3) To BinaryResources.GetInt(3) + BinaryResources.GetInt(0)
                    ReportTable.Add_SimpleText(TextDecoder.Decode("", 58231))
                    'Lateral Torsional Buckling
                    Kϕ_LTB = AS4100_alpha_s(Section, Mz, spars, Mz.SlendernessRatio, ReportTable, Mz.Ky * Mz.Ly)
                    ReportTable.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58705), Math.Round(Kϕ_LTB, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58312))
                    ' The second factor, found with Mz.Ky × Mz.Ly as the length argument, also
                    ' multiplies Mz.SlendernessRatio. Mz.TorsionalDemand is left unchanged.
                    Mz.SlendernessRatio *= Kϕ_LTB
                    ReportTable.Add_TwoParameterMultiply(TextDecoder.Decode("", 58833), TextDecoder.Decode("", 62379), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58705), TextDecoder.Decode("", 58833), TextDecoder.Decode("", 62379), Math.Round(Mz.SlendernessRatio, BinaryResources.GetInt(3)) & spars.Packaging, TextDecoder.Decode("", 58089))
            End Select

            'Finding the Utilization Coefficient
            Mz.StressCheck = System.Math.Round(Check_SteelBeam_AS4100(Section, Mz, Fx, Fy.AxialForce, Mx, My_y, Mz.Pa, Mz.SlendernessRatio, Mz.TorsionalDemand, ReportTable), BinaryResources.GetInt(2))

            ' Mz.StressCheck is the rounded sum of ratios returned by Check_SteelBeam_AS4100.
            ' There, Fy.AxialForce is divided by Mz.Pa, and Mx and My_y are divided by the two
            ' bending values times a resource factor. The pass/fail text depends only on whether
            ' that sum exceeds the resource threshold.
            If Mz.StressCheck > BinaryResources.GetDouble(9) Then
                StressCheck = TextDecoder.Decode("", 59070)
            Else
                StressCheck = TextDecoder.Decode("", 62112)
            End If
            'Reporting the Results
            Mz.TorsionalDemand *= BinaryResources.GetDouble(247)
            Mz.SlendernessRatio *= BinaryResources.GetDouble(247)
            ReportTable.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58833), TextDecoder.Decode("", 62050), TextDecoder.Decode("", 60418), "", TextDecoder.Decode("", 58833), TextDecoder.Decode("", 62050), Math.Round(Mz.SlendernessRatio, BinaryResources.GetInt(3)) & spars.Packaging, "")
            ReportTable.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58833), TextDecoder.Decode("", 62379), TextDecoder.Decode("", 60418), "", TextDecoder.Decode("", 58833), TextDecoder.Decode("", 62050), Math.Round(Mz.TorsionalDemand, BinaryResources.GetInt(3)) & spars.Packaging, "")
            SS &= TextDecoder.Decode("", 58159) & Mz.StressCheck & TextDecoder.Decode("", 58096) & StressCheck & TextDecoder.Decode("", 62456)
            ReportTable.Add_SimpleText(TextDecoder.Decode("", 58159) & Mz.StressCheck)
            ReportTable.Add_SimpleText(StressCheck)
            ' ReportCHK receives only the SS summary. Everything else the caller sees was written
            ' into ReportTable or onto Mz and Section.
            ReportCHK = SS
        End Sub
#End Region
#End Region
    End Class

End Module
