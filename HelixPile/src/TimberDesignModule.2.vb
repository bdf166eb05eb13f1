Partial Module TimberDesignModule
    Partial Public Class DesignCalculator
        ''' <summary>
        ''' Public integer codes in three groups (Lambda, SizeKind, UnitKind), each numbered from
        ''' zero. The Select Case blocks in this class switch on literal integers rather than on
        ''' these names, so changing a value here does not move any branch below.
        ''' </summary>
        Public Const LambdaZero As Integer = 0
        Public Const LambdaOne As Integer = 1
        Public Const LambdaTwo As Integer = 2
        Public Const LambdaThree As Integer = 3
        Public Const LambdaFour As Integer = 4
        Public Const SizeKindZero As Integer = 0
        Public Const SizeKindOne As Integer = 1
        Public Const SizeKindTwo As Integer = 2
        Public Const UnitKindZero As Integer = 0
        Public Const UnitKindOne As Integer = 1
        Public Const UnitKindTwo As Integer = 2

        ''' <summary>
        ''' Returns resource constant 9 with no inputs and no report line. AASHTO_Cm and AASHTO_Cf
        ''' return the same value, and it is also the default that many factor methods below start
        ''' from before a branch replaces it.
        ''' </summary>
        Public Function GetCkf() As Double
            Return BinaryResources.GetDouble(9)
        End Function
        ''' <summary>
        ''' Returns the same resource constant 9 as GetCkf, whatever the project or section.
        ''' </summary>
        Public Function AASHTO_Cm() As Double
            Return BinaryResources.GetDouble(9)
        End Function
        ''' <summary>
        ''' Returns the same resource constant 9 as GetCkf and AASHTO_Cm.
        ''' </summary>
        Public Function AASHTO_Cf() As Double
            Return BinaryResources.GetDouble(9)
        End Function
        ''' <summary>
        ''' Maps a case code from 1 to 5 to a stored factor. The code is passed ByRef but is only
        ''' read. Codes 2 and 5 give the same value as the starting default. Any other code, such as
        ''' 0, 6 or a negative number, matches no Case and also returns that default.
        ''' </summary>
        Public Function AASHTO_Clambda(ByRef AASHTO_Cu As Integer) As Double

            Dim TimberBeamStabilityFactor As Double = BinaryResources.GetDouble(9)
            ' Only codes 1, 3 and 4 give a value different from the default set above.
            Select Case AASHTO_Cu
                Case 1
                    TimberBeamStabilityFactor = BinaryResources.GetDouble(155)
                Case 2
                    TimberBeamStabilityFactor = BinaryResources.GetDouble(9)
                Case 3
                    TimberBeamStabilityFactor = BinaryResources.GetDouble(11)
                Case 4
                    TimberBeamStabilityFactor = BinaryResources.GetDouble(111)
                Case 5
                    TimberBeamStabilityFactor = BinaryResources.GetDouble(9)
            End Select
            Return TimberBeamStabilityFactor
        End Function

        ''' <summary>
        ''' Computes the shear capacity as area times the allowable shear stress times the project
        ''' ratio, over resource constant 83. Analyze calls it with Area and the adjusted Fv. It
        ''' writes one fraction line to the report, rounded to the project's Style digits and
        ''' labelled with its Material unit.
        ''' </summary>
        Public Function ShearStrength(ByRef bottom As Double, ByRef top As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Double 'same as horizontal shear
            ' The result is assigned to the function name first so the report line below can print
            ' it before it is returned.
            ShearStrength = bottom * top * projectManagerUnit.Ratio / BinaryResources.GetDouble(83)
            report.Add_FractionTwoByOne(TextDecoder.Decode("", 62320), TextDecoder.Decode("", 60228), TextDecoder.Decode("", 62490), TextDecoder.Decode("", 59872), "", TextDecoder.Decode("", 63250), TextDecoder.Decode("", 59872), "", TextDecoder.Decode("", 58517), "", "", CStr(Math.Round(ShearStrength, projectManagerUnit.Style)), projectManagerUnit.Material & TextDecoder.Decode("", 59773))
            Return ShearStrength
        End Function
        ''' <summary>
        ''' Computes a moment capacity as section modulus times bending stress times the project
        ''' ratio, divided by the project Scale. Analyze calls it once per axis with Sx or Sy and
        ''' the adjusted Fb. topbottomSide is appended to the printed label so the two axes can be
        ''' told apart. The value is rounded to the project's Flags digits for the report.
        ''' </summary>
        Public Function Mn_Section(ByRef bottom As Double, ByRef top As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByVal topbottomSide As String) As Double

            Mn_Section = bottom * top * projectManagerUnit.Ratio / projectManagerUnit.Scale
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 57612), TextDecoder.Decode("", 61172) & topbottomSide, TextDecoder.Decode("", 62161), topbottomSide, TextDecoder.Decode("", 63054), TextDecoder.Decode("", 62836), CStr(Math.Round(Mn_Section, projectManagerUnit.Flags)), projectManagerUnit.Packaging)

            Return Mn_Section
        End Function
        ''' <summary>
        ''' Computes the lateral-stability-reduced bending capacity about one axis and logs each
        ''' step under a heading that names the direction. It first finds a slenderness term rB from
        ''' the effective length le and the two section sides. From rB it gets an elastic critical
        ''' stress, and from that a reduced-stress ratio against Fb. It then picks a stability
        ''' factor rT from that ratio and scales Fb times S by rT. Analyze calls it twice with d and
        ''' b swapped, passing kbe from ReturnKbe instead of the optional default ke.
        ''' </summary>
        Public Function AASHTO_MnB_Rect(ByRef report As FormulaFormatting.FractionBuilder, ByRef direction As String, ByRef S As Double, ByRef Fb As Double, ByRef d As Double, ByRef b As Double, ByRef le As Double,
                                     ByRef E As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, Optional ByRef ke As Double = 0.76) As Double
            report.Add_SimpleText(TextDecoder.Decode("", 61408) & direction)
            report.Add_SimpleEqual(TextDecoder.Decode("", 63014), "", CStr(Math.Round(d, projectManagerUnit.Alignment)), projectManagerUnit.Coating & TextDecoder.Decode("", 60753))
            report.Add_SimpleEqual(TextDecoder.Decode("", 59613), "", CStr(Math.Round(b, projectManagerUnit.Alignment)), projectManagerUnit.Coating & TextDecoder.Decode("", 60753))

            ' Because ^ binds tighter than /, this is sqrt(le * Scale * d / b^p), where p is
            ' resource constant 11. Math.Min caps rB at resource constant 87. If b is zero the
            ' quotient becomes infinite and the cap takes over, so rB still comes out finite.
            Dim rB As Double = Math.Min(Math.Sqrt(le * projectManagerUnit.Scale * d / b ^ BinaryResources.GetDouble(11)), BinaryResources.GetDouble(87))
            report.Add_SimpleEqual(TextDecoder.Decode("", 63551), TextDecoder.Decode("", 59613), TextDecoder.Decode("", 62834) & CStr(Math.Round(rB, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59692))
            ' This is the critical buckling stress ke*E over rB to the same power. rTB on the next
            ' line divides it by Fb, so a zero Fb would make that ratio infinite or NaN and carry
            ' the result through rT into the returned capacity.
            Dim rBT As Double = ke * E / rB ^ BinaryResources.GetDouble(11)
            report.Add_FractionTwoByOne(TextDecoder.Decode("", 63029), TextDecoder.Decode("", 59684), TextDecoder.Decode("", 63459), TextDecoder.Decode("", 59684), "", TextDecoder.Decode("", 57355), "", "", TextDecoder.Decode("", 63551), TextDecoder.Decode("", 59613), TextDecoder.Decode("", 62831), CStr(Math.Round(rBT, projectManagerUnit.Style + BinaryResources.GetInt(0))), projectManagerUnit.Solvent & TextDecoder.Decode("", 58517))
            'reduced tension stress
            Dim rTB As Double = rBT / Fb
            report.Add_FractionSimple(TextDecoder.Decode("", 57851), "", TextDecoder.Decode("", 63029), TextDecoder.Decode("", 59684), TextDecoder.Decode("", 61863), TextDecoder.Decode("", 59613), CStr(Math.Round(rTB, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62096))

            Dim rT As Double = BinaryResources.GetDouble(9)
            ' A section whose depth does not exceed its width uses the default factor with no
            ' reduction formula. For example, d = 10 and b = 12 takes this branch, while d = 12
            ' and b = 10 goes to the formula below.
            If d <= b Then
                rT = BinaryResources.GetDouble(9)
                report.Add_SimpleEqual(TextDecoder.Decode("", 57626), TextDecoder.Decode("", 63597), TextDecoder.Decode("", 59039), TextDecoder.Decode("", 57831))
            Else
                ' This is the smaller root of a quadratic in rTB, built from stored constants. If
                ' the radicand turns negative, Math.Sqrt returns NaN and the capacity becomes NaN.
                rT = (BinaryResources.GetDouble(9) + rTB) / BinaryResources.GetDouble(1014) - Math.Sqrt((BinaryResources.GetDouble(9) + rTB) ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(2703) - rTB / BinaryResources.GetDouble(248))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57626), TextDecoder.Decode("", 63597), TextDecoder.Decode("", 62686) & CStr(Math.Round(rT, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59024))
            End If
            ' The capacity is Fb * S * rT, scaled like Mn_Section (times Ratio, divided by Scale),
            ' so the two capacities are in the same moment units.
            AASHTO_MnB_Rect = Fb * S * rT * projectManagerUnit.Ratio / projectManagerUnit.Scale
            report.Add_ThreeParameterMultiply(TextDecoder.Decode("", 60800), TextDecoder.Decode("", 60828) & direction, TextDecoder.Decode("", 63029), TextDecoder.Decode("", 59684), TextDecoder.Decode("", 58009), TextDecoder.Decode("", 62916) & direction, TextDecoder.Decode("", 57626), TextDecoder.Decode("", 63597), CStr(Math.Round(AASHTO_MnB_Rect, projectManagerUnit.Flags)), projectManagerUnit.Packaging & TextDecoder.Decode("", 59586))
            Return AASHTO_MnB_Rect
        End Function


        ''' <summary>
        ''' Computes the axial compression capacity of a rectangular member about one axis. It gets
        ''' the column stability factor from AASHTO_Cp and multiplies area, stress and that factor
        ''' in NominalAxialStrength. Analyze calls it once with Depth and Lx and once with Breadth
        ''' and Ly, then keeps the smaller result.
        ''' </summary>
        Public Function PnRect(ByRef A As Double, ByRef FcMonom As Double, ByRef Emin As Double, ByRef d As Double, ByVal Lx As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef ke As Double, ByRef c As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef theLoc As String) As Double
            ' The arguments go to AASHTO_Cp by position. ke lands in its Emin slot and Emin in its
            ' kc slot, but the two are only multiplied together in AASHTO_FcE, so their order does
            ' not change the product. The side d becomes AASHTO_Cp's c, Lx becomes its Dmax, and c
            ' becomes its k.
            Dim St As Double = AASHTO_Cp(FcMonom, ke, Emin, d, Lx, projectManagerUnit, c, report, theLoc)
            Return NominalAxialStrength(A, FcMonom, projectManagerUnit, St, report, theLoc)
        End Function
        ''' <summary>
        ''' Returns a buckling coefficient for a section-type code and logs it with a label chosen
        ''' for that code. Codes 0 and 4 share one value. Code 1 gives the same value as the
        ''' default. Codes 2 and 3 each have their own value. Any other code keeps the default but
        ''' is logged with its own label.
        ''' </summary>
        Public Function ReturnKce(ByRef section As Integer, ByRef report As FormulaFormatting.FractionBuilder) As Double

            Dim kce As Double = BinaryResources.GetDouble(909)
            ' Every branch, including Case Else, writes exactly one report line, so the report
            ' always states which kce was used.
            Select Case section
                Case 0, 4
                    kce = BinaryResources.GetDouble(979)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 63452), TextDecoder.Decode("", 57568), CStr(Math.Round(kce, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57516))
                Case 1
                    kce = BinaryResources.GetDouble(909)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 63452), TextDecoder.Decode("", 57568), CStr(Math.Round(kce, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58624))
                Case 2
                    kce = BinaryResources.GetDouble(383)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 63452), TextDecoder.Decode("", 57568), CStr(Math.Round(kce, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63615))
                Case 3
                    kce = BinaryResources.GetDouble(57)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 63452), TextDecoder.Decode("", 57568), CStr(Math.Round(kce, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59595))
                Case Else
                    report.Add_SimpleEqual(TextDecoder.Decode("", 63452), TextDecoder.Decode("", 57568), CStr(Math.Round(kce, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57388))
            End Select

            Return kce
        End Function
        ''' <summary>
        ''' Works the same way as ReturnKce, but for the bending-stability coefficient that Analyze
        ''' passes to AASHTO_MnB_Rect. Its default is the resource value that ReturnKce uses for
        ''' codes 0 and 4. Code 1 returns that default, and unmatched codes also keep it under their
        ''' own label.
        ''' </summary>
        Public Function ReturnKbe(ByRef section As Integer, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim kbe As Double = BinaryResources.GetDouble(979)
            Select Case section
                Case 0, 4
                    kbe = BinaryResources.GetDouble(102)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 57507), TextDecoder.Decode("", 59657), CStr(Math.Round(kbe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61636))
                Case 1
                    kbe = BinaryResources.GetDouble(979)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 57507), TextDecoder.Decode("", 59657), CStr(Math.Round(kbe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59290))
                Case 2
                    kbe = BinaryResources.GetDouble(684)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 57507), TextDecoder.Decode("", 59657), CStr(Math.Round(kbe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62842))
                Case 3
                    kbe = BinaryResources.GetDouble(671)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 57507), TextDecoder.Decode("", 59657), CStr(Math.Round(kbe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59167))
                Case Else
                    report.Add_SimpleEqual(TextDecoder.Decode("", 57507), TextDecoder.Decode("", 59657), CStr(Math.Round(kbe, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57349))
            End Select

            Return kbe
        End Function
        ''' <summary>
        ''' Returns the constant c used in the column stability formula for a section-type code.
        ''' Code 0 has its own value, a second code read from the resources has another, and
        ''' everything else gets the default. Analyze passes the result on to PnRect.
        ''' </summary>
        Public Function ReturnC(ByRef section As Integer, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim c As Double = BinaryResources.GetDouble(155)
            Select Case section
                Case 0
                    c = BinaryResources.GetDouble(251)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 62855), "", CStr(Math.Round(c, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58458))
                ' A VB Case may hold a run-time expression, so this code is read from the
                ' resources each time. Cases are tested in order, so section 0 always takes the
                ' first branch whatever GetInt(15) returns.
                Case BinaryResources.GetInt(15)
                    c = BinaryResources.GetDouble(247)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 62855), "", CStr(Math.Round(c, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62457))
                Case Else
                    report.Add_SimpleEqual(TextDecoder.Decode("", 62855), "", CStr(Math.Round(c, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60329))
            End Select
            Return c
        End Function
        ''' <summary>
        ''' Computes the axial compression capacity of a pile section. Unlike PnRect, it does not
        ''' take kc and the stability constant from the caller but reads them from the resources.
        ''' These are the same resource values that ReturnKce and ReturnC give for section code 0,
        ''' the only code with which Analyze calls this method.
        ''' </summary>
        Public Function PnPile(ByRef A As Double, ByRef FcMonom As Double, ByRef Emin As Double, ByRef k As Double, ByVal Dmax As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByRef theLOcat As String) As Double
            ' The local e goes into AASHTO_Cp's k parameter, and kc goes into its Emin slot.
            ' Analyze passes Depth as k here, which becomes AASHTO_Cp's c, and the longer of Lx
            ' and Ly as Dmax.
            Dim e As Double = BinaryResources.GetDouble(251)
            Dim kc As Double = BinaryResources.GetDouble(979)
            Dim St As Double = AASHTO_Cp(FcMonom, kc, Emin, k, Dmax, projectManagerUnit, e, report, theLOcat)
            Return NominalAxialStrength(A, FcMonom, projectManagerUnit, St, report, theLOcat)
        End Function
        ''' <summary>
        ''' Computes the axial capacity as area times compressive stress times the stability factor
        ''' Cp times the project ratio. Unlike the moment capacities, it is not divided by Scale.
        ''' theLoc is appended to the printed label so the x and y results can be told apart in the
        ''' log.
        ''' </summary>
        Public Function NominalAxialStrength(ByRef A As Double, ByRef Fc As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef Cp As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef theLoc As String) As Double
            NominalAxialStrength = A * Fc * Cp * projectManagerUnit.Ratio
            report.Add_ThreeParameterMultiply(TextDecoder.Decode("", 62271), TextDecoder.Decode("", 62695) & theLoc, TextDecoder.Decode("", 63504), TextDecoder.Decode("", 61782), TextDecoder.Decode("", 62656), TextDecoder.Decode("", 58462), TextDecoder.Decode("", 60048), TextDecoder.Decode("", 62374), CStr(Math.Round(NominalAxialStrength, projectManagerUnit.Style)), projectManagerUnit.Material)
            Return NominalAxialStrength
        End Function
        ''' <summary>
        ''' Computes the column stability factor. It first gets the Euler-type critical stress from
        ''' AASHTO_FcE, then forms its ratio B to the reference compressive stress. It then takes
        ''' the smaller root of the usual quadratic in B with the curve constant k, and finally caps
        ''' the result. Both the uncapped and the capped values are reported.
        ''' </summary>
        Public Function AASHTO_Cp(ByRef FcMonom As Double, ByRef Emin As Double, ByRef kc As Double, ByRef c As Double, ByVal Dmax As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef k As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef theLoc As String) As Double
            ' Dmax is ByVal, so this substitution changes only the local copy, before it becomes
            ' the divisor d in AASHTO_FcE. A Dmax equal to resource constant 8 is replaced by
            ' resource constant 426.
            If Dmax = BinaryResources.GetDouble(8) Then Dmax = BinaryResources.GetDouble(426)
            Dim FcE As Double = AASHTO_FcE(Emin, kc, c, Dmax, projectManagerUnit, report, theLoc, TextDecoder.Decode("", 57860))

            ' B is capped inside AASHTO_Bcomp, so it never exceeds resource constant 9, whatever
            ' FcE is.
            Dim B As Double = AASHTO_Bcomp(FcE, FcMonom, report)

            ' The value is (1p + B)/(2p*k) minus the square root of that term squared minus B/k,
            ' where 1p and 2p stand for resource constants 9 and 11. A zero k makes both
            ' denominators zero. A negative radicand gives NaN.
            AASHTO_Cp = (BinaryResources.GetDouble(9) + B) / (BinaryResources.GetDouble(11) * k) - Math.Sqrt(((BinaryResources.GetDouble(9) + B) / (BinaryResources.GetDouble(11) * k)) ^ BinaryResources.GetDouble(11) - B / k)
            report.Add_SimpleEqual(TextDecoder.Decode("", 58177), TextDecoder.Decode("", 63405), TextDecoder.Decode("", 60411) & CStr(Math.Round(AASHTO_Cp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63446))
            ' Math.Min caps Cp at resource constant 9. A NaN from the line above passes through
            ' Math.Min unchanged.
            AASHTO_Cp = Math.Min(AASHTO_Cp, BinaryResources.GetDouble(9))
            report.Add_TwoParameterMinComma(TextDecoder.Decode("", 58177), TextDecoder.Decode("", 63405), TextDecoder.Decode("", 58177), TextDecoder.Decode("", 63405), TextDecoder.Decode("", 59866), "", CStr(Math.Round(AASHTO_Cp, BinaryResources.GetInt(2))), "")
            Return AASHTO_Cp
        End Function
        ''' <summary>
        ''' Computes the critical buckling stress as Fc_Perp times kc times (c * Span) raised to
        ''' resource constant 11, divided by d raised to the same power. Despite the parameter
        ''' names, Analyze passes Ke, then Eperp, then the section side, then the effective length.
        ''' The optional Loc only sets the symbol printed for the length.
        ''' </summary>
        Public Function AASHTO_FcE(ByRef Fc_Perp As Double, ByRef kc As Double, ByRef c As Double, ByRef d As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder,
                                   ByRef theLoc As String, Optional ByRef Loc As String = "d") As Double
            ' Span multiplies c before the power is applied, so it converts the side into the
            ' length unit used for d. A zero d gives an infinite FcE, which AASHTO_Bcomp then
            ' caps.
            AASHTO_FcE = Fc_Perp * kc * (c * projectManagerUnit.Span) ^ BinaryResources.GetDouble(11) / d ^ BinaryResources.GetDouble(11)
            report.Add_OneParameterMergeTwoParameterFractionWithExponent(TextDecoder.Decode("", 61473), TextDecoder.Decode("", 63080) & theLoc, TextDecoder.Decode("", 58701), TextDecoder.Decode("", 63080), "", Loc, "", TextDecoder.Decode("", 59820), TextDecoder.Decode("", 62142) & theLoc, CStr(Math.Round(AASHTO_FcE, projectManagerUnit.Style + BinaryResources.GetInt(0))), projectManagerUnit.Solvent, TextDecoder.Decode("", 57443))
            Return AASHTO_FcE
        End Function
        ''' <summary>
        ''' Returns the ratio of critical stress to reference compressive stress, capped at resource
        ''' constant 9. A zero FcMonom gives an infinite quotient that the cap absorbs, unless FcE
        ''' is also zero, which gives NaN.
        ''' </summary>
        Private Function AASHTO_Bcomp(ByRef FcE As Double, ByRef FcMonom As Double, ByRef report As FormulaFormatting.FractionBuilder) As Double
            AASHTO_Bcomp = Math.Min(FcE / FcMonom, BinaryResources.GetDouble(9))
            report.Add_FractionSimple(TextDecoder.Decode("", 57531), "", TextDecoder.Decode("", 62888), TextDecoder.Decode("", 62781), TextDecoder.Decode("", 62888), TextDecoder.Decode("", 60095), CStr(Math.Round(AASHTO_Bcomp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58474))
            Return AASHTO_Bcomp
        End Function
        ''' <summary>
        ''' Computes a capped slenderness term like rB in AASHTO_MnB_Rect: sqrt(Emin * Scale * Ix /
        ''' Fbouy^p), limited to resource constant 87. It writes nothing to the report.
        ''' </summary>
        Public Function AASHTO_Rbx(ByRef Emin As Double, ByRef Ix As Double, ByRef Fbouy As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2) As Double
            AASHTO_Rbx = Math.Min(Math.Sqrt(Emin * projectManagerUnit.Scale * Ix / Fbouy ^ BinaryResources.GetDouble(11)), BinaryResources.GetDouble(87))
            Return AASHTO_Rbx
        End Function
        ''' <summary>
        ''' The mirror of AASHTO_Rbx with the roles of the two section arguments swapped: Fbouy is
        ''' in the numerator and Iy is raised to the power in the denominator.
        ''' </summary>
        Public Function AASHTO_Rby(ByRef Emin As Double, ByRef Iy As Double, ByRef Fbouy As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2) As Double
            AASHTO_Rby = Math.Min(Math.Sqrt(Emin * projectManagerUnit.Scale * Fbouy / Iy ^ BinaryResources.GetDouble(11)), BinaryResources.GetDouble(87))
            Return AASHTO_Rby
        End Function
        ''' <summary>
        ''' Computes the tension capacity as area times the tension stress times the project ratio,
        ''' with no report line. Analyze uses it whenever the axial force is below resource constant
        ''' 8, passing the size-adjusted Ft.
        ''' </summary>
        Public Function PnTension(ByRef A As Double, ByRef Fbouy As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2) As Double
            PnTension = A * Fbouy * projectManagerUnit.Ratio
            Return PnTension
        End Function
        ''' <summary>
        ''' Runs the full check for a single post. It takes depth, area, breadth, section type,
        ''' grade and wood type from the timber section, and both effective lengths from the member
        ''' record. Analyze then writes its results back into that same member record.
        ''' </summary>
        Public Sub AnalyzePost(ByRef ThisPost As TimberSectionLibrary.TimberSection, ByRef CurrentSoil As BeamLoadFunctions.BeamLoad, ByRef thePostMemb As SteelBeamXml.BeamCheckData, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef thematerialPWsect As MaterialRoutines.Material, ByRef theDesignCode As TimberDesignCode,
                                     ByRef userSelect As Boolean, ByRef isEmbedmentDepthPilesInsertedByOptimization As Boolean, ByRef report As FormulaFormatting.FractionBuilder)
            ' The IsBottomEmbedment flag is not taken from the caller but comes from a resource
            ' integer compared with zero.
            Analyze(report, ThisPost.Depth, ThisPost.Area, thePostMemb.Lx, CurrentSoil, thePostMemb, projectManagerUnit, thematerialPWsect, theDesignCode, ThisPost.Breadth, ThisPost.SectionType, thePostMemb.Ly, userSelect, isEmbedmentDepthPilesInsertedByOptimization, BinaryResources.GetInt(1) <> 0, ThisPost.GradeType, ThisPost.WoodType)
        End Sub

        ''' <summary>
        ''' Repeats the bending-stress part of Analyze and returns only the adjusted Fb. It writes
        ''' to a local report that is discarded when the method returns. The function has no As
        ''' clause, so callers receive the Double boxed as Object. Note that it passes Lx and A to
        ''' the size-factor method where Analyze passes Depth and Breadth.
        ''' </summary>
        Public Function ReturnFb(ByRef Lx As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef thematerialPWsect As MaterialRoutines.Material, ByRef theDesignCode As TimberDesignCode, ByRef A As Double, ByRef SectionType As Integer, userSelect As Boolean, isEmbedmentDepthPilesInsertedByOptimization As Boolean, Optional ByVal IsBottomEmbedment As Boolean = False, Optional ByVal GradeType As Integer = 0, Optional ByVal WoodType As Integer = 0)

            Dim report As New FormulaFormatting.FractionBuilder
            Dim Fb As Double = thematerialPWsect.BaseStrength * theDesignCode.FlexureFactor

            ' Fbot is the divisor that turns Fb into denTo. Ckf_Comp on the next line is called
            ' only for its report line, and its return value is ignored.
            Dim Fbot As Double = Ckf_Flexure(report)
            Ckf_Comp(report)
            Dim denTo As Double = Fb / Fbot

            Dim Cf_TO As Double = BinaryResources.GetDouble(9)
            ' Section type 0 keeps the default factor, matching the pile branch in Analyze, so
            ' only other section types get a bending size factor.
            If SectionType <> 0 Then
                Cf_TO = Cf_SizeEffectFactorFbo(Lx, A, GradeType, IsBottomEmbedment, denTo, projectManagerUnit, WoodType, report)
            Else
                report.Add_SimpleEqual(TextDecoder.Decode("", 57934), TextDecoder.Decode("", 60731), TextDecoder.Decode("", 61557), TextDecoder.Decode("", 58005))
            End If

            Fb *= Cf_TO
            ' The wet-use factor applies only when the optimisation flag is set, the user-select
            ' flag (converted to 1 or 0) equals resource integer 1, and the design code applies
            ' wet use. The left operand uses the non-short-circuit And, so both sides are always
            ' evaluated.
            If (isEmbedmentDepthPilesInsertedByOptimization And If(userSelect, 1, 0) = BinaryResources.GetInt(1)) AndAlso theDesignCode.AppliesWetUse Then
                Fb *= theDesignCode.WetUseFactor
            End If
            Return Fb
        End Function


        ''' <summary>
        ''' Runs the whole strength check for one post or pile. It first builds the design stresses
        ''' from material values and code factors, then applies size and optional wet-use factors.
        ''' Step 1 gets the axial capacity, compression or tension depending on the sign test on
        ''' AxialForce. Step 2 runs the interaction and shear checks along either the pile branch
        ''' (SectionType 0, which returns early) or the rectangular branch. The ratios, capacities
        ''' and residual moments are stored on thePostMemb, and every intermediate value is logged
        ''' to report.
        ''' </summary>
        Public Sub Analyze(ByRef report As FormulaFormatting.FractionBuilder, ByRef Depth As Double, ByRef Area As Double, ByRef Lx As Double, ByRef CurrentSoil As BeamLoadFunctions.BeamLoad,
                           ByRef thePostMemb As SteelBeamXml.BeamCheckData, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef thematerialPWsect As MaterialRoutines.Material, ByRef theDesignCode As TimberDesignCode, ByRef Breadth As Double, ByRef SectionType As Integer, ByRef Ly As Double, userSelect As Boolean, isEmbedmentDepthPilesInsertedByOptimization As Boolean, Optional ByVal IsBottomEmbedment As Boolean = False, Optional ByVal GradeType As Integer = 0, Optional ByVal WoodType As Integer = 0)
            ' Each design stress starts as the material strength times the code factor for the
            ' same action. The order matters: size factors and wet use are applied to these
            ' products later.
            Dim Fb As Double = thematerialPWsect.BaseStrength * theDesignCode.FlexureFactor
            Dim Fc As Double = thematerialPWsect.CompressiveStrength * theDesignCode.CompressionFactor
            Dim Fv As Double = thematerialPWsect.ShearStrength * theDesignCode.ShearFactor
            ' Tension is read from the material's Stresses array at resource index 1, not from a
            ' named property.
            Dim Ft As Double = thematerialPWsect.Stresses(BinaryResources.GetInt(1)) * theDesignCode.TensionFactor

            report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60647), CStr(Math.Round(theDesignCode.CompressionFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61869))
            report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58057), CStr(Math.Round(theDesignCode.FlexureFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62023))
            report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 57631), CStr(Math.Round(theDesignCode.TensionFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58158))
            report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 63615), CStr(Math.Round(theDesignCode.ShearFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60050))
            report.Add_SimpleEqual(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 57805), CStr(Math.Round(thematerialPWsect.BaseStrength, projectManagerUnit.Style)), projectManagerUnit.Solvent)
            report.Add_SimpleEqual(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 63198), CStr(Math.Round(thematerialPWsect.CompressiveStrength, projectManagerUnit.Style)), projectManagerUnit.Solvent)
            report.Add_SimpleEqual(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 58212), CStr(Math.Round(thematerialPWsect.ShearStrength, projectManagerUnit.Style)), projectManagerUnit.Solvent)
            report.Add_SimpleEqual(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 60174), CStr(Math.Round(thematerialPWsect.Stresses(BinaryResources.GetInt(1)), projectManagerUnit.Style)), projectManagerUnit.Solvent)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 63615), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 63615), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 58212), CStr(Math.Round(Fv, projectManagerUnit.Style)), projectManagerUnit.Solvent)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 58057), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 58057), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 57805), CStr(Math.Round(Fb, projectManagerUnit.Style)), projectManagerUnit.Solvent)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 60647), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60647), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 63198), CStr(Math.Round(Fc, projectManagerUnit.Style)), projectManagerUnit.Solvent)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 57631), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 57631), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 60174), CStr(Math.Round(Ft, projectManagerUnit.Style)), projectManagerUnit.Solvent)

            ' denTo is Fb divided by the flexure value from Ckf_Flexure. It is passed to all three
            ' size-factor methods and printed in the report.
            Dim Fbot As Double = Ckf_Flexure(report)
            Ckf_Comp(report)
            Dim denTo As Double = Fb / Fbot
            report.Add_FractionSimple(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 62959), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 58057), TextDecoder.Decode("", 60337), TextDecoder.Decode("", 63205), CStr(Math.Round(denTo, projectManagerUnit.Style + BinaryResources.GetInt(0))), projectManagerUnit.Solvent)

            ' The elastic modulus serves as the Emin argument for every stability calculation
            ' below.
            Dim Eperp As Double = thematerialPWsect.ElasticModulus

            Dim Cf_bo As Double
            ' Pile sections (type 0) take the default bending size factor and log that choice.
            ' Other types compute it from Depth and Breadth. The compression and tension size
            ' factors on the next lines are computed for every section type.
            If SectionType = 0 Then
                Cf_bo = BinaryResources.GetDouble(9)
                report.Add_SimpleEqual(TextDecoder.Decode("", 60337), TextDecoder.Decode("", 61622), TextDecoder.Decode("", 62836), TextDecoder.Decode("", 59285))
            Else
                Cf_bo = Cf_SizeEffectFactorFbo(Depth, Breadth, GradeType, IsBottomEmbedment, denTo, projectManagerUnit, WoodType, report)
            End If
            Dim Cf_co As Double = Cf_SizeEffectFactorFco(Depth, Breadth, GradeType, IsBottomEmbedment, denTo, projectManagerUnit, WoodType, report)
            Dim Cf_to As Double = Cf_SizeEffectFactorFto(Depth, Breadth, GradeType, IsBottomEmbedment, denTo, projectManagerUnit, WoodType, report)
            Fb *= Cf_bo
            Fc *= Cf_co
            Ft *= Cf_to
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 58057), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 58057), TextDecoder.Decode("", 60337), TextDecoder.Decode("", 61622), CStr(Math.Round(Fb, projectManagerUnit.Style + BinaryResources.GetInt(0))), projectManagerUnit.Solvent)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 60647), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 60647), TextDecoder.Decode("", 60337), TextDecoder.Decode("", 57399), CStr(Math.Round(Fc, projectManagerUnit.Style + BinaryResources.GetInt(0))), projectManagerUnit.Solvent)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 57631), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 57631), TextDecoder.Decode("", 60337), TextDecoder.Decode("", 62744), CStr(Math.Round(Ft, projectManagerUnit.Style + BinaryResources.GetInt(0))), projectManagerUnit.Solvent)

            ' Uses the same condition as ReturnFb. Fb, Fv and Ft are scaled by the wet-use factor.
            ' Fc is not scaled here and keeps its size-adjusted value.
            If (isEmbedmentDepthPilesInsertedByOptimization And If(userSelect, 1, 0) = BinaryResources.GetInt(1)) AndAlso theDesignCode.AppliesWetUse Then
                Fb *= theDesignCode.WetUseFactor
                Fv *= theDesignCode.WetUseFactor
                Ft *= theDesignCode.WetUseFactor
                report.Add_SimpleEqual(TextDecoder.Decode("", 61890), TextDecoder.Decode("", 63410), CStr(Math.Round(theDesignCode.WetUseFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59287))
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 58057), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 58057), TextDecoder.Decode("", 61890), TextDecoder.Decode("", 63410), CStr(Math.Round(Fb, projectManagerUnit.Style + BinaryResources.GetInt(0))), projectManagerUnit.Solvent)
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 60647), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 60647), TextDecoder.Decode("", 61890), TextDecoder.Decode("", 63410), CStr(Math.Round(Fc, projectManagerUnit.Style + BinaryResources.GetInt(0))), projectManagerUnit.Solvent)
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62486), TextDecoder.Decode("", 57631), TextDecoder.Decode("", 62486), TextDecoder.Decode("", 57631), TextDecoder.Decode("", 61890), TextDecoder.Decode("", 63410), CStr(Math.Round(Ft, projectManagerUnit.Style + BinaryResources.GetInt(0))), projectManagerUnit.Solvent)
            End If

            ' Ke and Cc depend only on SectionType. They are found once and shared by the axial
            ' capacity, the FcE terms and, for rectangles, the stability calculations.
            Dim Ke As Double = ReturnKce(SectionType, report)
            Dim Cc As Double = ReturnC(SectionType, report)

            '' Step 1. determination of tensile and compressive capacities
            Dim Pb As Double

            ' An axial force at or above resource constant 8 is treated as compression, and
            ' anything below it as tension. The same test decides later which interaction check
            ' runs.
            If CurrentSoil.AxialForce >= BinaryResources.GetDouble(8) Then
                If SectionType = 0 Then
                    ' A pile uses a single capacity, with the larger of Lx and Ly as the unbraced
                    ' length and Depth as the section size.
                    Pb = PnPile(Area, Fc, Eperp, Depth, Math.Max(Lx, Ly), projectManagerUnit, report, TextDecoder.Decode("", 61224))
                Else
                    Dim axx As Double = PnRect(Area, Fc, Eperp, Depth, Lx, projectManagerUnit, Ke, Cc, report, TextDecoder.Decode("", 57761))
                    Dim axx2 As Double = PnRect(Area, Fc, Eperp, Breadth, Ly, projectManagerUnit, Ke, Cc, report, TextDecoder.Decode("", 61169))
                    ' A rectangle is checked about both axes, and the smaller capacity governs.
                    ' For example, capacities of 120 about x and 95 about y give Pb = 95.
                    Pb = Math.Min(axx, axx2)

                End If
            Else
                ' Tension capacity does not depend on length or stability, so the same Pb is used
                ' for every section type.
                Pb = PnTension(Area, Ft, projectManagerUnit)
            End If

            '' Step 2. bending, combined and shear checks
            Dim Sx, ratio, f1, V, Vr As Double

            If SectionType = 0 Then
                ' For a pile, the section modulus depends on Depth alone (raised to resource
                ' constant 43), so one value serves both axes. That is why Mcy is simply set equal
                ' to Mcx below.
                Sx = BinaryResources.GetDouble(10) * Depth ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(135)
                report.Add_FractionTwoByOne(TextDecoder.Decode("", 59141), TextDecoder.Decode("", 57761), GeometryHelpers.SecondaryLabel, "", "", TextDecoder.Decode("", 61053), "", TextDecoder.Decode("", 59359), TextDecoder.Decode("", 58330), "", "", CStr(Math.Round(Sx, projectManagerUnit.Decimals)), TextDecoder.Decode("", 59287))
                Dim Mcx As Double = Mn_Section(Sx, Fb, projectManagerUnit, report, TextDecoder.Decode("", 57761))
                Dim Mcy As Double = Mcx
                ' Mc combines two sums into one resultant moment: |Offset| + |MomentX| in one
                ' direction and |MomentY| + |Spacing| in the other. Absolute values are taken
                ' before adding, so opposite signs do not cancel.
                Dim Mc As Double = Math.Sqrt((Math.Abs(CurrentSoil.Offset) + Math.Abs(CurrentSoil.MomentX)) ^ BinaryResources.GetDouble(11) + (Math.Abs(CurrentSoil.MomentY) + Math.Abs(CurrentSoil.Spacing)) ^ BinaryResources.GetDouble(11))
                report.Add_SimpleEqual(TextDecoder.Decode("", 58046), TextDecoder.Decode("", 60646), TextDecoder.Decode("", 59769) & CStr(Math.Round(Mc, projectManagerUnit.Flags)), projectManagerUnit.Packaging & TextDecoder.Decode("", 60567))

                ' Tension passes Depth, P, Mc, Pb and the two capacities. Compression passes P,
                ' Mc, Pb, Mcx, FcE and Area. Both methods return the governing ratio and write the
                ' residual moment into f1.
                If CurrentSoil.AxialForce < BinaryResources.GetDouble(8) Then
                    ratio = AASHTO_STR_CHECK_TENSION(Depth, CurrentSoil.AxialForce, Mc, Pb, Mcx, Mcy, projectManagerUnit, f1, report)
                Else
                    ' The effective length is raised to at least resource constant 16 before it
                    ' becomes the divisor in AASHTO_FcE.
                    Dim FcE As Double = AASHTO_FcE(Ke, Eperp, Depth, Math.Max(Lx, BinaryResources.GetDouble(16)), projectManagerUnit, report, "", TextDecoder.Decode("", 61053))
                    ratio = AASHTO_STR_CHECK_COMP(CurrentSoil.AxialForce, Mc, Pb, Mcx, FcE, Area, projectManagerUnit, f1, report)
                End If
                ' The two shear components are combined into one resultant, so the check does not
                ' depend on the shear's direction in the plane.
                V = Math.Sqrt(CurrentSoil.ShearX ^ BinaryResources.GetDouble(11) + CurrentSoil.ShearY ^ BinaryResources.GetDouble(11))
                Vr = ShearStrength(Area, Fv, projectManagerUnit, report)
                ' StressCheckV is the shear demand over the shear capacity. A zero Vr, for example
                ' from zero area, makes it infinite or NaN.
                thePostMemb.StressCheckV = V / Vr
                report.Add_FractionSimple(TextDecoder.Decode("", 58600), TextDecoder.Decode("", 63615), TextDecoder.Decode("", 59894), TextDecoder.Decode("", 60646), TextDecoder.Decode("", 59894), TextDecoder.Decode("", 61624), CStr(Math.Round(thePostMemb.StressCheckV, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58757))
                ' Utilization and Deflection both receive the shear capacity Vr, and
                ' SlendernessRatio and TorsionalDemand both receive f1. Callers reading these
                ' fields get those values, not what the field names suggest.
                thePostMemb.Utilization = Vr
                thePostMemb.Deflection = Vr
                thePostMemb.StressCheck = ratio
                thePostMemb.Pa = Pb
                thePostMemb.SlendernessRatio = f1
                thePostMemb.TorsionalDemand = f1
                ' The early return keeps the pile branch from falling through to the rectangular
                ' calculations below, which would overwrite the fields just set.
                Return
            End If

            ' The rectangular section moduli are Breadth * Depth^p and Depth * Breadth^p, each
            ' divided by resource constant 92. Swapping the sides gives the modulus about the
            ' other axis.
            Sx = Breadth * Depth ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(92)
            Dim Sy As Double = Depth * Breadth ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(92)
            report.Add_FractionTwoByOne(TextDecoder.Decode("", 59141), TextDecoder.Decode("", 57761), TextDecoder.Decode("", 58057), "", "", TextDecoder.Decode("", 61053), "", TextDecoder.Decode("", 60811), TextDecoder.Decode("", 58765), "", "", CStr(Math.Round(Sx, projectManagerUnit.Decimals)), projectManagerUnit.Pattern)
            report.Add_FractionTwoByOne(TextDecoder.Decode("", 59141), TextDecoder.Decode("", 61169), TextDecoder.Decode("", 61053), "", "", TextDecoder.Decode("", 58057), "", TextDecoder.Decode("", 60811), TextDecoder.Decode("", 58765), "", "", CStr(Math.Round(Sy, projectManagerUnit.Decimals)), projectManagerUnit.Pattern)
            ' Mrx and Mry are copies of Mnx and Mny. They are passed as separate arguments so the
            ' tension check can use them in its second interaction.
            Dim Mnx As Double = Mn_Section(Sx, Fb, projectManagerUnit, report, TextDecoder.Decode("", 57761))
            Dim Mny As Double = Mn_Section(Sy, Fb, projectManagerUnit, report, TextDecoder.Decode("", 61169))
            Dim Mrx As Double = Mnx
            Dim Mry As Double = Mny
            report.Add_SimpleEqual(TextDecoder.Decode("", 58046), TextDecoder.Decode("", 60114), CStr(Math.Round(Mrx, projectManagerUnit.Flags)), projectManagerUnit.Packaging & TextDecoder.Decode("", 61087))
            report.Add_SimpleEqual(TextDecoder.Decode("", 58046), TextDecoder.Decode("", 59015), CStr(Math.Round(Mry, projectManagerUnit.Flags)), projectManagerUnit.Packaging & TextDecoder.Decode("", 61087))
            ' FcEx pairs Depth with Lx and FcEy pairs Breadth with Ly. Both lengths are raised to
            ' at least resource constant 16 first, and both results are then capped at Fc on the
            ' following lines.
            Dim FcEx As Double = AASHTO_FcE(Ke, Eperp, Depth, Math.Max(Lx, BinaryResources.GetDouble(16)), projectManagerUnit, report, TextDecoder.Decode("", 59198), TextDecoder.Decode("", 61053))
            Dim FcEy As Double = AASHTO_FcE(Ke, Eperp, Breadth, Math.Max(Ly, BinaryResources.GetDouble(16)), projectManagerUnit, report, TextDecoder.Decode("", 57353), TextDecoder.Decode("", 58057))
            FcEx = Math.Min(FcEx, Fc)
            FcEy = Math.Min(FcEy, Fc)
            Dim f2 As Double
            If CurrentSoil.AxialForce < BinaryResources.GetDouble(8) Then
                ' The moment sums are built the same way as Mc in the pile branch, but kept per
                ' axis: |Offset| + |MomentX| about x, and |Spacing| + |MomentY| about y.
                ratio = AASHTO_STR_CHECK_TENSION_RECT(Depth, Breadth, CurrentSoil.AxialForce, Math.Abs(CurrentSoil.Offset) + Math.Abs(CurrentSoil.MomentX), Math.Abs(CurrentSoil.Spacing) + Math.Abs(CurrentSoil.MomentY), Pb, Mnx, Mrx, Mny, Mry, projectManagerUnit, f1, f2, report)
            Else
                ' The bending-stability coefficient is needed only in compression, so it is
                ' fetched here rather than with Ke and Cc.
                Dim kbe As Double = ReturnKbe(SectionType, report)
                ' Each direction passes its own modulus and sides: Sx with (Depth, Breadth) and
                ' Lx, Sy with (Breadth, Depth) and Ly. Each length is raised to at least resource
                ' constant 16.
                Dim MnBx As Double = AASHTO_MnB_Rect(report, TextDecoder.Decode("", 57761), Sx, Fb, Depth, Breadth, Math.Max(Lx, BinaryResources.GetDouble(16)), Eperp, projectManagerUnit, kbe)
                Dim MnBy As Double = AASHTO_MnB_Rect(report, TextDecoder.Decode("", 61169), Sy, Fb, Breadth, Depth, Math.Max(Ly, BinaryResources.GetDouble(16)), Eperp, projectManagerUnit, kbe)
                Dim MnB As Double = Math.Min(MnBx, MnBy)
                report.Add_TwoParameterMinComma(TextDecoder.Decode("", 58046), TextDecoder.Decode("", 59620), TextDecoder.Decode("", 58046), TextDecoder.Decode("", 60437), TextDecoder.Decode("", 58046), TextDecoder.Decode("", 57745), CStr(Math.Round(MnB, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
                ' The smaller stability capacity MnB is passed as the final moment argument, the m
                ' divisor in the y-axis term of AASHTO_STR_CHECK_COMP_RECT. The x and y capacities
                ' used elsewhere are still Mnx and Mny.
                ratio = AASHTO_STR_CHECK_COMP_RECT(CurrentSoil.AxialForce, Math.Abs(CurrentSoil.Offset) + Math.Abs(CurrentSoil.MomentX), Math.Abs(CurrentSoil.Spacing) + Math.Abs(CurrentSoil.MomentY), Pb, Mnx, Mny, FcEx, Area, FcEy, projectManagerUnit, f1, f2, MnB, report)
            End If
            ' When the ratio exceeds resource constant 9, both capacities are logged. The two
            ' fields set here are overwritten with f1 and f2 at the end of the method, so only the
            ' report lines remain.
            If ratio > BinaryResources.GetDouble(9) Then
                thePostMemb.SlendernessRatio = Mnx
                thePostMemb.TorsionalDemand = Mny
                report.Add_SimpleText(TextDecoder.Decode("", 61458))
                report.Add_SimpleEqual(TextDecoder.Decode("", 58046), TextDecoder.Decode("", 59647), CStr(Math.Round(Mnx, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
                report.Add_SimpleEqual(TextDecoder.Decode("", 58046), TextDecoder.Decode("", 58244), CStr(Math.Round(Mny, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
            End If
            ' The shear check is the same as in the pile branch, but here the resultant demand V
            ' is also logged before the capacity.
            V = Math.Sqrt(CurrentSoil.ShearX ^ BinaryResources.GetDouble(11) + CurrentSoil.ShearY ^ BinaryResources.GetDouble(11))
            report.Add_SimpleEqual(TextDecoder.Decode("", 59894), TextDecoder.Decode("", 60646), TextDecoder.Decode("", 58502) & CStr(Math.Round(V, projectManagerUnit.Style)), projectManagerUnit.Material & TextDecoder.Decode("", 61817))
            Vr = ShearStrength(Area, Fv, projectManagerUnit, report)
            thePostMemb.StressCheckV = V / Vr
            report.Add_FractionSimple(TextDecoder.Decode("", 58600), TextDecoder.Decode("", 63615), TextDecoder.Decode("", 59894), TextDecoder.Decode("", 60646), TextDecoder.Decode("", 59894), TextDecoder.Decode("", 61624), CStr(Math.Round(thePostMemb.StressCheckV, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58757))
            thePostMemb.Utilization = Vr
            thePostMemb.Deflection = Vr
            thePostMemb.StressCheck = ratio
            thePostMemb.Pa = Pb
            ' For rectangles, SlendernessRatio and TorsionalDemand receive the two residual
            ' moments f1 and f2 returned by the interaction check.
            thePostMemb.SlendernessRatio = f1
            thePostMemb.TorsionalDemand = f2
        End Sub

        ''' <summary>
        ''' Interaction check for a pile in combined tension and bending. Analyze passes bx = Depth,
        ''' b = axial force, bg = resultant moment, t = tension capacity, and e and f = the two
        ''' moment capacities. It returns the larger of two ratios and writes into fbitsf1 the
        ''' residual moment that goes with the governing ratio.
        ''' </summary>
        Public Function AASHTO_STR_CHECK_TENSION(ByRef bx As Double, ByRef b As Double, ByRef bg As Double, ByRef t As Double,
                                                 ByRef e As Double,
                                                 ByRef f As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef fbitsf1 As Double, ByRef report As FormulaFormatting.FractionBuilder) As Double

            ' mtt2 is the linear sum of the axial and bending ratios, |P|/Pt + M/Mcx.
            Dim mtt2 As Double = Math.Abs(b) / t + bg / e
            report.Add_SimpleEqual(TextDecoder.Decode("", 60385), TextDecoder.Decode("", 63442), TextDecoder.Decode("", 59561) & CStr(Math.Round(mtt2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59137))

            ' gyy solves mtt2 = constant 9 for the moment: it is the moment left after the axial
            ' ratio is taken from that constant, times Mcx.
            Dim gyy As Double = (BinaryResources.GetDouble(9) - Math.Abs(b) / t) * e
            report.Add_SimpleEqual(TextDecoder.Decode("", 60984), TextDecoder.Decode("", 63364), TextDecoder.Decode("", 63154) & CStr(Math.Round(gyy, projectManagerUnit.Flags)), projectManagerUnit.Packaging)

            ' mty2 reduces the moment by a term proportional to depth times Span times |P| over
            ' resource constant 92, then divides by the second capacity. The result is raised to
            ' at least resource constant 8, so a large axial force cannot make this ratio
            ' negative.
            Dim mty2 As Double = Math.Max((Math.Abs(bg) - bx * projectManagerUnit.Span * Math.Abs(b) / BinaryResources.GetDouble(92)) / f, BinaryResources.GetDouble(8))
            report.Add_SimpleEqual(TextDecoder.Decode("", 60385), TextDecoder.Decode("", 60636), TextDecoder.Decode("", 60907) & CStr(Math.Round(mty2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60897))

            ' myy2 adds the same axial term to the capacity f, giving the moment allowance used
            ' when mty2 governs.
            Dim myy2 As Double = f + bx * projectManagerUnit.Span * Math.Abs(b) / BinaryResources.GetDouble(92)
            report.Add_SimpleEqual(TextDecoder.Decode("", 60984), TextDecoder.Decode("", 59990), TextDecoder.Decode("", 59877) & CStr(Math.Round(myy2, projectManagerUnit.Flags)), projectManagerUnit.Packaging)

            ' The larger ratio governs. For example, mtt2 = 0.8 and mty2 = 0.6 returns 0.8, and
            ' the residual below is then taken from gyy.
            AASHTO_STR_CHECK_TENSION = Math.Max(mtt2, mty2)
            report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 60385), TextDecoder.Decode("", 61070), TextDecoder.Decode("", 60385), TextDecoder.Decode("", 63442), TextDecoder.Decode("", 60385), TextDecoder.Decode("", 60636), CStr(Math.Round(AASHTO_STR_CHECK_TENSION, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62211))

            ' gyy is the fallback, and myy2 replaces it only when mty2 is strictly greater, so a
            ' tie keeps gyy. Either value is raised to at least resource constant 8 before it is
            ' reported.
            fbitsf1 = gyy
            If mty2 > mtt2 Then
                fbitsf1 = myy2
                fbitsf1 = Math.Max(fbitsf1, BinaryResources.GetDouble(8))
                report.Add_SimpleEqual(TextDecoder.Decode("", 60984), TextDecoder.Decode("", 58569), CStr(Math.Round(fbitsf1, projectManagerUnit.Flags)), projectManagerUnit.Packaging & TextDecoder.Decode("", 59168))
            Else
                fbitsf1 = Math.Max(fbitsf1, BinaryResources.GetDouble(8))
                report.Add_SimpleEqual(TextDecoder.Decode("", 60984), TextDecoder.Decode("", 58569), CStr(Math.Round(fbitsf1, projectManagerUnit.Flags)), projectManagerUnit.Packaging & TextDecoder.Decode("", 59168))
            End If

            Return AASHTO_STR_CHECK_TENSION
        End Function

        ''' <summary>
        ''' Interaction check for a pile in compression and bending. Analyze passes bx = axial
        ''' force, b = resultant moment, bg = axial capacity, t = moment capacity, e = FcE and f =
        ''' Area. It returns the interaction value and writes the residual moment to fbitsf1,
        ''' without logging that residual.
        ''' </summary>
        Public Function AASHTO_STR_CHECK_COMP(ByRef bx As Double, ByRef b As Double, ByRef bg As Double, ByRef t As Double, ByRef e As Double,
                                              ByRef f As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef fbitsf1 As Double, ByRef report As FormulaFormatting.FractionBuilder) As Double
            ' The axial ratio is raised to resource constant 11. The bending ratio is divided by
            ' an amplified capacity, t times (constant 9 minus P/(FcE * Area * Ratio)). When P
            ' reaches the Euler load, that bracket goes to zero or below.
            Dim myy3 As Double = (bx / bg) ^ BinaryResources.GetDouble(11) + b / (t * (BinaryResources.GetDouble(9) - bx / (e * f * projectManagerUnit.Ratio)))
            report.Add_SimpleEqual(TextDecoder.Decode("", 62264), "", TextDecoder.Decode("", 59195) & CStr(Math.Round(myy3, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58681))

            'now the bending
            fbitsf1 = (BinaryResources.GetDouble(9) - (bx / bg) ^ BinaryResources.GetDouble(11)) * (t * (BinaryResources.GetDouble(9) - bx / (e * f * projectManagerUnit.Ratio)))
            ' fbitsf1 solves the interaction expression for the moment that makes it equal
            ' constant 9: the unused axial share times the same amplified capacity. It is raised
            ' to at least resource constant 8.
            fbitsf1 = Math.Max(fbitsf1, BinaryResources.GetDouble(8))
            Return myy3
        End Function
        ''' <summary>
        ''' Compression and biaxial bending check for rectangles. Analyze passes bx = P, b = Mx, c =
        ''' My, t = Pb, gcompprimary = Mnx, f = Mny, g = FcEx, h = Area, i = FcEy and m = MnB. It
        ''' returns the interaction value and writes residual moments about each axis into fbitsf1
        ''' and fbitsf2, logging both.
        ''' </summary>
        Public Function AASHTO_STR_CHECK_COMP_RECT(ByRef bx As Double, ByRef b As Double, ByRef c As Double, ByRef t As Double,
                                                   ByRef gcompprimary As Double, ByRef f As Double,
                                                   ByRef g As Double, ByRef h As Double, ByRef i As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2,
                                                   ByRef fbitsf1 As Double, ByRef fbitsf2 As Double, ByRef m As Double, ByRef report As FormulaFormatting.FractionBuilder) As Double
            ' The y-axis term is reduced twice: by the Euler-type term using FcEy, and by the
            ' square-like term (|b|/m)^p, which ties x-axis bending to the stability capacity MnB.
            Dim myy3 As Double = (bx / t) ^ BinaryResources.GetDouble(11) + Math.Abs(b) / (gcompprimary * (BinaryResources.GetDouble(9) - bx / (g * h * projectManagerUnit.Ratio))) + Math.Abs(c) / (f * (BinaryResources.GetDouble(9) - bx / (i * h * projectManagerUnit.Ratio) - (Math.Abs(b) / m) ^ BinaryResources.GetDouble(11)))
            report.Add_SimpleEqual(TextDecoder.Decode("", 63448), "", TextDecoder.Decode("", 57680) & CStr(Math.Round(myy3, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58763))

            'now the bending
            fbitsf1 = (BinaryResources.GetDouble(9) - (bx / t) ^ BinaryResources.GetDouble(11) - c / (f * (BinaryResources.GetDouble(9) - bx / (i * h * projectManagerUnit.Ratio)))) * (gcompprimary * (BinaryResources.GetDouble(9) - bx / (g * h * projectManagerUnit.Ratio)))
            ' fbitsf1 is constant 9 minus the axial term and a y term, times the amplified x
            ' capacity. The y term here uses c without absolute value and leaves out the (|b|/m)
            ' part that the ratio above contains. It is raised to at least resource constant 8.
            fbitsf1 = Math.Max(fbitsf1, BinaryResources.GetDouble(8))
            report.Add_SimpleEqual(TextDecoder.Decode("", 61007), TextDecoder.Decode("", 61010), TextDecoder.Decode("", 62399) & CStr(Math.Round(fbitsf1, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
            ' fbitsf2 mirrors fbitsf1: it removes the axial and x terms and scales by the
            ' amplified y capacity, again without the MnB term. It is raised to at least resource
            ' constant 8.
            fbitsf2 = (BinaryResources.GetDouble(9) - (bx / t) ^ BinaryResources.GetDouble(11) - Math.Abs(b) / (gcompprimary * (BinaryResources.GetDouble(9) - bx / (g * h * projectManagerUnit.Ratio)))) * (f * (BinaryResources.GetDouble(9) - bx / (i * h * projectManagerUnit.Ratio)))
            fbitsf2 = Math.Max(fbitsf2, BinaryResources.GetDouble(8))
            report.Add_SimpleEqual(TextDecoder.Decode("", 61007), TextDecoder.Decode("", 58806), TextDecoder.Decode("", 59242) & CStr(Math.Round(fbitsf2, projectManagerUnit.Flags)), projectManagerUnit.Packaging)

            Return myy3
        End Function


        ''' <summary>
        ''' Tension and biaxial bending check for rectangles. It computes a simple linear
        ''' interaction (ratio1), and a second one (ratio2) in which the axial force reduces the
        ''' bending ratios through a lever arm set by the moment direction theta. The larger ratio
        ''' is returned, and the residual moments f1 and f2 of the governing case are written back.
        ''' </summary>
        Public Function AASHTO_STR_CHECK_TENSION_RECT(ByRef d As Double, ByRef b As Double, ByRef P As Double, ByRef Mx As Double, ByRef Myy As Double,
                                                      ByRef Pt As Double, ByRef Mtx As Double, ByRef Mrx As Double, ByRef Mty As Double,
                                                      ByRef Mry As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2,
                                                      ByRef f1 As Double, ByRef f2 As Double, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim theta As Double
            ' theta is found only when the y moment differs from resource constant 8. Otherwise it
            ' keeps the Double default of 0, so in ratio2 Cos gives 1 and Sin gives 0, and only
            ' the depth lever arm counts.
            If Myy <> BinaryResources.GetDouble(8) Then
                theta = GeometryHelpers.FindAnglefromX(Mx, Myy, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            End If
            report.Add_SimpleText(TextDecoder.Decode("", 60668))
            report.Add_SimpleEqual(GeometryHelpers.ConfigTextThirteen, TextDecoder.Decode("", 63152), CStr(Math.Round(GeometryHelpers.DEG(theta), BinaryResources.GetInt(3))), TextDecoder.Decode("", 59558))

            ' ratio1 adds the absolute axial and two bending ratios against the tension and moment
            ' capacities.
            Dim ratio1 As Double = Math.Abs(P) / Pt + Math.Abs(Mx) / Mtx + Math.Abs(Myy) / Mty
            report.Add_ThreeFractionsAddSubtract(TextDecoder.Decode("", 62561), TextDecoder.Decode("", 62543), "", BinaryResources.GetInt(0), TextDecoder.Decode("", 57604), TextDecoder.Decode("", 63573), "", TextDecoder.Decode("", 57604), TextDecoder.Decode("", 59453), "", TextDecoder.Decode("", 59490), CStr(BinaryResources.GetInt(0)), TextDecoder.Decode("", 59660), TextDecoder.Decode("", 59302), "", TextDecoder.Decode("", 59660), TextDecoder.Decode("", 58187), "", TextDecoder.Decode("", 59490), CStr(BinaryResources.GetInt(0)), TextDecoder.Decode("", 59660), TextDecoder.Decode("", 61184), "", TextDecoder.Decode("", 59660), TextDecoder.Decode("", 60202), "", CStr(Math.Round(ratio1, BinaryResources.GetInt(0))), TextDecoder.Decode("", 62974))

            ' Each simple residual solves ratio1 = constant 9 for one moment: what is left after
            ' the axial term and the other axis's term, times that axis's capacity.
            Dim f1Simple As Double = (BinaryResources.GetDouble(9) - Math.Abs(P) / Pt - Math.Abs(Myy) / Mty) * Mtx
            Dim f2Simple As Double = (BinaryResources.GetDouble(9) - Math.Abs(P) / Pt - Math.Abs(Mx) / Mtx) * Mty
            report.Add_SimpleEqual(TextDecoder.Decode("", 59660), TextDecoder.Decode("", 61864), TextDecoder.Decode("", 60954) & CStr(Math.Round(f1Simple, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
            report.Add_SimpleEqual(TextDecoder.Decode("", 59660), TextDecoder.Decode("", 60695), TextDecoder.Decode("", 57904) & CStr(Math.Round(f2Simple, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
            report.Add_SimpleText(TextDecoder.Decode("", 58239))

            ' ratio2 uses P with its sign. The lever-arm term is d|cos theta|/(92 * Mrx) + b|sin
            ' theta|/(92 * Mry), where 92 stands for resource constant 92, scaled by Span times P.
            Dim ratio2 As Double = Math.Abs(Mx) / Mrx + Math.Abs(Myy) / Mry - projectManagerUnit.Span * P * (d * Math.Abs(Math.Cos(theta)) / (BinaryResources.GetDouble(92) * Mrx) + b * Math.Abs(Math.Sin(theta)) / (BinaryResources.GetDouble(92) * Mry))
            report.Add_SimpleEqual(TextDecoder.Decode("", 62561), TextDecoder.Decode("", 63251), TextDecoder.Decode("", 62382) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 61246) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 58347) & CStr(Math.Round(ratio2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59166))

            ' The combined residuals apply the same axial lever-arm term as ratio2 to each axis's
            ' capacity, removing the other axis's bending ratio.
            Dim f1Combined As Double = Mrx * (BinaryResources.GetDouble(9) - Math.Abs(Myy) / Mry - projectManagerUnit.Span * P * (d * Math.Abs(Math.Cos(theta)) / (BinaryResources.GetDouble(92) * Mrx) + b * Math.Abs(Math.Sin(theta)) / (BinaryResources.GetDouble(92) * Mry)))
            Dim f2Combined As Double = Mry * (BinaryResources.GetDouble(9) - Math.Abs(Mx) / Mrx - projectManagerUnit.Span * P * (d * Math.Abs(Math.Cos(theta)) / (BinaryResources.GetDouble(92) * Mrx) + b * Math.Abs(Math.Sin(theta)) / (BinaryResources.GetDouble(92) * Mry)))
            report.Add_SimpleEqual(TextDecoder.Decode("", 59660), TextDecoder.Decode("", 61348), TextDecoder.Decode("", 62262) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 61145) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 57416) & CStr(Math.Round(f1Combined, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
            report.Add_SimpleEqual(TextDecoder.Decode("", 59660), TextDecoder.Decode("", 60584), TextDecoder.Decode("", 60251) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 61145) & GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 57416) & CStr(Math.Round(f2Combined, projectManagerUnit.Flags)), projectManagerUnit.Packaging)

            ' The larger ratio governs, and a tie falls to the simple residuals below.
            AASHTO_STR_CHECK_TENSION_RECT = Math.Max(ratio1, ratio2)
            report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 62561), "", TextDecoder.Decode("", 62561), TextDecoder.Decode("", 62543), TextDecoder.Decode("", 62561), TextDecoder.Decode("", 63251), CStr(Math.Round(AASHTO_STR_CHECK_TENSION_RECT, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59998))

            ' The residuals from the governing ratio are kept. Either pair is raised to at least
            ' resource constant 8 and logged under a heading for the case that applied.
            f1 = f1Simple
            f2 = f2Simple
            If ratio2 > ratio1 Then
                f1 = f1Combined
                f2 = f2Combined
                f1 = Math.Max(f1, BinaryResources.GetDouble(8))
                f2 = Math.Max(f2, BinaryResources.GetDouble(8))
                report.Add_SimpleText(TextDecoder.Decode("", 58815))
                report.Add_SimpleEqual(TextDecoder.Decode("", 59660), TextDecoder.Decode("", 61005), TextDecoder.Decode("", 63412) & CStr(Math.Round(f1, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
                report.Add_SimpleEqual(TextDecoder.Decode("", 59660), TextDecoder.Decode("", 61500), TextDecoder.Decode("", 57865) & CStr(Math.Round(f2, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
            Else
                f1 = Math.Max(f1, BinaryResources.GetDouble(8))
                f2 = Math.Max(f2, BinaryResources.GetDouble(8))
                report.Add_SimpleText(TextDecoder.Decode("", 58079))
                report.Add_SimpleEqual(TextDecoder.Decode("", 59660), TextDecoder.Decode("", 61005), TextDecoder.Decode("", 63479) & CStr(Math.Round(f1, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
                report.Add_SimpleEqual(TextDecoder.Decode("", 59660), TextDecoder.Decode("", 61500), TextDecoder.Decode("", 59560) & CStr(Math.Round(f2, projectManagerUnit.Flags)), projectManagerUnit.Packaging)
            End If

            Return AASHTO_STR_CHECK_TENSION_RECT
        End Function

        ''' <summary>
        ''' Returns the bending size factor. For wood types 1 and 2 it is one of two stored values,
        ''' depending on whether both converted dimensions are below a limit. For other wood types
        ''' it depends on isbottominput: bottom input takes a value from a table keyed by grade
        ''' type, and otherwise a power-law reduction applies once the converted length exceeds the
        ''' limit.
        ''' </summary>
        Public Function Cf_SizeEffectFactorFbo(ByRef Lx As Double, ByRef D As Double, ByVal b_GradeTypes As Integer, ByRef isbottominput As Boolean, ByRef f_tensionreducedstress As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef theWoodtype As Integer, ByRef report As FormulaFormatting.FractionBuilder) As Double

            Dim lxConverted As Double = Lx
            Dim LengthpostBottomdepthcomparedtoembedfrompilechart As Double = D
            report.Add_SimpleText(TextDecoder.Decode("", 61277))

            ' For a non-base unit system, the local copies are converted before any limit test:
            ' the length is scaled by the convertor's Dx and the second dimension by its
            ' DensityFactor. The caller's values stay unchanged, and the report below prints the
            ' unconverted inputs.
            If projectManagerUnit.UnitSystem > BinaryResources.GetInt(0) Then
                With UnitConversions.DetermineUnitConvertor(projectManagerUnit.UnitSystem, BinaryResources.GetInt(0))
                    lxConverted *= .Dx
                    LengthpostBottomdepthcomparedtoembedfrompilechart *= .DensityFactor
                End With
            End If
            report.Add_SimpleEqual(TextDecoder.Decode("", 59801), "", CStr(Math.Round(Lx, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63087))
            report.Add_SimpleEqual(TextDecoder.Decode("", 62180), "", CStr(Math.Round(D, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63087))
            ' Every path assigns the function result, so callers always get a value from one of
            ' these branches.
            Select Case theWoodtype
                Case 1, 2
                    report.Add_SimpleText(TextDecoder.Decode("", 58439))
                    ' Both dimensions must be strictly below resource constant 95 for the default
                    ' factor. If either one reaches the limit, the function returns resource
                    ' constant 247. The non-short-circuit And evaluates both tests.
                    If lxConverted < BinaryResources.GetDouble(95) And LengthpostBottomdepthcomparedtoembedfrompilechart < BinaryResources.GetDouble(95) Then
                        report.Add_SimpleEqual(TextDecoder.Decode("", 58629), TextDecoder.Decode("", 58146), TextDecoder.Decode("", 61311), TextDecoder.Decode("", 60554))
                        Cf_SizeEffectFactorFbo = BinaryResources.GetDouble(9)
                    Else
                        report.Add_SimpleEqual(TextDecoder.Decode("", 58629), TextDecoder.Decode("", 58146), TextDecoder.Decode("", 59039), TextDecoder.Decode("", 57406))

                        Cf_SizeEffectFactorFbo = BinaryResources.GetDouble(247)
                    End If

                Case Else
                    Dim PileWDepthOverWidthFactor As Double = BinaryResources.GetDouble(9)
                    ' With bottom input, grades 0, 1 and 2 each select a stored factor. Any other
                    ' grade keeps the default set above without writing a report line.
                    If isbottominput Then
                        report.Add_SimpleText(TextDecoder.Decode("", 58479))
                        Select Case b_GradeTypes
                            Case 0
                                PileWDepthOverWidthFactor = BinaryResources.GetDouble(2704)
                                report.Add_SimpleEqual(TextDecoder.Decode("", 58629), TextDecoder.Decode("", 58146), CStr(Math.Round(PileWDepthOverWidthFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58696))

                            Case 1
                                PileWDepthOverWidthFactor = BinaryResources.GetDouble(961)
                                report.Add_SimpleEqual(TextDecoder.Decode("", 58629), TextDecoder.Decode("", 58146), CStr(Math.Round(PileWDepthOverWidthFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62470))

                            Case 2
                                PileWDepthOverWidthFactor = BinaryResources.GetDouble(9)
                                report.Add_SimpleEqual(TextDecoder.Decode("", 58629), TextDecoder.Decode("", 58146), CStr(Math.Round(PileWDepthOverWidthFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62629))

                        End Select
                    Else
                        report.Add_SimpleText(TextDecoder.Decode("", 59597))

                        ' Only the converted length is tested here. The factor is (limit / length)
                        ' raised to resource constant 2705, so a longer member gets a smaller
                        ' factor. A length exactly at the limit takes the default branch.
                        If lxConverted > BinaryResources.GetDouble(95) Then
                            PileWDepthOverWidthFactor = (BinaryResources.GetDouble(95) / lxConverted) ^ BinaryResources.GetDouble(2705)

                            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 58629), TextDecoder.Decode("", 58146), TextDecoder.Decode("", 61052), "", TextDecoder.Decode("", 58735), TextDecoder.Decode("", 59801), TextDecoder.Decode("", 57839), TextDecoder.Decode("", 58735), CStr(Math.Round(PileWDepthOverWidthFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58557))
                        Else
                            report.Add_SimpleEqual(TextDecoder.Decode("", 58629), TextDecoder.Decode("", 58146), TextDecoder.Decode("", 61311), TextDecoder.Decode("", 61690))

                        End If
                    End If

                    Cf_SizeEffectFactorFbo = PileWDepthOverWidthFactor

            End Select

        End Function


        ''' <summary>
        ''' Returns the compression size factor. Wood types 1 and 2 follow the same two-value rule
        ''' as the bending factor. Other wood types use the grade type: grades 0 and 1 share one
        ''' stored value, and grade 2 picks one of three bands from the larger converted dimension.
        ''' Any other grade keeps the default.
        ''' </summary>
        Public Function Cf_SizeEffectFactorFco(ByRef Lx As Double, ByRef D As Double, ByVal b_GradeTypes As Integer, ByRef isbottominput As Boolean, ByRef f_tensionreducedstress As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef theWoodtype As Integer, ByRef report As FormulaFormatting.FractionBuilder) As Double

            Dim lxConverted As Double = Lx
            Dim LengthpostBottomdepthcomparedtoembedfrompilechart As Double = D
            report.Add_SimpleText(TextDecoder.Decode("", 58456))

            ' Unlike the bending factor, both local copies are scaled by the convertor's Dx.
            If projectManagerUnit.UnitSystem > BinaryResources.GetInt(0) Then
                With UnitConversions.DetermineUnitConvertor(projectManagerUnit.UnitSystem, BinaryResources.GetInt(0))
                    lxConverted *= .Dx
                    LengthpostBottomdepthcomparedtoembedfrompilechart *= .Dx
                End With
            End If
            report.Add_SimpleEqual(TextDecoder.Decode("", 57508), "", CStr(Math.Round(Lx, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61281))
            report.Add_SimpleEqual(TextDecoder.Decode("", 59454), "", CStr(Math.Round(D, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61281))
            Select Case theWoodtype
                Case 1, 2
                    report.Add_SimpleText(TextDecoder.Decode("", 58164))
                    If lxConverted < BinaryResources.GetDouble(95) And LengthpostBottomdepthcomparedtoembedfrompilechart < BinaryResources.GetDouble(95) Then
                        report.Add_SimpleEqual(TextDecoder.Decode("", 61773), TextDecoder.Decode("", 61788), TextDecoder.Decode("", 59084), TextDecoder.Decode("", 61985))
                        Cf_SizeEffectFactorFco = BinaryResources.GetDouble(9)
                    Else
                        report.Add_SimpleEqual(TextDecoder.Decode("", 61773), TextDecoder.Decode("", 61788), TextDecoder.Decode("", 58896), TextDecoder.Decode("", 58933))

                        Cf_SizeEffectFactorFco = BinaryResources.GetDouble(247)
                    End If


                Case Else
                    Dim c As Double = BinaryResources.GetDouble(9)
                    report.Add_SimpleText(TextDecoder.Decode("", 63356))

                    Select Case b_GradeTypes
                        Case 0
                            c = BinaryResources.GetDouble(102)
                            report.Add_SimpleEqual(TextDecoder.Decode("", 61773), TextDecoder.Decode("", 61788), TextDecoder.Decode("", 58780), TextDecoder.Decode("", 61535))

                        Case 1
                            c = BinaryResources.GetDouble(102)
                            report.Add_SimpleEqual(TextDecoder.Decode("", 61773), TextDecoder.Decode("", 61788), TextDecoder.Decode("", 58780), TextDecoder.Decode("", 60021))

                        Case 2
                            ' The band is chosen from the larger of the two converted dimensions,
                            ' so a single long side is enough to move a member into a higher band.
                            Dim maxLength As Double = Math.Max(lxConverted, LengthpostBottomdepthcomparedtoembedfrompilechart)
                            If maxLength <= BinaryResources.GetDouble(93) Then
                                c = BinaryResources.GetDouble(681)
                                report.Add_SimpleEqual(TextDecoder.Decode("", 61773), TextDecoder.Decode("", 61788), TextDecoder.Decode("", 60342), TextDecoder.Decode("", 57682))
                            ElseIf maxLength > BinaryResources.GetDouble(93) And If(Not (maxLength <= BinaryResources.GetDouble(95)), 1, 0) = BinaryResources.GetInt(1) Then
                                c = BinaryResources.GetDouble(9)
                                report.Add_SimpleEqual(TextDecoder.Decode("", 61773), TextDecoder.Decode("", 61788), TextDecoder.Decode("", 62448), TextDecoder.Decode("", 63392))
                            Else
                                c = BinaryResources.GetDouble(247)
                                report.Add_SimpleEqual(TextDecoder.Decode("", 61773), TextDecoder.Decode("", 61788), TextDecoder.Decode("", 58896), TextDecoder.Decode("", 62891))
                            End If
                    End Select

                    Cf_SizeEffectFactorFco = c

            End Select

        End Function
        ''' <summary>
        ''' Returns the tension size factor. Wood types 1 and 2 follow the same two-value rule as
        ''' the other size factors. For other wood types, grades 0 and 1 have their own stored
        ''' values, and grade 2 picks one of four bands from the larger converted dimension. Any
        ''' other grade keeps the default.
        ''' </summary>
        Public Function Cf_SizeEffectFactorFto(ByRef Lx As Double, ByRef D As Double, ByVal b_GradeTypes As Integer, ByRef isbottominput As Boolean, ByRef f_tensionreducedstress As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2, ByRef theWoodtype As Integer, ByRef report As FormulaFormatting.FractionBuilder) As Double

            Dim lxConverted As Double = Lx
            Dim LengthpostBottomdepthcomparedtoembedfrompilechart As Double = D
            report.Add_SimpleText(TextDecoder.Decode("", 59393))

            If projectManagerUnit.UnitSystem > BinaryResources.GetInt(0) Then
                With UnitConversions.DetermineUnitConvertor(projectManagerUnit.UnitSystem, BinaryResources.GetInt(0))
                    lxConverted *= .Dx
                    LengthpostBottomdepthcomparedtoembedfrompilechart *= .Dx
                End With
            End If
            report.Add_SimpleEqual(TextDecoder.Decode("", 61837), "", CStr(Math.Round(Lx, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59830))
            report.Add_SimpleEqual(TextDecoder.Decode("", 59010), "", CStr(Math.Round(D, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59830))
            Select Case theWoodtype
                Case 1, 2
                    report.Add_SimpleText(TextDecoder.Decode("", 63241))
                    If lxConverted < BinaryResources.GetDouble(95) And LengthpostBottomdepthcomparedtoembedfrompilechart < BinaryResources.GetDouble(95) Then
                        report.Add_SimpleEqual(TextDecoder.Decode("", 61504), TextDecoder.Decode("", 62408), TextDecoder.Decode("", 59394), TextDecoder.Decode("", 59999))
                        Cf_SizeEffectFactorFto = BinaryResources.GetDouble(9)
                    Else
                        report.Add_SimpleEqual(TextDecoder.Decode("", 61504), TextDecoder.Decode("", 62408), TextDecoder.Decode("", 59694), TextDecoder.Decode("", 61340))

                        Cf_SizeEffectFactorFto = BinaryResources.GetDouble(247)
                    End If

                Case Else
                    Dim c As Double = BinaryResources.GetDouble(9)
                    report.Add_SimpleText(TextDecoder.Decode("", 59534))

                    ' Grade 2 has one more band than the compression factor, with breakpoints at
                    ' resource constants 93, 85 and 95 tested in that order.
                    Select Case b_GradeTypes
                        Case 0
                            c = BinaryResources.GetDouble(52)
                            report.Add_SimpleEqual(TextDecoder.Decode("", 61504), TextDecoder.Decode("", 62408), TextDecoder.Decode("", 63429), TextDecoder.Decode("", 61838))

                        Case 1
                            c = BinaryResources.GetDouble(4)
                            report.Add_SimpleEqual(TextDecoder.Decode("", 61504), TextDecoder.Decode("", 62408), TextDecoder.Decode("", 59827), TextDecoder.Decode("", 62600))
                        Case 2
                            Dim maxLength As Double = Math.Max(lxConverted, LengthpostBottomdepthcomparedtoembedfrompilechart)
                            If maxLength <= BinaryResources.GetDouble(93) Then
                                c = BinaryResources.GetDouble(51)
                                report.Add_SimpleEqual(TextDecoder.Decode("", 61504), TextDecoder.Decode("", 62408), TextDecoder.Decode("", 62788), TextDecoder.Decode("", 57431))
                            ElseIf maxLength > BinaryResources.GetDouble(93) And If(Not (maxLength <= BinaryResources.GetDouble(85)), 1, 0) = BinaryResources.GetInt(1) Then
                                c = BinaryResources.GetDouble(102)
                                report.Add_SimpleEqual(TextDecoder.Decode("", 61504), TextDecoder.Decode("", 62408), TextDecoder.Decode("", 62027), TextDecoder.Decode("", 58657))
                            ElseIf maxLength > BinaryResources.GetDouble(85) And If(Not (maxLength <= BinaryResources.GetDouble(95)), 1, 0) = BinaryResources.GetInt(1) Then
                                c = BinaryResources.GetDouble(9)
                                report.Add_SimpleEqual(TextDecoder.Decode("", 61504), TextDecoder.Decode("", 62408), TextDecoder.Decode("", 61004), TextDecoder.Decode("", 59151))
                            Else
                                c = BinaryResources.GetDouble(247)
                                report.Add_SimpleEqual(TextDecoder.Decode("", 61504), TextDecoder.Decode("", 62408), TextDecoder.Decode("", 59694), TextDecoder.Decode("", 63411))
                            End If
                    End Select
                    Cf_SizeEffectFactorFto = c
            End Select
        End Function
        ''' <summary>
        ''' Returns a wet-service factor from two inputs: Te, converted by the convertor's Dx, and
        ''' the product Fbouy * Fc, converted by its DensityFactor. Only a product above resource
        ''' constant 502 combined with Te at or below resource constant 15 gives the alternate
        ''' value. Every other combination returns the default.
        ''' </summary>
        Public Function Cm_WetServiceFactorFbo(ByRef Te As Double, ByRef Fbouy As Double, ByRef Fc As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Fbouymod As Double = Te
            Dim EcAdjust As Double = Fbouy * Fc
            If projectManagerUnit.UnitSystem > BinaryResources.GetInt(0) Then
                With UnitConversions.DetermineUnitConvertor(projectManagerUnit.UnitSystem, BinaryResources.GetInt(0))
                    Fbouymod *= .Dx
                    EcAdjust *= .DensityFactor
                End With
            End If
            ' The product is tested first, so whenever it is small enough Te plays no part.
            If EcAdjust <= BinaryResources.GetDouble(502) Then
                Cm_WetServiceFactorFbo = BinaryResources.GetDouble(9)
            Else
                If Fbouymod <= BinaryResources.GetDouble(15) Then
                    Cm_WetServiceFactorFbo = BinaryResources.GetDouble(251)
                Else
                    Cm_WetServiceFactorFbo = BinaryResources.GetDouble(9)
                End If
            End If

        End Function


        ''' <summary>
        ''' Has the same body and thresholds as Cm_WetServiceFactorFbo, so for the same inputs the
        ''' two return the same factor.
        ''' </summary>
        Public Function AASHTO_Cm_WetServiceFactorFbo(ByRef Te As Double, ByRef Fbouy As Double, ByRef Fc As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Fbouymod As Double = Te
            Dim EcAdjust As Double = Fbouy * Fc
            If projectManagerUnit.UnitSystem > BinaryResources.GetInt(0) Then
                With UnitConversions.DetermineUnitConvertor(projectManagerUnit.UnitSystem, BinaryResources.GetInt(0))
                    Fbouymod *= .Dx
                    EcAdjust *= .DensityFactor
                End With
            End If

            If EcAdjust <= BinaryResources.GetDouble(502) Then
                AASHTO_Cm_WetServiceFactorFbo = BinaryResources.GetDouble(9)
            Else
                If Fbouymod <= BinaryResources.GetDouble(15) Then
                    AASHTO_Cm_WetServiceFactorFbo = BinaryResources.GetDouble(251)
                Else
                    AASHTO_Cm_WetServiceFactorFbo = BinaryResources.GetDouble(9)
                End If
            End If

        End Function

        ''' <summary>
        ''' Returns the compression wet-service factor from the converted Te and the product Fc_Perp
        ''' * Fc, using a product threshold of resource constant 234. A Te above resource constant
        ''' 15 gives resource constant 2706 whatever the product is. Otherwise the product chooses
        ''' between two values.
        ''' </summary>
        Public Function AASHTO_Cm_WetServiceFactorFco(ByRef Te As Double, ByRef Fc_Perp As Double, ByRef Fc As Double, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Fbouymod As Double = Te
            Dim EcAdjust As Double = Fc_Perp * Fc
            If projectManagerUnit.UnitSystem > BinaryResources.GetInt(0) Then
                With UnitConversions.DetermineUnitConvertor(projectManagerUnit.UnitSystem, BinaryResources.GetInt(0))
                    Fbouymod *= .Dx
                    EcAdjust *= .DensityFactor
                End With
            End If
            ' The two outer branches differ only in the value returned for small Te, since both
            ' give resource constant 2706 for larger Te.
            If EcAdjust <= BinaryResources.GetDouble(234) Then
                If Fbouymod <= BinaryResources.GetDouble(15) Then
                    AASHTO_Cm_WetServiceFactorFco = BinaryResources.GetDouble(9)
                Else
                    AASHTO_Cm_WetServiceFactorFco = BinaryResources.GetDouble(2706)
                End If
            Else
                If Fbouymod <= BinaryResources.GetDouble(15) Then
                    AASHTO_Cm_WetServiceFactorFco = BinaryResources.GetDouble(155)
                Else
                    AASHTO_Cm_WetServiceFactorFco = BinaryResources.GetDouble(2706)
                End If
            End If

        End Function

        ''' <summary>
        ''' Returns the flexure reference value (resource constant 2707) and logs it. Analyze and
        ''' ReturnFb divide Fb by it to form denTo.
        ''' </summary>
        Public Function Ckf_Flexure(ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim fbo As Double = BinaryResources.GetDouble(2707)
            report.Add_FractionSimple(TextDecoder.Decode("", 60886), TextDecoder.Decode("", 61124), TextDecoder.Decode("", 60376), "", TextDecoder.Decode("", 58213), "", CStr(Math.Round(fbo, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63514))

            Return fbo
        End Function
        ''' <summary>
        ''' Returns resource constant 2708 and logs it. Both callers here ignore the return value
        ''' and use the call only for the report line.
        ''' </summary>
        Public Function Ckf_Comp(ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim fbi As Double = BinaryResources.GetDouble(2708)
            report.Add_FractionSimple(TextDecoder.Decode("", 57899), TextDecoder.Decode("", 59884), TextDecoder.Decode("", 61297), "", TextDecoder.Decode("", 57429), "", CStr(Math.Round(fbi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60425))

            Return fbi
        End Function

    End Class
End Module
