Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Returns (2·VEd/VcRd − 1)^2 when VEd is at least half of VcRd, and 0 otherwise. For
        ''' example, VEd 60 with VcRd 100 gives 0.04, VEd 100 gives 1, and VEd 40 gives 0. No
        ''' absolute value is taken, so a negative VEd always lands in the zero branch.
        ''' </summary>
        Private Function EC7_ReductionInMomentCap_DueToShear(ByRef VEd As Double, ByRef VcRd As Double, ByRef sb As FormulaFormatting.FractionBuilder, ByRef LRFD As String) As Double
            Dim rM_V_Red As Double = 0
            sb.Add_SimpleText("")
            ' The test is strict, but at VEd exactly 0.5·VcRd the other branch yields (1 − 1)^2 =
            ' 0, so both branches agree at the boundary.
            If VEd < 0.5 * VcRd Then
                rM_V_Red = 0
                sb.Add_TwoParameterMultiply("", "η1.2" & "= MEd/MEd.V,Red" & LRFD, "1", "", "VEd<0.5VcRd", LRFD & "≥VEd → η1.2=", 0, "")
            Else
                ' Squaring keeps the result non-negative. VEd above VcRd gives values above 1, for
                ' example 2.25 at VEd = 1.25·VcRd.
                rM_V_Red = (2 * VEd / VcRd - 1) ^ 2
                sb.Add_ParenthesesTwoParameterFractionMergeParameterParPower("", "(2*VEd/VcRd-1)" & LRFD, "", LRFD, "", "", "η1.2" & LRFD & "= MEd/MEd.V,Red=", "", "", "", "", "", Math.Round(rM_V_Red, 3), "")
            End If
            Return rM_V_Red
        End Function

        ''' <summary>
        ''' Builds the flexural buckling resistance about both axes. Along the way it selects a
        ''' buckling curve and alpha per axis, forms the buckling lengths, prints the Euler loads,
        ''' derives λ1, the non-dimensional slenderness, PHI and χ capped at 1, and then NbRd per
        ''' axis. The slenderness, χ and per-axis resistances are passed back ByRef, and the smaller
        ''' resistance is returned.
        ''' </summary>
        Private Function EC7_Design_CompressionBuckling_NbRd(ByRef section As SteelBeamXml.SteelBeamSection, ByRef member As SteelBeamXml.BeamCheckData, ByRef g_m0 As Double, ByRef fy As Double, ByRef steel As ProjectInfoHelper.ProjectInfo2,
                                                             ByRef g_m1 As Double, ByRef NcRd_x As Double, ByRef NcRd_y As Double, ByRef λDash_x As Double, ByRef λDash_y As Double, ByRef χx As Double, ByRef χy As Double, ByRef sb As FormulaFormatting.FractionBuilder) As Double
            ' EC7_ReturnBucklingCurve returns a curve index from 0 to 4, not a slenderness. The
            ' Boolean is its Hollow flag, so x is classified by the non-hollow branch and y by the
            ' hollow branch.
            Dim λbarx = EC7_ReturnBucklingCurve(section, fy, False, steel, sb)
            Dim λbary = EC7_ReturnBucklingCurve(section, fy, True, steel, sb)

            ' The silent overload maps the curve index to alpha; an index outside 0–4 yields 0.
            Dim αx = EC7_ReturnImperfectionFactor_Alpha(λbarx)
            sb.Add_SimpleEqual("αx" & GeometryHelpers.ConfigTextSeven, "", Math.Round(αx, 3), "")
            Dim αy = EC7_ReturnImperfectionFactor_Alpha(λbary)
            sb.Add_SimpleEqual("αy" & GeometryHelpers.ConfigTextSeven, "y", Math.Round(αy, 3), "")

            'Buckling Length
            Dim bucklingLengthX = member.Lx * member.Kx
            ' Buckling length is the member length times its effective-length factor. The same
            ' value feeds both the Euler load and the slenderness.
            Dim bucklingLengthY = member.Ly * member.Ky

            'Elastic Buckling Load---------------------------------------------------------------------
            Euler_Buckling_Load(section.E, section.Ixx, bucklingLengthX, steel, sb, "l", "x", "", "Flexural Buckling")
            ' The Euler loads are only printed here; their return values are discarded.
            Euler_Buckling_Load(section.E, section.Iyy, bucklingLengthY, steel, sb, "", "y", "", "Flexural Buckling")

            '==========================================================================================
            'Flexural Buckling
            '==========================================================================================
            Dim λ0 = EC7_Compression_FlexuralBuckling_Lamda1(section.E, fy, steel, sb)
            ' Slenderness is buckling length times steel.Scale over (radius of gyration × λ0),
            ' computed by the seven-argument overload.
            Dim λDash_xx = EC7_Compression_Bucling_LamdaDash(section.A, bucklingLengthX, section.rX, λ0, steel, sb, "x,") 'EC3-1-1 cl.6.3.1.3
            Dim λDash_yy = EC7_Compression_Bucling_LamdaDash(section.A, bucklingLengthY, section.rY, λ0, steel, sb, "y") 'EC3-1-1 cl.6.3.1.3
            λDash_x = λDash_xx
            λDash_y = λDash_yy

            ' PHI follows 0.5·(1 + α(λ − 0.2) + λ²); see EC7_Compression_Buckling_PHIfactor.
            Dim PHIx = EC7_Compression_Buckling_PHIfactor(αx, λDash_xx, sb, "x,")
            Dim PHIy = EC7_Compression_Buckling_PHIfactor(αy, λDash_yy, sb, "y")

            χx = EC7_Compression_Bucling_Xfactor(PHIx, λDash_xx, sb, "x,")
            χx = Math.Min(χx, 1.0#)
            χy = EC7_Compression_Bucling_Xfactor(PHIy, λDash_yy, sb, "y")
            χy = Math.Min(χy, 1.0#)

            '----------------------------------------------------------------
            'Section is Class 3 or lower Effective area should be considered then--------------------------
            NcRd_x = χx * section.A * fy * steel.Ratio / g_m1
            ' Both axes use the gross area A, fy scaled by steel.Ratio, and g_m1; only χ differs
            ' between them.
            NcRd_y = χy * section.A * fy * steel.Ratio / g_m1

            sb.Add_FractionTwoByOneExtended("Flexural Buckling", "Euler Buckling Load Nb, x-z-axis Flexural", "Nb,Rd,", "x,", "", "=χx*A*fy*ac/γm1", "", "", GeometryHelpers.ConfigTextNine, "*", "", Math.Round(NcRd_x, steel.Style), steel.Material, Math.Round(χx * section.A, steel.Precision), 1, 1, Math.Round(fy, steel.Style), 1, Math.Round(g_m1, 3))
            sb.Add_FractionTwoByOneExtended("Flexural Buckling", "Euler Buckling Load Nb, y-z-axis Flexural", "Nb,Rd,", "y", "", "=χx*A*fy*ac/γm1", "", "", GeometryHelpers.ConfigTextNine, "*", "", Math.Round(NcRd_y, steel.Style), steel.Material, Math.Round(χy * section.A, steel.Precision), 1, 1, Math.Round(fy, steel.Style), 1, Math.Round(g_m1, 3))

            ' The smaller axis resistance governs and is returned.
            Return Math.Min(NcRd_x, NcRd_y)
        End Function

        ''' <summary>
        ''' Example: α 0.34 and λ 1.0 give PHI 1.136, and χ = 1/(1.136 + √(1.2905 − 1)) ≈ 0.597. No
        ''' cap is applied here. At λ 0 the result is 1/(1 − 0.2α), above 1, which is why
        ''' EC7_Design_CompressionBuckling_NbRd caps it.
        ''' </summary>
        Private Function EC7_Compression_Bucling_Xfactor(ByVal PHI As Double, ByVal LamdaDash As Double, ByRef sb As FormulaFormatting.FractionBuilder, ByRef xORyORz As String) As Double
            Dim Factor = 1 / (PHI + Math.Sqrt(PHI ^ 2 - LamdaDash ^ 2))
            sb.Add_FractionOneByOneMergeParTwoPowerPower("1", xORyORz, "PHI", "", "", GeometryHelpers.ConfigTextTwo, xORyORz, "", "+", GeometryHelpers.ConfigTextTwo, xORyORz, "0.5", "λDash", GeometryHelpers.ConfigTextOne, "χ" & xORyORz, "0.5", "[PHI+(PHI^2-λDash^2)]", Math.Round(Factor, 3), "")
            Return Factor
        End Function

        ''' <summary>
        ''' This overload prints nothing and returns √(A·λ·Spacing/rII), with Spacing read from oYY.
        ''' </summary>
        Private Function EC7_Compression_Bucling_LamdaDash(ByRef A As Double, ByRef λ As Double, ByRef rII As Double, ByRef oYY As ProjectInfoHelper.ProjectInfo2) As Double
            Dim LλCRIT As Double = oYY.Spacing
            Return (Math.Sqrt(A * λ * LλCRIT / rII))
        End Function

        Private Function EC7_Compression_Bucling_LamdaDash(ByRef A As Double, ByRef L As Double, ByRef rxx As Double, ByRef len_λ1_xx As Double, ByRef section As ProjectInfoHelper.ProjectInfo2, ByRef sb As FormulaFormatting.FractionBuilder, ByRef xORyORz As String) As Double
            ' Example with Scale 1: L 3000, r 50 and λ1 76.4 give 3000 / (50 × 76.4) ≈ 0.785. A
            ' zero r or λ1 gives infinity.
            Dim λratioX = (L * section.Scale / (rxx * len_λ1_xx))
            sb.Add_FractionOneByTwoExtended(GeometryHelpers.ConfigTextOne, "λdash," & xORyORz, "=", "λ" & xORyORz, "", "λ1", xORyORz, "", GeometryHelpers.ConfigTextOne, "λdash,x,y,z=", "", Math.Round(λratioX, 3), "", Math.Round(L, 3), 1, 1, Math.Round(rxx, section.Alignment), 1, Math.Round(len_λ1_xx, 3))
            Return λratioX
        End Function

        ''' <summary>
        ''' Gives the same kind of result as EC7_Design_CompressionBuckling_NbRd, but computes
        ''' slenderness inline from L·K·Scale/(r·λ1) and prints it differently. The per-axis values
        ''' are returned ByRef and the smaller resistance is returned.
        ''' </summary>
        Private Function EC7_FlexuralBuckling_NbRd(ByRef section As SteelBeamXml.SteelBeamSection, ByRef member As SteelBeamXml.BeamCheckData, ByRef g_m0 As Double, ByRef fy As Double, ByRef steel As ProjectInfoHelper.ProjectInfo2,
                                                  ByRef g_m1 As Double, ByRef χx As Double, ByRef χy As Double, ByRef NcRd_x As Double, ByRef NcRd_y As Double, ByRef λDash_x As Double, ByRef λDash_y As Double, ByRef sb As FormulaFormatting.FractionBuilder) As Double
            Dim len_λ1 = EC7_Compression_FlexuralBuckling_Lamda1(section.E, fy, steel, sb)
            ' Unlike the overload used elsewhere, the effective-length factor is applied inside
            ' this expression rather than through a precomputed buckling length.
            Dim λx = member.Lx * steel.Scale * member.Kx / (section.rX * len_λ1)
            Dim λy = member.Ly * steel.Scale * member.Ky / (section.rY * len_λ1)

            sb.Add_FractionTwoByTwo(GeometryHelpers.ConfigTextOne, "λ,z,y", "=", "x", "", "L", "x", "", "K", "x", "", GeometryHelpers.ConfigTextOne, "r", "", Math.Round(λx, 3), "Νεφέλη το ξερω οτι κατι μου ειπες αλλα ξεχασα")
            sb.Add_FractionTwoByTwo(GeometryHelpers.ConfigTextOne, "λ,y,z", "=", "y", "", "L", "y", "", "K", "y", "", GeometryHelpers.ConfigTextOne, "r", "", Math.Round(λy, 3), "Νεφέλη το ξερω οτι κατι μου ειπες αλλα ξεχασα")

            λDash_x = λx
            λDash_y = λy

            ' A throwaway builder takes the curve-selection text, so that text never reaches sb
            ' while the curve indices are still obtained.
            Dim curveBuilder As New FormulaFormatting.FractionBuilder()
            Dim λbarx = EC7_ReturnBucklingCurve(section, fy, False, steel, curveBuilder)
            Dim λbary = EC7_ReturnBucklingCurve(section, fy, True, steel, curveBuilder)
            Dim αx = EC7_ReturnImperfectionFactor_Alpha(λbarx)
            Dim αy = EC7_ReturnImperfectionFactor_Alpha(λbary)

            Dim PHIx = EC7_Compression_Buckling_PHIfactor(αx, λx, sb, "x,")
            Dim PHIy = EC7_Compression_Buckling_PHIfactor(αy, λy, sb, "y,")

            χx = EC7_Compression_Bucling_Xfactor(PHIx, λx, sb, "x,")
            χy = EC7_Compression_Bucling_Xfactor(PHIy, λy, sb, "y,")

            '----------------------------------------------------------------
            'Section is Class 3 or lower Effective area should be considered then--------------------------
            NcRd_x = χx * section.A * fy * steel.Ratio / g_m1
            ' This uses the same expression as the x axis, with χy.
            NcRd_y = χy * section.A * fy * steel.Ratio / g_m1

            sb.Add_FractionTwoByOneExtended("Flexural Buckling Resistance", "Euler Buckling Load Nb, x-z-axis Flexural", "Nb,Rd,", "x,", "", "=χx*A*fy*ac/γm1", "x", "", GeometryHelpers.ConfigTextNine, "*", "", Math.Round(NcRd_x, steel.Style), steel.Material, Math.Round(χx * section.A, steel.Precision), 1, 1, Math.Round(fy, steel.Style), 1, Math.Round(g_m1, 3))
            sb.Add_FractionTwoByOneExtended("Flexural Buckling Resistance", "Euler Buckling Load Nb, y-z-axis Flexural", "Nb,Rd,", "y,", "", "=χx*A*fy*ac/γm1", "x", "", GeometryHelpers.ConfigTextNine, "*", "", Math.Round(NcRd_y, steel.Style), steel.Material, Math.Round(χy * section.A, steel.Precision), 1, 1, Math.Round(fy, steel.Style), 1, Math.Round(g_m1, 3))

            ' The smaller axis resistance is returned.
            Return Math.Min(NcRd_x, NcRd_y)
        End Function

        Private Function EC7_Compression_FlexuralBuckling_Lamda1(ByRef E As Double, ByVal fy As Double, ByRef section As ProjectInfoHelper.ProjectInfo2, ByRef sb As FormulaFormatting.FractionBuilder) As Double
            ' Example: E 210000 and fy 355 give π·√591.55 ≈ 76.4. An fy of zero gives infinity.
            Dim λ1 = (Math.PI * (Math.Sqrt(E / fy)))
            sb.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextOne, "λ" & "1", GeometryHelpers.SecondaryLabel, "", "", "=" & "π" & "*", "", "E", "fy", Math.Round(λ1, 3), "", 1)
            Return λ1
        End Function

        Private Function EC7_Compression_Buckling_PHIfactor(ByVal α As Double, ByRef λbar As Double, ByRef sb As FormulaFormatting.FractionBuilder, ByRef Xaxis As String) As Double
            ' PHI minus λ equals 0.5·((λ − 1)² + α(λ − 0.2)), which stays positive for every alpha
            ' in the tables here (up to 0.76). The square root in the χ functions therefore never
            ' sees a negative argument.
            Dim PHI = (0.5 * (1 + α * (λbar - 0.2) + λbar ^ 2))
            sb.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, Xaxis, "0.5*(1+" & GeometryHelpers.ConfigTextSeven & "*(" & GeometryHelpers.ConfigTextOne & "-0.2)+" & GeometryHelpers.ConfigTextOne & "^2" & GeometryHelpers.ConfigTextOne & ")=" & Math.Round(PHI, 3), "")
            Return PHI
        End Function

        ''' <summary>
        ''' The printing variant of the alpha lookup. A CurveIndex outside 0–4 leaves alpha at 0 and
        ''' then fails when indexing the Curve name array.
        ''' </summary>
        Private Function EC7_ReturnImperfectionFactor_Alpha(ByRef CurveIndex As Integer, ByRef sb As FormulaFormatting.FractionBuilder, ByRef A As String) As Double
            Dim rAlpha As Double = 0
            Dim Curve() As String = {"a0", "a", "b", "c", "d"}
            Select Case CurveIndex
                Case 0
                    rAlpha = 0.13
                Case 1
                    rAlpha = 0.21
                Case 2
                    rAlpha = 0.34
                Case 3
                    rAlpha = 0.49
                Case 4
                    rAlpha = 0.76
            End Select

            ' The label always says αx, whichever axis is passed in A.
            sb.Add_SimpleEqual("αx,Curve," & Curve(CurveIndex) & "," & GeometryHelpers.ConfigTextSeven, A, rAlpha, "")
            Return rAlpha
        End Function

        ''' <summary>
        ''' This is the same table as the printing overload, but it prints nothing; indices outside
        ''' 0–4 return 0.
        ''' </summary>
        Private Function EC7_ReturnImperfectionFactor_Alpha(ByRef CurveIndex As Integer) As Double
            Dim rAlpha As Double = 0
            Select Case CurveIndex
                Case 0
                    rAlpha = 0.13
                Case 1
                    rAlpha = 0.21
                Case 2
                    rAlpha = 0.34
                Case 3
                    rAlpha = 0.49
                Case 4
                    rAlpha = 0.76
            End Select
            Return rAlpha
        End Function
    End Class
End Module
