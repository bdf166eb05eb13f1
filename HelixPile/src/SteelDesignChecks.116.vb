Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

#Region "Composite Filled Tube (HSS)"
        'AISC composite filled tube
        Public Function AISC_360_Mnuxx_CompositeFilled(ByRef sec As SteelBeamXml.SteelBeamSection, ByRef s As Integer, ByRef RoundUnit As ProjectInfoHelper.ProjectInfo2,
                                  ByRef StrReport As FormulaFormatting.FractionBuilder, ByRef FNcy As SteelCodes.SteelCode) As Double
            ' The selector s picks how the strong-axis moment is built. When s is 0, the plastic
            ' moment is used as it is. When s equals BinaryResources.GetInt(0), the moment is
            ' interpolated between the plastic and elastic moments by slenderness. Any other value
            ' scales the elastic moment by Fn/Fy. Every branch then falls through to the shared
            ' scaling after End Select.
            Select Case s
                Case 0
                    ' Assigning to the function name sets the return value without leaving the
                    ' function, so the report line and the FNcy.Width scaling below still run.
                    AISC_360_Mnuxx_CompositeFilled = sec.PlasticMomentX

                    ' The report shows the value rounded to RoundUnit.Flags digits, while the
                    ' value carried forward stays unrounded.
                    StrReport.Add_SimpleEqual(TextDecoder.Decode("", 58214), TextDecoder.Decode("", 62259), TextDecoder.Decode("", 58127) & CStr(Math.Round(AISC_360_Mnuxx_CompositeFilled, RoundUnit.Flags)), RoundUnit.Packaging & TextDecoder.Decode("", 61692))
                Case BinaryResources.GetInt(0)
                    StrReport.Add_SimpleText("To-do")
                    ' The three slenderness calls share the flag BinaryResources.GetInt(1) <> 0,
                    ' so λ, λp and λr describe the same element. Each call writes its own lines to
                    ' StrReport, so the report follows the call order.
                    Dim lamdaF = AISC_360_22_LamdaComposite(sec, BinaryResources.GetInt(1) <> 0, StrReport)
                    Dim LamdaP = AISC_360_22_Composite_LamdaP_Bending(sec, BinaryResources.GetInt(1) <> 0, StrReport)
                    Dim LamdaR = AISC_360_22_Composite_LamdaR_Bending(sec, BinaryResources.GetInt(1) <> 0, StrReport)
                    ' Mp1 is the linear position of λ between λp and λr. For example, λ=40, λp=30
                    ' and λr=50 give 0.5; λ equal to λp gives 0 and λ equal to λr gives 1. If λr
                    ' equals λp, the Double division gives Infinity or NaN rather than raising an
                    ' exception.
                    Dim Mp1 As Double = (lamdaF - LamdaP) / (LamdaR - LamdaP)
                    ' Mp1 appears in the report rounded to BinaryResources.GetInt(2) digits; the
                    ' calculation uses the full value.
                    StrReport.Add_FractionTwoByTwo(TextDecoder.Decode("", 62829), TextDecoder.Decode("", 58202), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59706), "", TextDecoder.Decode("", 62603) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62273), "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 57843), "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62273), "", CStr(Math.Round(Mp1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62247))
                    ' The result moves linearly from PlasticMomentX at Mp1=0 down to
                    ' ElasticMomentX at Mp1=1. With Mp=100, My=80 and Mp1=0.5, it gives 100 −
                    ' 20·0.5 = 90. Mp1 is not clamped, so a λ outside [λp, λr] extrapolates beyond
                    ' either end.
                    AISC_360_Mnuxx_CompositeFilled = sec.PlasticMomentX - (sec.PlasticMomentX - sec.ElasticMomentX) * Mp1
                    StrReport.Add_ThreeParameterMerge(TextDecoder.Decode("", 58214), TextDecoder.Decode("", 62259), TextDecoder.Decode("", 58214), TextDecoder.Decode("", 58703), "", TextDecoder.Decode("", 62603), TextDecoder.Decode("", 60030), TextDecoder.Decode("", 58214), TextDecoder.Decode("", 58703), "", TextDecoder.Decode("", 62603), TextDecoder.Decode("", 58214), TextDecoder.Decode("", 60699), "", TextDecoder.Decode("", 62094), CStr(Math.Round(AISC_360_Mnuxx_CompositeFilled, RoundUnit.Flags)), RoundUnit.Packaging & TextDecoder.Decode("", 61397))
                Case Else
                    ' This uses the same slenderness flag as the interpolation branch, so both
                    ' non-zero selectors read the same element.
                    Dim lamdaF = AISC_360_22_LamdaComposite(sec, BinaryResources.GetInt(1) <> 0, StrReport)
                    ' FnComposite picks its formula by section Type and uses lamdaF only in its
                    ' non-matching-Type branch.
                    Dim Fn = AISC_360_22_FnComposite(sec, lamdaF, StrReport)
                    ' The elastic moment is scaled by Fn/Fy, limited above by
                    ' BinaryResources.GetDouble(9). For example, Fn=30 and Fy=50 give
                    ' 0.6·ElasticMomentX unless the limit is lower. A zero Fy makes the ratio
                    ' infinite for positive Fn, so the limit applies.
                    AISC_360_Mnuxx_CompositeFilled = sec.ElasticMomentX * Math.Min((Fn / sec.Fy), BinaryResources.GetDouble(9))

                    StrReport.Add_FractionTwoByOne(TextDecoder.Decode("", 58214), TextDecoder.Decode("", 62259), TextDecoder.Decode("", 58214), TextDecoder.Decode("", 60699), "", TextDecoder.Decode("", 61265), TextDecoder.Decode("", 60657), "", TextDecoder.Decode("", 61265), TextDecoder.Decode("", 59514), "", CStr(Math.Round(AISC_360_Mnuxx_CompositeFilled, RoundUnit.Flags)), RoundUnit.Packaging & TextDecoder.Decode("", 57889))
            End Select

            ' This runs after every Select branch, so each returned moment is multiplied by
            ' FNcy.Width. The final report line shows this scaled value.
            AISC_360_Mnuxx_CompositeFilled *= FNcy.Width

            StrReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 58214), TextDecoder.Decode("", 63206), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 61037), TextDecoder.Decode("", 58214), TextDecoder.Decode("", 62259), CStr(Math.Round(AISC_360_Mnuxx_CompositeFilled, RoundUnit.Flags)), TextDecoder.Decode("", 62247))

        End Function
        ''' <summary>
        ''' This mirrors the strong-axis method for the other axis. It reads PlasticMomentY and
        ''' ElasticMomentY, passes GetInt(0) instead of GetInt(1) as the slenderness flag, and
        ''' scales by FNcy.Height instead of FNcy.Width. The selector s keeps the same meaning.
        ''' </summary>
        Public Function AISC_360_Mnuyy_CompositeFilled(ByRef sec As SteelBeamXml.SteelBeamSection, ByRef s As Integer, ByRef RoundUnit As ProjectInfoHelper.ProjectInfo2,
                         ByRef StrReport As FormulaFormatting.FractionBuilder, ByRef FNcy As SteelCodes.SteelCode) As Double

            Select Case s
                Case 0
                    AISC_360_Mnuyy_CompositeFilled = sec.PlasticMomentY

                    StrReport.Add_SimpleEqual(TextDecoder.Decode("", 58206), TextDecoder.Decode("", 61947), TextDecoder.Decode("", 57496) & CStr(Math.Round(AISC_360_Mnuyy_CompositeFilled, RoundUnit.Flags)), RoundUnit.Packaging & TextDecoder.Decode("", 62236))
                Case BinaryResources.GetInt(0)
                    StrReport.Add_SimpleText("To-do")
                    Dim lamdaF = AISC_360_22_LamdaComposite(sec, BinaryResources.GetInt(0) <> 0, StrReport)
                    Dim LamdaP = AISC_360_22_Composite_LamdaP_Bending(sec, BinaryResources.GetInt(0) <> 0, StrReport)
                    Dim LamdaR = AISC_360_22_Composite_LamdaR_Bending(sec, BinaryResources.GetInt(0) <> 0, StrReport)
                    ' Here Mp1 only feeds the report line; the moment below recomputes the same
                    ' ratio inline.
                    Dim Mp1 As Double = (lamdaF - LamdaP) / (LamdaR - LamdaP)
                    StrReport.Add_FractionTwoByTwo(TextDecoder.Decode("", 60839), TextDecoder.Decode("", 58534), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59495), "", TextDecoder.Decode("", 62059) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62267), "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60481), "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62267), "", CStr(Math.Round(Mp1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57556))
                    ' This is the same linear interpolation as the x-axis, between PlasticMomentY
                    ' at λ=λp and ElasticMomentY at λ=λr, with no clamping.
                    AISC_360_Mnuyy_CompositeFilled = sec.PlasticMomentY - (sec.PlasticMomentY - sec.ElasticMomentY) * (lamdaF - LamdaP) / (LamdaR - LamdaP)
                    StrReport.Add_ThreeParameterMerge(TextDecoder.Decode("", 58206), TextDecoder.Decode("", 61947), TextDecoder.Decode("", 58206), TextDecoder.Decode("", 62482), "", TextDecoder.Decode("", 62059), TextDecoder.Decode("", 59796), TextDecoder.Decode("", 58206), TextDecoder.Decode("", 62482), "", TextDecoder.Decode("", 62059), TextDecoder.Decode("", 58206), TextDecoder.Decode("", 57423), "", TextDecoder.Decode("", 59846), CStr(Math.Round(AISC_360_Mnuyy_CompositeFilled, RoundUnit.Flags)), RoundUnit.Packaging & TextDecoder.Decode("", 57778))

                Case Else
                    ' The Case Else branch uses the same GetInt(0) flag as the interpolation
                    ' branch.
                    Dim lamdaF = AISC_360_22_LamdaComposite(sec, BinaryResources.GetInt(0) <> 0, StrReport)
                    Dim Fn = AISC_360_22_FnComposite(sec, lamdaF, StrReport)
                    ' The elastic moment is scaled by Fn/Fy with the same GetDouble(9) upper limit
                    ' as the x-axis.
                    AISC_360_Mnuyy_CompositeFilled = sec.ElasticMomentY * Math.Min((Fn / sec.Fy), BinaryResources.GetDouble(9))

                    StrReport.Add_FractionTwoByOne(TextDecoder.Decode("", 58206), TextDecoder.Decode("", 61947), TextDecoder.Decode("", 58206), TextDecoder.Decode("", 57423), "", TextDecoder.Decode("", 61167), TextDecoder.Decode("", 62194), "", TextDecoder.Decode("", 61167), TextDecoder.Decode("", 60538), "", CStr(Math.Round(AISC_360_Mnuyy_CompositeFilled, RoundUnit.Flags)), RoundUnit.Packaging & TextDecoder.Decode("", 59611))
            End Select

            ' FNcy.Height takes the place of FNcy.Width for this axis and applies to all three
            ' branches.
            AISC_360_Mnuyy_CompositeFilled *= FNcy.Height
            StrReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 58206), TextDecoder.Decode("", 57573), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 62863), TextDecoder.Decode("", 58206), TextDecoder.Decode("", 59742), CStr(Math.Round(AISC_360_Mnuyy_CompositeFilled, RoundUnit.Flags)), TextDecoder.Decode("", 57556))

        End Function


#End Region

        ''' <summary>
        ''' This computes a composite axial strength. It finds an elastic buckling load for each
        ''' axis from effective stiffness and KL, and takes the smaller one as Pe. It then forms a
        ''' baseline Pno, which IsSeismic sections replace with the lower of two slenderness-based
        ''' values. Next it branches on Pno/Pe and caps the result at the baseline Pno. It finishes
        ''' by scaling with FNcy.Thickness. The selector s is passed unchanged to Pno_FilleSection.
        ''' </summary>
        Public Function AISC_360_22_Pe_Composite(ByRef sec As SteelBeamXml.SteelBeamSection, ByRef data As SteelBeamXml.BeamCheckData, ByRef RoundUnit As ProjectInfoHelper.ProjectInfo2,
                         ByRef StrReport As FormulaFormatting.FractionBuilder, ByRef FNcy As SteelCodes.SteelCode, ByRef s As Integer) As Double
            ' Both axes pass sec.WarpingRatio as the factor. Each call adds its own coefficient
            ' and EIeff lines to the report before the buckling loads are shown.
            Dim EIx As Double = AISC_360_22_EIeffective_XX(sec, sec.WarpingRatio, RoundUnit, StrReport)
            Dim EIy As Double = AISC_360_22_EIeffective_YY(sec, sec.WarpingRatio, RoundUnit, StrReport)
            ' The effective length for each axis is the length from the check data multiplied by
            ' its K factor. No check guards against zero or negative values.
            Dim KLx As Double = data.Lx * data.Kx
            Dim KLy As Double = data.Ly * data.Ky
            ' Pex has the form c·EI/(KL)^n. Here c is GetDouble(10) raised to GetDouble(11), and n
            ' is GetDouble(11). RoundUnit.Ratio scales the stiffness and RoundUnit.Scale scales
            ' the length before the exponent is applied.
            Dim Pex As Double = Math.Pow(BinaryResources.GetDouble(10), BinaryResources.GetDouble(11)) * EIx * RoundUnit.Ratio / Math.Pow(KLx * RoundUnit.Scale, BinaryResources.GetDouble(11))
            Dim Pey As Double = Math.Pow(BinaryResources.GetDouble(10), BinaryResources.GetDouble(11)) * EIy * RoundUnit.Ratio / Math.Pow(KLy * RoundUnit.Scale, BinaryResources.GetDouble(11))
            Dim Pe, Pno, PnoMax, PRatio, Pn As Double

            ' Pex and Pey appear in the report rounded to RoundUnit.Style digits; the calculation
            ' keeps the unrounded values.
            StrReport.Add_FractionTwoByOne(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 62143), TextDecoder.Decode("", 63025), TextDecoder.Decode("", 62778), "", GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 63269), TextDecoder.Decode("", 59881), TextDecoder.Decode("", 63205), TextDecoder.Decode("", 63269), CStr(Math.Round(Pex, RoundUnit.Style)), RoundUnit.Material & TextDecoder.Decode("", 57811))
            StrReport.Add_FractionTwoByOne(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 63630), TextDecoder.Decode("", 63025), TextDecoder.Decode("", 58930), "", GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 63269), TextDecoder.Decode("", 59881), TextDecoder.Decode("", 59993), TextDecoder.Decode("", 63269), CStr(Math.Round(Pey, RoundUnit.Style)), RoundUnit.Material & TextDecoder.Decode("", 57811))

            ' The smaller of the two buckling loads governs, so the weaker axis sets Pe.
            Pe = Math.Min(Pex, Pey)
            StrReport.Add_TwoParameterMinComma(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 60262), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 62143), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 63630), CStr(Math.Round(Pe, RoundUnit.Style)), RoundUnit.Material)

            ' The baseline Pno adds Fy·A, FyRebar·FlexuralStiffness, and a stored constant times
            ' ShearArea·Ac.
            Pno = sec.Fy * sec.A + sec.FyRebar * sec.FlexuralStiffness + BinaryResources.GetDouble(251) * sec.ShearArea * sec.Ac
            ' PnoMax keeps this first value before the seismic branch may replace Pno, and both Pn
            ' branches below are capped by it.
            PnoMax = Pno
            StrReport.Add_SimpleEqual(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 58591), TextDecoder.Decode("", 61783) & CStr(Math.Round(Pno, RoundUnit.Style)), RoundUnit.Material)

            ' Only IsSeismic sections take the slenderness-based path. Other sections keep the
            ' baseline Pno and get a single report line.
            If Not sec.IsSeismic Then
                StrReport.Add_SimpleEqual(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 57896), TextDecoder.Decode("", 58834), TextDecoder.Decode("", 59185))
            Else
                Dim PnoF As Double
                ' Web and flange slenderness come from the same helper with opposite flags. Both
                ' are checked against the same compression limits; the copies LamdaPf and LamdaRf
                ' hold the same values as LamdaP and LamdaR.
                Dim lamdaW As Double = AISC_360_22_LamdaComposite(sec, BinaryResources.GetInt(0) <> 0, StrReport)
                Dim LamdaP, LamdaR As Double
                Dim lamdaF As Double = AISC_360_22_LamdaComposite(sec, BinaryResources.GetInt(1) <> 0, StrReport)
                LamdaP = AISC_360_22_Composite_LamdaP_Compression(sec, StrReport)
                Dim LamdaPf As Double = LamdaP
                LamdaR = AISC_360_22_Composite_LamdaR_Compression(sec, StrReport)
                Dim LamdaRf As Double = LamdaR
                ' Each call passes the selector s and a different label string for its report
                ' lines. The lower of the two results becomes Pno.
                Dim PnoW As Double = AISC_360_22_Pno_FilleSection(sec, s, RoundUnit, StrReport, lamdaW, LamdaP, LamdaR, FNcy, TextDecoder.Decode("", 63205))
                PnoF = AISC_360_22_Pno_FilleSection(sec, s, RoundUnit, StrReport, lamdaF, LamdaPf, LamdaRf, FNcy, TextDecoder.Decode("", 59993))
                Pno = Math.Min(PnoW, PnoF)
                StrReport.Add_TwoParameterMinComma(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 57896), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 60948), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 62398), CStr(Math.Round(Pno, RoundUnit.Style)), RoundUnit.Material)
            End If

            ' PRatio compares the axial strength Pno with the buckling load Pe. A zero Pe with a
            ' positive Pno gives Infinity, which sends control to the else branch.
            PRatio = Pno / Pe
            StrReport.Add_FractionSimple(TextDecoder.Decode("", 62972), TextDecoder.Decode("", 60308), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 57896), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 60262), CStr(Math.Round(PRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60623))

            ' The threshold GetDouble(138) splits two formulas. At or below it, Pn is Pno times a
            ' stored base raised to PRatio. Above it, Pn is a stored multiple of Pe.
            If PRatio <= BinaryResources.GetDouble(138) Then
                Pn = Pno * Math.Pow(BinaryResources.GetDouble(959), PRatio)
                StrReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 60455), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 57896), TextDecoder.Decode("", 59516), "", CStr(Math.Round(Pn, RoundUnit.Style)), RoundUnit.Material & TextDecoder.Decode("", 59148))
                ' Math.Min holds Pn at or below the baseline PnoMax, even when the seismic branch
                ' changed Pno.
                Pn = Math.Min(Pn, PnoMax)
                StrReport.Add_TwoParameterMinComma(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 60455), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 60455), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 58591), CStr(Math.Round(Pn, RoundUnit.Style)), RoundUnit.Material)
            Else
                Pn = BinaryResources.GetDouble(960) * Pe
                StrReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 60455), TextDecoder.Decode("", 58253), "", TextDecoder.Decode("", 61919), TextDecoder.Decode("", 57896), CStr(Math.Round(Pn, RoundUnit.Style)), RoundUnit.Material & TextDecoder.Decode("", 62984))
                Pn = Math.Min(Pn, PnoMax)
                StrReport.Add_TwoParameterMinComma(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 60455), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 60455), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 58591), CStr(Math.Round(Pn, RoundUnit.Style)), RoundUnit.Material)
            End If

            ' This final scaling by FNcy.Thickness applies to both branches before Pn is returned.
            Pn *= FNcy.Thickness
            StrReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 61919), TextDecoder.Decode("", 59599), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60913), TextDecoder.Decode("", 61919), TextDecoder.Decode("", 60455), CStr(Math.Round(Pn, RoundUnit.Style)), RoundUnit.Material)
            Return Pn
        End Function

        ''' <summary>
        ''' This computes the effective stiffness about x as E·Ixx + factor·BoxWidth +
        ''' C·Ec·DepthRatio. C is C3 for IsSeismic sections and C1 otherwise.
        ''' </summary>
        Public Function AISC_360_22_EIeffective_XX(ByRef sec As SteelBeamXml.SteelBeamSection, ByRef factor As Double, ByRef RoundUnit As ProjectInfoHelper.ProjectInfo2,
                         ByRef StrReport As FormulaFormatting.FractionBuilder) As Double
            Dim C3 As Double
            If sec.IsSeismic Then
                C3 = AISC_360_22_C3(sec, StrReport)
            Else
                C3 = AISC_360_22_C1(sec, StrReport)
            End If
            ' For example, E·Ixx=1000, factor·BoxWidth=50 and C=0.8 with Ec·DepthRatio=200 give
            ' 1000+50+160=1210.
            Dim EIeff As Double = sec.E * sec.Ixx + factor * sec.BoxWidth + C3 * sec.Ec * sec.DepthRatio
            ' The value appears in the report rounded to RoundUnit.Rounding digits; the unrounded
            ' value is returned.
            StrReport.Add_SimpleEqual(TextDecoder.Decode("", 60039), TextDecoder.Decode("", 61327), TextDecoder.Decode("", 59829) & CStr(Math.Round(EIeff, RoundUnit.Rounding)), RoundUnit.Solvent & TextDecoder.Decode("", 63347) & RoundUnit.Primer)
            Return EIeff
        End Function

        ''' <summary>
        ''' This has the same shape as the x version, but uses Iyy, CornerRadius and
        ''' ElasticModulusRatio. The coefficient C is chosen by IsSeismic in the same way.
        ''' </summary>
        Public Function AISC_360_22_EIeffective_YY(ByRef sec As SteelBeamXml.SteelBeamSection, ByRef factor As Double, ByRef RoundUnit As ProjectInfoHelper.ProjectInfo2,
                         ByRef StrReport As FormulaFormatting.FractionBuilder) As Double
            Dim C3 As Double
            If sec.IsSeismic Then
                C3 = AISC_360_22_C3(sec, StrReport)
            Else
                C3 = AISC_360_22_C1(sec, StrReport)
            End If
            Dim EIeff As Double = sec.E * sec.Iyy + factor * sec.CornerRadius + C3 * sec.Ec * sec.ElasticModulusRatio
            StrReport.Add_SimpleEqual(TextDecoder.Decode("", 57539), TextDecoder.Decode("", 60531), TextDecoder.Decode("", 58995) & CStr(Math.Round(EIeff, RoundUnit.Rounding)), RoundUnit.Solvent & TextDecoder.Decode("", 60576) & RoundUnit.Primer)
            Return EIeff
        End Function

    End Class

End Module
