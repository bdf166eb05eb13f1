''' <summary>
''' Provides GFRP-reinforced concrete design checks for pile sections: shear resistance of the
''' transverse bars, concrete shear area, material reduction factors, modulus of rupture, the
''' minimum factored moment from cracking, and minimum or maximum limits on shear and shrinkage
''' reinforcement. Most methods take a ConcreteSection, a laminate material and a ProjectInfo2 for
''' rounding, unit labels and unit system. Where a FractionBuilder is passed, each step appends a
''' formatted equation line, so the order of calls sets the order of the printed calculation. Limits
''' written in unit system 1 are rescaled through ModMain.UnitConvert or DetermineUnitConvertor when
''' another unit system is active. The shear chain runs Return_Vf_LRFD, then Return_Vf_LRFD_DET,
''' then Vs_COL for column types.
''' </summary>
Module MOD_GRPD_Design_Codes

    ''' <summary>
    ''' Module-wide list of design codes; after SetStandardCodes is called on it, it holds exactly
    ''' one entry.
    ''' </summary>
    Public GFRPcodes As New List(Of GFRP_DesignCode)
    Public Class GFRP_DesignCode
        Public CodeName As String
        ''' <summary>
        ''' These defaults equal the literals used by the shared methods: Cc 0.3 as in Return_Cc for
        ''' service, Ce 0.7 and 0.8 as in Return_Ce. Those methods do not read these fields.
        ''' </summary>
        Public Cc As Double = 0.3
        Public Ce_Earth As Double = 0.7
        Public Ce_Str As Double = 0.8
        Public FS_LRFD As Double = 1.33

        Public Shared Sub SetStandardCodes(ByRef g As List(Of GFRP_DesignCode))
            ' Clearing first means repeated calls leave one entry, not duplicates.
            g.Clear()
            Dim G1 As New GFRP_DesignCode()
            G1.CodeName = "AASHTO GFRP-2"
            g.Add(G1)
        End Sub
        ' Section 9.7.3.4 page 9-150
        Public Shared Function Return_Vf_LRFD(ByRef M As MaterialLibrary.Laminate, ByRef PHI_MAT As Double,
                                              ByRef SEC As ConcreteSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal OptLookAtBot As Boolean,
                                              ByRef myxml As FormulaFormatting.FractionBuilder, ByVal TreatAsSlab As Boolean, ByRef Asw_Calc As Double) As Double

            Dim Asw As Double = SEC.Return_Asw(TreatAsSlab)
            ' Asw_Calc is ByRef, so the caller receives the shear steel area used in the
            ' calculation.
            Asw_Calc = Asw
            Dim dv As Double = SEC.Return_Dv(OptLookAtBot)

            ' The section's own shear bar and vertical spacing are passed on as Rv and sv.
            Return Return_Vf_LRFD_DET(M, PHI_MAT, SEC, MyI, OptLookAtBot,
                                      myxml, dv, Asw, SEC.ShearRebar, SEC.ShearSpacingVertical)
        End Function
        Public Shared Function Return_Vf_LRFD_DET(ByRef M As MaterialLibrary.Laminate, ByRef PHI_MAT As Double,
                                                  ByRef SEC As ConcreteSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal OptLookAtBot As Boolean,
                                                  ByRef myxml As FormulaFormatting.FractionBuilder, ByRef dv As Double, ByRef Av As Double,
                                                  ByRef Rv As SlabDesign.Rebar, ByRef sv As Double) As Double


            ' Default bend radius is three bar diameters; for example, Db 0.5 gives 1.5.
            Dim rbent As Double = 3.0# * Rv.Diameter
            Dim COounts_As_Col_Tie As Boolean
            ' Round, spiral and square columns take the bend radius from the tie geometry and use
            ' the column formula at the end.
            If SEC.Type = ConcSectionTypes.Round_Column Or SEC.Type = ConcSectionTypes.Round_Spiral_Column Or SEC.Type = ConcSectionTypes.Square_Column Then
                ' Half of the height less both cover centre distances and one bar diameter; for
                ' example, Height 24, cover centre 3 and Db 0.5 give 0.5*(24-6-0.5)=8.75.
                rbent = 0.5 * (SEC.Height - 2.0# * SEC.RStop(0).CentreCoord - Rv.Diameter)
                Call myxml.Add_SimpleEqual("r", "bent", "0.5(D - 2 c - Dbar) =" & Math.Round(rbent, MyI.RoundDX), MyI.UnitD)
                COounts_As_Col_Tie = True
            Else
                Call myxml.Add_TwoParameterMultiply("r", "bent", "3", "", "D", "bar", Math.Round(rbent, MyI.RoundDX), MyI.UnitD)
                Dim MinD As Double = 1.0#
                ' The 1.0 threshold is in unit system 1; other systems scale it by the ratio of
                ' the Dx factors.
                If MyI.UnitSystem > 1 Then
                    MinD = MinD * (ModMain.UnitConvert(0).Dx / ModMain.UnitConvert(MyI.UnitSystem - 1).Dx)
                End If
                If Rv.Diameter > MinD Then
                    Call myxml.Add_SimpleText("Shear bar greater than one inch, bent set to:")
                    ' Bars above the threshold use a four-diameter radius instead of three.
                    rbent = 4.0# * Rv.Diameter
                    Call myxml.Add_TwoParameterMultiply("r", "bent", "4", "", "D", "bar", Math.Round(rbent, MyI.RoundDX), MyI.UnitD)
                End If

            End If
            Dim Fy As Double = M.GetFy(Rv.Diameter)
            Call myxml.Add_SimpleEqual("f", "y.bar", Math.Round(Fy, MyI.RoundF + 1), MyI.UnitFy & ", depends on bar size for GFRP")
            Call myxml.Add_SimpleEqual(GREEK_PHI, "mat", Math.Round(PHI_MAT, 3),
                                   " material strength reduction factor")
            ' Design strength is the bar-size-dependent Fy reduced by PHI_MAT from Return_PHI_MAT.
            Dim ffv As Double = Fy * PHI_MAT
            Call myxml.Add_TwoParameterMultiply("f", "fd", "f", "y.bar", GREEK_PHI, "mat", Math.Round(ffv, MyI.RoundF + 1), MyI.UnitFy & ", Eq. 2.4.2.1.-1 ")

            ' With rbent of 3Db the factor is 0.05*3+0.3=0.45; with 4Db it is 0.5. It reaches 1,
            ' the cap applied next, only when rbent is at least 14Db.
            Dim EmbedLengthFail As Double = (0.05 * rbent / Rv.Diameter + 0.3) * ffv
            Call myxml.Add_TwoParameterMultiply("f", "fb", "f", "fd", "(0.05 r.bent/Db + 0.3)", "", Math.Round(EmbedLengthFail, MyI.RoundF + 1), MyI.UnitFy & ", Eq. 2.7.3.5.-3 ")

            EmbedLengthFail = Math.Min(EmbedLengthFail, ffv)
            Call myxml.Add_TwoParameterMinComma("f", "fb", "f", "fb", "f", "fd", Math.Round(EmbedLengthFail, MyI.RoundF + 1), MyI.UnitFy)

            ' The strain limit 0.004 times E competes with the bend-limited stress, and the
            ' smaller value governs.
            Dim ffv2 As Double = 0.004 * M.ElasticModulus
            Call myxml.Add_SimpleEqual("f", "fv", "0.004 E = " & Math.Round(ffv2, MyI.RoundF + 1), MyI.UnitFy & ", Eq. 2.7.3.5-2")
            ' ffv is overwritten here, so the shear formulas below use the governing stress, not
            ' the plain design strength.
            ffv = Math.Min(ffv2, EmbedLengthFail)


            Dim Vf1 As Double
            If COounts_As_Col_Tie = True Then
                Vf1 = Vs_COL(sv, Av, ffv, dv, SEC.IsSpiral, myxml, MyI)
            Else
                ' ConvFY converts Av*ffv*dv/sv into the output force unit. A zero sv would divide
                ' by zero.
                Vf1 = (Av * ffv * dv * MyI.ConvFY) / sv
                Call myxml.Add_FractionTwoByOne("V", "f", "d A", "fv", "", "f", "fv", "", "S", "", "", Math.Round(Vf1, 3), MyI.UnitF)
            End If

            Return Vf1

        End Function
        ''' <summary>
        ''' Repeats the stress chain of Return_Vf_LRFD_DET without writing to myxml, but reduces Fy
        ''' by the supplied Ce instead of PHI_MAT.
        ''' </summary>
        Public Shared Function Return_ffv(ByRef M As MaterialLibrary.Laminate, ByRef Av As Double, ByRef Rv As SlabDesign.Rebar, ByRef dv As Double, ByRef sv As Double,
                                          ByRef myxml As FormulaFormatting.FractionBuilder, ByRef Ce As Double, ByRef SEC As ConcreteSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            'ffv = (0.05 r.bent/Db + 0.3) f
            '  where f is Ce*Fy

            Dim rbent As Double = 3.0# * Rv.Diameter

            If SEC.Type = ConcSectionTypes.Round_Column Or SEC.Type = ConcSectionTypes.Round_Spiral_Column Or SEC.Type = ConcSectionTypes.Square_Column Then
                rbent = 0.5 * (SEC.Height - 2.0# * SEC.RStop(0).CentreCoord - Rv.Diameter)
            Else
                Dim MinD As Double = 1.0#
                If MyI.UnitSystem > 1 Then
                    MinD *= ModMain.UnitConvert(0).Dx / ModMain.UnitConvert(MyI.UnitSystem - 1).Dx
                End If
                If Rv.Diameter > MinD Then
                    rbent = 4.0# * Rv.Diameter
                End If
            End If

            Dim f, ffv As Double
            f = M.GetFy(Rv.Diameter) * Ce
            ffv = (0.05 * rbent / Rv.Diameter + 0.3) * f

            ' Bend-limited stress is capped at the reduced strength f.
            ffv = Math.Min(ffv, f)

            Return_ffv = 0.004 * M.ElasticModulus
            ' The result is the smaller of the strain limit 0.004E and the bend-limited stress.
            Return_ffv = Math.Min(Return_ffv, ffv)

        End Function


        ''' <summary>
        ''' Shear carried by column ties or spirals. Fy here is the already governing design stress
        ''' passed in by the caller.
        ''' </summary>
        Public Shared Function Vs_COL(ByRef S As Double, ByRef Av As Double, ByRef Fy As Double,
                                      ByRef d As Double, ByRef IsSpiral As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Theta As Double, Vs As Double

            ' A Boolean True converts to a nonzero Double, so any nonzero IsSpiral selects the
            ' spiral branch.
            If IsSpiral = 0 Then
                Vs = (Av * Fy * d) / S
                Vs = Vs * MyI.ConvFY
                Call MyXML.Add_FractionTwoByOne("V", "f", "d A", "fv", "", "f", "fv", "", "S", "", "", Math.Round(Vs, 3), " " & MyI.UnitF & "(non spiral reinforcement)")
            Else
                ' Spiral inclination from half the pitch over d; for example, S equal to d gives
                ' atan(0.5), about 26.565 degrees.
                Theta = Math.Atan(0.5 * S / d)
                Call MyXML.Add_TwoParameterFraction("Spiral reinfocement step v", "", "0.5 S", "v", "d", "", Math.Round((0.5 * S) / d, 3), " ")

                Call MyXML.Add_SimpleEqual(GREEK_THETA, "", "atan(v)", Math.Round((Theta * 180 / Math.PI), 3) & " degrees")


                ' Inclined bars add sin plus cos; at 26.565 degrees that is 0.447+0.894, about
                ' 1.342 times the straight-tie value.
                Vs = (Av * Fy * (Math.Sin(Theta) + Math.Cos(Theta)) * d) / S
                Vs = Vs * MyI.ConvFY
                Call MyXML.Add_FractionTwoByOne("V", "f", "d A", "fv", "", "f", "fv", "", "S", "v", "", Math.Round(Vs, 3), MyI.UnitF)
            End If
            Return Vs
        End Function


        ''' <summary>
        ''' Concrete area resisting shear, chosen by section type. Only the round-column case uses
        ''' dv.
        ''' </summary>
        Public Shared Function ReturnConcreteShearArea(ByRef C As ConcreteSection, ByRef LookAtX As Boolean, ByRef OptLookAtBot As Boolean,
                                                       ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef Myi As ProjectInfoHelper.ProjectInfo2) As Double
            'Get area
            Dim dv As Double = C.Return_Dv(OptLookAtBot)

            Select Case C.Type
                Case ConcSectionTypes.Round_Column
                    ' Round column: diameter times effective shear depth.
                    ReturnConcreteShearArea = C.Height * dv
                    MyXML.Add_TwoParameterMultiply("Area for shear A", "vc", "d", "v", "Diam", "", Math.Round(ReturnConcreteShearArea, Myi.RoundA), Myi.UnitA, Math.Round(dv, 3), Math.Round(C.Height, 3))
                Case ConcSectionTypes.Round_Spiral_Column

                    ' Spiral column: pi/4 times (Height squared minus (Height-Dinside) squared).
                    ReturnConcreteShearArea = (Math.PI * ((C.Height ^ 2) - (((C.Height - C.Dinside) ^ 2)))) / 4
                    MyXML.Add_TwoParameterLastParenthesesPower("Area for shear A", "vc", "0.25 " & GREEK_PI, "", "(Diam-Di)", "", "2", Math.Round(ReturnConcreteShearArea, Myi.RoundA), Myi.UnitA)

                Case ConcSectionTypes.Square_Column
                    ' 8*sin(pi/16)*cos(pi/16) equals 4*sin(pi/8), about 1.531, so the area is
                    ' about 1.378*Height^2 after the 0.9 factor. No equation line is written for
                    ' this case.
                    ReturnConcreteShearArea = 8 * (1 * C.Height * Math.Cos(Math.PI / 16) * C.Height * Math.Sin(Math.PI / 16)) * 0.9
                Case Else
                    ' LookAtX False uses web width times height less one cover; True uses height
                    ' times web width less two covers.
                    If LookAtX = False Then
                        ReturnConcreteShearArea = C.WebThickness * (C.Height - C.RStop(0).CentreCoord)
                        MyXML.Add_ThreeParameterMerge("Area for shear A", "vc", "B", "", "", "", "(", "H", "", "", "-", "c", "", "", ")", Math.Round(ReturnConcreteShearArea, Myi.RoundA), Myi.UnitA)
                    Else
                        ReturnConcreteShearArea = C.Height * (C.WebThickness - 2 * C.RStop(0).CentreCoord)
                        MyXML.Add_ThreeParameterMerge("Area for shear A", "vc", "H", "", "", "", "(", "B", "", "", "-", "c", "", "", ")", Math.Round(ReturnConcreteShearArea, Myi.RoundA), Myi.UnitA)
                    End If
            End Select
        End Function

        Public Shared Function Return_PHI_MAT(ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef IsInGround As Boolean) As Double

            Dim IsSLS As Boolean = False

            ' Only the first load case decides whether service factors apply.
            If tempUserCode.Cases(0).IsService = True Then IsSLS = True

            Return Return_PHI_MAT(IsSLS, IsInGround)

        End Function
        Public Shared Function Return_PHI_MAT(ByRef IsSLS As Boolean, ByRef IsInGround As Boolean) As Double

            Dim Ce As Double = Return_Ce(IsInGround)
            Dim Cc As Double = Return_Cc(IsSLS)

            ' For example, service in ground gives 0.3*0.7=0.21, and strength above ground gives
            ' 1.0*0.8=0.8.
            Return_PHI_MAT = Cc * Ce

        End Function

        Public Shared Function Return_Ce(ByRef IsInGround As Boolean) As Double
            If IsInGround Then
                Return 0.7
            Else
                Return 0.8
            End If
        End Function
        Public Shared Function Return_Cc(ByRef IsSLS As Boolean) As Double
            If IsSLS = True Then
                Return 0.3
            Else
                Return 1.0
            End If
        End Function
        ' fr =0.24*(LamdaW)*sqrt(fc')
        ' LamdaW = 7.5*gammac, between 0.75 and 1

        Public Shared Function AASHTO_concrete_fr(ByRef fc As Double, ByRef gammac As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ConvertG As Double = gammac
            Dim Convertfc As Double = fc
            Dim LamdaW As Double = 1.0
            ' fc and gammac are converted into unit system 1 before the formula, and the result is
            ' converted back at the end.
            If MyI.UnitSystem > 1 Then
                Convertfc = Convertfc * (ModMain.UnitConvert(MyI.UnitSystem - 1).DensityFactor / ModMain.UnitConvert(0).DensityFactor)
                ConvertG = ConvertG * ((ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus / ModMain.UnitConvert(MyI.UnitSystem - 1).L) / (ModMain.UnitConvert(0).SectionModulus / ModMain.UnitConvert(0).L))
            End If

            ' LamdaW is clamped to 0.75..1; for example, gammac 0.12 gives 0.9, and 0.145 gives
            ' 1.0875, which is clamped to 1.
            LamdaW = Math.Max(Math.Min(7.5 * ConvertG, 1.0), 0.75)
            ' For example, fc 5 with LamdaW 1 gives 0.24*sqrt(5), about 0.537.
            AASHTO_concrete_fr = 0.24 * LamdaW * Math.Sqrt(Convertfc)
            If MyI.UnitSystem > 1 Then AASHTO_concrete_fr = AASHTO_concrete_fr * (ModMain.UnitConvert(0).DensityFactor / ModMain.UnitConvert(MyI.UnitSystem - 1).DensityFactor)
        End Function


        'Section 9.7.3.2.2 page 9-148
        ' In negative moment section, Mn shall at least be equal to 1.6Mcr (revised 2017)
        ' where Mcr is cracking moment for prestressed members, or the moment causing
        ' a tensile stress in the concrete equal to modulus of rupture, Fr for concrete not prestressed
        Public Shared Function AASHTO_MinFactoredMoment_FromConcCracking(ByRef c As ConcreteSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional ByVal Mdnc As Double = 0) As Object
            Dim Sxx As Double = c.Return_Sxx(False, MyI)
            ' Passing the same Sxx as Sxc and Sxnc makes Sxc/Sxnc-1 zero, so Mdnc has no effect
            ' through this overload.
            Return AASHTO_MinFactoredMoment_FromConcCracking(ModMain.Concrete(c.ConcMatIndex).Fc, ModMain.Concrete(c.ConcMatIndex).g, MyI, Sxx, Sxx, Mdnc)

        End Function
        Public Shared Function AASHTO_MinFactoredMoment_FromConcCracking(ByRef fc As Double, ByRef gammac As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                                         ByRef Sxc As Double, ByRef Sxnc As Double, ByRef Mdnc As Double) As Double


            Dim fr As Double = AASHTO_concrete_fr(fc, gammac, MyI)
            ' 1.6 times the cracking moment fr*Sxc, unit-converted, less the Mdnc correction
            ' scaled by the section modulus ratio.
            AASHTO_MinFactoredMoment_FromConcCracking = 1.6 * fr * Sxc * MyI.ConvEA * MyI.ConvDX - Mdnc * (Sxc / Sxnc - 1)


        End Function
        Public Shared Function MeetsMinFactoredMoment(ByRef c As ConcreteSection, ByRef wres As HelicalPileResults, ByRef MyN As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Boolean
            ' The Object result is converted to Double for the comparisons below.
            Dim MinMac As Double = AASHTO_MinFactoredMoment_FromConcCracking(c, MyI)

            ' Every stress point result must reach MinMac in both axes. An empty result array
            ' skips the loop and returns True.
            For i As Integer = 0 To wres.StressPoints(MyN).PYpileRES.GetUpperBound(0)
                If Math.Abs(wres.StressPoints(MyN).PYpileRES(i).MTOP_XX) < MinMac Then Return False
                If Math.Abs(wres.StressPoints(MyN).PYpileRES(i).MTOP_YY) < MinMac Then Return False
            Next
            Return True
        End Function
        ' For interior concrete cross-section reinforcement
        ' minimum temperature and shringage mesh
        ' Pavement design per 9.7.3.16.1-1

        Public Shared Function MinShringageReinf(ByRef M As MaterialLibrary.Laminate, ByRef Rs As SlabDesign.Rebar, ByRef IsInGround As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            ' Page 9-152
            ' Rs=min[max[3132/(E*Fy), 0.0014], 0.0036]

            Dim Fy As Double = M.GetFy(Rs.Diameter)
            Dim E As Double
            ' Always uses service factors: 0.21 in ground or 0.24 otherwise.
            Fy = Return_PHI_MAT(True, IsInGround) * Fy       '  adds phi
            E = M.ElasticModulus
            ' Fy and E are moved into unit system 1 so the 3132 constant applies.
            If MyI.UnitSystem <> 1 Then
                Dim MyC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(MyI.UnitSystem, 1)
                Fy = MyC.DensityFactor * Fy
                E = E * MyC.DensityFactor
            End If
            ' Ratio clamped to 0.0014..0.0036; for example, E*Fy of 1,000,000 gives 0.003132,
            ' which stays unclamped.
            Return Math.Min(Math.Max(3132.0# / (E * Fy), 0.0014), 0.0036)

        End Function
        ' For larger than 3.5, can be spiral, can't use this for interior reinforcement

        Public Shared Function MeetsMinShearReinfSize(ByRef C As ConcreteSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef dmin As Double) As Boolean
            dmin = MinShearReinfSize(C, MyI)
            ' Passes when the shear bar diameter is at or below dmin; dmin is also returned
            ' through the ByRef parameter.
            If C.ShearRebar.Diameter <= dmin Then Return True
            Return False
        End Function
        Public Shared Function MinShearReinfSize(ByRef C As ConcreteSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim MAXDIAM As Double = 24
            Dim DBARMIN As Double = 0.25
            Dim DBARMAX As Double = 0.375

            If MyI.UnitSystem > 1 Then
                Dim MyC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                MAXDIAM = MAXDIAM * MyC.Dx
                DBARMIN = DBARMIN * MyC.Dx
                ' Rounding to six decimals removes conversion noise from the bar limits.
                DBARMIN = Math.Round(DBARMIN, 6)
                DBARMAX = DBARMAX * MyC.Dx
                DBARMAX = Math.Round(DBARMAX, 6)
            End If

            ' A section height of exactly MAXDIAM falls through to the larger limit.
            If C.Height < MAXDIAM Then Return DBARMIN

            Return DBARMAX
        End Function


        Public Shared Function MinShearReinSpacing(ByRef C As ConcreteSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Min1 As Double = 1.0
            If MyI.UnitSystem > 1 Then
                Dim MyC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                Min1 = Min1 * MyC.Dx
            End If
            ' One bar diameter plus 1.0 in unit system 1, converted to the active units.
            Return C.ShearRebar.Diameter + Min1
        End Function
        Public Shared Function MinShearReinfArea(ByRef c As ConcreteSection, ByRef M As MaterialLibrary.Laminate, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'Af=max{(0.24*sqrt(f'c)*bw*s)/ffv), (0.05*bw*s)/ffv  ) 'in^2
            ' Pg 9-158

            Dim bw As Double = c.FlangeWidth
            ' Columns use the full height and rectangles and T sections use the web; other types
            ' keep FlangeWidth.
            Select Case c.Type
                Case ConcSectionTypes.Round_Column
                    bw = c.Height
                Case ConcSectionTypes.Round_Spiral_Column
                    bw = c.Height
                Case ConcSectionTypes.Square_Column
                    bw = c.Height

                Case ConcSectionTypes.Rectangle
                    bw = c.WebThickness
                Case ConcSectionTypes.T
                    bw = c.WebThickness
            End Select
            Dim fc As Double = c.ConcreteStrength
            Dim S As Double = c.ShearSpacingVertical
            Dim Fy As Double = M.GetFy(c.ShearRebar.Diameter)
            Dim Minff1 As Double
            Dim Minff2 As Double
            Dim MaxMinff As Double
            Dim MyC As UnitConversions.UnitConversion

            ' Divisor stress is Fy times 0.21, the service, in-ground PHI_MAT.
            Minff1 = Fy * Return_PHI_MAT(True, True)

            If MyI.UnitSystem > 1 Then
                MyC = ModMain.DetermineUnitConvertor(MyI.UnitSystem, 1)
                fc = fc * MyC.DensityFactor
                Minff1 = Minff1 * MyC.DensityFactor
                S = S * MyC.Dx
                bw = bw * MyC.Dx
            End If

            ' Must run before the next line, which reuses Minff1 as the divisor and then
            ' overwrites it.
            Minff2 = 0.24 * Math.Sqrt(fc) * bw * S / Minff1
            Minff1 = 0.05 * bw * S / Minff1

            ' The sqrt(fc) term governs once 0.24*sqrt(fc) exceeds 0.05; for example, fc 5 gives
            ' 0.537 against 0.05.
            MaxMinff = Math.Max(Minff2, Minff1)
            If MyI.UnitSystem <> 1 Then
                MyC = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                ' The area is converted from unit system 1 back to the active units.
                MaxMinff = MaxMinff * MyC.CrossSectionArea

            End If

            Return MaxMinff

        End Function

        ' page 9-160
        Public Shared Function MaxShearReinfSpacing(ByRef c As ConcreteSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Min15 As Double
            Dim Min30 As Double
            Dim OTHER As Double
            Dim MyC As UnitConversions.UnitConversion
            Min15 = c.Height
            Min30 = 12.0#
            ' OTHER starts as a quarter of dv taken from the bottom.
            OTHER = c.Return_Dv(True) / 4
            Select Case c.Type
                Case ConcSectionTypes.T, ConcSectionTypes.W, ConcSectionTypes.Box
                    Min15 = Math.Min(Min15, c.WebThickness)
                    ' Flanged shapes are also limited by their web and flange thickness.
                    Min15 = Math.Min(Min15, c.FlangeThickness)
                Case ConcSectionTypes.Round_Column, ConcSectionTypes.Round_Spiral_Column, ConcSectionTypes.Square_Column
                    'Spiral or tie reinf
                    ' A816 TABLE 5 pg 9-136
                    If c.IsSpiral = True Then
                        Min30 = 6.0#
                        ' For spirals, half the longitudinal bar diameter replaces dv/4.
                        OTHER = c.RStop(0).Bar.Diameter / 2					'if spiral r/2
                    End If
            End Select

            If MyI.UnitSystem > 1 Then
                MyC = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)
                ' Only the 12 or 6 limit is in unit system 1; Height and the bar-based values are
                ' already in section units.
                Min30 = Min30 * MyC.Dx
            End If
            ' For example, Height 30, Min30 12 and dv 24 give OTHER 6, which governs.
            Return Math.Min(Math.Min(Min15, Min30), OTHER)
        End Function

    End Class

    ' ConcreteSection.Type codes as the section descriptions and the section modulus read them:
    ' 0 rectangle (b x h), 1 T (then the other flanged shapes), 4 round (a diameter), 8 square (a
    ' side). W, Box and the spiral column are placed by that order.
    Private Enum ConcSectionTypes As Integer
        Rectangle = 0
        T = 1
        W = 2
        Box = 3
        Round_Column = 4
        Round_Spiral_Column = 5
        Square_Column = 8
    End Enum
End Module
