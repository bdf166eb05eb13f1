Partial Module SteelDesignChecks

    Partial Public Class BeamChecker

        ''' <summary>
        ''' Runs the EN 1993-style member check for one section and load case. It classifies the
        ''' section, computes shear resistances and ratios, reduces the yield stress for shear, and
        ''' derives the moment resistances. It then either finishes with a Class 1/2 tension-bending
        ''' check, or runs compression, flexural, torsional and lateral-torsional buckling checks
        ''' followed by the (6.61)/(6.62) sums, using one or both methods as chosen by UF.Kind.
        ''' Results go into PostP, the formatted working into F, and a running summary into p; the
        ''' early exits leave some PostP fields unwritten.
        ''' </summary>
        Private Sub EC7_Analyze(ByRef Sec As SteelBeamXml.SteelBeamSection, ByRef PostP As SteelBeamXml.BeamCheckData, ByRef Fact As BeamLoadFunctions.BeamLoad, ByRef US As ProjectInfoHelper.ProjectInfo2,
                                    ByRef UF As SteelCodes.SteelCode, ByRef F As FormulaFormatting.FractionBuilder, ByRef p As String, ByRef PK As SheetPileTools.SheetPileSection)

            'Yield Stress
            Dim Fy As Double = Sec.Fy
            ' Fall keeps the unreduced yield stress. Only Fy is cut for shear below, and Fall is
            ' what the shear, axial and buckling resistances use.
            Dim Fall As Double = Sec.Fy

            'Modulus of Elasticity
            Dim E As Double = Sec.E / BinaryResources.GetDouble(104)

            ' p is ByRef, so each fragment appended to it reaches the caller as a running text
            ' summary.
            p = p & TextDecoder.Decode("", 60005)

            'Section Classification
            Dim MinOn_As_I As Integer
            Dim MinOn_As_C As Integer
            Dim _Class As Integer
            ' The _Class read after this call drives the early exit below, the Class 1/2 moment
            ' and combined checks, and every moment-resistance call.
            EC7_Classify_Section(Sec, Fact, US, MinOn_As_I, _Class, MinOn_As_C, F, PK)
            p = p & TextDecoder.Decode("", 57973) & _Class & TextDecoder.Decode("", 62377)

            ' For the class equal to resource integer 15, the check stops after noting this in p
            ' and F. No resistances are computed, and PostP.StressCheck is not written by this
            ' method.
            If _Class = BinaryResources.GetInt(15) Then
                p = p & TextDecoder.Decode("", 59342)
                F.Add_SimpleText(TextDecoder.Decode("", 62867))
                Exit Sub
            End If

            F.Add_TwoParameterFraction(TextDecoder.Decode("", 62692), "", TextDecoder.Decode("", 58467), "", TextDecoder.Decode("", 58973), "", Math.Round(E, US.Style), US.Solvent)

            'Calculate Design Actions
            Dim Non_Caffa_Design_Bending_Mxx As Double = Math.Abs(Fact.MomentX + Fact.Offset)
            ' The design moments add Offset to MomentX and Spacing to MomentY before taking the
            ' absolute value, so the sign is lost from here on; for example, MomentX -40 with
            ' Offset 5 gives 35.
            Dim Non_Caffa_Design_Bending_Myy As Double = Math.Abs(Fact.MomentY + Fact.Spacing)

            Dim Design_Load_Compression As Double = Fact.AxialForce

            'Get Plastic Resistance of x-Section in Shear
            Dim Avx As Double = EC7_ShearArea_Avx(Sec, F, US, PK)
            ' Vplx_Rd and Vply_Rd are built from the two shear areas and the unreduced Fall. They
            ' are the denominators of r1 and r2 and of the moment-reduction factors below.
            Dim Avy As Double = EC7_ShearArea_Avy(Sec, F, US)

            Dim Vplx_Rd As Double = EC7_Shear_VplRD(Avx, Fall, UF, US, F, TextDecoder.Decode("", 63058))
            Dim Vply_Rd As Double = EC7_Shear_VplRD(Avy, Fall, UF, US, F, TextDecoder.Decode("", 61104))

            'Shear Ruction Factor
            Dim r1 As Double
            Dim r2 As Double

            'Get shear applied loads r1, r2 for x and y
            r1 = Fact.ShearX / Vplx_Rd
            ' For example, ShearX 20 over Vplx_Rd 80 gives r1 = 0.25, and ShearY 30 over 75 gives
            ' r2 = 0.4, so StressCheckV below becomes 0.4.
            r2 = Fact.ShearY / Vply_Rd

            F.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59369), TextDecoder.Decode("", 63589), TextDecoder.Decode("", 58960), TextDecoder.Decode("", 61687), "", TextDecoder.Decode("", 58960), TextDecoder.Decode("", 57920), "", Math.Round(r1, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58116))
            F.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59369), TextDecoder.Decode("", 62243), TextDecoder.Decode("", 58960), TextDecoder.Decode("", 59008), "", TextDecoder.Decode("", 58960), TextDecoder.Decode("", 63485), "", Math.Round(r2, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58116))
            PostP.StressCheckV = Math.Max(r1, r2)
            F.Add_TwoParameterMaxComma(TextDecoder.Decode("", 61942), TextDecoder.Decode("", 58960), TextDecoder.Decode("", 59392), TextDecoder.Decode("", 63589), TextDecoder.Decode("", 59392), TextDecoder.Decode("", 62243), Math.Round(PostP.StressCheckV, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58116))

            'Reduction in Moment Capacity due to shear
            Dim r3 As Double = EC7_ReductionInMomentCap_DueToShear(Fact.ShearX, Vplx_Rd, F, TextDecoder.Decode("", 63058))
            Dim r4 As Double = EC7_ReductionInMomentCap_DueToShear(Fact.ShearY, Vply_Rd, F, TextDecoder.Decode("", 61104))
            ' The larger of the two reduction factors governs. When it exceeds resource value 8,
            ' it is reported, and Fy becomes Fy times (resource value 9 minus that factor),
            ' floored at resource value 8.
            If Math.Max(r3, r4) > BinaryResources.GetDouble(8) Then F.Add_SimpleEqual(TextDecoder.Decode("", 60369), TextDecoder.Decode("", 61419), Math.Round(Math.Max(r3, r4), BinaryResources.GetInt(2)), TextDecoder.Decode("", 58116))
            Fy *= (BinaryResources.GetDouble(9) - Math.Max(r3, r4))
            Fy = Math.Max(Fy, BinaryResources.GetDouble(8))

            If Math.Max(r3, r4) > BinaryResources.GetDouble(8) Then
                F.Add_ThreeParameterMerge(TextDecoder.Decode("", 58547), TextDecoder.Decode("", 62767), TextDecoder.Decode("", 59387), TextDecoder.Decode("", 63058), "", "", TextDecoder.Decode("", 59513), TextDecoder.Decode("", 61079), "", "", TextDecoder.Decode("", 63375), TextDecoder.Decode("", 60686), TextDecoder.Decode("", 61419), "", TextDecoder.Decode("", 61019), Math.Round(Fall, US.Style), BinaryResources.GetDouble(9), Math.Round(Math.Max(r3, r4), BinaryResources.GetInt(2)), Math.Round(Fy, US.Style), US.Solvent)
            End If

            ' The two shear resistances are stored in PostP.Utilization and PostP.Deflection
            ' before the possible exit below, so they survive it.
            PostP.Utilization = Vplx_Rd
            PostP.Deflection = Vply_Rd

            ' Because of the floor just applied, equality here is the floored case. StressCheck is
            ' set to resource value 88 and no bending or buckling checks run.
            If Fy = BinaryResources.GetDouble(8) Then
                PostP.StressCheck = BinaryResources.GetDouble(88)
                Exit Sub
            End If

            'Get Moments and Ratio the interaction with Axial Force
            Dim Mcrd_xx As Double = EC7_Moment_Mcrd_XX(Sec, Fy, UF, US, _Class, UF.Lower, F, TextDecoder.Decode("", 59132), TextDecoder.Decode("", 61835))
            ' These moment resistances use the shear-reduced Fy and UF.Lower. They feed the Class
            ' 1/2 resistances and the Method 1 interaction factors.
            Dim Mcrd_yy As Double = EC7_Moment_Mcrd_YY(Sec, Fy, UF, US, _Class, UF.Lower, F, TextDecoder.Decode("", 59132), TextDecoder.Decode("", 61835))

            ' The _nV pair repeats the call with resource value 9 in place of UF.Lower and with no
            ' report prefix. These are the MyRk and MzRk used in the (6.61)/(6.62) sums.
            Dim Mcrd_xx_nV As Double = EC7_Moment_Mcrd_XX(Sec, Fy, UF, US, _Class, BinaryResources.GetDouble(9), F, "", TextDecoder.Decode("", 61058))
            Dim Mcrd_yy_nV As Double = EC7_Moment_Mcrd_YY(Sec, Fy, UF, US, _Class, BinaryResources.GetDouble(9), F, "", TextDecoder.Decode("", 61058))

            ' The axial resistance is area times Fall times US.Ratio. It is replaced by the
            ' tension resistance on the non-compression path and rebuilt before the interaction
            ' checks.
            Dim Cross_plastic_Resistance As Double = Sec.A * Fall * US.Ratio
            F.Add_TwoParameterMultiply(TextDecoder.Decode("", 62943), TextDecoder.Decode("", 61739), TextDecoder.Decode("", 63670), TextDecoder.Decode("", 58675), TextDecoder.Decode("", 59387), TextDecoder.Decode("", 63058), Math.Round(Cross_plastic_Resistance, US.Style), US.Material & TextDecoder.Decode("", 61607))

            'EC3 Class 1, 2 at Elastic
            Dim MnyRD As Double
            Dim MnzRd As Double
            ' This is the only statement that can set MnyRD and MnzRd. When it is skipped, they
            ' remain at the Double default of 0, and that 0 is what is stored into PostP next.
            If _Class <= BinaryResources.GetInt(3) Then EC7_Moment_Class_1_2_MnyRD_XX(Sec, Fall, UF, US, Mcrd_xx, Mcrd_yy, Fact.AxialForce, Cross_plastic_Resistance, MnyRD, MnzRd, F)

            PostP.SlendernessRatio = MnyRD
            PostP.TorsionalDemand = MnzRd

            'Interaction Axial Moment Check
            Dim Combined_Kx As Double
            Dim Combined_Ky As Double
            ' At zero or tensile axial load (at or below resource value 8), the axial resistance
            ' becomes the tension resistance. Class 1/2 sections finish with the combined check
            ' and store its two k outputs in SlendernessRatio and TorsionalDemand. Other classes
            ' keep the tension resistance in Pa and continue into the buckling checks.
            If Design_Load_Compression <= BinaryResources.GetDouble(8) Then
                Cross_plastic_Resistance = EC7_Tension_NplRD(Sec, Fall, UF, US, F)

                If _Class <= BinaryResources.GetInt(3) Then
                    PostP.StressCheck = EC7_Combined_Check_Class_1_2(Sec, Design_Load_Compression, Cross_plastic_Resistance, Math.Abs(Non_Caffa_Design_Bending_Mxx), MnyRD, Math.Abs(Non_Caffa_Design_Bending_Myy), MnzRd, F, US, Combined_Kx, Combined_Ky)
                    PostP.Pa = Cross_plastic_Resistance
                    PostP.SlendernessRatio = Combined_Kx
                    PostP.TorsionalDemand = Combined_Ky
                    Exit Sub
                Else
                    PostP.Pa = Cross_plastic_Resistance
                End If

            End If

            F.Add_SimpleText(TextDecoder.Decode("", 61772))
            'Compression Buckling
            Dim NcrD As Double
            Dim NcrT As Double
            Dim NcrF As Double
            Dim t1 As Double
            Dim t2 As Double
            Dim t3 As Double
            ' Of the locals passed here, t1, t2, t3 and NcrF are read again when the interaction
            ' inputs are assembled.
            Dim NBRD As Double = EC7_Design_CompressionBuckling_NbRd(Sec, PostP, Design_Load_Compression, Fall, US, UF.Upper, NcrD, NcrT, NcrF, t1, t2, t3, F)
            F.Add_SimpleEqual(TextDecoder.Decode("", 62943), TextDecoder.Decode("", 58931), Math.Round(NBRD, US.Style), US.Material)

            F.Add_SimpleText(TextDecoder.Decode("", 59173))
            'Flexural Buckling
            Dim NcrDY As Double
            Dim NcrDZ As Double
            Dim _NcrD As Double
            Dim _NcrT As Double
            Dim _NcrF As Double
            Dim _t1 As Double
            Dim NbyRD As Double = EC7_FlexuralBuckling_NbRd(Sec, PostP, Design_Load_Compression, Fall, US, UF.Upper, NcrDY, NcrDZ, _NcrD, _NcrT, _NcrF, _t1, F)
            F.Add_SimpleEqual(TextDecoder.Decode("", 62943), TextDecoder.Decode("", 60791), Math.Round(NbyRD, US.Style), US.Material)

            'Torsional or Torsional Flexural Buckling
            If Sec.Type = BinaryResources.GetInt(1) Or Sec.Type = BinaryResources.GetInt(2) Then
                F.Add_SimpleText(TextDecoder.Decode("", 59954))
                Dim Nbt_rd As Double = EC7_TorsionalFlexural_NbRd(Sec, PostP, Fall, US, UF.Upper, F)
                F.Add_SimpleEqual(TextDecoder.Decode("", 62943), TextDecoder.Decode("", 59915), Math.Round(Nbt_rd, US.Style), US.Material)
            End If

            'Lateral-Torsional Buckling

            Cross_plastic_Resistance = Sec.A * Fall * US.Ratio

            ' Cross_plastic_Resistance was rebuilt just above because the non-compression path may
            ' have replaced it with the tension resistance. The buckling outputs are then paired:
            ' t2 with NcrDY and t3 with NcrDZ by Min, and NcrF with _NcrF and t1 with _t1 by Max.
            ' khi_min and khi_z become the khi of (6.61) and (6.62) respectively.
            Dim khi_min As Double = Math.Min(t2, NcrDY)
            Dim khi_z As Double = Math.Min(t3, NcrDZ)
            Dim Ncr_FT_min As Double = Math.Max(_NcrF, NcrF)
            Dim Ncr_FTB_min As Double = Math.Max(t1, _t1)
            ' This value starts at resource value 9, is passed to the MbRd step, and is then used
            ' as khiLT in both interaction sums. When only Method 2 runs, it reaches those sums
            ' with this starting value.
            Dim Limit_Relative_Slenderness As Double = BinaryResources.GetDouble(9)

            'Lateral Torsional Bulking
            Dim Zero_Moment_CheckSlenderness As Double
            Dim NcrY As Double
            Dim NcrZ As Double
            Dim NcrT_B As Double
            Dim NcrTF As Double
            Dim k_yy As Double
            Dim k_zz As Double
            Dim k_zy As Double
            Dim k_yz As Double
            Dim Case_1 As Double
            Dim Case_2 As Double
            Dim rMn As Double
            Dim rMny As Double
            Dim rMn_Alt As Double
            Dim rMny_Alt As Double
            Dim rPa As Double
            Dim rPay As Double
            Dim Combined_Compression_Bending As Double
            ' UF.Kind resource integer 0 or 1 selects Method 1, and 3 or 1 selects Method 2 below,
            ' so 1 runs both. In that case the Method 2 block, coming second, overwrites Case_1,
            ' Case_2 and the three PostP values.
            If UF.Kind = BinaryResources.GetInt(0) Or UF.Kind = BinaryResources.GetInt(1) Then
                F.Add_SimpleText(TextDecoder.Decode("", 61987))
                F.Add_SimpleText(TextDecoder.Decode("", 63703))
                'Calculate Euler Buckling Load
                Zero_Moment_CheckSlenderness = EC7_LateralTorsional_Lamda0(Sec, Fall, PostP, _Class, US, Design_Load_Compression, F)
                F.Add_SimpleText(TextDecoder.Decode("", 63420))
                ' The Euler loads about each axis use the full Sec.E with that axis's length times
                ' its effective-length factor. The torsional load below instead receives E, which
                ' is Sec.E divided by resource value 104.
                NcrY = Euler_Buckling_Load(Sec.E, Sec.Ixx, PostP.Lx * PostP.Kx, US, F, TextDecoder.Decode("", 63022), TextDecoder.Decode("", 63058), TextDecoder.Decode("", 57792), TextDecoder.Decode("", 62943))
                NcrZ = Euler_Buckling_Load(Sec.E, Sec.Iyy, PostP.Ly * PostP.Ky, US, F, TextDecoder.Decode("", 58521), TextDecoder.Decode("", 61104), TextDecoder.Decode("", 61935), TextDecoder.Decode("", 62943))

                F.Add_SimpleText(TextDecoder.Decode("", 61003))
                NcrT_B = EC7_TorsiolalBuckling_NcrT(Sec, PostP, E, US, F)
                F.Add_SimpleEqual(TextDecoder.Decode("", 60319), TextDecoder.Decode("", 63061), Math.Round(NcrT_B, US.Style), US.Material)

                F.Add_SimpleText(TextDecoder.Decode("", 59625))
                NcrTF = EC7_TorsionalFlexural_NcrTF(Sec, NcrT_B, NcrY, F, US)
                F.Add_SimpleEqual(TextDecoder.Decode("", 59462), TextDecoder.Decode("", 61120), Math.Round(NcrTF, US.Style), US.Material)

                'Calculate Mb,rd
                EC7_LateralTorsionalBucklign_MbRd(Sec, Fall, PostP, _Class, US, UF.Upper, Limit_Relative_Slenderness, F)

                ' The Method 1 interaction factors come back in k_yy, k_zz, k_zy and k_yz, which
                ' are passed straight into the two sums.
                EC7_Interaction_Factor_Kii_Method1(Sec, PostP, _Class, Fall, US, Design_Load_Compression, NcrY, NcrZ, NcrT_B, Cross_plastic_Resistance, khi_min, khi_z, Limit_Relative_Slenderness, UF.Upper, UF.Lower, Non_Caffa_Design_Bending_Mxx, Non_Caffa_Design_Bending_Myy, Mcrd_xx, Mcrd_yy, Zero_Moment_CheckSlenderness, Ncr_FT_min, Ncr_FTB_min, k_yy, k_zz, k_zy, k_yz, F)

                ' (6.61) pairs khi_min with k_yy and k_yz, while (6.62) pairs khi_z with k_zy and
                ' k_zz. Both pass resource value 8 as the added moments and use the _nV
                ' resistances. Each returns its NbRd, MbRd and MzRd through its last three
                ' arguments.
                Case_1 = EC7_CombinedCheck_General_EQ_661(Design_Load_Compression, khi_min, Cross_plastic_Resistance, k_yy, Non_Caffa_Design_Bending_Mxx, BinaryResources.GetDouble(8), Limit_Relative_Slenderness, Mcrd_xx_nV, k_yz, Non_Caffa_Design_Bending_Myy, BinaryResources.GetDouble(8), Mcrd_yy_nV, UF.Upper, F, US, rMn, rMn_Alt, rPa)
                Case_2 = EC7_CombinedCheck_General_EQ_662(Design_Load_Compression, khi_z, Cross_plastic_Resistance, k_zy, Non_Caffa_Design_Bending_Mxx, BinaryResources.GetDouble(8), Limit_Relative_Slenderness, Mcrd_xx_nV, k_zz, Non_Caffa_Design_Bending_Myy, BinaryResources.GetDouble(8), Mcrd_yy_nV, UF.Upper, F, US, rMny, rMny_Alt, rPay)

                Combined_Compression_Bending = Math.Max(Case_1, Case_2)
                ' The stored resistances are the smaller of the two equations' results: MbRd goes
                ' into SlendernessRatio, MzRd into TorsionalDemand, and NbRd into Pa. For example,
                ' MbRd values of 200 and 180 store 180.
                PostP.SlendernessRatio = Math.Min(rMn, rMny)
                PostP.TorsionalDemand = Math.Min(rMn_Alt, rMny_Alt)
                PostP.Pa = Math.Min(rPa, rPay)
                F.Add_SimpleEqual(TextDecoder.Decode("", 62757), TextDecoder.Decode("", 61275), Math.Round(PostP.SlendernessRatio, US.Flags), US.Packaging)
                F.Add_SimpleEqual(TextDecoder.Decode("", 61229), TextDecoder.Decode("", 59424), Math.Round(PostP.TorsionalDemand, US.Flags), US.Packaging)
                F.Add_SimpleText(TextDecoder.Decode("", 61017))
            End If

            Dim _rPa As Double
            Dim _rPay As Double
            If UF.Kind = BinaryResources.GetInt(3) Or UF.Kind = BinaryResources.GetInt(1) Then
                F.Add_SimpleText(TextDecoder.Decode("", 59685))

                If Sec.Type = BinaryResources.GetInt(1) Or Sec.Type = BinaryResources.GetInt(2) Then
                    ' The Method 2 factors come in a torsion and a no-torsion variant, chosen by
                    ' the same Sec.Type test as the torsional-flexural check.
                    EC7_Interaction_Factor_Kii_Method2_Torsion(Sec, PostP, _Class, Fall, US, Design_Load_Compression, Cross_plastic_Resistance, khi_min, khi_z, UF.Upper, Ncr_FT_min, Ncr_FTB_min, k_yy, k_zz, k_zy, k_yz, F)
                Else
                    EC7_Interaction_Factor_Kii_Method2_NoTorsion(Sec, PostP, _Class, Fall, US, Design_Load_Compression, Cross_plastic_Resistance, khi_min, khi_z, UF.Upper, Ncr_FT_min, Ncr_FTB_min, k_yy, k_zz, k_zy, k_yz, F)
                End If

                Case_1 = EC7_CombinedCheck_General_EQ_661(Design_Load_Compression, khi_min, Cross_plastic_Resistance, k_yy, Non_Caffa_Design_Bending_Mxx, BinaryResources.GetDouble(8), Limit_Relative_Slenderness, Mcrd_xx_nV, k_yz, Non_Caffa_Design_Bending_Myy, BinaryResources.GetDouble(8), Mcrd_yy_nV, UF.Upper, F, US, rMn, rMn_Alt, _rPa)
                Case_2 = EC7_CombinedCheck_General_EQ_662(Design_Load_Compression, khi_z, Cross_plastic_Resistance, k_zy, Non_Caffa_Design_Bending_Mxx, BinaryResources.GetDouble(8), Limit_Relative_Slenderness, Mcrd_xx_nV, k_zz, Non_Caffa_Design_Bending_Myy, BinaryResources.GetDouble(8), Mcrd_yy_nV, UF.Upper, F, US, rMny, rMny_Alt, _rPay)

                ' The minima of the Method 2 resistances are taken the same way as for Method 1.
                Dim _Combined_Compression_Bending As Double = Math.Min(rMn, rMny)
                Dim _rMn_Alt As Double = Math.Min(rMn_Alt, rMny_Alt)
                Dim _rPa_Min As Double = Math.Min(_rPa, _rPay)

                If UF.Kind <> 0 Then
                    ' These overwrite any Method 1 values, so with UF.Kind 1 the stored
                    ' resistances are Method 2's.
                    PostP.SlendernessRatio = _Combined_Compression_Bending
                    PostP.TorsionalDemand = _rMn_Alt
                    PostP.Pa = _rPa_Min

                    F.Add_SimpleEqual(TextDecoder.Decode("", 62757), TextDecoder.Decode("", 61275), Math.Round(PostP.SlendernessRatio, US.Flags), US.Packaging)
                    F.Add_SimpleEqual(TextDecoder.Decode("", 61229), TextDecoder.Decode("", 59424), Math.Round(PostP.TorsionalDemand, US.Flags), US.Packaging)
                    F.Add_SimpleEqual(TextDecoder.Decode("", 58065), TextDecoder.Decode("", 62361), Math.Round(PostP.Pa, US.Alignment), US.Material)
                Else
                    F.Add_SimpleEqual(TextDecoder.Decode("", 60756), TextDecoder.Decode("", 59334), Math.Round(_Combined_Compression_Bending, US.Flags), US.Packaging)
                    F.Add_SimpleEqual(TextDecoder.Decode("", 61000), TextDecoder.Decode("", 59695), Math.Round(_rMn_Alt, US.Flags), US.Packaging)

                    F.Add_SimpleEqual(TextDecoder.Decode("", 58098), TextDecoder.Decode("", 59751), Math.Round(PostP.Pa, US.Alignment), US.Material)

                    PostP.SlendernessRatio = Math.Min(_Combined_Compression_Bending, PostP.SlendernessRatio)
                    PostP.TorsionalDemand = Math.Min(_rMn_Alt, PostP.TorsionalDemand)
                    PostP.Pa = Math.Min(_rPa_Min, PostP.Pa)

                    F.Add_SimpleEqual(TextDecoder.Decode("", 62757), TextDecoder.Decode("", 61275), Math.Round(PostP.SlendernessRatio, US.Flags), US.Packaging)
                    F.Add_SimpleEqual(TextDecoder.Decode("", 61229), TextDecoder.Decode("", 59424), Math.Round(PostP.TorsionalDemand, US.Flags), US.Packaging)
                    F.Add_SimpleEqual(TextDecoder.Decode("", 58065), TextDecoder.Decode("", 62361), Math.Round(PostP.Pa, US.Alignment), US.Material)
                End If

                F.Add_SimpleText(TextDecoder.Decode("", 61342))
            End If

            ' The summary adds the stored bending resistances and both equation ratios to p, each
            ' rounded only for the text.
            p = p & TextDecoder.Decode("", 57955) & Math.Round(PostP.SlendernessRatio, US.Flags) & US.Packaging & TextDecoder.Decode("", 62377)
            p = p & TextDecoder.Decode("", 59710) & Math.Round(PostP.TorsionalDemand, US.Flags) & US.Packaging & TextDecoder.Decode("", 62377)
            p = p & TextDecoder.Decode("", 59862) & Math.Round(Case_1, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62377)
            p = p & TextDecoder.Decode("", 60387) & Math.Round(Case_2, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62377)

            ' The governing utilisation is the larger equation ratio. A value above resource value
            ' 9 switches the symbol appended to p and F.
            PostP.StressCheck = Math.Max(Case_1, Case_2)
            If UF.Kind = 0 Then PostP.StressCheck = Math.Max(PostP.StressCheck, Combined_Compression_Bending)
            Dim Symbol As String = TextDecoder.Decode("", 62173)
            If (PostP.StressCheck > BinaryResources.GetDouble(9)) Then Symbol = TextDecoder.Decode("", 60161)
            p = p & TextDecoder.Decode("", 62965) & Math.Round(PostP.StressCheck, BinaryResources.GetInt(2)) & Symbol & TextDecoder.Decode("", 62377)
            F.Add_SimpleEqual(TextDecoder.Decode("", 62805), "", Math.Round(PostP.StressCheck, BinaryResources.GetInt(2)), Symbol)

        End Sub

        ''' <summary>
        ''' EN 1993-1-1 (6.61), member in bending and axial compression: NEd / (chi NRk / gammaM1)
        ''' + kyy (My,Ed + dMy,Ed) / (chiLT My,Rk / gammaM1) + kyz (Mz,Ed + dMz,Ed) / (Mz,Rk / gammaM1).
        ''' Returns the utilization; NbRd, MbRd and MzRd take the three design resistances.
        ''' </summary>
        Private Function EC7_CombinedCheck_General_EQ_661(ByRef NEd As Double, ByRef khi As Double, ByRef NRk As Double, ByRef k_y As Double, ByRef MyEd As Double, ByRef dMyEd As Double, ByRef khiLT As Double, ByRef MyRk As Double,
                                                          ByRef k_z As Double, ByRef MzEd As Double, ByRef dMzEd As Double, ByRef MzRk As Double, ByRef gammaM1 As Double, ByRef F As FormulaFormatting.FractionBuilder, ByRef US As ProjectInfoHelper.ProjectInfo2,
                                                          ByRef MbRd As Double, ByRef MzRd As Double, ByRef NbRd As Double) As Double
            ' dMyEd and dMzEd are folded into the moments here, so the sum sees only their totals.
            ' The three resistances are filled by EC7_CombinedCheck_Sum.
            Return EC7_CombinedCheck_Sum("(6.61)", NEd, khi, NRk, k_y, MyEd + dMyEd, khiLT, MyRk, k_z, MzEd + dMzEd, MzRk, gammaM1, F, US, MbRd, MzRd, NbRd)
        End Function

        ''' <summary>
        ''' EN 1993-1-1 (6.62): the same sum with the buckling factor chi about z and the factors kzy and kzz
        ''' in the places of (6.61)'s.
        ''' </summary>
        Private Function EC7_CombinedCheck_General_EQ_662(ByRef NEd As Double, ByRef khi As Double, ByRef NRk As Double, ByRef k_y As Double, ByRef MyEd As Double, ByRef dMyEd As Double, ByRef khiLT As Double, ByRef MyRk As Double,
                                                          ByRef k_z As Double, ByRef MzEd As Double, ByRef dMzEd As Double, ByRef MzRk As Double, ByRef gammaM1 As Double, ByRef F As FormulaFormatting.FractionBuilder, ByRef US As ProjectInfoHelper.ProjectInfo2,
                                                          ByRef MbRd As Double, ByRef MzRd As Double, ByRef NbRd As Double) As Double
            ' This is the same call as in (6.61). Which equation it represents comes only from the
            ' khi and k arguments the caller passes and from the label.
            Return EC7_CombinedCheck_Sum("(6.62)", NEd, khi, NRk, k_y, MyEd + dMyEd, khiLT, MyRk, k_z, MzEd + dMzEd, MzRk, gammaM1, F, US, MbRd, MzRd, NbRd)
        End Function

        Private Function EC7_CombinedCheck_Sum(ByVal equation As String, ByVal NEd As Double, ByVal khi As Double, ByVal NRk As Double, ByVal k_y As Double, ByVal MyEd As Double, ByVal khiLT As Double, ByVal MyRk As Double,
                                               ByVal k_z As Double, ByVal MzEd As Double, ByVal MzRk As Double, ByVal gammaM1 As Double, ByRef F As FormulaFormatting.FractionBuilder, ByRef US As ProjectInfoHelper.ProjectInfo2,
                                               ByRef MbRd As Double, ByRef MzRd As Double, ByRef NbRd As Double) As Double
            ' NbRd, MbRd and MzRd are ByRef and are set before the ratio, so callers receive them
            ' even though only the ratio is returned. For example, khi 0.8, NRk 500 and gammaM1 1
            ' give NbRd 400.
            NbRd = khi * NRk / gammaM1
            MbRd = khiLT * MyRk / gammaM1
            MzRd = MzRk / gammaM1
            ' Worked example: NEd 100 over 400 gives 0.25; k_y 1 times MyEd 50 over MbRd 200 gives
            ' 0.25; k_z 0.6 times MzEd 10 over MzRd 60 gives 0.1; the total is 0.6. A zero
            ' resistance gives an infinite or NaN ratio, because Double division does not throw.
            Dim ratio As Double = NEd / NbRd + k_y * MyEd / MbRd + k_z * MzEd / MzRd
            ' The report shows the ratio rounded to US.Flags digits, but the unrounded ratio is
            ' what is returned.
            F.Add_SimpleEqual("EN 1993-1-1 " & equation, "", CStr(Math.Round(ratio, US.Flags)), "")
            Return ratio
        End Function
    End Class
End Module
