Partial Friend Module SteelDesignChecks


    Partial Public Class BeamChecker



        ''' <summary>
        ''' Both limits are written through ByRef outputs and start at the same resource default.
        ''' The plate-girder block runs first and the high-strength bolted block second. When both
        ''' flags are true, the bolted values are the ones left. In every branch lambdaep ends at
        ''' the same resource value 195; only lambdaer varies. From s, the method reads only
        ''' IsColdFormed and IsWelded.
        ''' </summary>
        Public Sub AS_Slenderness_Limits_Flat_Both_Edges_Sup_Uniform_Comp(ByRef s As SteelBeamXml.SteelBeamSection, ByRef IsFlangePlateGirder As Boolean, ByRef Is_HD_Bolted As Boolean, ByRef Slendernesslimit_local_buckling_lambdaep As Double, ByRef slendernesslimit_local_buckling_lambdaer As Double)
            ''refer to AS4100-2016-12.2.4

            Slendernesslimit_local_buckling_lambdaep = BinaryResources.GetDouble(9)
            slendernesslimit_local_buckling_lambdaer = BinaryResources.GetDouble(9)

            If IsFlangePlateGirder Then

                ' For plate girders, the cold-formed flag alone selects between the two lambdaer
                ' values.
                If s.IsColdFormed Then

                    Slendernesslimit_local_buckling_lambdaep = BinaryResources.GetDouble(195)
                    slendernesslimit_local_buckling_lambdaer = BinaryResources.GetDouble(359)

                Else

                    Slendernesslimit_local_buckling_lambdaep = BinaryResources.GetDouble(195)
                    slendernesslimit_local_buckling_lambdaer = BinaryResources.GetDouble(309)

                End If

            End If

            ' Checked after the plate-girder block, so it overrides those values when both flags
            ' are set.
            If Is_HD_Bolted Then

                ' Here the welded flag, not the cold-formed flag, selects lambdaer.
                If s.IsWelded Then

                    Slendernesslimit_local_buckling_lambdaep = BinaryResources.GetDouble(195)
                    slendernesslimit_local_buckling_lambdaer = BinaryResources.GetDouble(316)

                Else

                    Slendernesslimit_local_buckling_lambdaep = BinaryResources.GetDouble(195)
                    slendernesslimit_local_buckling_lambdaer = BinaryResources.GetDouble(359)

                End If

            End If


        End Sub

        ''' <summary>
        ''' The output ends at resource value 1035 whatever s and the flags hold. The default
        ''' assigned just before it is immediately replaced.
        ''' </summary>
        Public Sub AS_Slenderness_Limits_Flat_Both_Edges_Sup_One_Edge_Comp_Other_Tension(ByRef s As SteelBeamXml.SteelBeamSection, ByRef IsFlangePlateGirder As Boolean, ByRef Is_HD_Bolted As Boolean, ByRef Slendernesslimit_local_buckling_lambdaep_Evaluation As Double, ByVal ratio_Pa_PyD1 As Double)
            ''refer to AS4100-2016-12.2.5

            Slendernesslimit_local_buckling_lambdaep_Evaluation = BinaryResources.GetDouble(9)

            Slendernesslimit_local_buckling_lambdaep_Evaluation = BinaryResources.GetDouble(1035)
            ratio_Pa_PyD1 = BinaryResources.GetDouble(1036)

        End Sub

        ''' <summary>
        ''' The Pb limit is the same resource value 99 in both flag branches; only the Pp limit
        ''' differs. When both flags are true, the bolted branch runs last and its values remain.
        ''' With neither flag set, both outputs keep the resource default.
        ''' </summary>
        Public Sub AS_Slenderness_Limits_Circular_Hollow_Sections(ByRef s As SteelBeamXml.SteelBeamSection, ByRef IsFlangePlateGirder As Boolean, ByRef Is_HD_Bolted As Boolean, ByRef Slendernesslimit_local_buckling_lambdaep_forPp_Evaluation As Double, ByRef Slendernesslimit_local_buckling_lambdaep_forPb_Evaluation As Double)


            ''refer to AS4100-2016-12.3.1

            Slendernesslimit_local_buckling_lambdaep_forPp_Evaluation = BinaryResources.GetDouble(9)
            Slendernesslimit_local_buckling_lambdaep_forPb_Evaluation = BinaryResources.GetDouble(9)

            If IsFlangePlateGirder Then

                Slendernesslimit_local_buckling_lambdaep_forPp_Evaluation = BinaryResources.GetDouble(87)
                Slendernesslimit_local_buckling_lambdaep_forPb_Evaluation = BinaryResources.GetDouble(99)

            End If

            If Is_HD_Bolted Then

                Slendernesslimit_local_buckling_lambdaep_forPp_Evaluation = BinaryResources.GetDouble(651)
                Slendernesslimit_local_buckling_lambdaep_forPb_Evaluation = BinaryResources.GetDouble(99)

            End If


        End Sub


        ''' <summary>
        ''' The effective-area ratio Ae/A scales the yield product. For example, if the helper
        ''' returns 80 percent of A, Ns is 80 percent of Fy times Ratio times the resource factor
        ''' 247.
        ''' </summary>
        Public Function AS4100_Ns_Compression(ByRef SteelItem As SteelBeamXml.SteelBeamSection, ByRef secProperties As SteelBeamXml.BeamCheckData, ByRef ALFA_c_double As SteelCodes.SteelCode, Ix_SectionBucklingSlenderness As Double, Iy_SectionBucklingSlenderness As Double, ByRef IOiS As ProjectInfoHelper.ProjectInfo2) As Double  'AS 4100-2016-6.2.3


            Dim EffectiveSectionArea As Double = AS4100_Return_Effective_Section_Area(SteelItem, Ix_SectionBucklingSlenderness, Iy_SectionBucklingSlenderness, IOiS)

            ' Each section branch of the area helper caps its area at A, so the ratio stays at or
            ' below one whenever a branch applies. A zero A makes the Double division infinite or
            ' NaN.
            Return (EffectiveSectionArea / SteelItem.A) * SteelItem.Fy * IOiS.Ratio * BinaryResources.GetDouble(247)


        End Function



        ''' <summary>
        ''' There is no As clause, so the result is returned as Object. The product uses no area
        ''' term, only Fy, Ratio and resource factor 247.
        ''' </summary>
        Public Function AS4100_NS_Tension(ByRef SteelItem As SteelBeamXml.SteelBeamSection, ByRef IOiS As ProjectInfoHelper.ProjectInfo2)


            Return (SteelItem.Fy * IOiS.Ratio * BinaryResources.GetDouble(247)) 'AS4100-2016-7.1


        End Function

        Private Function AS4100_Tension_NplRD(ByRef SteelItem As SteelBeamXml.SteelBeamSection, ByRef Fy_material As Double, ByRef FRCM As SteelCodes.SteelCode, ByRef IOiS As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Double


            ' FRCM.Lower divides the gross yield force. A zero Lower gives an infinite Double
            ' rather than an exception.
            Dim tensionload = SteelItem.A * Fy_material * IOiS.Ratio / FRCM.Lower

            With report
                ' The shown value is rounded to IOiS.Style digits and labelled with IOiS.Material.
                ' The unrounded load is what the method returns.
                .Add_FractionTwoByOne(TextDecoder.Decode("", 61070), TextDecoder.Decode("", 59239), TextDecoder.Decode("", 59829), "", "", TextDecoder.Decode("", 60275), TextDecoder.Decode("", 60360), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 60999), "", Math.Round(tensionload, IOiS.Style), IOiS.Material)
            End With

            Return tensionload

        End Function

        ''' <summary>
        ''' This is the same A·Fy·Ratio/Lower product as the tension check, but it writes no report
        ''' line.
        ''' </summary>
        Private Function AS4100_Comp_NcRD(ByRef SteelItem As SteelBeamXml.SteelBeamSection, ByRef Fy_material As Double, ByRef FRCM As SteelCodes.SteelCode, ByRef IOiS As ProjectInfoHelper.ProjectInfo2) As Double
            Return (SteelItem.A * Fy_material * IOiS.Ratio / FRCM.Lower)
        End Function


        ''' <summary>
        ''' Each section family is a separate If, not an ElseIf chain. The IsCustom check comes last
        ''' and replaces any earlier branch's area. If no branch matches, the initial resource value
        ''' 8 is returned unchanged.
        ''' </summary>
        Private Function AS4100_Return_Effective_Section_Area(ByRef SteelItem As SteelBeamXml.SteelBeamSection, ByRef Ix_SectionBucklingSlenderness As Double, ByRef Iy_SectionBucklingSlenderness As Double, ByRef IOiS As ProjectInfoHelper.ProjectInfo2) As Double

            Dim EffectiveSectionArea As Double = BinaryResources.GetDouble(8)

            If SteelItem.Type = SteelBeamXml.SectionType.I_Section Then

                Dim beffective As Double
                Dim deffective As Double
                ' The flange width is scaled by Iy/Ix and then capped at bf. For example, bf = 200
                ' with a ratio of 0.25 gives 50, while a ratio of 1.5 gives 300, capped to 200. A
                ' zero Ix with positive Iy gives Infinity, which the cap reduces to bf. If both
                ' are zero the result is NaN, and Math.Min keeps NaN.
                beffective = SteelItem.bf * (Iy_SectionBucklingSlenderness / Ix_SectionBucklingSlenderness)
                beffective = Math.Min(beffective, SteelItem.bf)

                deffective = SteelItem.D * (Iy_SectionBucklingSlenderness / Ix_SectionBucklingSlenderness)
                deffective = Math.Min(deffective, SteelItem.D)

                ' The flange term is scaled by resource factor 11 while the single web term is
                ' not. The box-type branch below scales both terms.
                EffectiveSectionArea = BinaryResources.GetDouble(11) * (beffective * SteelItem.tf) + deffective * SteelItem.tw


                ' The cap keeps the effective area from exceeding the gross area, so callers' Ae/A
                ' ratios stay at or below one.
                EffectiveSectionArea = Math.Min(EffectiveSectionArea, SteelItem.A)


            End If

            ''effective section area for CHS section

            If SteelItem.Type = BinaryResources.GetInt(0) Then

                ' Two effective diameters are formed: D scaled by the square root of Iy/Ix (capped
                ' at D), and D scaled by a power of a multiple of Iy/Ix. The smaller one is used.
                Dim SlendernessCHSByDe As Double = Math.Min(SteelItem.D * Math.Sqrt(Iy_SectionBucklingSlenderness / Ix_SectionBucklingSlenderness), SteelItem.D)
                Dim SlendernessCHSByDe1 = SteelItem.D * Math.Pow((BinaryResources.GetDouble(43) * Iy_SectionBucklingSlenderness) / Ix_SectionBucklingSlenderness, BinaryResources.GetDouble(11))
                Dim reSlendernessCHSByDe = Math.Min(SlendernessCHSByDe, SlendernessCHSByDe1)
                ' The inner diameter is the effective outer diameter less a multiple of the wall
                ' thickness tP. The area is then the difference of the powers of the two
                ' diameters, times resource constant 10 over resource constant 15.
                Dim effectivtyCHSByDe As Double = reSlendernessCHSByDe - BinaryResources.GetDouble(11) * SteelItem.tP
                EffectiveSectionArea = (Math.Pow(reSlendernessCHSByDe, BinaryResources.GetDouble(11)) - Math.Pow(effectivtyCHSByDe, BinaryResources.GetDouble(11))) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15)
                EffectiveSectionArea = Math.Min(EffectiveSectionArea, SteelItem.A)

            End If

            ' For these types both flange and web terms are scaled by resource factor 11, unlike
            ' the I-section branch.
            If SteelItem.Type = BinaryResources.GetInt(3) Or SteelItem.Type = BinaryResources.GetInt(21) Then

                Dim beffective As Double
                Dim deffective As Double
                beffective = SteelItem.bf * (Iy_SectionBucklingSlenderness / Ix_SectionBucklingSlenderness)
                beffective = Math.Min(beffective, SteelItem.bf)

                deffective = SteelItem.D * (Iy_SectionBucklingSlenderness / Ix_SectionBucklingSlenderness)
                deffective = Math.Min(deffective, SteelItem.D)


                EffectiveSectionArea = (BinaryResources.GetDouble(11) * (beffective * SteelItem.tf)) + (BinaryResources.GetDouble(11) * (deffective * SteelItem.tw))

                EffectiveSectionArea = Math.Min(EffectiveSectionArea, SteelItem.A)
            End If

            If SteelItem.IsCustom Then
                ' A custom section has no plate geometry to scale, so its gross area is scaled by
                ' Iy/Ix and capped at A. For example, A = 5000 with a ratio of 0.6 gives 3000.
                EffectiveSectionArea = SteelItem.A * (Iy_SectionBucklingSlenderness / Ix_SectionBucklingSlenderness)
                EffectiveSectionArea = Math.Min(EffectiveSectionArea, SteelItem.A)

            End If

            Return EffectiveSectionArea


        End Function

        ''' <summary>
        ''' ratioMomentsact is a fixed resource value, so UebifAct is the same on every call, capped
        ''' at resource value 9. The axial force is checked against the elastic buckling load about
        ''' each axis, using K times L. The larger amplification of the two axes is returned.
        ''' </summary>
        Private Function AS4100_Return_Moment_Amplification_Factor(ByRef s As SteelBeamXml.SteelBeamSection, ByRef Forces As BeamLoadFunctions.BeamLoad, ByRef IOiS As ProjectInfoHelper.ProjectInfo2, ByRef FRCM As SteelCodes.SteelCode, ByRef reportBuilder As FormulaFormatting.FractionBuilder, ByRef report As String, ByRef SectionBucklingSlenderness As SteelBeamXml.BeamCheckData) As Double
            Dim ratioMomentsact = BinaryResources.GetDouble(3)
            Dim UebifAct = Math.Min(BinaryResources.GetDouble(111) - BinaryResources.GetDouble(22) * ratioMomentsact, BinaryResources.GetDouble(9))

            Dim PCase1 As Double = Forces.AxialForce

            Dim Pebif_Ix As Double
            Dim Pebif_Iy As Double
            Dim DesignEffectiveLengthLe_Ix = SectionBucklingSlenderness.Kx * SectionBucklingSlenderness.Lx
            Dim DesignEffectiveLengthLe_Iy = SectionBucklingSlenderness.Ky * SectionBucklingSlenderness.Ly
            Pebif_Ix = AS4100_Return_Euler_Buckling_Load(s.E, s.Ixx, DesignEffectiveLengthLe_Ix, IOiS, reportBuilder, report)
            Pebif_Iy = AS4100_Return_Euler_Buckling_Load(s.E, s.Iyy, DesignEffectiveLengthLe_Iy, IOiS, reportBuilder, report)

            ' The amplification grows as PCase1 approaches Pebif_Ix. When PCase1 exceeds it, a
            ' positive numerator gives a negative quotient and the floor below replaces it. Equal
            ' values give an infinite Double.
            Dim Ms_ix = UebifAct / (BinaryResources.GetDouble(9) - (PCase1 / Pebif_Ix))
            Ms_ix = Math.Max(Ms_ix, BinaryResources.GetDouble(9))

            Dim Ms_iy = UebifAct / (BinaryResources.GetDouble(9) - (PCase1 / Pebif_Iy))
            ' Each axis is floored at resource value 9 before the larger of the two is taken.
            Ms_iy = Math.Max(Ms_iy, BinaryResources.GetDouble(9))
            Return Math.Max(Ms_ix, Ms_iy)


        End Function


        Public Function AS4100_Return_Euler_Buckling_Load(ByRef E_Youngmodulus As Double, ByRef I_SectionProperty As Double, ByRef Le_bucklingLength As Double, ByRef IOiS As ProjectInfoHelper.ProjectInfo2, ByRef reportBuilder As FormulaFormatting.FractionBuilder, ByRef report As String) As Double
            ' The same resource exponent is applied to the constant and to the buckling length. A
            ' zero Le_bucklingLength gives an infinite load.
            Return (System.Math.Pow(BinaryResources.GetDouble(10), BinaryResources.GetDouble(11)) * E_Youngmodulus * I_SectionProperty) / System.Math.Pow(Le_bucklingLength, BinaryResources.GetDouble(11))
        End Function

        Public Function AS4100_Return_Effective_Length(ByRef k As Double, ByRef l As Double, ByRef ious As ProjectInfoHelper.ProjectInfo2, ByRef reportBuilder As FormulaFormatting.FractionBuilder, ByRef report As String) As Double
            ' The effective length is the plain product of k and l.
            Return k * l
        End Function


        ''' <summary>
        ''' Section-level capacities come from AS4100_Nc_Axis for each axis, using only Lx or Ly
        ''' with rX or rY. The K factors enter only the elastic loads below. The elastic loads come
        ''' from Euler_Buckling_Load, which receives the report and labels, rather than from
        ''' AS4100_Return_Euler_Buckling_Load.
        ''' </summary>
        Public Function MemberCompressionCapacity(ByRef Ns As Double, ByRef Steel As SteelBeamXml.SteelBeamSection, ByRef SectionBucklingSlenderness As SteelBeamXml.BeamCheckData, ByRef Fy_material As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef IOiS As ProjectInfoHelper.ProjectInfo2, ByRef Ix_SectionBucklingSlenderness As Double, ByRef Iy_SectionBucklingSlenderness As Double) As Double


            Dim Ncsy = AS4100_Nc_Axis(Ns, SectionBucklingSlenderness.Lx, Steel.rX, Fy_material, report, TextDecoder.Decode("", 62721), IOiS, Steel, Ix_SectionBucklingSlenderness, Iy_SectionBucklingSlenderness)

            Dim Ncsz = AS4100_Nc_Axis(Ns, SectionBucklingSlenderness.Ly, Steel.rY, Fy_material, report, TextDecoder.Decode("", 60120), IOiS, Steel, Ix_SectionBucklingSlenderness, Iy_SectionBucklingSlenderness)


            ' The weaker axis governs the slenderness-reduced capacity Nscs.
            Dim Nscs = Math.Min(Ncsy, Ncsz)
            report.Add_TwoParameterMinComma(TextDecoder.Decode("", 60142), TextDecoder.Decode("", 58402), TextDecoder.Decode("", 60142), TextDecoder.Decode("", 58238), TextDecoder.Decode("", 60142), TextDecoder.Decode("", 60848), Math.Round(Nscs, IOiS.Style) & IOiS.Material, TextDecoder.Decode("", 58565))

            Dim DesignEffectiveLengthLe_Ix = SectionBucklingSlenderness.Kx * SectionBucklingSlenderness.Lx
            Dim DesignEffectiveLengthLe_Iy = SectionBucklingSlenderness.Ky * SectionBucklingSlenderness.Ly

            Dim Pebf_Ix = Euler_Buckling_Load(Steel.E, Steel.Ixx, DesignEffectiveLengthLe_Ix, IOiS, report, TextDecoder.Decode("", 59109), TextDecoder.Decode("", 57947), TextDecoder.Decode("", 57947), TextDecoder.Decode("", 60142))
            Dim Pebf_Iy = Euler_Buckling_Load(Steel.E, Steel.Iyy, DesignEffectiveLengthLe_Iy, IOiS, report, TextDecoder.Decode("", 60856), TextDecoder.Decode("", 63450), TextDecoder.Decode("", 63450), TextDecoder.Decode("", 60142))

            ' The lower elastic load of the two axes governs.
            Dim Nebf = Math.Min(Pebf_Ix, Pebf_Iy)
            report.Add_TwoParameterMinComma(TextDecoder.Decode("", 60142), TextDecoder.Decode("", 61386), TextDecoder.Decode("", 60142), TextDecoder.Decode("", 61474), TextDecoder.Decode("", 60142), TextDecoder.Decode("", 58248), Math.Round(Nebf, IOiS.Style) & IOiS.Material, TextDecoder.Decode("", 57744))

            ' The member capacity is the lesser of the scaled elastic load and Nscs. For example,
            ' Nscs = 500 and a scaled Nebf of 420 give 420.
            Dim NcMember = Math.Min(BinaryResources.GetDouble(247) * Nebf, Nscs)
            report.Add_TwoParameterMinComma(TextDecoder.Decode("", 60142), TextDecoder.Decode("", 58402), TextDecoder.Decode("", 60142), TextDecoder.Decode("", 58402), TextDecoder.Decode("", 60779), TextDecoder.Decode("", 61386), CStr(Math.Round(Nscs, IOiS.Style)), TextDecoder.Decode("", 60887))

            Return NcMember
        End Function


        ''' <summary>
        ''' Order of steps: convert Fy, take the effective-area ratio, form the slenderness Re2,
        ''' compute Be and Erm, then combine them into alpham, eta, xi and AlphaC. AlphaC is capped
        ''' and multiplied by Ns. Each step writes its own report line before the next value is
        ''' derived from the unrounded figure.
        ''' </summary>
        Public Function AS4100_Nc_Axis(ByRef Ns As Double, ByRef l As Double, ByRef r As Double, ByRef Fy_material As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef axisLabel As String, ByRef IOiS As ProjectInfoHelper.ProjectInfo2, ByRef SteelItem As SteelBeamXml.SteelBeamSection, ByRef Ix_SectionBucklingSlenderness As Double, ByRef Iy_SectionBucklingSlenderness As Double) As Double
            Dim Fykpa_Unit As Double = Fy_material

            ' Fy is rescaled by the ratio of two MaterialTable density factors unless UnitSystem
            ' equals resource integer 3. The table row is UnitSystem minus resource integer 0.
            If IOiS.UnitSystem <> BinaryResources.GetInt(3) Then _
                Fykpa_Unit *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(IOiS.UnitSystem - BinaryResources.GetInt(0)).DensityFactor

            ' The ratio is recomputed on every axis call. It stays at or below one whenever a
            ' section branch of the helper applies.
            Dim ReEffectiveAs As Double = (AS4100_Return_Effective_Section_Area(SteelItem, Ix_SectionBucklingSlenderness, Iy_SectionBucklingSlenderness, IOiS) / SteelItem.A)

            With report
                .Add_SimpleEqual(TextDecoder.Decode("", 59016), TextDecoder.Decode("", 63675), CStr(Math.Round(ReEffectiveAs, BinaryResources.GetInt(0))), TextDecoder.Decode("", 59705))
            End With

            ' Re2 is linear in l and in the square root of both the area ratio and the converted
            ' Fy. For example, doubling l doubles Re2, and an area ratio of 0.81 multiplies it by
            ' 0.9.
            Dim Re2 = l * IOiS.Scale / r * Math.Sqrt(ReEffectiveAs) * Math.Sqrt(Fykpa_Unit / BinaryResources.GetDouble(619))
            'Book12_cl6.2.3
            Dim slendernessParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
            slendernessParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63075)
            slendernessParts(BinaryResources.GetInt(0)) = axisLabel
            slendernessParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58682)
            slendernessParts(BinaryResources.GetInt(2)) = axisLabel
            slendernessParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61726)
            With report
                .Add_ThreeParameterMerge(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62955) & axisLabel, String.Concat(slendernessParts), "", "", "", "", TextDecoder.Decode("", 59016), TextDecoder.Decode("", 63675), TextDecoder.Decode("", 61892), "", TextDecoder.Decode("", 60874), "", TextDecoder.Decode("", 61892), "", CStr(Math.Round(Re2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59705))
            End With

            ' Be depends only on Re2 and resource constants. The report shows it rounded, while
            ' the unrounded Be feeds alpham.
            Dim Be = BinaryResources.GetDouble(1037) * (Re2 - BinaryResources.GetDouble(1038)) / (Math.Pow(Re2, BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1039) * Re2 + BinaryResources.GetDouble(1040)) 'Book12_cl6.2.3
            With report
                .Add_FractionTwoByTwo(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 57760) & axisLabel, TextDecoder.Decode("", 58839) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62955) & axisLabel, "", TextDecoder.Decode("", 62881), "", "", "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62955) & axisLabel, TextDecoder.Decode("", 61845), TextDecoder.Decode("", 61324) & GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62955) & axisLabel, CStr(Math.Round(Be, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59705))
            End With


            ' Erm is a constant looked up from the section type, fabrication flags, area ratio and
            ' converted Fy.
            Dim Erm = AS4100_ReturnAb(SteelItem, ReEffectiveAs, IOiS, Fykpa_Unit)
            With report
                .Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60785) & axisLabel, CStr(Math.Round(Erm, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58276))
            End With

            ' For example, Re2 = 80, Be = 2 and Erm = 0.5 give alpham = 81.
            Dim alpham = Re2 + Be * Erm
            With report
                .Add_ThreeParameterMerge(GeometryHelpers.ConfigTextOne, axisLabel, GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62955) & axisLabel, "", TextDecoder.Decode("", 58959), "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 57760) & axisLabel, "", "", GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60785) & axisLabel, "", "", CStr(Math.Round(alpham, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60618))
            End With

            ' eta is linear in alpham, shifted by the same resource constant 1038 that Be uses.
            Dim eta = BinaryResources.GetDouble(1041) * (alpham - BinaryResources.GetDouble(1038))
            With report
                .Add_TwoParameterSubtract(TextDecoder.Decode("", 63625), axisLabel, TextDecoder.Decode("", 58731) & GeometryHelpers.ConfigTextOne, axisLabel, TextDecoder.Decode("", 62692), "", CStr(Math.Round(eta, BinaryResources.GetInt(18))), TextDecoder.Decode("", 57989))
            End With

            ' xi is built from a power of alpham over resource constant 198. An alpham of zero
            ' makes the denominator zero, giving an infinite or NaN Double.
            Dim xi = (Math.Pow(alpham / BinaryResources.GetDouble(198), BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(9) + eta) / (BinaryResources.GetDouble(11) * Math.Pow(alpham / BinaryResources.GetDouble(198), BinaryResources.GetDouble(11)))
            Dim xiParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
            xiParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61751)
            xiParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
            xiParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60110)
            xiParts(BinaryResources.GetInt(2)) = axisLabel
            xiParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59438)
            Dim xiDenominatorParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
            xiDenominatorParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61751)
            xiDenominatorParts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextOne
            xiDenominatorParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60110)
            xiDenominatorParts(BinaryResources.GetInt(2)) = axisLabel
            xiDenominatorParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 59438)
            With report
                .Add_FractionTwoByTwo(TextDecoder.Decode("", 60375), axisLabel, String.Concat(xiParts), "", TextDecoder.Decode("", 61845), TextDecoder.Decode("", 63302), "", "", TextDecoder.Decode("", 61845), "", "", String.Concat(xiDenominatorParts), "", TextDecoder.Decode("", 61845), CStr(Math.Round(xi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57989))
            End With

            ' If the term under the square root goes negative, Math.Sqrt returns NaN. Math.Min
            ' below then keeps NaN, so the axis capacity becomes NaN.
            Dim AlphaC As Double = xi * (BinaryResources.GetDouble(9) - Math.Sqrt(BinaryResources.GetDouble(9) - Math.Pow(BinaryResources.GetDouble(198) / (xi * alpham), BinaryResources.GetDouble(11))))
            Dim alphaParts As String() = New String(BinaryResources.GetInt(20) - 1) {}
            alphaParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63598)
            alphaParts(BinaryResources.GetInt(0)) = axisLabel
            alphaParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62031)
            alphaParts(BinaryResources.GetInt(2)) = axisLabel
            alphaParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 57989)
            alphaParts(BinaryResources.GetInt(16)) = GeometryHelpers.ConfigTextOne
            alphaParts(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 60110)
            alphaParts(BinaryResources.GetInt(18)) = axisLabel
            alphaParts(BinaryResources.GetInt(19)) = TextDecoder.Decode("", 57535)
            With report
                .Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61992) & axisLabel, String.Concat(alphaParts), CStr(Math.Round(AlphaC, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 60630))
            End With

            ' The reduction factor is capped at resource value 9 before it scales Ns.
            AlphaC = Math.Min(AlphaC, BinaryResources.GetDouble(9))

            With report
                .Add_TwoParameterMinComma(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61992) & axisLabel, GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61992) & axisLabel, TextDecoder.Decode("", 58183), "", CStr(Math.Round(AlphaC, BinaryResources.GetInt(0))), TextDecoder.Decode("", 63527))
            End With

            ' Ns comes from the caller, so this axis capacity is the caller's section capacity
            ' reduced by AlphaC.
            Dim AxisCapacity As Double = AlphaC * Ns

            With report
                .Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58159), TextDecoder.Decode("", 61992) & axisLabel, GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61992) & axisLabel, GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58159), TextDecoder.Decode("", 57849), CStr(Math.Round(AxisCapacity, IOiS.Style)), IOiS.Material)
            End With
            Return AxisCapacity

        End Function

        ''' <summary>
        ''' The result is a resource constant chosen by section type, fabrication flags and
        ''' converted Fy. There are two separate tables, one for area ratios at or above resource
        ''' value 9 and one for ratios below it. The plate-size threshold defaults to resource value
        ''' 1042.
        ''' </summary>
        Public Function AS4100_ReturnAb(ByRef SteelItem As SteelBeamXml.SteelBeamSection, ByRef ReEffectiveAs As Double, ByRef IOiS As ProjectInfoHelper.ProjectInfo2, ByRef fykPa As Double) As Double

            Dim threedotfiveA31_10 = BinaryResources.GetDouble(1042)



            ' For any UnitSystem above resource integer 0, the threshold becomes IOiS.Scale times
            ' resource value 1043.
            If IOiS.UnitSystem > BinaryResources.GetInt(0) Then
                threedotfiveA31_10 = IOiS.Scale * BinaryResources.GetDouble(1043)
            End If


            If ReEffectiveAs >= BinaryResources.GetDouble(9) Then

                Select Case SteelItem.Type

                    ' The section type alone does not settle the value: IsWelded and IsColdFormed
                    ' still choose among the results.
                    Case SteelBeamXml.SectionType.H_Section_Welded
                        If (SteelItem.IsWelded) Then

                            If fykPa >= BinaryResources.GetDouble(874) Then
                                Return BinaryResources.GetDouble(392)
                            Else
                                Return BinaryResources.GetDouble(8)
                            End If
                        Else
                            If Not SteelItem.IsColdFormed Then
                                Return BinaryResources.GetDouble(3)
                            Else
                                Return BinaryResources.GetDouble(392)

                            End If


                        End If
                    Case SteelBeamXml.SectionType.I_Section_Welded
                        If Not SteelItem.IsColdFormed Then
                            Return BinaryResources.GetDouble(3)
                        Else
                            Return BinaryResources.GetDouble(392)

                        End If
                    Case SteelBeamXml.SectionType.I_Section
                        If (SteelItem.IsWelded) Then


                            If fykPa >= BinaryResources.GetDouble(874) Then
                                Return BinaryResources.GetDouble(392)
                            Else
                                If SteelItem.bf > threedotfiveA31_10 Then
                                    Return BinaryResources.GetDouble(9)
                                Else
                                    Return BinaryResources.GetDouble(17)
                                End If
                            End If

                        Else
                            If SteelItem.bf > threedotfiveA31_10 Then
                                Return BinaryResources.GetDouble(9)
                            Else
                                Return BinaryResources.GetDouble(8)
                            End If
                        End If


                    ' RHS and CHS each get a fixed value. Case Else gives every other type the
                    ' same value as RHS.
                    Case SteelBeamXml.SectionType.RHS
                        Return BinaryResources.GetDouble(17)

                    Case SteelBeamXml.SectionType.CHS

                        Return BinaryResources.GetDouble(8)

                    Case Else

                        Return BinaryResources.GetDouble(17)


                End Select

            Else

                Select Case SteelItem.Type
                    Case SteelBeamXml.SectionType.I_Section_Welded
                        Return BinaryResources.GetDouble(392)
                    Case SteelBeamXml.SectionType.H_Section_Welded
                        If SteelItem.IsWelded Then
                            Return BinaryResources.GetDouble(8)
                        Else
                            Return BinaryResources.GetDouble(392)

                        End If
                    Case SteelBeamXml.SectionType.I_Section
                        If SteelItem.IsWelded Then
                            If SteelItem.tf <= threedotfiveA31_10 Then
                                Return BinaryResources.GetDouble(17)
                            Else
                                Return BinaryResources.GetDouble(9)
                            End If

                        Else
                            If SteelItem.IsColdFormed Then
                                Return BinaryResources.GetDouble(9)

                            Else
                                If SteelItem.tf <= threedotfiveA31_10 Then
                                    Return BinaryResources.GetDouble(8)
                                Else
                                    Return BinaryResources.GetDouble(9)
                                End If
                            End If
                        End If

                    ' Every type not listed here returns resource value 9, so every path through
                    ' the method returns a value.
                    Case Else
                        Return BinaryResources.GetDouble(9)

                End Select

            End If

        End Function


    End Class


End Module
