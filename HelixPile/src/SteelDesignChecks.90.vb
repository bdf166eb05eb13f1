' Classifies a steel cross-section by comparing width-to-thickness ratios against slenderness
' limits, and appends each step of that working to the EtabsReport builder as text and formatted
' fractions. The section's Type (and IsCustom) selects which blocks run: a c·bf/tf test, a T/tw
' test whose limits shrink as Mu grows, a D/tP test, or a bf/tf test applied twice. Each block
' writes SectionWebClass and SectionFlangeClass through ByRef. A block can also overwrite the
' caller's lambda_pr and lambda_r when a ratio lands in the last band. Fy is converted once at the
' start and every limit below uses it, and the larger of the two classes is returned.
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Every argument is ByRef, but only SectionFlangeClass, SectionWebClass, lambda_pr and
        ''' lambda_r are assigned. lambda_pr and lambda_r change only in the final Else band of a
        ''' block, so on other paths the caller's values come back as passed. Sxx, Syy and L are
        ''' compared with section properties, BreakPoints supplies only Thickness, and AISCReport
        ''' supplies UnitSystem, Ratio, Style and Material. The return value is whichever of the two
        ''' classes has the larger integer.
        ''' </summary>
        Public Function CSA_S16_19_IsCompact(ByRef SteelCrossSection As SteelBeamXml.SteelBeamSection,
                                        ByRef SectionFlangeClass As Integer, ByRef SectionWebClass As Integer,
                                        ByRef EtabsReport As FormulaFormatting.FractionBuilder, ByRef AISCReport As ProjectInfoHelper.ProjectInfo2,
                                        ByRef Sxx As Double,
                                        ByRef Syy As Double, ByRef L As Double,
                                        ByRef BreakPoints As SteelCodes.SteelCode,
                                        ByRef lambda_pr As Double, ByRef lambda_r As Double) As Integer

            ' Both classes start from the same resource value, so a section that is not custom and
            ' whose Type matches no block below returns that value and leaves lambda_pr and
            ' lambda_r untouched.
            SectionWebClass = BinaryResources.GetInt(1)
            SectionFlangeClass = BinaryResources.GetInt(1)
            ' These lamda_* locals, spelled without the b, are the limits each block recomputes.
            ' They are separate from the ByRef lambda_pr and lambda_r outputs, which differ by one
            ' letter.
            Dim lamda_pr, lamda_r, lamda_rf As Double
            ' BbyTanLe holds whichever ratio the current block is testing. Each block overwrites
            ' it, so no value carries over between blocks.
            Dim BbyTanLe As Double
            Dim StringSum As String
            ' Fy is copied from the section so that the unit scaling on the next line never alters
            ' SteelCrossSection itself.
            Dim Fy As Double = SteelCrossSection.Fy
            ' Scaling happens only when UnitSystem differs from the resource value, using the
            ' ratio of two MaterialTable entries. UnitSystem, shifted by a resource offset,
            ' selects the divisor entry. Vp_theo_Fy later reads the section's own Fy, not this
            ' converted copy.
            If AISCReport.UnitSystem <> BinaryResources.GetInt(3) Then Fy *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(AISCReport.UnitSystem - BinaryResources.GetInt(0)).d

            ' IsCustom admits a section here whatever its Type. A custom section whose Type also
            ' matches the third or fourth block runs both blocks, and the later one overwrites the
            ' classes. VB's Or evaluates all three operands.
            If SteelCrossSection.Type = BinaryResources.GetInt(1) Or SteelCrossSection.Type = BinaryResources.GetInt(2) Or SteelCrossSection.IsCustom Then
                StringSum = TextDecoder.Decode("", 61734)
                EtabsReport.Add_SimpleText(StringSum)
                ' c starts at one resource coefficient, and the next line swaps in another for
                ' Type GetInt(2). The ratio scales linearly with c.
                Dim c As Double = BinaryResources.GetDouble(17)
                If SteelCrossSection.Type = BinaryResources.GetInt(2) Then c = BinaryResources.GetDouble(9)
                ' If tf is zero, Double division yields Infinity (or NaN when bf is also zero)
                ' instead of throwing. Infinity exceeds every finite limit and NaN fails every
                ' comparison, so both end in the final Else band below.
                BbyTanLe = c * SteelCrossSection.bf / SteelCrossSection.tf
                ' For Type GetInt(2) the report shows fixed text in the numerator. Other types
                ' print CStr(c), so the shown coefficient follows whatever c holds.
                If SteelCrossSection.Type = BinaryResources.GetInt(2) Then
                    EtabsReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57863), TextDecoder.Decode("", 58897), TextDecoder.Decode("", 57863), TextDecoder.Decode("", 63327), TextDecoder.Decode("", 57863), CStr(Math.Round(BbyTanLe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58478))
                Else
                    EtabsReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57863), CStr(c) & TextDecoder.Decode("", 63174), TextDecoder.Decode("", 57863), TextDecoder.Decode("", 63327), TextDecoder.Decode("", 57863), CStr(Math.Round(BbyTanLe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61996))
                End If
                StringSum = TextDecoder.Decode("", 57958)
                EtabsReport.Add_SimpleText(StringSum)
                ' Each limit is a resource constant divided by √Fy, so raising Fy lowers all
                ' three. If Fy is zero or negative, the limits become infinite or NaN.
                lamda_pr = BinaryResources.GetDouble(1603) / Math.Sqrt(Fy)
                lamda_r = BinaryResources.GetDouble(1604) / Math.Sqrt(Fy)
                lamda_rf = BinaryResources.GetDouble(137) / Math.Sqrt(Fy)
                ' The Math.Round calls only shape the printed value. The band tests below compare
                ' the unrounded doubles.
                EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61091), "", TextDecoder.Decode("", 61282), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_pr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58178))
                EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60437), "", TextDecoder.Decode("", 62281), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_r, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63467))
                EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60364), "", TextDecoder.Decode("", 61985), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_rf, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58005))
                ' Four bands follow: up to lamda_pr, above lamda_pr up to lamda_r, above lamda_r
                ' up to lamda_rf, and everything else (including NaN). Each band writes its own
                ' resource class value and result text.
                If BbyTanLe <= lamda_pr Then
                    SectionWebClass = BinaryResources.GetInt(0)
                    StringSum = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60435) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57847)
                ElseIf BbyTanLe > lamda_pr And If(Not (BbyTanLe <= lamda_r), 1, 0) = BinaryResources.GetInt(1) Then
                    SectionWebClass = BinaryResources.GetInt(3)
                    ' The array size and slot indices come from resources. String.Concat joins
                    ' slots in index order, so the indices, not the order of assignment, fix the
                    ' text order. Any slot left as Nothing is joined as empty.
                    Dim parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    parts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61969)
                    parts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61232)
                    parts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 59560)
                    StringSum = String.Concat(parts)
                ElseIf BbyTanLe > lamda_r And If(Not (BbyTanLe <= lamda_rf), 1, 0) = BinaryResources.GetInt(1) Then
                    SectionWebClass = BinaryResources.GetInt(2)
                    Dim parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    parts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61969)
                    parts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60033)
                    parts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 63359)
                    StringSum = String.Concat(parts)
                Else
                    ' In the last band the caller's lambda_pr receives lamda_rf and lambda_r
                    ' receives the ratio itself. This replaces whatever the caller passed, with no
                    ' comparison.
                    SectionWebClass = BinaryResources.GetInt(15)
                    StringSum = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61969) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58027)
                    lambda_pr = lamda_rf
                    lambda_r = BbyTanLe
                End If
                ' One classification line is appended per block, after whichever band was chosen.
                EtabsReport.Add_SimpleText(StringSum)
            End If

            ' This block omits IsCustom, so custom sections of other types get only the first
            ' block's test. It recomputes every lamda_* on every path before the T/tw test, so no
            ' limit from the first block leaks in.
            If SteelCrossSection.Type = BinaryResources.GetInt(1) Or SteelCrossSection.Type = BinaryResources.GetInt(2) Then
                ' SyyRatio and Bbysxx compare the passed Syy and Sxx with the section's own
                ' moduli. Bbysxx also carries a resource factor. A zero section modulus gives
                ' Infinity or NaN, and a NaN SyyRatio fails the ≤ test and takes the default
                ' limits.
                Dim SyyRatio As Double = Syy / SteelCrossSection.Syy
                Dim Bbysxx As Double = BinaryResources.GetDouble(247) * Sxx / SteelCrossSection.Sxx
                EtabsReport.Add_FractionSimple(TextDecoder.Decode("", 61911), TextDecoder.Decode("", 60751), "", TextDecoder.Decode("", 58682), TextDecoder.Decode("", 62338), "", "", TextDecoder.Decode("", 59269), TextDecoder.Decode("", 62338), "", "", CStr(Math.Round(SyyRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60053))
                EtabsReport.Add_FractionSimple(TextDecoder.Decode("", 61911), TextDecoder.Decode("", 58262), "", TextDecoder.Decode("", 57443), TextDecoder.Decode("", 62030), "", "", TextDecoder.Decode("", 59269), TextDecoder.Decode("", 62030), "", "", CStr(Math.Round(Bbysxx, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60053))
                ' Vp_theo_Fy is A times the unconverted section Fy times AISCReport.Ratio.
                ' Multiplied by BreakPoints.Thickness, it is the denominator of every reduction
                ' factor below.
                Dim Vp_theo_Fy As Double = SteelCrossSection.A * SteelCrossSection.Fy * AISCReport.Ratio
                ' Mu is L raised to at least the resource floor, so smaller L values never reduce
                ' the limits by less than the floor would.
                Dim Mu As Double = Math.Max(L, BinaryResources.GetDouble(8))
                Dim useDefaultLimits As Boolean = False
                ' This is an exact floating-point equality of both Sxx and Syy with one constant.
                ' A tiny nonzero value misses this branch and falls to the SyyRatio test.
                If Sxx = BinaryResources.GetDouble(8) And If(Syy = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                    EtabsReport.Add_SimpleText(TextDecoder.Decode("", 58258))
                    ' Mp_Laread_Fy scales Thickness·Vp_theo_Fy by a resource factor and is the
                    ' cutoff. When Mu reaches it, the reduced formulas are skipped in favour of
                    ' the default limits.
                    Dim Mp_Laread_Fy As Double = BinaryResources.GetDouble(22) * BreakPoints.Thickness * Vp_theo_Fy
                    EtabsReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 61490), "", TextDecoder.Decode("", 62651) & GeometryHelpers.ConfigTextTwo, "", TextDecoder.Decode("", 61478), TextDecoder.Decode("", 57709), CStr(Math.Round(Mp_Laread_Fy, AISCReport.Style)), AISCReport.Material)
                    If Mu >= Mp_Laread_Fy Then
                        EtabsReport.Add_SimpleText(TextDecoder.Decode("", 62298))
                        useDefaultLimits = True
                    Else
                        EtabsReport.Add_SimpleText(TextDecoder.Decode("", 57470))
                        EtabsReport.Add_SimpleText(TextDecoder.Decode("", 57481))
                        ' Each factor is a constant minus k·Mu/(Thickness·Vp_theo_Fy), floored by
                        ' Math.Max, so it falls linearly as Mu grows until the floor holds. For
                        ' example, with Mu at half of Thickness·Vp_theo_Fy, the subtracted term is
                        ' k/2. A zero denominator makes the term infinite or NaN, and Math.Max
                        ' returns NaN if either argument is NaN.
                        Dim Smallmy As Double = Math.Max(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(1605) * Mu / (BreakPoints.Thickness * Vp_theo_Fy), BinaryResources.GetDouble(8))
                        EtabsReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60206), TextDecoder.Decode("", 60751), TextDecoder.Decode("", 60751), "", TextDecoder.Decode("", 61118), TextDecoder.Decode("", 63643), TextDecoder.Decode("", 57863), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61478), TextDecoder.Decode("", 57709), CStr(Math.Round(Smallmy, BinaryResources.GetInt(2))), "")
                        ' Each reduced limit is a constant times its factor over √Fy, so it
                        ' shrinks in step with the factor.
                        lamda_pr = BinaryResources.GetDouble(927) * Smallmy / Math.Sqrt(Fy)
                        EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62845), "", TextDecoder.Decode("", 60078), TextDecoder.Decode("", 58262), "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_r, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58493))
                        ' The second factor uses its own slope constant, so lamda_r falls at a
                        ' different rate than lamda_pr as Mu rises.
                        Dim Smallem As Double = Math.Max(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(1606) * Mu / (BreakPoints.Thickness * Vp_theo_Fy), BinaryResources.GetDouble(8))
                        EtabsReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60206), TextDecoder.Decode("", 59685), TextDecoder.Decode("", 60751), "", TextDecoder.Decode("", 61118), TextDecoder.Decode("", 61990), TextDecoder.Decode("", 57863), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61478), TextDecoder.Decode("", 57709), CStr(Math.Round(Smallem, BinaryResources.GetInt(2))), "")
                        lamda_r = BinaryResources.GetDouble(1607) * Smallem / Math.Sqrt(Fy)
                        EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62845), "", TextDecoder.Decode("", 59383), TextDecoder.Decode("", 58262), "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_r, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58493))
                        ' This path, the SyyRatio path and the default path all use the same slope
                        ' constant for lamda_rf's factor. The third limit therefore reduces
                        ' identically with Mu whichever path is taken.
                        Dim Smallem1 As Double = Math.Max(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(58) * Mu / (BreakPoints.Thickness * Vp_theo_Fy), BinaryResources.GetDouble(8))
                        EtabsReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60206), TextDecoder.Decode("", 59685), TextDecoder.Decode("", 60751), "", TextDecoder.Decode("", 61118), TextDecoder.Decode("", 60937), TextDecoder.Decode("", 57863), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61478), TextDecoder.Decode("", 57709), CStr(Math.Round(Smallem1, BinaryResources.GetInt(2))), "")
                        lamda_rf = BinaryResources.GetDouble(1608) * Smallem1 / Math.Sqrt(Fy)
                        EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58689), "", TextDecoder.Decode("", 63307), TextDecoder.Decode("", 59685), "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_rf, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62296))
                    End If
                ElseIf SyyRatio <= Bbysxx Then
                    EtabsReport.Add_SimpleText(TextDecoder.Decode("", 60194))
                    Dim Smallmy2 As Double = Math.Max(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(187) * Mu / (BreakPoints.Thickness * Vp_theo_Fy), BinaryResources.GetDouble(8))
                    EtabsReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60206), TextDecoder.Decode("", 60751), TextDecoder.Decode("", 60751), "", TextDecoder.Decode("", 61118), TextDecoder.Decode("", 58353), TextDecoder.Decode("", 57863), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61478), TextDecoder.Decode("", 57709), CStr(Math.Round(Smallmy2, BinaryResources.GetInt(2))), "")
                    lamda_pr = BinaryResources.GetDouble(927) * Smallmy2 / Math.Sqrt(Fy)
                    EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62845), "", TextDecoder.Decode("", 60078), TextDecoder.Decode("", 58262), "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_r, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58493))
                    Dim Smallem2 As Double = Math.Max(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(1609) * Mu / (BreakPoints.Thickness * Vp_theo_Fy), BinaryResources.GetDouble(8))
                    EtabsReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60206), TextDecoder.Decode("", 59685), TextDecoder.Decode("", 60751), "", TextDecoder.Decode("", 61118), TextDecoder.Decode("", 62988), TextDecoder.Decode("", 57863), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61478), TextDecoder.Decode("", 57709), CStr(Math.Round(Smallem2, BinaryResources.GetInt(2))), "")
                    lamda_r = BinaryResources.GetDouble(1607) * Smallem2 / Math.Sqrt(Fy)
                    EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62845), "", TextDecoder.Decode("", 59383), TextDecoder.Decode("", 58262), "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_r, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58493))
                    Dim Smallem3 As Double = Math.Max(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(58) * Mu / (BreakPoints.Thickness * Vp_theo_Fy), BinaryResources.GetDouble(8))
                    EtabsReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60206), TextDecoder.Decode("", 59685), TextDecoder.Decode("", 60751), "", TextDecoder.Decode("", 61118), TextDecoder.Decode("", 60937), TextDecoder.Decode("", 57863), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61478), TextDecoder.Decode("", 57709), CStr(Math.Round(Smallem3, BinaryResources.GetInt(2))), "")
                    lamda_rf = BinaryResources.GetDouble(1608) * Smallem3 / Math.Sqrt(Fy)
                    EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58689), "", TextDecoder.Decode("", 63307), TextDecoder.Decode("", 59685), "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_rf, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62296))
                Else
                    ' When SyyRatio exceeds Bbysxx, the reductions for lamda_pr and lamda_r are
                    ' skipped and the default limits are used instead.
                    useDefaultLimits = True
                End If
                If useDefaultLimits Then
                    EtabsReport.Add_SimpleText(TextDecoder.Decode("", 57481))
                    ' lamda_pr and lamda_r come from the same constant here, so the second band is
                    ' empty. A ratio just above lamda_pr is tested directly against lamda_rf.
                    lamda_pr = BinaryResources.GetDouble(1610) / Math.Sqrt(Fy)
                    lamda_r = BinaryResources.GetDouble(1610) / Math.Sqrt(Fy)
                    EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61293), "", TextDecoder.Decode("", 60194), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_pr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61252))
                    EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62845), "", TextDecoder.Decode("", 60194), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_r, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58493))
                    ' Under the defaults, only lamda_rf still reduces with Mu through the shared
                    ' slope constant.
                    Dim Smallem4 As Double = Math.Max(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(58) * Mu / (BreakPoints.Thickness * Vp_theo_Fy), BinaryResources.GetDouble(8))
                    EtabsReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60206), TextDecoder.Decode("", 60751), TextDecoder.Decode("", 60751), "", TextDecoder.Decode("", 61118), TextDecoder.Decode("", 60937), TextDecoder.Decode("", 57863), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61478), TextDecoder.Decode("", 57709), CStr(Math.Round(Smallem4, BinaryResources.GetInt(2))), "")
                    lamda_rf = BinaryResources.GetDouble(1608) * Smallem4 / Math.Sqrt(Fy)
                    EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58689), "", TextDecoder.Decode("", 63307), TextDecoder.Decode("", 60751), "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_rf, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62296))
                End If
                ' T/tw is classified against the limits chosen above, and in this block the result
                ' is stored in SectionFlangeClass. SectionWebClass keeps the first block's result,
                ' or its starting value.
                BbyTanLe = SteelCrossSection.T / SteelCrossSection.tw
                EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 63641), "", TextDecoder.Decode("", 60921), "", "", "", TextDecoder.Decode("", 63327), TextDecoder.Decode("", 63641), "", "", CStr(Math.Round(BbyTanLe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59145))
                If BbyTanLe <= lamda_pr Then
                    SectionFlangeClass = BinaryResources.GetInt(0)
                    StringSum = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60435) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60551)
                ElseIf BbyTanLe > lamda_pr And If(Not (BbyTanLe <= lamda_r), 1, 0) = BinaryResources.GetInt(1) Then
                    SectionFlangeClass = BinaryResources.GetInt(3)
                    Dim parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    parts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61969)
                    parts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60465)
                    parts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 61327)
                    StringSum = String.Concat(parts)
                ElseIf BbyTanLe > lamda_r And If(Not (BbyTanLe <= lamda_rf), 1, 0) = BinaryResources.GetInt(1) Then
                    SectionFlangeClass = BinaryResources.GetInt(2)
                    Dim parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    parts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61969)
                    parts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63231)
                    parts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 58178)
                    StringSum = String.Concat(parts)
                Else
                    ' In the last band the outputs change only when the incoming lambda_pr is
                    ' below the resource constant, or when this pair's quotient lamda_rf/ratio
                    ' beats lambda_pr/lambda_r. For example, incoming 10 and 20 (0.5) against
                    ' lamda_rf 12 and ratio 18 (0.667) gives lambda_r 18 and lambda_pr
                    ' max(10,12)=12.
                    SectionFlangeClass = BinaryResources.GetInt(15)
                    StringSum = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61969) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59610)
                    If lambda_pr < BinaryResources.GetDouble(8) Then
                        lambda_r = BbyTanLe
                        lambda_pr = Math.Max(lambda_pr, lamda_rf)
                    ElseIf lamda_rf / BbyTanLe > lambda_pr / lambda_r Then
                        lambda_r = BbyTanLe
                        lambda_pr = Math.Max(lambda_pr, lamda_rf)
                    End If
                End If
            End If

            ' This block handles Type GetInt(0) or GetInt(20). A custom section of either type
            ' arrives here after the first block and overwrites both classes.
            If SteelCrossSection.Type = BinaryResources.GetInt(0) Or SteelCrossSection.Type = BinaryResources.GetInt(20) Then
                StringSum = TextDecoder.Decode("", 58373)
                EtabsReport.Add_SimpleText(StringSum)
                EtabsReport.Add_SimpleText(StringSum)
                ' A zero tP gives Infinity or NaN, which lands in the final Else band.
                BbyTanLe = SteelCrossSection.D / SteelCrossSection.tP
                EtabsReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60277), TextDecoder.Decode("", 58897), TextDecoder.Decode("", 57863), TextDecoder.Decode("", 63327), TextDecoder.Decode("", 62641), CStr(Math.Round(BbyTanLe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61258))
                ' These limits divide by Fy itself, not √Fy. Doubling Fy halves them, whereas the
                ' other blocks' limits drop by about 1.41.
                lamda_pr = BinaryResources.GetDouble(1611) / Fy
                lamda_r = BinaryResources.GetDouble(1612) / Fy
                lamda_rf = BinaryResources.GetDouble(1613) / Fy
                EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61094), "", TextDecoder.Decode("", 57602), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), "", "", CStr(Math.Round(lamda_pr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58178))
                EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60988), "", TextDecoder.Decode("", 59896), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), "", "", CStr(Math.Round(lamda_r, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63467))
                EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60728), "", TextDecoder.Decode("", 63119), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), "", "", CStr(Math.Round(lamda_rf, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58005))
                If BbyTanLe <= lamda_pr Then
                    SectionWebClass = BinaryResources.GetInt(0)
                    StringSum = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60435) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61502)
                ElseIf BbyTanLe > lamda_pr And If(Not (BbyTanLe <= lamda_r), 1, 0) = BinaryResources.GetInt(1) Then
                    SectionWebClass = BinaryResources.GetInt(3)
                    Dim parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    parts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61969)
                    parts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62657)
                    parts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 63090)
                    StringSum = String.Concat(parts)
                ElseIf BbyTanLe > lamda_r And If(Not (BbyTanLe <= lamda_rf), 1, 0) = BinaryResources.GetInt(1) Then
                    SectionWebClass = BinaryResources.GetInt(2)
                    Dim parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    parts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61969)
                    parts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63326)
                    parts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 58957)
                    StringSum = String.Concat(parts)
                Else
                    ' As in the first block, the last band overwrites the caller's lambda_pr and
                    ' lambda_r directly, with no quotient comparison.
                    SectionWebClass = BinaryResources.GetInt(15)
                    StringSum = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61969) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62581)
                    lambda_pr = lamda_rf
                    lambda_r = BbyTanLe
                End If
                EtabsReport.Add_SimpleText(StringSum)
                ' The flange class is copied from the web class, so for these types both classes,
                ' and the return value, are the same.
                SectionFlangeClass = SectionWebClass
            End If

            ' This block runs only for Type GetInt(3) and computes the bf/tf ratio with no c
            ' coefficient.
            If SteelCrossSection.Type = BinaryResources.GetInt(3) Then
                StringSum = TextDecoder.Decode("", 63259)
                EtabsReport.Add_SimpleText(StringSum)
                EtabsReport.Add_SimpleText(StringSum)
                BbyTanLe = SteelCrossSection.bf / SteelCrossSection.tf
                EtabsReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57863), TextDecoder.Decode("", 58897), TextDecoder.Decode("", 57863), TextDecoder.Decode("", 63327), TextDecoder.Decode("", 57863), CStr(Math.Round(BbyTanLe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58478))
                ' lamda_pr and lamda_r share one constant, so the second band is empty. lamda_rf
                ' uses its own constant and has no Mu reduction.
                lamda_pr = BinaryResources.GetDouble(1610) / Math.Sqrt(Fy)
                lamda_r = BinaryResources.GetDouble(1610) / Math.Sqrt(Fy)
                lamda_rf = BinaryResources.GetDouble(1614) / Math.Sqrt(Fy)
                EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 61091), "", TextDecoder.Decode("", 60194), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_pr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58178))
                EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60437), "", TextDecoder.Decode("", 60194), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_r, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63467))
                EtabsReport.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60364), "", TextDecoder.Decode("", 60561), "", "", "", TextDecoder.Decode("", 57863), TextDecoder.Decode("", 62436), TextDecoder.Decode("", 60824), "", CStr(Math.Round(lamda_rf, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58005))
                If BbyTanLe <= lamda_pr Then
                    SectionWebClass = BinaryResources.GetInt(0)
                    StringSum = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60435) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57847)
                ElseIf BbyTanLe > lamda_pr And If(Not (BbyTanLe <= lamda_r), 1, 0) = BinaryResources.GetInt(1) Then
                    SectionWebClass = BinaryResources.GetInt(3)
                    Dim parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    parts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61969)
                    parts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61232)
                    parts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 59560)
                    StringSum = String.Concat(parts)
                ElseIf BbyTanLe > lamda_r And If(Not (BbyTanLe <= lamda_rf), 1, 0) = BinaryResources.GetInt(1) Then
                    SectionWebClass = BinaryResources.GetInt(2)
                    Dim parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    parts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61969)
                    parts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60033)
                    parts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 63359)
                    StringSum = String.Concat(parts)
                Else
                    ' In the last band the outputs are set from this ratio before the flange test
                    ' below repeats it.
                    SectionWebClass = BinaryResources.GetInt(15)
                    StringSum = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61969) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58027)
                    lambda_pr = lamda_rf
                    lambda_r = BbyTanLe
                End If
                EtabsReport.Add_SimpleText(StringSum)
                StringSum = TextDecoder.Decode("", 60238)
                EtabsReport.Add_SimpleText(StringSum)
                EtabsReport.Add_SimpleText(StringSum)
                ' The ratio and limits are the same as in the web test, so this test always lands
                ' in the same band and SectionFlangeClass ends equal to SectionWebClass.
                BbyTanLe = SteelCrossSection.bf / SteelCrossSection.tf
                EtabsReport.Add_TwoParameterFraction(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57863), TextDecoder.Decode("", 58897), TextDecoder.Decode("", 57863), TextDecoder.Decode("", 63327), TextDecoder.Decode("", 57863), CStr(Math.Round(BbyTanLe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58478))
                If BbyTanLe <= lamda_pr Then
                    SectionFlangeClass = BinaryResources.GetInt(0)
                    StringSum = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60435) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61301)
                ElseIf BbyTanLe > lamda_pr And If(Not (BbyTanLe <= lamda_r), 1, 0) = BinaryResources.GetInt(1) Then
                    SectionFlangeClass = BinaryResources.GetInt(3)
                    Dim parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    parts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61969)
                    parts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61232)
                    parts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 57525)
                    StringSum = String.Concat(parts)
                ElseIf BbyTanLe > lamda_r And If(Not (BbyTanLe <= lamda_rf), 1, 0) = BinaryResources.GetInt(1) Then
                    SectionFlangeClass = BinaryResources.GetInt(2)
                    Dim parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
                    parts(BinaryResources.GetInt(1)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61969)
                    parts(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60033)
                    parts(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextOne
                    parts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 63359)
                    StringSum = String.Concat(parts)
                Else
                    ' After the web test's last band, lambda_pr already equals lamda_rf and
                    ' lambda_r equals this ratio. Both branches below therefore leave the outputs
                    ' exactly as the web test set them.
                    SectionFlangeClass = BinaryResources.GetInt(15)
                    StringSum = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61969) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62901)
                    If lambda_pr < BinaryResources.GetDouble(8) Then
                        lambda_r = BbyTanLe
                        lambda_pr = Math.Max(lambda_pr, lamda_rf)
                    ElseIf lamda_rf / BbyTanLe > lambda_pr / lambda_r Then
                        lambda_r = BbyTanLe
                        lambda_pr = Math.Max(lambda_pr, lamda_rf)
                    End If
                End If
                ' The second result line uses the flange text resources, even though its class
                ' matches the web class.
                EtabsReport.Add_SimpleText(StringSum)
            End If

            ' The class with the larger integer governs. Since every class value comes from
            ' resources, the ordering depends on those stored values, not on the order of the
            ' blocks.
            Return Math.Max(SectionFlangeClass, SectionWebClass)
        End Function

    End Class
End Module
