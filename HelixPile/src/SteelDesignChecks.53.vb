Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ' Buckling curves a0 to d as the imperfection-factor look-ups number them (0.13, 0.21, 0.34, 0.49, 0.76).
        Private Const BucklingCurve_a0 As Integer = 0
        Private Const BucklingCurve_a As Integer = 1
        Private Const BucklingCurve_b As Integer = 2
        Private Const BucklingCurve_c As Integer = 3
        Private Const BucklingCurve_d As Integer = 4
        ''' <summary>
        ''' The lateral-torsional curve numbers reuse the values of curves a to d, so
        ''' EC7_LateralTorsional_ImperfectionFactor_AlphaLT maps them to the same alphas. There is
        ''' no a0 entry.
        ''' </summary>
        Private Const CurveLateralTorsional_a As Integer = 1
        Private Const CurveLateralTorsional_b As Integer = 2
        Private Const CurveLateralTorsional_c As Integer = 3
        Private Const CurveLateralTorsional_d As Integer = 4
        ' Unit system whose thicknesses are in the units of material table 0 (mm).
        Private Const US_Metric As Integer = 0
        ''' <summary>
        ''' Used only to derive the shear modulus E/(2(1 + ν)); for example, E 210000 gives about
        ''' 80769.
        ''' </summary>
        Private Const Poisson_Steel As Double = 0.3


        'MEMBERS IN COMPRESSION - selection of the buckling curve
        Private Function EC7_ReturnBucklingCurve(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByVal Hollow As Boolean, ByRef Prj As ProjectInfoHelper.ProjectInfo2, ByRef Tb As FormulaFormatting.FractionBuilder) As Integer
            ' Curve a is the fallback for any section type not handled by the Select.
            EC7_ReturnBucklingCurve = BucklingCurve_a
            ' Only the first five slots are set; the final caption indexes this array by the
            ' chosen curve.
            Dim TextArray(15) As String
            TextArray(BucklingCurve_a0) = ""
            TextArray(BucklingCurve_a) = ""
            TextArray(BucklingCurve_b) = ""
            TextArray(BucklingCurve_c) = ""
            TextArray(BucklingCurve_d) = ""
            ' These thickness limits are written in material table 0 units and rescaled below for
            ' other unit systems.
            Dim tf_Limit As Double = 4.0#
            Dim tf_LimitThick As Double = 10.0#
            If Prj.UnitSystem <> US_Metric Then
                ' The factor is the ratio of table 0's Dx to the project table's Dx. It converts
                ' both limits into project units before they are compared with Section.tf.
                Dim Factor As Double = UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(Prj.UnitSystem).Dx
                tf_Limit = tf_Limit * Factor
                tf_LimitThick = tf_LimitThick * Factor
            End If
            Tb.Add_SimpleText(pCap62)

            ' Types 1, 2 and 3 go straight to curve c with no geometry test. Type 0 and the type
            ' held in BinaryResources integer 21 are classified by D/bf, the Hollow flag and tf.
            Select Case Section.Type
                Case 1, 2, 3
                    EC7_ReturnBucklingCurve = BucklingCurve_c
                Case 0, BinaryResources.GetInt(21)
                    ' A D/bf ratio of at most 1.2 takes the stockier branch. Example: D 300 and bf
                    ' 150 give 2.0, so the else branch is used.
                    If Section.D / Section.bf <= 1.2 Then
                        Tb.Add_SimpleEqual(pCap52, pCap53, Math.Round(Section.D / Section.bf, 2), pCap51)
                        If Hollow = False Then
                            Tb.Add_SimpleText(pCap55)
                            ' Non-hollow stocky sections are tested against the larger limit
                            ' tf_LimitThick: curve b up to it, curve d above.
                            If Section.tf <= tf_LimitThick Then
                                EC7_ReturnBucklingCurve = BucklingCurve_b
                                Tb.Add_SimpleEqual(pCap56, pCap53, Math.Round(Section.tf, Prj.Alignment), Prj.Finish & pCap37 & Math.Round(tf_LimitThick, Prj.Alignment))
                            Else
                                EC7_ReturnBucklingCurve = BucklingCurve_d
                                Tb.Add_SimpleEqual(pCap56, pCap53, Math.Round(Section.tf, Prj.Alignment), Prj.Finish & pCap36 & Math.Round(tf_LimitThick, Prj.Alignment))
                            End If
                        Else
                            Tb.Add_SimpleText(pCap57)
                            ' Hollow stocky sections are tested against tf_Limit: curve c up to
                            ' it, curve d above.
                            If Section.tf <= tf_Limit Then
                                EC7_ReturnBucklingCurve = BucklingCurve_c
                                Tb.Add_SimpleEqual(pCap56, pCap53, Math.Round(Section.tf, Prj.Alignment), Prj.Finish & pCap37 & Math.Round(tf_Limit, Prj.Alignment))
                            Else
                                EC7_ReturnBucklingCurve = BucklingCurve_d
                                Tb.Add_SimpleEqual(pCap56, pCap53, Math.Round(Section.tf, Prj.Alignment), Prj.Finish & pCap36 & Math.Round(tf_Limit, Prj.Alignment))
                            End If
                        End If
                    Else
                        Tb.Add_SimpleEqual(pCap52, pCap53, Math.Round(Section.D / Section.bf, 2), pCap41)
                        If Hollow = False Then
                            Tb.Add_SimpleText(pCap55)
                            ' Deeper non-hollow sections get curve a for tf up to tf_Limit and
                            ' curve b above. Example: tf 12 against a limit of 4 gives b.
                            If Section.tf <= tf_Limit Then
                                EC7_ReturnBucklingCurve = BucklingCurve_a
                                Tb.Add_SimpleEqual(pCap56, pCap53, Math.Round(Section.tf, Prj.Alignment), Prj.Finish & pCap37 & Math.Round(tf_Limit, Prj.Alignment))
                            Else
                                EC7_ReturnBucklingCurve = BucklingCurve_b
                                Tb.Add_SimpleEqual(pCap56, pCap53, Math.Round(Section.tf, Prj.Alignment), Prj.Finish & pCap36 & Math.Round(tf_Limit, Prj.Alignment))
                            End If
                        Else
                            Tb.Add_SimpleText(pCap57)
                            ' Deeper hollow sections get curve b up to tf_Limit and curve c above.
                            If Section.tf <= tf_Limit Then
                                EC7_ReturnBucklingCurve = BucklingCurve_b
                                Tb.Add_SimpleEqual(pCap56, pCap53, Math.Round(Section.tf, Prj.Alignment), Prj.Finish & pCap37 & Math.Round(tf_Limit, Prj.Alignment))
                            Else
                                EC7_ReturnBucklingCurve = BucklingCurve_c
                                Tb.Add_SimpleEqual(pCap56, pCap53, Math.Round(Section.tf, Prj.Alignment), Prj.Finish & pCap36 & Math.Round(tf_Limit, Prj.Alignment))
                            End If
                        End If
                    End If
            End Select
            ' The closing caption is picked by the returned curve index, so the index must stay
            ' within the array bounds.
            Tb.Add_SimpleText(pCap63 + TextArray(EC7_ReturnBucklingCurve))

        End Function
        ''' <summary>
        ''' Buckling load according to Euler's formula
        ''' </summary>
        ''' <param name="E">Modulus of Elasticity</param>
        ''' <param name="Inertia">Cross section Inertia</param>
        ''' <param name="Member_Length_cm">Buckling Length</param>
        ''' <param name="Prj"></param>
        ''' <param name="Tb">Mathematical Expression</param>
        ''' <returns></returns>
        Private Function Euler_Buckling_Load(ByRef E As Double, ByRef Inertia As Double, ByRef Member_Length_cm As Double, ByRef Prj As ProjectInfoHelper.ProjectInfo2, ByRef Tb As FormulaFormatting.FractionBuilder, ByRef SymbolOne As String, ByRef SymbolTwo As String, ByRef SymbolThree As String, Optional UnitForce As String = "N") As Double
            ' A zero length is replaced by 1000 before scaling by Prj.Scale, so the division below
            ' never divides by zero.
            Dim Member_Length_mm As Double = Member_Length_cm
            If Member_Length_mm = 0 Then
                Member_Length_mm = 1000
            End If
            ' Example with Ratio and Scale at 1: E 210000, I 1e7 and L 5000 give 9.8696 × 2.1e12 /
            ' 2.5e7 ≈ 829000.
            Euler_Buckling_Load = Math.PI ^ 2 * E * Prj.Ratio * Inertia / ((Member_Length_mm * Prj.Scale) ^ 2)
            Tb.Add_OneParameterMergeTwoParameterFractionExpDenum(pCap59 & UnitForce, SymbolOne, GeometryHelpers.SecondaryLabel & Fm_Equal & GeometryHelpers.SecondaryLabel, "", "", flNext, SymbolThree, Fm_PowerTo, AxialForceN & Space(1) & SymbolTwo, Math.Round(Euler_Buckling_Load, Prj.Style), Prj.Material, 1)

        End Function

        ''' <summary>
        ''' Torsional and torsional-flexural buckling resistance
        ''' </summary>
        ''' <param name="Section"></param>
        ''' <param name="SupportCondition"></param>
        ''' <param name="fy"></param>
        ''' <param name="Prj"></param>
        ''' <param name="Gamma_M1"></param>
        ''' <returns></returns>
        Private Function EC7_TorsionalFlexural_NbRd(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef SupportCondition As SteelBeamXml.BeamCheckData, ByRef fy As Double, ByRef Prj As ProjectInfoHelper.ProjectInfo2,
                                                    ByRef Gamma_M1 As Double, ByRef Tb As FormulaFormatting.FractionBuilder) As Double
            'NbRd = χ*A*fy/γM1
            Dim N_CRy As Double = Euler_Buckling_Load(Section.E, Section.Ixx, SupportCondition.Lx * SupportCondition.Kx, Prj, Tb, AxialForceN, Cap61, Subscriptx, pCap60)
            ' The shear modulus passed in is E/(2(1 + Poisson_Steel)), derived here rather than
            ' read from the section.
            Dim N_CRT_Torsional As Double = EC7_TorsiolalBuckling_NcrT(Section, SupportCondition, Section.E / (2 * (1 + Poisson_Steel)), Prj, Tb)
            ' The lower of the pure torsional and the torsional-flexural critical loads governs.
            ' The torsional-flexural value therefore matters only when it is below the pure
            ' torsional one.
            Dim N_CRT As Double = Math.Min(N_CRT_Torsional, EC7_TorsionalFlexural_NcrTF(Section, N_CRT_Torsional, N_CRy, Tb, Prj))
            ' Example: A 5000, fy 355, Ratio 1 and Ncr 1.775e6 give λT = √1 = 1.
            Dim LamdaT As Double = EC7_TorsionalFlexural_LamdaT(Section.A, fy, N_CRT, Prj)
            ' The flexural curve selection is reused with Hollow False, and its text is printed
            ' into Tb again.
            Dim Buckling_Curve As Integer = EC7_ReturnBucklingCurve(Section, fy, False, Prj, Tb)
            Dim ImperfectionFactor As Double = EC7_ReturnImperfectionFactor_Alpha(Buckling_Curve)
            Tb.Add_SimpleEqual(pCap64 + GeometryHelpers.ConfigTextSeven, Cap61, Math.Round(ImperfectionFactor, 2), "")
            Dim PHIFactor As Double = EC7_Compression_Buckling_PHIfactor(ImperfectionFactor, LamdaT, Tb, Cap62)
            Dim Xfactor As Double = EC7_Compression_Bucling_Xfactor(PHIFactor, LamdaT, Tb, Cap62)
            ' This applies the same χ·A·fy·Ratio/γM1 form as the flexural checks, with χ taken
            ' from λT.
            EC7_TorsionalFlexural_NbRd = Xfactor * Section.A * fy * Prj.Ratio / Gamma_M1
            Tb.Add_FractionTwoByOneExtended(pCap60, pCap65, pCap66, Cap62, "", LCr, Cap61, "", GeometryHelpers.ConfigTextNine, pCap24, "", Math.Round(EC7_TorsionalFlexural_NbRd, Prj.Style), Prj.Material, Math.Round(Xfactor * Section.A, Prj.Precision), 1, 1, Math.Round(fy, Prj.Style), 1, Math.Round(Gamma_M1, 2))
        End Function
        ''' <summary>
        ''' Flexural Torsional Buckling
        ''' </summary>
        ''' <param name="Section"></param>
        ''' <param name="NCR_T">Elastic Critical Axial Force for Torsional Buckling
        ''' Mode</param>
        ''' <param name="NCR_Y">Elastic Critical Axial Force for Buckling about the
        ''' Minor (y-y) Axis</param>
        ''' <param name="Tb"></param>
        ''' <param name="Prj"></param>
        ''' <returns></returns>
        Private Function EC7_TorsionalFlexural_NcrTF(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef NCR_T As Double, ByRef NCR_Y As Double, ByRef Tb As FormulaFormatting.FractionBuilder, ByRef Prj As ProjectInfoHelper.ProjectInfo2) As Double
            Dim y0 As Double
            Dim r_T As Double = Section.rT
            Dim H_Factor As Double = 1 - (y0 / r_T) ^ 2
            Tb.Add_SimpleEqual(fνY & GeometryHelpers.CaptionText, "", pCap19, onePar)
            ' This is NCR_Y/(2·H_Factor) × (1 + NCR_T/NCR_Y − √((1 − NCR_T/NCR_Y)² +
            ' 4(y0/r_T)²·NCR_T/NCR_Y)). A zero NCR_Y or r_T makes it infinite or NaN.
            EC7_TorsionalFlexural_NcrTF = NCR_Y / (2 * H_Factor) * (1 + NCR_T / NCR_Y - Math.Sqrt((1 - NCR_T / NCR_Y) ^ 2 + 4 * (y0 / r_T) ^ 2 * NCR_T / NCR_Y))
            Tb.Add_ThreeParameterMerge(pBuckling_Curve, fνT, Cap73, Cap74, "", "", pCap571, pCap572, Cap74, "", EC_iy, scrT, "", pCap65, fν, Math.Round(EC7_TorsionalFlexural_NcrTF, Prj.Style), Prj.Material)

        End Function

        Private Function EC7_TorsionalFlexural_LamdaT(ByRef Area As Double, ByRef fy As Double, ByRef NCR As Double, ByRef Prj As ProjectInfoHelper.ProjectInfo2) As Double
            ' A zero NCR gives infinity; callers pass the governing minimum from the torsional
            ' checks.
            Return Math.Sqrt(Area * fy * Prj.Ratio / NCR)
        End Function

        ''' <summary>
        ''' Lateral torsional buckling 
        ''' </summary>
        ''' <param name="Section">Cross Section</param>
        ''' <param name="fy">Yield strength</param>
        ''' <param name="UseModulus">Strength Modulus
        ''' UseCode 1-gross Elastic modulus
        ''' UseCode 2-Plastic modulus</param>
        ''' <param name="Prj"></param>
        ''' <returns>Bending Resistance Mb,Rd</returns>
        Private Function EC7_LateralTorsionalBucklign_MbRd(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef Condition As SteelBeamXml.BeamCheckData, ByRef UseModulus As Integer, ByRef Prj As ProjectInfoHelper.ProjectInfo2, ByRef Gamma_M1 As Double, ByRef XLamda As Double, ByRef Tb As FormulaFormatting.FractionBuilder) As Double
            'Mb,Rd = χlt*Wy*fy/γM1
            'χlt is the reduction factor for lateral torsional buckling
            Dim Wy As Double = 0.0#
            ' A UseModulus of 1 or less, including 0 and negatives, selects Zxx, and 2 selects
            ' Sxx. Any value above 2 leaves Wy at 0, so the resistance comes out as 0.
            Dim Wy_Title As String = ""

            If UseModulus <= 1 Then
                Wy = Section.Zxx
                Wy_Title = pCap76
            ElseIf UseModulus = 2 Then
                Wy = Section.Sxx
                Wy_Title = pCap17
            End If
            ' The curve depends only on section type and D/bf; see
            ' EC7_ReturnLateralTorsionalBucklingCurve.
            Dim Lateral_Torsional_Curve As Integer = EC7_ReturnLateralTorsionalBucklingCurve(Section, Tb)
            Dim ImperfectionFactor As Double = EC7_LateralTorsional_ImperfectionFactor_AlphaLT(Lateral_Torsional_Curve)
            Tb.Add_SimpleEqual(pCap77 + GeometryHelpers.ConfigTextSeven, pCap87, Math.Round(ImperfectionFactor, 2), "")
            Dim Elastic_Critical_Moment As Double = EC7_Mcr_ElasticCritMoment_LateralTorsionalBuckling(Section, fy, Prj, Condition, Condition.Eccentricity, Tb)
            Dim LamdaLT As Double = EC7_LateralTorsional_Buck_LamdaLT(Wy, fy, Elastic_Critical_Moment, Prj)
            Dim PHI_LT As Double = EC7_LateralTorsional_Buck_PHI_LT(ImperfectionFactor, LamdaLT)
            ' XLamda is handed back to the caller already capped at 1 by the χ function.
            XLamda = EC7_LateralTorsional_Bucling_Xfactor(PHI_LT, LamdaLT, Tb, pCap87)
            ' The resistance is χLT times Wy scaled by Prj.Span, times fy·Ratio, divided by γM1.
            ' The printed product uses the same Span-scaled Wy.
            EC7_LateralTorsionalBucklign_MbRd = XLamda * Wy * Prj.Span * fy * Prj.Ratio / Gamma_M1
            Tb.Add_FractionTwoByOneExtended(pStability, Cap89, pCap78 & Wy_Title & pCap79, pCap87, "", pCap80, pCap81, "", GeometryHelpers.ConfigTextNine, pCap11, "",
                                            Math.Round(EC7_LateralTorsionalBucklign_MbRd, Prj.Flags), Prj.Material, Math.Round(XLamda * Wy * Prj.Span, Prj.Alignment), 1, 1,
                                            Math.Round(fy, Prj.Style), 1, Math.Round(Gamma_M1, 2))
        End Function

        ''' <summary>
        ''' Lateral Torsional Bucling Reduction Factor
        ''' </summary>
        ''' <param name="PHI_LT">Factor PHI_LT</param>
        ''' <param name="LamdaLT">Nondimensional slenderness</param>
        ''' <param name="Tb">Expression output</param>
        ''' <param name="SymbolOne">Math symbol of the result</param>
        '''<returns></returns>
        Private Function EC7_LateralTorsional_Bucling_Xfactor(ByVal PHI_LT As Double, ByVal LamdaLT As Double, ByRef Tb As FormulaFormatting.FractionBuilder, ByRef SymbolOne As String) As Double
            ' This uses the same 1/(PHI + √(PHI² − λ²)) form as the flexural χ.
            EC7_LateralTorsional_Bucling_Xfactor = 1 / (PHI_LT + Math.Sqrt(PHI_LT ^ 2 - LamdaLT ^ 2))
            Tb.Add_FractionOneByOneMergeParTwoPowerPower(Apostrofos2Power, SymbolOne, flNext, "", "", GeometryHelpers.ConfigTextTwo, SymbolOne, "", RootSquare, GeometryHelpers.ConfigTextTwo, SymbolOne, pNext, minus, GeometryHelpers.ConfigTextOne,
                                                      fAt2Power & SymbolOne, pNext, flPrevious, Math.Round(EC7_LateralTorsional_Bucling_Xfactor, 2), Equal)
            ' The cap is applied after printing, so the shown χLT can exceed 1 while the returned
            ' value is 1.
            EC7_LateralTorsional_Bucling_Xfactor = Math.Min(EC7_LateralTorsional_Bucling_Xfactor, 1)
        End Function

        Private Function EC7_ReturnLateralTorsionalBucklingCurve(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Tb As FormulaFormatting.FractionBuilder) As Integer
            ' Every section type except 0 falls back to curve d and prints a fixed note.
            EC7_ReturnLateralTorsionalBucklingCurve = CurveLateralTorsional_d
            Select Case Section.Type
                Case 0
                    'D/bf<=2
                    '     use buckling curve a
                    'D/bf>2
                    '    use buckling curve b
                    If Section.D / Section.bf <= 2 Then
                        ' Example: D 400 and bf 180 give a ratio of 2.22, above 2, so the else
                        ' branch selects curve b.
                        EC7_ReturnLateralTorsionalBucklingCurve = CurveLateralTorsional_a
                        Tb.Add_SimpleEqual(pCap73, Cap75, Math.Round(Section.D / Section.bf, 2) & pCap47, pCap72)
                    Else
                        EC7_ReturnLateralTorsionalBucklingCurve = CurveLateralTorsional_b
                        Tb.Add_SimpleEqual(pCap73, Cap75, Math.Round(Section.D / Section.bf, 2) & PCW012, pCap72)
                    End If

                Case Else
                    Tb.Add_SimpleText(pCap74)

            End Select

        End Function
        ''' <summary>
        ''' An index not matching curves a to d leaves the function at its default 0.
        ''' </summary>
        Private Function EC7_LateralTorsional_ImperfectionFactor_AlphaLT(ByRef LateralBuckling_Curve As Integer) As Double
            Select Case LateralBuckling_Curve
                Case CurveLateralTorsional_a
                    EC7_LateralTorsional_ImperfectionFactor_AlphaLT = 0.21

                Case CurveLateralTorsional_b
                    EC7_LateralTorsional_ImperfectionFactor_AlphaLT = 0.34

                Case CurveLateralTorsional_c
                    EC7_LateralTorsional_ImperfectionFactor_AlphaLT = 0.49

                Case CurveLateralTorsional_d
                    EC7_LateralTorsional_ImperfectionFactor_AlphaLT = 0.76

            End Select
        End Function

    End Class

End Module
