''' <summary>
''' Computes one numeric factor from geometry and stiffness ratios by chaining piecewise blends of
''' fitted curves. getInteraction is the entry point that joins the pieces. It clamps its inputs,
''' then asks getaFL, getae and getFe for three values. Each of those picks a curve first by the L_D
''' bracket and then by the K bracket, and getInteraction blends them into k0 before multiplying by
''' a volatility factor (from vs), a delta factor (from h_L) and a constant. Bracket bounds and
''' divisors come from BinaryResources, curve coefficients from the private arrays, and no member
''' writes any field, so calls can come in any order.
''' </summary>
Public Class poulosDavis
    ''' <summary>
    ''' Coefficients {a, b, c, d} for a*Exp(b*s) + c*Exp(d*s), read only by
    ''' EvaluateForwardLoss10Term10. Every coefFL array below has the same layout and feeds the
    ''' single Term function that carries its own digits.
    ''' </summary>
    Private coefFL10K10 As Double() = {47, 0.00140971207653584, -6.2568, 0.0018585973351904}
    Private coefFL10K100 As Double() = {47, 0.00140971207653584, -5.48034, 0.00799352436291632}
    Private coefFL10K1000 As Double() = {47, 0.00140971207653584, -4.15229, 0.064732414614031}
    Private coefFL20K10 As Double() = {47, 0.00283407161543198, -7.09941, 0.000141358709398715}
    Private coefFL20K100 As Double() = {47, 0.00283407161543198, -5.93484, 0.0038044024355493}
    Private coefFL20K1000 As Double() = {47, 0.00283407161543198, -4.09971, 0.082598882634729}
    Private coefFL50K10 As Double() = {47, 0.0143464633505441, -7.73817, 0.0000510612205047919}
    Private coefFL50K100 As Double() = {47, 0.0143464633505441, -5.85656, 0.00160678078873322}
    Private coefFL50K1000 As Double() = {47, 0.0143464633505441, -3.03406, 0.121008941403365}
    Private coefFL100K10 As Double() = {47, 0.00974323336877008, -8.49296, 0.00002909808817048}
    Private coefFL100K100 As Double() = {47, 0.00974323336877008, -5.83628, 0.00191354534068655}
    Private coefFL100K1000 As Double() = {47, 0.00974323336877008, -2.43312, 0.122008036851276}
    ''' <summary>
    ''' The coefEL arrays use the same two-exponential layout as coefFL, and each is read only by
    ''' the geteL function with the matching suffix.
    ''' </summary>
    Private coefEL25K10 As Double() = {47, 0.00140971207653584, -4.6245, 3.502219}
    Private coefEL25K100 As Double() = {47, 0.00140971207653584, -3.66165, 16.326307}
    Private coefEL25K1000 As Double() = {47, 0.00140971207653584, -3.62476, 24.005081}
    Private coefEL50K10 As Double() = {47, 0.00283407161543198, -3.80752, 16.924013}
    Private coefEL50K100 As Double() = {47, 0.00283407161543198, -3.55598, 25.032711}
    Private coefEL50K1000 As Double() = {47, 0.00283407161543198, -3.59479, 31.54049}
    Private coefEL100K10 As Double() = {47, 0.0143464633505441, -4.19161, 13.524984}
    Private coefEL100K100 As Double() = {47, 0.0143464633505441, -4.055, 25.903256}
    Private coefEL100K1000 As Double() = {47, 0.0143464633505441, -4.2805, 36.450418}
    ''' <summary>
    ''' Delta-basis coefficients, also two-exponential: coefDp5 feeds EvaluateDeltaBasis5, coefDp2_5
    ''' feeds Basis25, coefDp1_5 feeds Basis15 and coefDp1_2 feeds Basis12.
    ''' </summary>
    Private coefDp5 As Double() = {47, 0.00974323336877008, -10.17401, 3.3156435}
    Private coefDp2_5 As Double() = {47, 0.00974323336877008, -4.90748, 17.399137}
    Private coefDp1_5 As Double() = {47, 0.00974323336877008, -2.68816, 26.846046}
    Private coefDp1_2 As Double() = {47, 0.00974323336877008, 3.98122, 185.7716}
    ''' <summary>
    ''' The coefFeL arrays are read as a power law, a*s^b + c, by the FeeLoss Term functions, and
    ''' those functions clamp the result to the range 0 to 1.
    ''' </summary>
    Private coefFeL10K10 As Double() = {47, 0.00559713299116365, -6.27797, 0.00552965}
    Private coefFeL10K100 As Double() = {47, 0.00559713299116365, -5.06654, 0.02464288}
    Private coefFeL10K1000 As Double() = {47, 0.00559713299116365, -3.48694, 0.10113171}
    Private coefFeL20K10 As Double() = {47, 0.0113016785556508, -6.76892, 0.00533027}
    Private coefFeL20K100 As Double() = {47, 0.0113016785556508, -5.36208, 0.02835042}
    Private coefFeL20K1000 As Double() = {47, 0.0113016785556508, -2.8535, 0.0887286}
    Private coefFeL50K10 As Double() = {47, 0.0145199317986355, -7.3420159, 0.0003252}
    Private coefFeL50K100 As Double() = {47, 0.0145199317986355, -5.41491, 0.0074019}
    Private coefFeL50K1000 As Double() = {47, 0.0145199317986355, -2.3537, 0.084023}
    Private coefFeL100K10 As Double() = {47, 0.00970473309307429, -7.2511965, 0.00012802}
    Private coefFeL100K100 As Double() = {47, 0.00970473309307429, -5.39826, 0.0043513}
    Private coefFeL100K1000 As Double() = {47, 0.00970473309307429, -1.86773, 0.0667002}
    ''' <summary>
    ''' Volatility-basis coefficients in the two-exponential layout, read by
    ''' EvaluateVolatilityBasis15 and EvaluateVolatilityBasis35 respectively.
    ''' </summary>
    Private coefVs0_15 As Double() = {47, 0.00427655794370736, 2.4243, -0.639}
    Private coefVs0_35 As Double() = {47, 0.00456551787556311, 1.5438, -0.5073}
    ''' <summary>
    ''' Parameters are untyped, so they are Object and passed ByVal by default; reassigning S_D and
    ''' Eb_Es below does not change the caller's variables. The result is the product of four
    ''' factors, or exactly 0 when the spacing ratio is past its upper bound.
    ''' </summary>
    Public Function getInteraction(L_D, S_D, K, h_L, vs, Eb_Es)
        ' Spacing above the GetInt(42) bound returns 0 directly instead of extrapolating any curve
        ' past its fitted range.
        If S_D > BinaryResources.GetInt(42) Then
            getInteraction = 0
        Else
            ' This branch already guarantees S_D is at most GetInt(42), so only the lower clamp
            ' can change the value. For example, 0.5 becomes 1, which also keeps the power-law
            ' base in the FeeLoss terms at 1 or more.
            S_D = Math.Min(BinaryResources.GetInt(42), Math.Max(S_D, 1))
            ' Eb_Es is held between 1 and GetInt(1381), the same upper bound the K brackets use
            ' for their last blended range.
            Eb_Es = Math.Min(BinaryResources.GetInt(1381), Math.Max(Eb_Es, 1))
            ' fL and ae both depend on S_D, L_D and K. fL uses four L_D brackets, and ae uses
            ' three brackets that start at a different bound.
            Dim fL As Double = getaFL(S_D, L_D, K)
            Dim ae As Double = getae(S_D, L_D, K)
            ' Fe is the only base value driven by Eb_Es instead of S_D. getFe clamps its output,
            ' so Fe always lies between GetDouble(8) and GetDouble(9).
            Dim Fe As Double = getFe(Eb_Es, L_D, K)
            ' Linear blend from fL (Fe = 0) toward ae (Fe = 1). For example, fL = 0.6, ae = 0.4
            ' and Fe = 0.25 give 0.6 - 0.25*0.2 = 0.55.
            Dim k0 As Double = fL - Fe * (fL - ae)

            ' FVS depends on vs and dp depends on h_L, and both also take the clamped S_D, so
            ' their curves are evaluated at no less than 1.
            Dim FVS As Double = EvaluateVolatilityFactor(S_D, vs)
            Dim dp As Double = EvaluateDeltaFactor(S_D, h_L)
            Dim ki As Double = BinaryResources.GetDouble(247)
            ' Plain product, so any factor that comes out as 0 makes the whole result 0. The
            ' volatility factor falls back to 1 above its range and then leaves the product
            ' unchanged.
            getInteraction = dp * FVS * ki * k0
        End If
        Return getInteraction
    End Function
    ''' <summary>
    ''' Chooses a volatility multiplier by vs: the 0.15 basis alone at or below GetDouble(286), a
    ''' weighted mix of both bases up to GetDouble(103), and 1 otherwise.
    ''' </summary>
    Public Function EvaluateVolatilityFactor(ByVal s_d, ByVal vs)
        ' vs at or below the first bound uses the first basis alone, whatever its distance below
        ' the bound.
        If (vs <= BinaryResources.GetDouble(286)) Then
            EvaluateVolatilityFactor = EvaluateVolatilityBasis15(s_d)
        ElseIf (vs <= BinaryResources.GetDouble(103) And vs > BinaryResources.GetDouble(286)) Then
            ' Both weights share the divisor GetDouble(82). With lower bound L, upper bound U and
            ' divisor w, X1 + X2 = 2 - (U - L)/w, so the mix is a true average only when w equals
            ' U - L.
            Dim X1 As Double = 1 - (vs - BinaryResources.GetDouble(286)) / BinaryResources.GetDouble(82)
            Dim X2 As Double = 1 - (BinaryResources.GetDouble(103) - vs) / BinaryResources.GetDouble(82)
            ' As vs rises from L to U, X1 falls and X2 rises by the same amount, shifting weight
            ' from basis 15 to basis 35.
            EvaluateVolatilityFactor = X1 * EvaluateVolatilityBasis15(s_d) + X2 * EvaluateVolatilityBasis35(s_d)
        ElseIf (vs <= BinaryResources.GetDouble(103) And False) Then
            Dim Y1 As Double = 1 - (vs - BinaryResources.GetDouble(103)) / BinaryResources.GetDouble(286)
            Dim Y2 As Double = 1 - (BinaryResources.GetDouble(17) - vs) / BinaryResources.GetDouble(286)
            EvaluateVolatilityFactor = Y1 * EvaluateVolatilityBasis35(s_d) + Y2 * BinaryResources.GetDouble(9)
        Else
            ' Any vs above the mixed range yields 1, so volatility then drops out of
            ' getInteraction's product.
            EvaluateVolatilityFactor = 1
        End If
    End Function
    ''' <summary>
    ''' Two-exponential curve in s_d built from coefVs0_15. "^" is not used here, so negative s_d is
    ''' still accepted.
    ''' </summary>
    Public Function EvaluateVolatilityBasis15(ByVal S_d)
        EvaluateVolatilityBasis15 = coefVs0_15(0) * Math.Exp(coefVs0_15(1) * S_d) + coefVs0_15(2) * Math.Exp(coefVs0_15(3) * S_d)
    End Function
    ''' <summary>
    ''' Same form as the 0.15 basis but built from coefVs0_35. It is reached only through the mixed
    ''' vs range.
    ''' </summary>
    Public Function EvaluateVolatilityBasis35(ByVal S_d)
        EvaluateVolatilityBasis35 = coefVs0_35(0) * Math.Exp(coefVs0_35(1) * S_d) + coefVs0_35(2) * Math.Exp(coefVs0_35(3) * S_d)
    End Function
    ''' <summary>
    ''' Chooses a delta multiplier by h_L across five ranges. Four basis curves are used alone at
    ''' the two ends and blended pairwise in between: 12 with 15, 15 with 25, then 25 with 5.
    ''' </summary>
    Public Function EvaluateDeltaFactor(ByVal s_d, ByVal h_L)
        ' h_L at or below GetDouble(51) uses basis 12 unchanged.
        If h_L <= BinaryResources.GetDouble(51) Then
            EvaluateDeltaFactor = EvaluateDeltaBasis12(s_d)
        ElseIf (h_L <= BinaryResources.GetDouble(83) And h_L > BinaryResources.GetDouble(51)) Then
            ' Divisor GetDouble(5). By the same algebra as the volatility mix, X1 + X2 equals 1
            ' only when this divisor matches GetDouble(83) - GetDouble(51).
            Dim X1 As Double = 1 - (h_L - BinaryResources.GetDouble(51)) / BinaryResources.GetDouble(5)
            Dim X2 As Double = 1 - (BinaryResources.GetDouble(83) - h_L) / BinaryResources.GetDouble(5)
            EvaluateDeltaFactor = X1 * EvaluateDeltaBasis12(s_d) + X2 * EvaluateDeltaBasis15(s_d)
        ElseIf (h_L <= BinaryResources.GetDouble(101) And BinaryResources.GetDouble(83) < h_L) Then
            ' The divisor here is the literal 1, so Y1 + Y2 = 2 - (U - L). The pair sums to one
            ' only when the two bounds GetDouble(83) and GetDouble(101) differ by exactly 1.
            Dim Y1 As Double = 1 - (h_L - BinaryResources.GetDouble(83)) / 1
            Dim Y2 As Double = 1 - (BinaryResources.GetDouble(101) - h_L) / 1
            EvaluateDeltaFactor = Y1 * EvaluateDeltaBasis15(s_d) + Y2 * EvaluateDeltaBasis25(s_d)
        ElseIf (h_L <= BinaryResources.GetInt(16) And BinaryResources.GetDouble(101) < h_L) Then
            ' The divisor is GetDouble(101), which is also this range's lower bound L. With upper
            ' bound U, z1 + z2 = 2 - (U - L)/L, which is 1 only when U = 2L.
            Dim z1 As Double = 1 - (h_L - BinaryResources.GetDouble(101)) / BinaryResources.GetDouble(101)
            ' The upper bound comes from GetInt(16) while the lower bound is a double. The
            ' comparison and subtraction mix the two types through Object late binding.
            Dim z2 As Double = 1 - (BinaryResources.GetInt(16) - h_L) / BinaryResources.GetDouble(101)
            EvaluateDeltaFactor = z1 * EvaluateDeltaBasis25(s_d) + z2 * EvaluateDeltaBasis5(s_d)
        Else
            ' Past the last bound h_L no longer affects the result, and only basis 5 of s_d
            ' remains.
            EvaluateDeltaFactor = EvaluateDeltaBasis5(s_d)
        End If
    End Function

    ''' <summary>
    ''' Delta basis built from coefDp5, used alone for the largest h_L values and blended with basis
    ''' 25 just below them.
    ''' </summary>
    Public Function EvaluateDeltaBasis5(ByVal S_d)
        EvaluateDeltaBasis5 = coefDp5(0) * Math.Exp(coefDp5(1) * S_d) + coefDp5(2) * Math.Exp(coefDp5(3) * S_d)
    End Function

    ''' <summary>
    ''' Delta basis built from coefDp2_5. It appears in two blended ranges, weighted against basis
    ''' 15 below and basis 5 above.
    ''' </summary>
    Public Function EvaluateDeltaBasis25(ByVal S_d)
        EvaluateDeltaBasis25 = coefDp2_5(0) * Math.Exp(coefDp2_5(1) * S_d) + coefDp2_5(2) * Math.Exp(coefDp2_5(3) * S_d)
    End Function
    ''' <summary>
    ''' Delta basis built from coefDp1_5. It is shared by the first and second blended ranges.
    ''' </summary>
    Public Function EvaluateDeltaBasis15(ByVal S_d)
        EvaluateDeltaBasis15 = coefDp1_5(0) * Math.Exp(coefDp1_5(1) * S_d) + coefDp1_5(2) * Math.Exp(coefDp1_5(3) * S_d)
    End Function
    ''' <summary>
    ''' Delta basis built from coefDp1_2, used alone at the smallest h_L and blended with basis 15
    ''' just above.
    ''' </summary>
    Public Function EvaluateDeltaBasis12(ByVal S_d)
        EvaluateDeltaBasis12 = coefDp1_2(0) * Math.Exp(coefDp1_2(1) * S_d) + coefDp1_2(2) * Math.Exp(coefDp1_2(3) * S_d)
    End Function

    ''' <summary>
    ''' Outer L_D bracket for fL. Each branch calls one or two EvaluateForwardLoss functions, which
    ''' then pick their own K bracket, so the result is a two-level piecewise blend.
    ''' </summary>
    Public Function getaFL(ByVal S_D, ByVal L_D, ByVal k)
        Dim aFL As Double
        ' At or below GetInt(21), only the 10 family is used.
        If (L_D <= BinaryResources.GetInt(21)) Then
            aFL = EvaluateForwardLoss10(S_D, k)
        ElseIf (L_D <= BinaryResources.GetInt(42) And BinaryResources.GetInt(21) < L_D) Then
            ' The divisor equals the lower bound GetInt(21). The "/" operator is floating-point in
            ' VB even for integer operands, so the weights are not truncated.
            Dim X1 As Double = 1 - (L_D - BinaryResources.GetInt(21)) / BinaryResources.GetInt(21)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(42) - L_D) / BinaryResources.GetInt(21)
            aFL = X1 * EvaluateForwardLoss10(S_D, k) + X2 * EvaluateForwardLoss20(S_D, k)
        ElseIf (L_D <= BinaryResources.GetInt(54) And BinaryResources.GetInt(42) < L_D) Then
            ' This range uses its own divisor, GetInt(76), shared by both weights so they change
            ' in step as L_D moves.
            Dim Y1 As Double = 1 - (L_D - BinaryResources.GetInt(42)) / BinaryResources.GetInt(76)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(54) - L_D) / BinaryResources.GetInt(76)
            aFL = Y1 * EvaluateForwardLoss20(S_D, k) + Y2 * EvaluateForwardLoss50(S_D, k)
        ElseIf (L_D <= BinaryResources.GetInt(45) And BinaryResources.GetInt(54) < L_D) Then
            ' The divisor is the lower bound GetInt(54). As with the other ranges, z1 + z2 is 1
            ' only when the upper bound is twice the lower one.
            Dim z1 As Double = 1 - (L_D - BinaryResources.GetInt(54)) / BinaryResources.GetInt(54)
            Dim z2 As Double = 1 - (BinaryResources.GetInt(45) - L_D) / BinaryResources.GetInt(54)
            aFL = z1 * EvaluateForwardLoss50(S_D, k) + z2 * EvaluateForwardLoss100(S_D, k)
        Else
            ' L_D above GetInt(45) falls back to the 100 family alone.
            aFL = EvaluateForwardLoss100(S_D, k)
        End If
        Return aFL
    End Function
    ''' <summary>
    ''' Inner K bracket for the 10 family: Term10 up to GetInt(21), a Term10/Term100 mix up to
    ''' GetInt(45), a Term100/Term1000 mix up to GetInt(1381), and Term1000 beyond.
    ''' </summary>
    Public Function EvaluateForwardLoss10(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            EvaluateForwardLoss10 = EvaluateForwardLoss10Term10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            ' Both weights of the first mix divide by GetInt(362), so K moving by that amount
            ' shifts weight fully from one term to the other.
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            EvaluateForwardLoss10 = X1 * EvaluateForwardLoss10Term10(s_d) + X2 * EvaluateForwardLoss10Term100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            ' The second mix divides by GetInt(1932) instead, so it spans a wider K interval than
            ' the first.
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            EvaluateForwardLoss10 = Y1 * EvaluateForwardLoss10Term100(s_d) + Y2 * EvaluateForwardLoss10Term1000(s_d)
        Else
            ' K above GetInt(1381) uses Term1000 alone. getInteraction does not clamp K, so any
            ' large K ends up here.
            EvaluateForwardLoss10 = EvaluateForwardLoss10Term1000(s_d)
        End If
    End Function

    ''' <summary>
    ''' Same K brackets and divisors as EvaluateForwardLoss10, applied to the 20 family terms.
    ''' </summary>
    Public Function EvaluateForwardLoss20(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            EvaluateForwardLoss20 = EvaluateForwardLoss20Term10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            EvaluateForwardLoss20 = X1 * EvaluateForwardLoss20Term10(s_d) + X2 * EvaluateForwardLoss20Term100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            EvaluateForwardLoss20 = Y1 * EvaluateForwardLoss20Term100(s_d) + Y2 * EvaluateForwardLoss20Term1000(s_d)
        Else
            EvaluateForwardLoss20 = EvaluateForwardLoss20Term1000(s_d)
        End If
    End Function
    ''' <summary>
    ''' Same K brackets and divisors, for the 50 family. getaFL reaches it from two neighbouring L_D
    ''' ranges.
    ''' </summary>
    Public Function EvaluateForwardLoss50(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            EvaluateForwardLoss50 = EvaluateForwardLoss50Term10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            EvaluateForwardLoss50 = X1 * EvaluateForwardLoss50Term10(s_d) + X2 * EvaluateForwardLoss50Term100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            EvaluateForwardLoss50 = Y1 * EvaluateForwardLoss50Term100(s_d) + Y2 * EvaluateForwardLoss50Term1000(s_d)
        Else
            EvaluateForwardLoss50 = EvaluateForwardLoss50Term1000(s_d)
        End If
    End Function
    ''' <summary>
    ''' Same K brackets for the 100 family, which getaFL also uses alone for L_D beyond its last
    ''' bound.
    ''' </summary>
    Public Function EvaluateForwardLoss100(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            EvaluateForwardLoss100 = EvaluateForwardLoss100Term10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            EvaluateForwardLoss100 = X1 * EvaluateForwardLoss100Term10(s_d) + X2 * EvaluateForwardLoss100Term100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            EvaluateForwardLoss100 = Y1 * EvaluateForwardLoss100Term100(s_d) + Y2 * EvaluateForwardLoss100Term1000(s_d)
        Else
            EvaluateForwardLoss100 = EvaluateForwardLoss100Term1000(s_d)
        End If
    End Function

    ''' <summary>
    ''' a*Exp(b*s) + c*Exp(d*s) with coefFL10K10. Each Term function below differs only in the array
    ''' it reads.
    ''' </summary>
    Public Function EvaluateForwardLoss10Term10(ByVal S_d)
        EvaluateForwardLoss10Term10 = coefFL10K10(0) * Math.Exp(coefFL10K10(1) * S_d) + coefFL10K10(2) * Math.Exp(coefFL10K10(3) * S_d)
    End Function
    Public Function EvaluateForwardLoss10Term100(ByVal S_d)
        EvaluateForwardLoss10Term100 = coefFL10K100(0) * Math.Exp(coefFL10K100(1) * S_d) + coefFL10K100(2) * Math.Exp(coefFL10K100(3) * S_d)
    End Function

    ''' <summary>
    ''' Term at the largest K bracket of the 10 family, from coefFL10K1000.
    ''' </summary>
    Public Function EvaluateForwardLoss10Term1000(ByVal S_d)
        EvaluateForwardLoss10Term1000 = coefFL10K1000(0) * Math.Exp(coefFL10K1000(1) * S_d) + coefFL10K1000(2) * Math.Exp(coefFL10K1000(3) * S_d)
    End Function
    Public Function EvaluateForwardLoss20Term10(ByVal S_d)
        EvaluateForwardLoss20Term10 = coefFL20K10(0) * Math.Exp(coefFL20K10(1) * S_d) + coefFL20K10(2) * Math.Exp(coefFL20K10(3) * S_d)
    End Function
    Public Function EvaluateForwardLoss20Term100(ByVal S_d)
        EvaluateForwardLoss20Term100 = coefFL20K100(0) * Math.Exp(coefFL20K100(1) * S_d) + coefFL20K100(2) * Math.Exp(coefFL20K100(3) * S_d)
    End Function

    ''' <summary>
    ''' Largest-K term of the 20 family, from coefFL20K1000.
    ''' </summary>
    Public Function EvaluateForwardLoss20Term1000(ByVal S_d)
        EvaluateForwardLoss20Term1000 = coefFL20K1000(0) * Math.Exp(coefFL20K1000(1) * S_d) + coefFL20K1000(2) * Math.Exp(coefFL20K1000(3) * S_d)
    End Function
    Public Function EvaluateForwardLoss50Term10(ByVal S_d)
        EvaluateForwardLoss50Term10 = coefFL50K10(0) * Math.Exp(coefFL50K10(1) * S_d) + coefFL50K10(2) * Math.Exp(coefFL50K10(3) * S_d)
    End Function

    Public Function EvaluateForwardLoss50Term100(ByVal S_d)
        EvaluateForwardLoss50Term100 = coefFL50K100(0) * Math.Exp(coefFL50K100(1) * S_d) + coefFL50K100(2) * Math.Exp(coefFL50K100(3) * S_d)
    End Function
    ''' <summary>
    ''' Largest-K term of the 50 family, from coefFL50K1000.
    ''' </summary>
    Public Function EvaluateForwardLoss50Term1000(ByVal S_d)
        EvaluateForwardLoss50Term1000 = coefFL50K1000(0) * Math.Exp(coefFL50K1000(1) * S_d) + coefFL50K1000(2) * Math.Exp(coefFL50K1000(3) * S_d)
    End Function
    Public Function EvaluateForwardLoss100Term10(ByVal S_d)
        EvaluateForwardLoss100Term10 = coefFL100K10(0) * Math.Exp(coefFL100K10(1) * S_d) + coefFL100K10(2) * Math.Exp(coefFL100K10(3) * S_d)
    End Function
    Public Function EvaluateForwardLoss100Term100(ByVal S_d)
        EvaluateForwardLoss100Term100 = coefFL100K100(0) * Math.Exp(coefFL100K100(1) * S_d) + coefFL100K100(2) * Math.Exp(coefFL100K100(3) * S_d)
    End Function

    ''' <summary>
    ''' Largest-K term of the 100 family, reached whenever both L_D and K are past their last
    ''' bounds.
    ''' </summary>
    Public Function EvaluateForwardLoss100Term1000(ByVal S_d)
        EvaluateForwardLoss100Term1000 = coefFL100K1000(0) * Math.Exp(coefFL100K1000(1) * S_d) + coefFL100K1000(2) * Math.Exp(coefFL100K1000(3) * S_d)
    End Function

    ''' <summary>
    ''' Outer L_D bracket for ae, with three families (25, 50, 100). The first bound is GetInt(71),
    ''' not GetInt(21) as in getaFL.
    ''' </summary>
    Public Function getae(ByVal S_D, ByVal L_D, ByVal k)
        Dim ae As Double
        If (L_D <= BinaryResources.GetInt(71)) Then
            ae = geteL25(S_D, k)
        ElseIf (L_D <= BinaryResources.GetInt(54) And BinaryResources.GetInt(71) < L_D) Then
            ' The divisor equals the lower bound GetInt(71), so the weights sum to one only if
            ' GetInt(54) is twice that bound.
            Dim X1 As Double = 1 - (L_D - BinaryResources.GetInt(71)) / BinaryResources.GetInt(71)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(54) - L_D) / BinaryResources.GetInt(71)
            ae = X1 * geteL25(S_D, k) + X2 * geteL50(S_D, k)
        ElseIf (L_D <= BinaryResources.GetInt(45) And BinaryResources.GetInt(54) < L_D) Then
            ' This range shares its bounds GetInt(54) and GetInt(45) with getaFL's last blended
            ' range.
            Dim Y1 As Double = 1 - (L_D - BinaryResources.GetInt(54)) / BinaryResources.GetInt(54)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(45) - L_D) / BinaryResources.GetInt(54)
            ae = Y1 * geteL50(S_D, k) + Y2 * geteL100(S_D, k)
        Else
            ' L_D above GetInt(45) uses the 100 family alone.
            ae = geteL100(S_D, k)
        End If
        Return ae
    End Function
    ''' <summary>
    ''' K bracketing identical to EvaluateForwardLoss10, but over the geteL25 terms.
    ''' </summary>
    Public Function geteL25(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            geteL25 = geteL25K10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            geteL25 = X1 * geteL25K10(s_d) + X2 * geteL25K100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            geteL25 = Y1 * geteL25K100(s_d) + Y2 * geteL25K1000(s_d)
        Else
            geteL25 = geteL25K1000(s_d)
        End If
    End Function
    ''' <summary>
    ''' Same K brackets, over the geteL50 terms.
    ''' </summary>
    Public Function geteL50(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            geteL50 = geteL50K10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            geteL50 = X1 * geteL50K10(s_d) + X2 * geteL50K100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            geteL50 = Y1 * geteL50K100(s_d) + Y2 * geteL50K1000(s_d)
        Else
            geteL50 = geteL50K1000(s_d)
        End If
    End Function
    ''' <summary>
    ''' Same K brackets, over the geteL100 terms.
    ''' </summary>
    Public Function geteL100(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            geteL100 = geteL100K10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            geteL100 = X1 * geteL100K10(s_d) + X2 * geteL100K100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            geteL100 = Y1 * geteL100K100(s_d) + Y2 * geteL100K1000(s_d)
        Else
            geteL100 = geteL100K1000(s_d)
        End If
    End Function

    ''' <summary>
    ''' Two-exponential curve with coefEL25K10. The other geteL term functions repeat this form with
    ''' their own arrays.
    ''' </summary>
    Public Function geteL25K10(ByVal S_d)
        geteL25K10 = coefEL25K10(0) * Math.Exp(coefEL25K10(1) * S_d) + coefEL25K10(2) * Math.Exp(coefEL25K10(3) * S_d)
    End Function
    Public Function geteL25K100(ByVal S_d)
        geteL25K100 = coefEL25K100(0) * Math.Exp(coefEL25K100(1) * S_d) + coefEL25K100(2) * Math.Exp(coefEL25K100(3) * S_d)
    End Function

    Public Function geteL25K1000(ByVal S_d)
        geteL25K1000 = coefEL25K1000(0) * Math.Exp(coefEL25K1000(1) * S_d) + coefEL25K1000(2) * Math.Exp(coefEL25K1000(3) * S_d)
    End Function
    Public Function geteL50K10(ByVal S_d)
        geteL50K10 = coefEL50K10(0) * Math.Exp(coefEL50K10(1) * S_d) + coefEL50K10(2) * Math.Exp(coefEL50K10(3) * S_d)
    End Function

    Public Function geteL50K100(ByVal S_d)
        geteL50K100 = coefEL50K100(0) * Math.Exp(coefEL50K100(1) * S_d) + coefEL50K100(2) * Math.Exp(coefEL50K100(3) * S_d)
    End Function
    Public Function geteL50K1000(ByVal S_d)
        geteL50K1000 = coefEL50K1000(0) * Math.Exp(coefEL50K1000(1) * S_d) + coefEL50K1000(2) * Math.Exp(coefEL50K1000(3) * S_d)
    End Function
    Public Function geteL100K10(ByVal S_d)
        geteL100K10 = coefEL100K10(0) * Math.Exp(coefEL100K10(1) * S_d) + coefEL100K10(2) * Math.Exp(coefEL100K10(3) * S_d)
    End Function
    Public Function geteL100K100(ByVal S_d)
        geteL100K100 = coefEL100K100(0) * Math.Exp(coefEL100K100(1) * S_d) + coefEL100K100(2) * Math.Exp(coefEL100K100(3) * S_d)
    End Function
    Public Function geteL100K1000(ByVal S_d)
        ' Largest-K, largest-L_D curve for ae.
        geteL100K1000 = coefEL100K1000(0) * Math.Exp(coefEL100K1000(1) * S_d) + coefEL100K1000(2) * Math.Exp(coefEL100K1000(3) * S_d)
    End Function

    ''' <summary>
    ''' Same L_D brackets, divisors and family order as getaFL, but the first argument is the
    ''' clamped Eb_Es from getInteraction. Its value reaches the FeeLoss functions through their
    ''' parameter named s_d.
    ''' </summary>
    Public Function getFe(ByVal ES_EB, ByVal L_D, ByVal k)
        Dim fe As Double
        If (L_D <= BinaryResources.GetInt(21)) Then
            fe = EvaluateFeeLoss10(ES_EB, k)
        ElseIf (L_D <= BinaryResources.GetInt(42) And BinaryResources.GetInt(21) < L_D) Then
            Dim X1 As Double = 1 - (L_D - BinaryResources.GetInt(21)) / BinaryResources.GetInt(21)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(42) - L_D) / BinaryResources.GetInt(21)
            fe = X1 * EvaluateFeeLoss10(ES_EB, k) + X2 * EvaluateFeeLoss20(ES_EB, k)
        ElseIf (L_D <= BinaryResources.GetInt(54) And BinaryResources.GetInt(42) < L_D) Then
            Dim Y1 As Double = 1 - (L_D - BinaryResources.GetInt(42)) / BinaryResources.GetInt(76)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(54) - L_D) / BinaryResources.GetInt(76)
            fe = Y1 * EvaluateFeeLoss20(ES_EB, k) + Y2 * EvaluateFeeLoss50(ES_EB, k)
        ElseIf (L_D <= BinaryResources.GetInt(45) And BinaryResources.GetInt(54) < L_D) Then
            Dim z1 As Double = 1 - (L_D - BinaryResources.GetInt(54)) / BinaryResources.GetInt(54)
            Dim z2 As Double = 1 - (BinaryResources.GetInt(45) - L_D) / BinaryResources.GetInt(54)
            fe = z1 * EvaluateFeeLoss50(ES_EB, k) + z2 * EvaluateFeeLoss100(ES_EB, k)
        Else
            fe = EvaluateFeeLoss100(ES_EB, k)
        End If
        ' The final clamp bounds fe to [GetDouble(8), GetDouble(9)] after the blending. A blend
        ' whose weights do not sum to one therefore cannot push Fe outside that range.
        Return Math.Max(BinaryResources.GetDouble(8), Math.Min(BinaryResources.GetDouble(9), fe))
    End Function
    ''' <summary>
    ''' K bracketing identical to EvaluateForwardLoss10. The s_d argument here carries the stiffness
    ''' ratio passed down by getFe.
    ''' </summary>
    Public Function EvaluateFeeLoss10(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            EvaluateFeeLoss10 = EvaluateFeeLoss10Term10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            EvaluateFeeLoss10 = X1 * EvaluateFeeLoss10Term10(s_d) + X2 * EvaluateFeeLoss10Term100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            EvaluateFeeLoss10 = Y1 * EvaluateFeeLoss10Term100(s_d) + Y2 * EvaluateFeeLoss10Term1000(s_d)
        Else
            EvaluateFeeLoss10 = EvaluateFeeLoss10Term1000(s_d)
        End If
    End Function

    ''' <summary>
    ''' Same K brackets, over the FeeLoss20 power-law terms.
    ''' </summary>
    Public Function EvaluateFeeLoss20(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            EvaluateFeeLoss20 = EvaluateFeeLoss20Term10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            EvaluateFeeLoss20 = X1 * EvaluateFeeLoss20Term10(s_d) + X2 * EvaluateFeeLoss20Term100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            EvaluateFeeLoss20 = Y1 * EvaluateFeeLoss20Term100(s_d) + Y2 * EvaluateFeeLoss20Term1000(s_d)
        Else
            EvaluateFeeLoss20 = EvaluateFeeLoss20Term1000(s_d)
        End If
    End Function
    ''' <summary>
    ''' Same K brackets, over the FeeLoss50 terms.
    ''' </summary>
    Public Function EvaluateFeeLoss50(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            EvaluateFeeLoss50 = EvaluateFeeLoss50Term10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            EvaluateFeeLoss50 = X1 * EvaluateFeeLoss50Term10(s_d) + X2 * EvaluateFeeLoss50Term100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            EvaluateFeeLoss50 = Y1 * EvaluateFeeLoss50Term100(s_d) + Y2 * EvaluateFeeLoss50Term1000(s_d)
        Else
            EvaluateFeeLoss50 = EvaluateFeeLoss50Term1000(s_d)
        End If
    End Function
    ''' <summary>
    ''' Same K brackets, over the FeeLoss100 terms, which getFe also uses alone beyond the last L_D
    ''' bound.
    ''' </summary>
    Public Function EvaluateFeeLoss100(ByVal s_d, ByVal K)
        If (K <= BinaryResources.GetInt(21)) Then
            EvaluateFeeLoss100 = EvaluateFeeLoss100Term10(s_d)
        ElseIf (K <= BinaryResources.GetInt(45) And K > BinaryResources.GetInt(21)) Then
            Dim X1 As Double = 1 - (K - BinaryResources.GetInt(21)) / BinaryResources.GetInt(362)
            Dim X2 As Double = 1 - (BinaryResources.GetInt(45) - K) / BinaryResources.GetInt(362)
            EvaluateFeeLoss100 = X1 * EvaluateFeeLoss100Term10(s_d) + X2 * EvaluateFeeLoss100Term100(s_d)
        ElseIf (K <= BinaryResources.GetInt(1381) And BinaryResources.GetInt(45) < K) Then
            Dim Y1 As Double = 1 - (K - BinaryResources.GetInt(45)) / BinaryResources.GetInt(1932)
            Dim Y2 As Double = 1 - (BinaryResources.GetInt(1381) - K) / BinaryResources.GetInt(1932)
            EvaluateFeeLoss100 = Y1 * EvaluateFeeLoss100Term100(s_d) + Y2 * EvaluateFeeLoss100Term1000(s_d)
        Else
            EvaluateFeeLoss100 = EvaluateFeeLoss100Term1000(s_d)
        End If
    End Function

    ''' <summary>
    ''' Power law a*s^b + c clamped to [0, 1]. For example, a raw value of -0.2 becomes 0 and 1.3
    ''' becomes 1. With s at least 1 from getInteraction's clamp, "^" always has a positive base.
    ''' </summary>
    Public Function EvaluateFeeLoss10Term10(ByVal S_d)
        EvaluateFeeLoss10Term10 = Math.Min(1, Math.Max(0, coefFeL10K10(0) * S_d ^ coefFeL10K10(1) + coefFeL10K10(2)))
    End Function
    Public Function EvaluateFeeLoss10Term100(ByVal S_d)
        EvaluateFeeLoss10Term100 = Math.Min(1, Math.Max(0, coefFeL10K100(0) * S_d ^ coefFeL10K100(1) + coefFeL10K100(2)))
    End Function

    ''' <summary>
    ''' Clamped power-law term of the 10 family at the largest K bracket.
    ''' </summary>
    Public Function EvaluateFeeLoss10Term1000(ByVal S_d)
        EvaluateFeeLoss10Term1000 = Math.Min(1, Math.Max(0, coefFeL10K1000(0) * S_d ^ coefFeL10K1000(1) + coefFeL10K1000(2)))
    End Function
    Public Function EvaluateFeeLoss20Term10(ByVal S_d)
        EvaluateFeeLoss20Term10 = Math.Min(1, Math.Max(0, coefFeL20K10(0) * S_d ^ coefFeL20K10(1) + coefFeL20K10(2)))
    End Function
    Public Function EvaluateFeeLoss20Term100(ByVal S_d)
        EvaluateFeeLoss20Term100 = Math.Min(1, Math.Max(0, coefFeL20K100(0) * S_d ^ coefFeL20K100(1) + coefFeL20K100(2)))
    End Function

    ''' <summary>
    ''' Clamped power-law term of the 20 family at the largest K bracket.
    ''' </summary>
    Public Function EvaluateFeeLoss20Term1000(ByVal S_d)
        EvaluateFeeLoss20Term1000 = Math.Min(1, Math.Max(0, coefFeL20K1000(0) * S_d ^ coefFeL20K1000(1) + coefFeL20K1000(2)))
    End Function
    Public Function EvaluateFeeLoss50Term10(ByVal S_d)
        EvaluateFeeLoss50Term10 = Math.Min(1, Math.Max(0, coefFeL50K10(0) * S_d ^ coefFeL50K10(1) + coefFeL50K10(2)))
    End Function

    Public Function EvaluateFeeLoss50Term100(ByVal S_d)
        EvaluateFeeLoss50Term100 = Math.Min(1, Math.Max(0, coefFeL50K100(0) * S_d ^ coefFeL50K100(1) + coefFeL50K100(2)))
    End Function
    ''' <summary>
    ''' Clamped power-law term of the 50 family at the largest K bracket.
    ''' </summary>
    Public Function EvaluateFeeLoss50Term1000(ByVal S_d)
        EvaluateFeeLoss50Term1000 = Math.Min(1, Math.Max(0, coefFeL50K1000(0) * S_d ^ coefFeL50K1000(1) + coefFeL50K1000(2)))
    End Function
    Public Function EvaluateFeeLoss100Term10(ByVal S_d)
        EvaluateFeeLoss100Term10 = Math.Min(1, Math.Max(0, coefFeL100K10(0) * S_d ^ coefFeL100K10(1) + coefFeL100K10(2)))
    End Function
    Public Function EvaluateFeeLoss100Term100(ByVal S_d)
        EvaluateFeeLoss100Term100 = Math.Min(1, Math.Max(0, coefFeL100K100(0) * S_d ^ coefFeL100K100(1) + coefFeL100K100(2)))
    End Function

    ''' <summary>
    ''' Clamped power-law term of the 100 family at the largest K bracket, reached when both L_D and
    ''' K are past their last bounds.
    ''' </summary>
    Public Function EvaluateFeeLoss100Term1000(ByVal S_d)
        EvaluateFeeLoss100Term1000 = Math.Min(1, Math.Max(0, coefFeL100K1000(0) * S_d ^ coefFeL100K1000(1) + coefFeL100K1000(2)))
    End Function
End Class
