Partial Module SteelDesignChecks
    Partial Public Class BeamChecker


        ''' <summary>
        ''' Runs the member check in order: classification, shear resistance and the moment
        ''' reduction it causes, bending resistances, then a tension-path or compression-buckling
        ''' interaction. Results go into ol and MySummary, which are passed ByRef, so callers read
        ''' them there; Report only collects the printed steps. Every early Exit Sub returns before
        ''' the closing summary text for the moments and the final ratio is written.
        ''' </summary>
        Private Sub IS800_2007_Analyze(ByRef ms As SteelBeamXml.SteelBeamSection, ByRef ol As SteelBeamXml.BeamCheckData, ByRef os As BeamLoadFunctions.BeamLoad, ByRef oh As ProjectInfoHelper.ProjectInfo2, ByRef zb As SteelCodes.SteelCode, ByRef Report As FormulaFormatting.FractionBuilder, ByRef MySummary As String)

            Dim Pt As Double

            Dim CrossSectionClass As Integer
            Dim StressSection As Integer
            Dim sectionType As Integer

            Dim PropFYK As Double
            Dim PropFYK1 As Double

            Dim NbRd As Double
            Dim flange As Double

            ' flange starts as Fy and is reduced for shear further down. PropFYK1 keeps the
            ' unreduced Fy, so expressions using PropFYK1 ignore that reduction and expressions
            ' using flange include it.
            flange = ms.Fy
            PropFYK1 = ms.Fy
            ' PropFYK is the same E / BinaryResources.GetDouble(104) quotient printed in
            ' ComputeMomentResistanceReport. Here it is only printed, rounded to oh.Style.
            PropFYK = ms.E / BinaryResources.GetDouble(104)


            MySummary = MySummary & TextDecoder.Decode("", 59643)


            ' The classification call fills sectionType, CrossSectionClass and StressSection
            ' through ByRef. Everything after it branches on CrossSectionClass, so this call must
            ' stay first.
            IS800_2007_Classify_Section(ms, os, oh, sectionType, CrossSectionClass, StressSection, Report)


            MySummary = MySummary & TextDecoder.Decode("", 62516) & CrossSectionClass & TextDecoder.Decode("", 60914)
            ' A class equal to BinaryResources.GetInt(15) adds one summary string and one report
            ' line, then stops. ol is not written on this path, so its fields keep whatever the
            ' caller left in them.
            If CrossSectionClass = BinaryResources.GetInt(15) Then
                MySummary = MySummary & TextDecoder.Decode("", 60471)
                Report.Add_SimpleText(TextDecoder.Decode("", 62347))
                Exit Sub
            End If


            Report.Add_TwoParameterFraction(TextDecoder.Decode("", 59651), "", TextDecoder.Decode("", 58613), "", TextDecoder.Decode("", 60408), "", Math.Round(PropFYK, oh.Style), oh.Solvent)
            Report.Add_SimpleText(TextDecoder.Decode("", 62420))


            Dim SimpleShearZ As Double
            Dim SimpleShearY As Double

            Dim Axially_Loaded_Beam As Double

            Dim MdzSimple As Double
            Dim MdySimple As Double

            Dim MdzSimpleShear_Local_Buckling As Double
            Dim MdySimpleShear_Local_Buckling As Double

            Dim Class3ResMdx As Double
            Dim Class3ResMdy As Double

            ' Each moment demand adds an offset before taking the absolute value, so signs cancel
            ' first. For example, MomentX -50 with Offset 10 gives 40, not 60.
            SimpleShearZ = os.MomentX + os.Offset
            SimpleShearY = os.MomentY + os.Spacing
            SimpleShearZ = Math.Abs(SimpleShearZ)
            SimpleShearY = Math.Abs(SimpleShearY)
            Axially_Loaded_Beam = os.AxialForce

            Dim AvzAsWeb As Double
            Dim AvyAsFlange As Double
            Dim VplRdWeb As Double
            Dim VplRdFlange As Double

            ' Both shear areas go to EC7_Shear_VplRD with the unreduced PropFYK1. The resulting
            ' web and flange resistances are used both for the shear ratios and for the moment
            ' reduction.
            AvzAsWeb = EC7_ShearArea_Avx(ms, Report, oh, Nothing)
            AvyAsFlange = EC7_ShearArea_Avy(ms, Report, oh)
            VplRdWeb = EC7_Shear_VplRD(AvzAsWeb, PropFYK1, zb, oh, Report, TextDecoder.Decode("", 59544))
            VplRdFlange = EC7_Shear_VplRD(AvyAsFlange, PropFYK1, zb, oh, Report, TextDecoder.Decode("", 63174))

            Dim SimpleShearRatioWeb As Double
            Dim SimpleShearRatioFlange As Double

            ' Each ratio divides the shear demand by its resistance. A zero resistance gives
            ' infinity or NaN, and Math.Max carries a NaN into ol.StressCheckV.
            SimpleShearRatioWeb = os.ShearX / (VplRdWeb)
            SimpleShearRatioFlange = os.ShearY / (VplRdFlange)
            Report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 58719), TextDecoder.Decode("", 58858), TextDecoder.Decode("", 62786), TextDecoder.Decode("", 59769), "", TextDecoder.Decode("", 62786), TextDecoder.Decode("", 63573), "",
                                                    Math.Round(SimpleShearRatioWeb, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61935))

            Report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 58719), TextDecoder.Decode("", 60767), TextDecoder.Decode("", 62786), TextDecoder.Decode("", 58529), "", TextDecoder.Decode("", 62786), TextDecoder.Decode("", 57476), "",
                                                    Math.Round(SimpleShearRatioFlange, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61935))


            ol.StressCheckV = Math.Max(SimpleShearRatioWeb, SimpleShearRatioFlange)

            Report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 60372), TextDecoder.Decode("", 62786), TextDecoder.Decode("", 62567), TextDecoder.Decode("", 58858), TextDecoder.Decode("", 62567), TextDecoder.Decode("", 60767), Math.Round(ol.StressCheckV, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61935))

            ' Each axis gets its own reduction from its shear demand and resistance. Only the
            ' larger reduction is applied, and it acts on both axes because it scales the single
            ' value flange.
            Class3ResMdx = IS800_ReductionInMomentCap_DueToShear(os.ShearX, VplRdWeb, Report, TextDecoder.Decode("", 59544))

            Class3ResMdy = IS800_ReductionInMomentCap_DueToShear(os.ShearY, VplRdFlange, Report, TextDecoder.Decode("", 63174))

            Dim Max_Reduction_Mnt_dueToShear As Double
            Max_Reduction_Mnt_dueToShear = Math.Max(Class3ResMdx, Class3ResMdy)

            If Max_Reduction_Mnt_dueToShear > BinaryResources.GetDouble(8) Then
                Report.Add_SimpleEqual(TextDecoder.Decode("", 62914), TextDecoder.Decode("", 63228), Math.Round(Max_Reduction_Mnt_dueToShear, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61935))
            End If
            ' flange becomes Fy times (GetDouble(9) minus the reduction) and is then bounded below
            ' by GetDouble(8). A large reduction therefore cannot push it under that bound.
            flange = flange * (BinaryResources.GetDouble(9) - Max_Reduction_Mnt_dueToShear)


            flange = Math.Max(flange, BinaryResources.GetDouble(8))

            ' This uses the same test as the line printed above, so runs with no reduction show
            ' neither reduction line.
            If Max_Reduction_Mnt_dueToShear > BinaryResources.GetDouble(8) Then
                Report.Add_ThreeParameterMerge(TextDecoder.Decode("", 62287), TextDecoder.Decode("", 62708), TextDecoder.Decode("", 58263), TextDecoder.Decode("", 63174), "", "", TextDecoder.Decode("", 63286), TextDecoder.Decode("", 61540), "", "",
                                               TextDecoder.Decode("", 62279), TextDecoder.Decode("", 59590), TextDecoder.Decode("", 63228), "", TextDecoder.Decode("", 60006), Math.Round(PropFYK1, oh.Style), BinaryResources.GetDouble(9), Math.Round(Max_Reduction_Mnt_dueToShear, BinaryResources.GetInt(2)), Math.Round(flange, oh.Style), oh.Solvent)
            End If

            ' ol.Utilization and ol.Deflection receive the web and flange shear resistances
            ' themselves, not ratios. Callers reading those fields get VplRdWeb and VplRdFlange.
            ol.Utilization = VplRdWeb
            ol.Deflection = VplRdFlange

            ' If the bound left flange exactly at GetDouble(8), the stress check is set to
            ' GetDouble(88). The method then stops before any bending, axial or summary work.
            If flange = BinaryResources.GetDouble(8) Then
                ol.StressCheck = BinaryResources.GetDouble(88)
                Exit Sub
            End If

            Dim MyMbb_Buckling_XX As Double
            Dim MyMbb_Buckling_YY As Double
            ' The first pair of Mcrd calls uses zb.Lower, and their results are kept as fallbacks
            ' for the local-buckling branch. The second pair passes GetDouble(9) in its place and
            ' discards the returns, so it only adds report lines.
            MyMbb_Buckling_XX = EC7_Moment_Mcrd_XX(ms, flange, zb, oh, CrossSectionClass, zb.Lower, Report, TextDecoder.Decode("", 59708), TextDecoder.Decode("", 57577))
            MyMbb_Buckling_YY = EC7_Moment_Mcrd_YY(ms, flange, zb, oh, CrossSectionClass, zb.Lower, Report, TextDecoder.Decode("", 61271), TextDecoder.Decode("", 57577))
            EC7_Moment_Mcrd_XX(ms, flange, zb, oh, CrossSectionClass, BinaryResources.GetDouble(9), Report, "", TextDecoder.Decode("", 57934))
            EC7_Moment_Mcrd_YY(ms, flange, zb, oh, CrossSectionClass, BinaryResources.GetDouble(9), Report, "", TextDecoder.Decode("", 58372))


            ' Pt starts as A*Fy*Ratio, is printed, and stays that way on the compression path. On
            ' the tension path it is replaced by EC7_Tension_NplRD before any check reads it.
            Pt = ms.A * PropFYK1 * oh.Ratio
            Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58006), TextDecoder.Decode("", 61810), TextDecoder.Decode("", 62587), TextDecoder.Decode("", 62058), TextDecoder.Decode("", 58263), TextDecoder.Decode("", 63174), Math.Round(Pt, oh.Style), oh.Material & TextDecoder.Decode("", 59336))

            ' Both design moments take the reduced flange, the unreduced PropFYK1 and the
            ' classification outputs. ol is passed to them ByRef.
            MdzSimple = IS800_Moment_Mdz(ms, PropFYK1, flange, zb, oh, CrossSectionClass, StressSection, zb.Lower, Report, Axially_Loaded_Beam, VplRdWeb, os.ShearX, ol)
            MdySimple = IS800_Moment_Mdy(ms, PropFYK1, flange, zb, oh, CrossSectionClass, StressSection, zb.Lower, Report, Axially_Loaded_Beam, VplRdWeb, os.ShearX, ol)

            ' For classes up to GetInt(3), each axis keeps the smaller of its local-buckling and
            ' simple moments. If the local-buckling value is below GetDouble(8), the axis falls
            ' back to the zb.Lower Mcrd result. Other classes take the simple moments directly.
            ' ol.SlendernessRatio and ol.TorsionalDemand hold these strong- and weak-axis moments.
            If CrossSectionClass <= BinaryResources.GetInt(3) Then

                Report.Add_SimpleText(TextDecoder.Decode("", 59414))
                MdzSimpleShear_Local_Buckling = IS800_Moment_Mndz_StrongAxis(ms, PropFYK1, flange, zb, oh, CrossSectionClass, zb.Lower, Report, MdzSimple, Axially_Loaded_Beam)
                MdySimpleShear_Local_Buckling = IS800_Moment_Mndy_weakAxis(ms, PropFYK1, flange, zb, oh, CrossSectionClass, zb.Lower, Report, MdySimple, Axially_Loaded_Beam)
                If MdzSimpleShear_Local_Buckling >= BinaryResources.GetDouble(8) Then
                    ol.SlendernessRatio = Math.Min(MdzSimpleShear_Local_Buckling, MdzSimple)
                    Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 58747), TextDecoder.Decode("", 62146), TextDecoder.Decode("", 58747), TextDecoder.Decode("", 61030), TextDecoder.Decode("", 58747), TextDecoder.Decode("", 61244), Math.Round(ol.SlendernessRatio, oh.Flags), oh.Packaging)
                Else
                    ol.SlendernessRatio = MyMbb_Buckling_XX
                End If
                If MdySimpleShear_Local_Buckling >= BinaryResources.GetDouble(8) Then
                    ol.TorsionalDemand = Math.Min(MdySimpleShear_Local_Buckling, MdySimple)
                Else
                    ol.TorsionalDemand = MyMbb_Buckling_YY
                End If
            Else
                Report.Add_SimpleText(TextDecoder.Decode("", 58057))
                ol.SlendernessRatio = MdzSimple
                ol.TorsionalDemand = MdySimple
            End If

            ' An axial force at or below GetDouble(8) selects the tension path. There Pt is
            ' replaced by the tension resistance from EC7_Tension_NplRD.
            If Axially_Loaded_Beam <= BinaryResources.GetDouble(8) Then
                Pt = EC7_Tension_NplRD(ms, PropFYK1, zb, oh, Report)


                If CrossSectionClass <= BinaryResources.GetInt(3) Then
                    Dim Nt_RkByGammaM0 As Double
                    ' This tension capacity divides A*flange*Ratio by zb.Lower, so unlike Pt it
                    ' includes the shear reduction. A zb.Lower of zero gives infinity.
                    Nt_RkByGammaM0 = ms.A * flange * oh.Ratio / zb.Lower


                    Report.Add_FractionTwoByOne(TextDecoder.Decode("", 58006), TextDecoder.Decode("", 61384), TextDecoder.Decode("", 62587), "", "", TextDecoder.Decode("", 61225), TextDecoder.Decode("", 62708), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 57596), "", Math.Round(Nt_RkByGammaM0, oh.Style), oh.Material & TextDecoder.Decode("", 61926))

                    Dim Ltb_Mnt_Rk As Double
                    Dim MntRky As Double
                    Dim NtbRk As Double

                    ' The class interaction check fills Ltb_Mnt_Rk and MntRky through ByRef. The
                    ' simplified check then runs with Pt. If its ratio is larger, it replaces the
                    ' stress check and the stored moments and sets ol.Pa from NtbRk.
                    ol.StressCheck = EC7_Combined_Check_Class_1_2(ms, Axially_Loaded_Beam, Nt_RkByGammaM0, Math.Abs(SimpleShearY), MdySimpleShear_Local_Buckling, Math.Abs(SimpleShearZ), MdzSimpleShear_Local_Buckling, Report, oh, Ltb_Mnt_Rk, MntRky)
                    Dim StressCheck1 As Double

                    ol.Pa = Pt
                    ol.SlendernessRatio = Ltb_Mnt_Rk
                    ol.TorsionalDemand = MntRky
                    StressCheck1 = IS800_CombinedCheck_Simplified(Axially_Loaded_Beam, Pt, SimpleShearZ, MdySimple, SimpleShearY, MdzSimple, Report, oh, Ltb_Mnt_Rk, MntRky, NtbRk)
                    If StressCheck1 > ol.StressCheck Then
                        ol.StressCheck = StressCheck1
                        Report.Add_SimpleEqual(TextDecoder.Decode("", 62567), TextDecoder.Decode("", 60519), Math.Round(ol.StressCheck, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60264))
                        ol.SlendernessRatio = Ltb_Mnt_Rk
                        ol.SlendernessRatio = Ltb_Mnt_Rk
                        ol.TorsionalDemand = MntRky
                        ol.Pa = NtbRk
                    End If
                    ' Tension members of these classes always end here. They skip the buckling
                    ' sections and the closing summary lines.
                    Exit Sub

                ElseIf CrossSectionClass = BinaryResources.GetInt(2) Then

                    Dim Nt_RkByGammaM0 As Double = ms.A * flange * oh.Ratio / zb.Lower

                    Dim Ltb_Mnt_Rk As Double
                    Dim MntRky As Double
                    Dim NtbRk As Double

                    ' For this class the simplified check alone sets ol.StressCheck. Unlike the
                    ' branch above, this path falls through to the buckling section, where ol can
                    ' be overwritten again.
                    Dim StressCheck2 As Double = IS800_CombinedCheck_Simplified(Axially_Loaded_Beam, Pt, SimpleShearZ, MdySimple, SimpleShearY, MdzSimple, Report, oh, Ltb_Mnt_Rk, MntRky, NtbRk)
                    ol.StressCheck = StressCheck2
                    Report.Add_SimpleEqual(TextDecoder.Decode("", 62567), TextDecoder.Decode("", 60519), Math.Round(ol.StressCheck, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60264))
                    ol.SlendernessRatio = Ltb_Mnt_Rk
                    ol.SlendernessRatio = Ltb_Mnt_Rk
                    ol.TorsionalDemand = MntRky
                    ol.Pa = NtbRk

                End If


            End If

            ' This section is reached for compression members and for tension members that did not
            ' take the exiting branch. IS800_Design_CompressionBuckling_NbRd returns NbRd and
            ' fills the Chi and Lum values through ByRef.
            Report.Add_SimpleText(TextDecoder.Decode("", 61069))
            Report.Add_SimpleText(TextDecoder.Decode("", 57520))


            Dim ChiMinZ As Double
            Dim ChiMinY As Double
            Dim ChiMinLT As Double
            Dim ChiMinLz As Double
            Dim Lum As Double
            Dim LumZ As Double


            Dim NbRdy As Double
            Dim NbRdzOut As Double
            Dim ChiFlexZ As Double
            Dim ChiFlexY As Double
            Dim ChiFlexLT As Double
            Dim ChiFlexLz As Double

            Dim NbRdz As Double

            NbRd = IS800_Design_CompressionBuckling_NbRd(ms, ol, Axially_Loaded_Beam, PropFYK1, oh, zb.Upper, ChiMinZ, ChiMinY, ChiMinLT, ChiMinLz, Lum, LumZ, Report)
            Report.Add_SimpleEqual(TextDecoder.Decode("", 58006), TextDecoder.Decode("", 58379), Math.Round(NbRd, oh.Style), oh.Material)


            Report.Add_SimpleText(TextDecoder.Decode("", 61069))
            Report.Add_SimpleText(TextDecoder.Decode("", 63665))

            ' EC7_FlexuralBuckling_NbRd fills a second set of Chi values and the NbRdy and
            ' NbRdzOut outputs. These are merged with the first set further down.
            NbRdz = EC7_FlexuralBuckling_NbRd(ms, ol, Axially_Loaded_Beam, PropFYK1, oh, zb.Upper, NbRdy, NbRdzOut, ChiFlexZ, ChiFlexY, ChiFlexLT, ChiFlexLz, Report)
            Report.Add_SimpleEqual(TextDecoder.Decode("", 58006), TextDecoder.Decode("", 58381), Math.Round(NbRdz, oh.Style), oh.Material)


            ' Only types GetInt(1) and GetInt(2) get the torsional-flexural resistance, and its
            ' result goes only to the report. Or evaluates both comparisons.
            If ms.Type = BinaryResources.GetInt(1) Or ms.Type = BinaryResources.GetInt(2) Then
                Report.Add_SimpleText(TextDecoder.Decode("", 57810))
                Report.Add_SimpleText(TextDecoder.Decode("", 63702))
                Dim Nbtf_Rd As Double


                Nbtf_Rd = EC7_TorsionalFlexural_NbRd(ms, ol, PropFYK1, oh, zb.Upper, Report)
                Report.Add_SimpleEqual(TextDecoder.Decode("", 58006), TextDecoder.Decode("", 63056), Math.Round(Nbtf_Rd, oh.Style), oh.Material)

            End If


            Dim ChiBarNt_Rd_Min As Double
            Dim Ntb_Rk_By_Gamma_m1 As Double

            ' This capacity is A*PropFYK1*Ratio with no division by zb.Lower, unlike
            ' Nt_RkByGammaM0 on the tension path.
            Ntb_Rk_By_Gamma_m1 = ms.A * PropFYK1 * oh.Ratio

            Dim ChiBarNpl_Rd_Min As Double
            Dim ChiBarLT_Mnt_Rk_Min As Double
            Dim LtbEndFactor As Double

            ChiBarNpl_Rd_Min = Math.Min(Lum, NbRdy)
            ChiBarNt_Rd_Min = Math.Min(LumZ, NbRdzOut)

            ChiBarLT_Mnt_Rk_Min = Math.Max(ChiMinLT, ChiFlexLT)
            LtbEndFactor = Math.Max(ChiMinLz, ChiFlexLz)

            If CrossSectionClass <= BinaryResources.GetInt(3) Then
                ' Both local-buckling moments must exceed GetDouble(8). Otherwise ol keeps the
                ' moments chosen earlier, and ol.StressCheck keeps any earlier value, which the
                ' later comparison then uses.
                If MdzSimpleShear_Local_Buckling > BinaryResources.GetDouble(8) And MdySimpleShear_Local_Buckling > BinaryResources.GetDouble(8) Then

                    Dim w1Min As Double
                    Dim Ltb_Mnt_Rk As Double
                    Dim MntRky As Double

                    ' The axial capacity is the smallest of A*Fy*Ratio, NbRdz and NbRd, printed
                    ' after each step. For example, 500, 420 and 380 give 380, which feeds the
                    ' class interaction check.
                    w1Min = Math.Min(Ntb_Rk_By_Gamma_m1, NbRdz)
                    Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 58006), TextDecoder.Decode("", 62654), TextDecoder.Decode("", 58006), TextDecoder.Decode("", 62950), TextDecoder.Decode("", 58006), TextDecoder.Decode("", 58381), Math.Round(w1Min, oh.Style), oh.Material)

                    w1Min = Math.Min(w1Min, NbRd)

                    Report.Add_TwoParameterMinComma(TextDecoder.Decode("", 58006), TextDecoder.Decode("", 62654), TextDecoder.Decode("", 58006), TextDecoder.Decode("", 62654), TextDecoder.Decode("", 58006), TextDecoder.Decode("", 58379), Math.Round(w1Min, oh.Style), oh.Material)

                    ol.StressCheck = EC7_Combined_Check_Class_1_2(ms, Axially_Loaded_Beam, w1Min, Math.Abs(SimpleShearY), MdySimpleShear_Local_Buckling, Math.Abs(SimpleShearZ), MdzSimpleShear_Local_Buckling, Report, oh, Ltb_Mnt_Rk, MntRky)
                    ' ol.Pa receives Pt rather than w1Min. Pt is A*Fy*Ratio unless this run passed
                    ' through the tension path.
                    ol.Pa = Pt
                    ol.SlendernessRatio = Ltb_Mnt_Rk
                    ol.TorsionalDemand = MntRky
                End If

            ElseIf CrossSectionClass = BinaryResources.GetInt(2) Then
                Report.Add_SimpleText(TextDecoder.Decode("", 62159))
                Dim w1Min As Double
                Dim Ltb_Mnt_Rk As Double
                Dim MntRky As Double
                Dim NtbRk As Double

                w1Min = Math.Min(Ntb_Rk_By_Gamma_m1, NbRdz)

                ol.StressCheck = IS800_CombinedCheck_Simplified(Axially_Loaded_Beam, w1Min, SimpleShearZ, MdySimple, SimpleShearY, MdzSimple, Report, oh, Ltb_Mnt_Rk, MntRky, NtbRk)
                ol.Pa = NtbRk
                ol.SlendernessRatio = Ltb_Mnt_Rk
                ol.TorsionalDemand = MntRky
            Else
                ' Any other class stores GetDouble(88) as the ratio and GetDouble(8) for both
                ' moments. It then stops before the summary lines.
                ol.StressCheck = BinaryResources.GetDouble(88)
                ol.SlendernessRatio = BinaryResources.GetDouble(8)
                ol.TorsionalDemand = BinaryResources.GetDouble(8)
                Exit Sub
            End If

            If Axially_Loaded_Beam > BinaryResources.GetDouble(8) Then
                Report.Add_SimpleText(TextDecoder.Decode("", 61483))

                Dim w31 As Double
                Dim w32 As Double
                w31 = Math.Min(ChiMinZ, ChiFlexZ)
                w32 = Math.Min(ChiMinY, ChiFlexY)

                Dim MzRd As Double
                Dim MyRd As Double
                Dim NRd As Double

                Dim StressCheck3 As Double


                StressCheck3 = IS800_CombinedCheck_CompressionBucklingAndBending_9322(ms, PropFYK1, CrossSectionClass, Axially_Loaded_Beam, w31, w32, Math.Abs(SimpleShearZ), MdySimple, Math.Abs(SimpleShearY), MdzSimple, Report, oh, MzRd, MyRd, NRd, ol, LtbEndFactor, ChiBarLT_Mnt_Rk_Min)
                ' ol is replaced only when this ratio is larger, so ol ends with the worst of the
                ' checks that ran, together with the resistances of that check.
                If StressCheck3 > ol.StressCheck Then
                    Report.Add_SimpleText(TextDecoder.Decode("", 58742))
                    ol.StressCheck = StressCheck3
                    ol.Pa = NRd
                    ol.SlendernessRatio = MzRd
                    ol.TorsionalDemand = MyRd
                End If
            End If


            ' The summary adds both stored moments rounded to oh.Flags and the ratio rounded to
            ' GetInt(2) decimals. The ratio's trailing text switches to the alternate string when
            ' StressCheck exceeds GetDouble(9), and the same text ends the report line.
            MySummary = MySummary & TextDecoder.Decode("", 58337) & Math.Round(ol.SlendernessRatio, oh.Flags) & oh.Packaging & TextDecoder.Decode("", 60914)
            MySummary = MySummary & TextDecoder.Decode("", 63436) & Math.Round(ol.TorsionalDemand, oh.Flags) & oh.Packaging & TextDecoder.Decode("", 60914)
            Dim zMy1 As String = TextDecoder.Decode("", 62736)
            If ol.StressCheck > BinaryResources.GetDouble(9) Then
                zMy1 = TextDecoder.Decode("", 61596)
            End If
            MySummary = MySummary & TextDecoder.Decode("", 61299) & Math.Round(ol.StressCheck, BinaryResources.GetInt(2)) & zMy1 & TextDecoder.Decode("", 60914)
            Report.Add_SimpleEqual(TextDecoder.Decode("", 61605), "", Math.Round(ol.StressCheck, BinaryResources.GetInt(2)), zMy1)
        End Sub

    End Class

End Module
