Partial Module SteelDesignChecks

    Partial Public Class BeamChecker
        ''' <summary>
        ''' Computes a buckling strength from slenderness, elastic modulus and design strength, and
        ''' writes each intermediate step to builder as it goes. The return value is the unrounded
        ''' bendingStrength; builder only receives report lines. The ByRef arguments are read but
        ''' never reassigned. isWelded selects between a piecewise rule for perryFactor and a single
        ''' linear rule with a lower bound.
        ''' </summary>
        Public Function HK_pbuckingStress8_1(ByRef slenderness As Double, ByRef elasticModulus As Double, ByRef designStrength As Double, ByRef project As ProjectInfoHelper.ProjectInfo2, ByVal isWelded As Boolean, ByRef builder As FormulaFormatting.FractionBuilder) As Double
            ' limitSlenderness is the resource at index 22 times √((resource 10)^(resource 11) × E
            ' / designStrength), so it rises with stiffness and falls with strength. Every
            ' perryFactor branch below compares slenderness with it or with a multiple of it.
            Dim limitSlenderness As Double = BinaryResources.GetDouble(22) * Math.Sqrt(BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11) * elasticModulus / designStrength)
            With builder
                .Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58768), TextDecoder.Decode("", 60340) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 57771), Math.Round(limitSlenderness, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60355))
                ' eulerStress has the same (resource 10)^(resource 11) × E numerator as
                ' limitSlenderness but divides by slenderness^(resource 11). A zero slenderness is
                ' a Double division by zero, which gives Infinity rather than an exception.
                Dim eulerStress As Double = BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11) * elasticModulus / slenderness ^ BinaryResources.GetDouble(11)
                .Add_FractionTwoByOneExtended(TextDecoder.Decode("", 58577), TextDecoder.Decode("", 61861), GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 63332), TextDecoder.Decode("", 61861), "", "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58382), TextDecoder.Decode("", 63332), Math.Round(eulerStress, project.Style + BinaryResources.GetInt(0)), project.Solvent, Math.Round(BinaryResources.GetDouble(10), BinaryResources.GetInt(15)), BinaryResources.GetDouble(11), BinaryResources.GetDouble(9), Math.Round(elasticModulus, project.Style), TextDecoder.Decode("", 63332), Math.Round(slenderness, BinaryResources.GetInt(2)))
                ' Read once and shared by every perryFactor formula in both the welded and
                ' non-welded paths.
                Dim robertsonConstant As Double = BinaryResources.GetDouble(94)
                .Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58382), TextDecoder.Decode("", 61774), TextDecoder.Decode("", 62772))
                Dim perryFactor As Double
                ' The welded path splits slenderness into ranges bounded by limitSlenderness,
                ' resource 11 × limitSlenderness and resource 43 × limitSlenderness. The ranges
                ' are tested in that order and the first match wins. If none matches, for example
                ' when slenderness is NaN and every comparison is False, perryFactor keeps the
                ' Double default of zero.
                If isWelded Then
                    .Add_SimpleText(TextDecoder.Decode("", 58494))
                    If slenderness <= limitSlenderness Then
                        perryFactor = BinaryResources.GetDouble(8)
                        .Add_SimpleText(TextDecoder.Decode("", 62547))
                        .Add_SimpleEqual(TextDecoder.Decode("", 63571), TextDecoder.Decode("", 58382), TextDecoder.Decode("", 58768), TextDecoder.Decode("", 62845))
                    ElseIf slenderness > limitSlenderness And If(Not slenderness <= BinaryResources.GetDouble(11) * limitSlenderness, 1, 0) = BinaryResources.GetInt(1) Then
                        .Add_SimpleText(TextDecoder.Decode("", 58788))
                        ' The factor grows linearly with the excess of slenderness over
                        ' limitSlenderness, scaled by resource 11 × robertsonConstant / resource
                        ' 86.
                        perryFactor = BinaryResources.GetDouble(11) * robertsonConstant * (slenderness - limitSlenderness) / BinaryResources.GetDouble(86)
                        .Add_ThreeParameterMerge(TextDecoder.Decode("", 63571), TextDecoder.Decode("", 58382), TextDecoder.Decode("", 61916) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58382), "", "", TextDecoder.Decode("", 59567), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58382), "", TextDecoder.Decode("", 58300), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58768), "", TextDecoder.Decode("", 62063), Math.Round(perryFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63288))
                    ElseIf slenderness > BinaryResources.GetDouble(11) * limitSlenderness And If(Not slenderness <= BinaryResources.GetDouble(43) * limitSlenderness, 1, 0) = BinaryResources.GetInt(1) Then
                        .Add_SimpleText(TextDecoder.Decode("", 61524))
                        ' In this middle range perryFactor does not depend on slenderness. It is
                        ' fixed at resource 11 × robertsonConstant × limitSlenderness / resource
                        ' 86.
                        perryFactor = BinaryResources.GetDouble(11) * robertsonConstant * limitSlenderness / BinaryResources.GetDouble(86)
                        .Add_TwoParameterMultiply(TextDecoder.Decode("", 63571), TextDecoder.Decode("", 58382), TextDecoder.Decode("", 61916) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58382), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58768), Math.Round(perryFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59958))
                    ElseIf slenderness > BinaryResources.GetDouble(43) * limitSlenderness Then
                        .Add_SimpleText(TextDecoder.Decode("", 59941))
                        ' Beyond resource 43 × limitSlenderness the factor grows with the excess
                        ' again, but using robertsonConstant alone rather than multiplied by
                        ' resource 11.
                        perryFactor = robertsonConstant * (slenderness - limitSlenderness) / BinaryResources.GetDouble(86)
                        .Add_ThreeParameterMerge(TextDecoder.Decode("", 63571), TextDecoder.Decode("", 58382), TextDecoder.Decode("", 58827) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58382), "", "", TextDecoder.Decode("", 59567), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58382), "", TextDecoder.Decode("", 58300), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58768), "", TextDecoder.Decode("", 62063), Math.Round(perryFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62449))
                    End If
                Else
                    .Add_SimpleText(TextDecoder.Decode("", 63404))
                    ' The non-welded path uses one linear formula for every slenderness. Below
                    ' limitSlenderness the excess is negative, so the raw factor can be negative
                    ' until the next step bounds it.
                    perryFactor = robertsonConstant * (slenderness - limitSlenderness) / BinaryResources.GetDouble(86)
                    .Add_ThreeParameterMerge(TextDecoder.Decode("", 63571), TextDecoder.Decode("", 58382), TextDecoder.Decode("", 58827) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58382), "", "", TextDecoder.Decode("", 59567), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58382), "", TextDecoder.Decode("", 58300), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58768), "", TextDecoder.Decode("", 62063), Math.Round(perryFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62449))
                    ' The lower bound is applied only in the non-welded path, and only after the
                    ' raw value has been reported. The report therefore shows both the raw and the
                    ' bounded factor.
                    perryFactor = Math.Max(perryFactor, BinaryResources.GetDouble(8))
                    .Add_TwoParameterMaxComma(TextDecoder.Decode("", 63571), TextDecoder.Decode("", 58382), TextDecoder.Decode("", 63571), TextDecoder.Decode("", 58382), TextDecoder.Decode("", 58768), "", Math.Round(perryFactor, BinaryResources.GetInt(2)), "")
                End If
                ' phi adds designStrength to (perryFactor + resource 9) × eulerStress and divides
                ' the sum by resource 11. This is the only place perryFactor reaches the result.
                Dim phi As Double = (designStrength + (perryFactor + BinaryResources.GetDouble(9)) * eulerStress) / BinaryResources.GetDouble(11)
                .Add_FractionTwoByOne(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58382), TextDecoder.Decode("", 57938), TextDecoder.Decode("", 61745), "", TextDecoder.Decode("", 60519), TextDecoder.Decode("", 61495), "", TextDecoder.Decode("", 63332), "", "", Math.Round(phi, project.Style + BinaryResources.GetInt(0)), project.Solvent & TextDecoder.Decode("", 62552))
                ' bendingStrength = eulerStress × designStrength / (phi + √(phi^(resource 11) −
                ' eulerStress × designStrength)). If the radicand is negative, Math.Sqrt returns
                ' NaN and that NaN passes into the returned value.
                Dim bendingStrength As Double = eulerStress * designStrength / (phi + Math.Sqrt(phi ^ BinaryResources.GetDouble(11) - eulerStress * designStrength))
                .Add_FractionTwoByOne(TextDecoder.Decode("", 58577), TextDecoder.Decode("", 60768), TextDecoder.Decode("", 58577), TextDecoder.Decode("", 61495), "", TextDecoder.Decode("", 57938), TextDecoder.Decode("", 61745), "", GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60377) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62959), "", "", Math.Round(bendingStrength, project.Style + BinaryResources.GetInt(0)), project.Solvent & TextDecoder.Decode("", 63383))
                Return bendingStrength
            End With
        End Function

        ''' <summary>
        ''' Builds an equivalent slenderness as the product bucklingParameter × slendernessFactor ×
        ''' slenderness × √betaW, and reports each factor to builder. section.Type decides how
        ''' bucklingParameter and torsionalIndex are derived, and sectionClass decides betaW.
        ''' effectiveModulus is read only for ClassThree.
        ''' </summary>
        Public Function HK_Lamda_Lt(ByRef section As SteelBeamXml.SteelBeamSection, ByRef effectiveLength As Double, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef sectionClass As Integer, ByRef effectiveModulus As Double, ByRef builder As FormulaFormatting.FractionBuilder) As Double
            ' slenderness is effectiveLength × project.Scale / section.rY, so Scale must bring the
            ' length into rY's unit. The other three locals start at the Double default of zero.
            Dim bucklingParameter, torsionalIndex, betaW, slendernessFactor As Double, slenderness As Double = effectiveLength * project.Scale / section.rY
            With builder
                .Add_FractionSimple(GeometryHelpers.ConfigTextOne, "", "", TextDecoder.Decode("", 59896), TextDecoder.Decode("", 61127), "", "", TextDecoder.Decode("", 59203), TextDecoder.Decode("", 61069), "", "", Math.Round(slenderness, BinaryResources.GetInt(2)), "")
                ' stiffnessRatio is resource 9 minus Iyy/Ixx and feeds both bucklingParameter
                ' formulas.
                Dim stiffnessRatio As Double = BinaryResources.GetDouble(9) - section.Iyy / section.Ixx
                .Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextNine, "", TextDecoder.Decode("", 60417), "", TextDecoder.Decode("", 57677), TextDecoder.Decode("", 59979), TextDecoder.Decode("", 58108), TextDecoder.Decode("", 59979), TextDecoder.Decode("", 58270), Math.Round(stiffnessRatio, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59528))
                ' Only Type 0 and the resource integer at index 2 are handled. For any other type
                ' both bucklingParameter and torsionalIndex stay zero, and the later division by
                ' torsionalIndex is a Double division by zero.
                Select Case section.Type
                    Case 0
                        .Add_SimpleText(TextDecoder.Decode("", 62766))
                        ' flangeCentres is D minus one flange thickness; for example, D 400 and tf
                        ' 20 give 380. Type 0 uses it in both bucklingParameter and
                        ' torsionalIndex.
                        Dim flangeCentres As Double = section.D - section.tf
                        .Add_TwoParameterSubtract(TextDecoder.Decode("", 63495), TextDecoder.Decode("", 58212), TextDecoder.Decode("", 62738), "", TextDecoder.Decode("", 61127), TextDecoder.Decode("", 57672), Math.Round(flangeCentres, project.Alignment), project.Finish)
                        ' This branch uses resource 15 where the other branch uses Iyy, and
                        ' flangeCentres² where the other uses Cw. The whole bracket is raised to
                        ' resource 1.
                        bucklingParameter = (BinaryResources.GetDouble(15) * section.Zxx ^ BinaryResources.GetDouble(11) * stiffnessRatio / (section.A ^ BinaryResources.GetDouble(11) * flangeCentres ^ BinaryResources.GetDouble(11))) ^ BinaryResources.GetDouble(1)
                        .Add_FractionTwoByTwo(TextDecoder.Decode("", 61085), "", TextDecoder.Decode("", 63024), TextDecoder.Decode("", 58270), TextDecoder.Decode("", 57577), GeometryHelpers.ConfigTextNine, "", "", TextDecoder.Decode("", 62445), "", TextDecoder.Decode("", 57577), TextDecoder.Decode("", 63495), TextDecoder.Decode("", 58212), TextDecoder.Decode("", 57577), Math.Round(bucklingParameter, BinaryResources.GetInt(15)), TextDecoder.Decode("", 63494), "", "", TextDecoder.Decode("", 62253))
                        ' torsionalIndex scales with flangeCentres × √(A/J), so a zero J gives
                        ' Infinity rather than an exception.
                        torsionalIndex = BinaryResources.GetDouble(1598) * flangeCentres * Math.Sqrt(section.A / section.J)
                        .Add_TwoParameterMultiply(TextDecoder.Decode("", 59841), "", TextDecoder.Decode("", 62676), TextDecoder.Decode("", 58212), TextDecoder.Decode("", 60164), "", Math.Round(torsionalIndex, BinaryResources.GetInt(15)), TextDecoder.Decode("", 60919))
                    Case BinaryResources.GetInt(2)
                        .Add_SimpleText(TextDecoder.Decode("", 59104))
                        ' This branch uses Iyy and the warping constant Cw instead of
                        ' flangeCentres. Its torsionalIndex below uses √(A·Cw/(J·Iyy)).
                        bucklingParameter = (section.Iyy * section.Zxx ^ BinaryResources.GetDouble(11) * stiffnessRatio / (section.A ^ BinaryResources.GetDouble(11) * section.Cw)) ^ BinaryResources.GetDouble(1)
                        .Add_FractionTwoByTwo(TextDecoder.Decode("", 61085), "", TextDecoder.Decode("", 60873), TextDecoder.Decode("", 58270), TextDecoder.Decode("", 57577), GeometryHelpers.ConfigTextNine, "", "", TextDecoder.Decode("", 62445), "", TextDecoder.Decode("", 57577), TextDecoder.Decode("", 60151), "", TextDecoder.Decode("", 60281), Math.Round(bucklingParameter, BinaryResources.GetInt(15)), TextDecoder.Decode("", 62741), "", "", TextDecoder.Decode("", 62253))
                        torsionalIndex = BinaryResources.GetDouble(1599) * Math.Sqrt(section.A * section.Cw / (section.J * section.Iyy))
                        .Add_TwoParameterMultiply(TextDecoder.Decode("", 59841), "", TextDecoder.Decode("", 62097), TextDecoder.Decode("", 58212), TextDecoder.Decode("", 58122), "", Math.Round(torsionalIndex, BinaryResources.GetInt(15)), TextDecoder.Decode("", 63731))
                End Select
                ' Any sectionClass outside the listed cases leaves betaW at zero, which makes the
                ' √betaW factor zero.
                Select Case sectionClass
                    Case 0, ClassOne
                        betaW = BinaryResources.GetDouble(9)
                        .Add_SimpleEqual(GeometryHelpers.CaptionText, TextDecoder.Decode("", 60281), TextDecoder.Decode("", 60417), TextDecoder.Decode("", 61826))
                    Case ClassTwo
                        ' For example, Sxx 1200 and Zxx 1000 give betaW 1.2.
                        betaW = section.Sxx / section.Zxx
                        .Add_TwoParameterFraction(GeometryHelpers.CaptionText, TextDecoder.Decode("", 60281), TextDecoder.Decode("", 57504), TextDecoder.Decode("", 57937), TextDecoder.Decode("", 57504), TextDecoder.Decode("", 60128), Math.Round(betaW, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60259))
                    Case ClassThree
                        betaW = effectiveModulus / section.Zxx
                        .Add_TwoParameterFraction(GeometryHelpers.CaptionText, TextDecoder.Decode("", 60281), TextDecoder.Decode("", 57504), TextDecoder.Decode("", 58123), TextDecoder.Decode("", 57504), TextDecoder.Decode("", 60128), Math.Round(betaW, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60209))
                End Select
                ' slendernessFactor = resource 9 / (resource 9 + resource 69 × (slenderness /
                ' torsionalIndex)^(resource 11))^(resource 1). It depends on slenderness only
                ' through its ratio to torsionalIndex.
                slendernessFactor = BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(69) * (slenderness / torsionalIndex) ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(1)
                .Add_TwoParameterFraction(TextDecoder.Decode("", 60376), "", TextDecoder.Decode("", 60417), "", TextDecoder.Decode("", 62377) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58349), "", Math.Round(slendernessFactor, BinaryResources.GetInt(15)), TextDecoder.Decode("", 62456))
                ' Only the reported copy is rounded; the returned value keeps full precision.
                Dim equivalentSlenderness As Double = bucklingParameter * slendernessFactor * slenderness * Math.Sqrt(betaW)
                .Add_ThreeParameterMerge(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60777), TextDecoder.Decode("", 60573), "", "", "", "", GeometryHelpers.ConfigTextOne, "", "", "", GeometryHelpers.CaptionText, TextDecoder.Decode("", 60281), TextDecoder.Decode("", 59742), "", Math.Round(equivalentSlenderness, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60043))
                Return equivalentSlenderness
            End With
        End Function

        ''' <summary>
        ''' Returns a shear buckling resistance: a reduced shear stress times the area tw × (D −
        ''' resource 11 × tf). Unlike the two methods above, it writes nothing to a report. From
        ''' checkData it reads only Lb.
        ''' </summary>
        Public Function HK_ShearBucklingWebStrength(ByRef section As SteelBeamXml.SteelBeamSection, ByRef designStrength As Double, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef checkData As SteelBeamXml.BeamCheckData) As Double
            ' shearStrength is a resource fraction of designStrength. panelRatio is Lb, scaled by
            ' project.Scale, divided by D − resource 11 × tf, the same depth used for the area at
            ' the end.
            Dim shearStrength As Double = BinaryResources.GetDouble(111) * designStrength, panelRatio As Double = checkData.Lb * project.Scale / (section.D - BinaryResources.GetDouble(11) * section.tf), criticalShear As Double
            ' The two branches split at panelRatio = resource 9 and swap which term carries
            ' resource 234 and which carries resource 9 beside 1/panelRatio^(resource 11). Both
            ' multiply by (resource 86 / (D/tw))^(resource 11), so criticalShear falls as D/tw
            ' rises.
            If panelRatio <= BinaryResources.GetDouble(9) Then
                criticalShear = (BinaryResources.GetDouble(234) + BinaryResources.GetDouble(9) / panelRatio ^ BinaryResources.GetDouble(11)) * (BinaryResources.GetDouble(86) / (section.D / section.tw)) ^ BinaryResources.GetDouble(11)
            Else
                criticalShear = (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(234) / panelRatio ^ BinaryResources.GetDouble(11)) * (BinaryResources.GetDouble(86) / (section.D / section.tw)) ^ BinaryResources.GetDouble(11)
            End If
            ' For every UnitSystem except the resource integer at index 3, criticalShear is
            ' rescaled by the ratio of the d fields of two MaterialTable entries. The entries are
            ' at index resource 0 and at UnitSystem − resource 0, so UnitSystem must keep that
            ' index inside the table.
            If Not project.UnitSystem = BinaryResources.GetInt(3) Then criticalShear *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).d
            ' webSlenderness = √(shearStrength / criticalShear); a higher design strength or a
            ' lower critical stress both raise it.
            Dim bucklingStrength, webSlenderness As Double : webSlenderness = Math.Sqrt(shearStrength / criticalShear)
            If section.IsWelded Then
                ' Welded sections use three ranges bounded by resources 155 and 50. The middle
                ' test is strict, so a value exactly equal to resource 50 takes the last branch.
                If webSlenderness <= BinaryResources.GetDouble(155) Then
                    bucklingStrength = shearStrength
                ElseIf webSlenderness > BinaryResources.GetDouble(155) And webSlenderness < BinaryResources.GetDouble(50) Then
                    ' In the middle range the stress is reduced linearly: (resource 1600 −
                    ' resource 1601 × webSlenderness) × shearStrength / resource 690.
                    bucklingStrength = (BinaryResources.GetDouble(1600) - BinaryResources.GetDouble(1601) * webSlenderness) * shearStrength / BinaryResources.GetDouble(690)
                Else
                    bucklingStrength = BinaryResources.GetDouble(247) * shearStrength / webSlenderness
                End If
            Else
                ' Resource 247 is both this threshold and the coefficient in the reduced branch,
                ' so the two pieces meet. At webSlenderness equal to that value, value ×
                ' shearStrength / value is exactly shearStrength.
                If webSlenderness <= BinaryResources.GetDouble(247) Then
                    bucklingStrength = shearStrength
                Else
                    bucklingStrength = BinaryResources.GetDouble(247) * shearStrength / webSlenderness
                End If
            End If
            Return bucklingStrength * section.tw * (section.D - BinaryResources.GetDouble(11) * section.tf)
        End Function

    End Class
End Module
