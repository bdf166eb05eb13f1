Imports System.Math

Partial Module ShearDesign
    Partial Public Class ShearCalculator
        ' ConcreteCode.GeneralType as these AS 3600 routines branch on it: the earlier edition's
        ' beam formulas, else the 2018 ones.
        Private Enum enumBridgeComponentsType
            Beam = ConcreteCodeDefaults.ConcreteCode.TypeAs3600
        End Enum
        ' ConcreteSection.Type: 0 rectangle, 1 T, 2 C/U, 3 I, 4 circle (ReturnDescribeShape and the
        ' reinforcement layouts); the shapes no file gives a code for are numbered from 10 in the
        ' order the shear routines list them.
        Private Enum eShape
            RC_Rectangular = 0
            FT_Deck_Section = 1
            Chanel_Deck_Section = 2
            Interior_Precast_Stap_Girder_Section_I = 3
            RC_Round = 4
            Box_Beam_Ribs = 10
            Voided_Beam = 11
            InverseT_Precast_Section = 12
            Interior_Precast_Stap_Girder_Section_T = 13
            Interior_Precast_Stap_Girder_Section_T_Partial = 14
            INV_Precast_Stap_Girder_Section_T_Partial = 15
        End Enum

        ''' <summary>
        ''' Returns the concrete shear area of section W and reports it rounded to
        ''' Worksheet.Precision. One section type, matched against a stored integer, uses a
        ''' height-only expression and returns at once; every other type combines web thickness with
        ''' the first top bar layer, arranged by Below.
        ''' </summary>
        Public Function AS_ReturnConcreteShearArea(ByRef W As SectionModule.ConcreteSection, ByRef Below As Boolean, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2) As Double
            ' When W.Type equals the stored integer the area depends on Height alone, and Exit
            ' Function skips both Below branches.
            If W.Type = BinaryResources.GetInt(IndexFifteen) Then
                AS_ReturnConcreteShearArea = BinaryResources.GetDouble(10) * W.Height ^ BinaryResources.GetDouble(DepthDivisor) / BinaryResources.GetDouble(IndexFifteen)
                Report.Add_TwoParameterLastParenthesesPower("Shear Area (Concrete Area fully cracked)", "As=", TextDecoder.Decode("", 59739) & GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 63696), "", "/8", Math.Round(AS_ReturnConcreteShearArea, Worksheet.Precision), Worksheet.Texture)
                Exit Function
            End If

            ' Below False: web thickness times the depth from the section top to the first top bar
            ' layer.
            If Below = False Then
                AS_ReturnConcreteShearArea = W.WebThickness * (W.Height - W.RStop(BinaryResources.GetInt(1)).CentreCoord)

                Report.Add_ThreeParameterMerge("Shear Area (Concrete Area fully cracked)", "As=", TextDecoder.Decode("", 61877), "", "", "", TextDecoder.Decode("", 59347), TextDecoder.Decode("", 60484), "", "", TextDecoder.Decode("", 58205), TextDecoder.Decode("", 62414), "", "", TextDecoder.Decode("", 63494), Math.Round(AS_ReturnConcreteShearArea, Worksheet.Precision), Worksheet.Texture)
            Else
                ' Below True: Height times the web thickness less a stored multiple of that same
                ' top-layer CentreCoord; the report lists the terms in a different order.
                AS_ReturnConcreteShearArea = W.Height * (W.WebThickness - BinaryResources.GetDouble(DepthDivisor) * W.RStop(BinaryResources.GetInt(1)).CentreCoord)
                Report.Add_ThreeParameterMerge("Shear Area (Concrete Area fully cracked)", "As=", TextDecoder.Decode("", 60484), "", "", "", TextDecoder.Decode("", 59347), TextDecoder.Decode("", 61877), "", "", TextDecoder.Decode("", 58205), TextDecoder.Decode("", 62414), "", "", TextDecoder.Decode("", 63494), Math.Round(AS_ReturnConcreteShearArea, Worksheet.Precision), Worksheet.Texture)
            End If
        End Function
        ''' <summary>
        ''' Returns PHI * Asw * SteelYieldStrength * d * Ratio / ShearSpacingVertical, reporting the
        ''' yield strength before and the resistance after.
        ''' </summary>
        Public Function AS_Return_Shear_Reinforcement_Resistance(ByRef W As SectionModule.ConcreteSection, ByRef Asw As Double, ByRef d As Double, ByRef PHI As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2) As Double
            Report.Add_SimpleEqual(TextDecoder.Decode("", 58446), TextDecoder.Decode("", 57871), Math.Round(W.SteelYieldStrength, Worksheet.Style), Worksheet.Solvent)
            ' The formula applies only when the spacing exceeds a stored threshold; otherwise the
            ' threshold value itself is returned. Example above it: PHI 0.7, Asw 0.0002, yield
            ' 500, d 0.5, Ratio 1000 and spacing 0.2 give 175.
            If W.ShearSpacingVertical > BinaryResources.GetDouble(8) Then
                AS_Return_Shear_Reinforcement_Resistance = PHI * Asw * W.SteelYieldStrength * d * Worksheet.Ratio / W.ShearSpacingVertical
            Else
                AS_Return_Shear_Reinforcement_Resistance = BinaryResources.GetDouble(8)
            End If


            Report.Add_ThreeParameterMerge("VS = PHI x Av x Fy x d/s" & GeometryHelpers.ConfigTextTwo & "VS=", TextDecoder.Decode("", 60776), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63410), TextDecoder.Decode("", 60706), "", "", "", TextDecoder.Decode("", 58419), TextDecoder.Decode("", 57871), "", TextDecoder.Decode("", 60836), TextDecoder.Decode("", 58211), "", "", "", Math.Round(AS_Return_Shear_Reinforcement_Resistance, Worksheet.Style), Worksheet.Material)
        End Function


        ''' <summary>
        ''' Computes a total shear capacity, returned as an Object since no As clause is given. It
        ''' builds Asw, the depth and the shear area, gets the concrete strength by the earlier or
        ''' the 2018 formula according to D.GeneralType, and factors it by D.AllowShear. It then
        ''' adds the steel resistance and limits the sum by AllowShear times an upper bound chosen
        ''' again by GeneralType.
        ''' </summary>
        Function AS_Vcap_Rect(ByRef W As SectionModule.ConcreteSection, ByRef D As ConcreteCodeDefaults.ConcreteCode, ByRef Av As Double, ByRef TotalLength As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Below As Boolean, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2, ByRef AggregateSize As Double, ByVal force As Boolean)
            Dim Caption As String
            Dim Fyt As Double
            ' Fyt takes the E value of RebarSteel(1) and is passed on by position, where the 2018
            ' routines receive it as Nrd_u and as Bv.
            With CountryLookup.RebarSteel(1)
                Fyt = .E
            End With
            Dim Asw, PHIVc, VMAX As Double
            Dim Avmin As Double
            Dim VumaxA As Double
            Dim ShearDepth As Double
            Dim Capacity As Double
            Asw = Return_Asw(W, Caption, Worksheet, Report)

            Dim dvheight As Double
            ' Depth to the first top bar layer when Below is False, or to the first bottom layer
            ' when True; it feeds Avmin, the steel resistance and the upper bound.
            If Below = False Then
                dvheight = W.Height - W.RStop(1).CentreCoord
            Else
                dvheight = W.Height - W.RSbot(1).CentreCoord
            End If
            Dim Ac_shear As Double
            Ac_shear = AS_ReturnConcreteShearArea(W, Below, Report, Worksheet)
            ' A GeneralType equal to the Beam value (TypeAs3600) uses the earlier formula, with Av
            ' as the axial force and TotalLength as the moment; any other type uses the 2018
            ' routine.
            Select Case D.GeneralType
                Case enumBridgeComponentsType.Beam
                    PHIVc = AS_BeamConcreteShearStrength(W, Av, TotalLength, Report, False, Worksheet, Below)

                Case Else
                    ' With force True the minimum-area calculation is skipped, and Avmin is passed
                    ' on as 0.
                    If force = False Then Avmin = AS3600_AvMin(W.ConcreteStrength, Report, Ac_shear, D, W.ShearSpacingVertical, W.SteelYieldStrength, dvheight, W.WebThickness, Worksheet)

                    ' Arguments bind by position: AggregateSize arrives as fctd, Asw as Med_shear,
                    ' Avmin as VEd and ShearDepth as Ast. Because Ast is ByRef, ShearDepth comes
                    ' back holding the tension steel area chosen inside.
                    PHIVc = AS3600_2018_BeamConcreteShearStrength(W, Av, TotalLength, Report, False, Worksheet, Below, AggregateSize, Fyt, Asw, Avmin, ShearDepth)
            End Select

            ' VMAX is AllowShear times the concrete strength, reported by AS_Return_PHI_Vc.
            VMAX = AS_Return_PHI_Vc(D.AllowShear, PHIVc, Report, Worksheet)
            ' The steel term uses D.AllowShear as its PHI and dvheight as its depth; the sum is
            ' reported before the upper bound is applied.
            Capacity = AS_Return_Shear_Reinforcement_Resistance(W, Asw, dvheight, D.AllowShear, Report, Worksheet) + VMAX

            Report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & "the capaicty will be the least of values obtained by", "Vwb=", GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61763), TextDecoder.Decode("", 61397), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61763), TextDecoder.Decode("", 57716), Math.Round(Capacity, Worksheet.Style), Worksheet.Material)

            ' Upper bound: the Beam type uses AS_Maximum_Shear_Strength, and a GeneralType equal
            ' to a stored integer uses the 2018 maximum times the shear area and Ratio. Any other
            ' GeneralType leaves VumaxA at 0.
            Select Case D.GeneralType
                Case enumBridgeComponentsType.Beam
                    VumaxA = AS_Maximum_Shear_Strength(W, Worksheet, Below)

                    Report.Add_TwoParameterMultiply("the capaicty will be the least of values obtained by", TextDecoder.Decode("", 60568), TextDecoder.Decode("", 59218), TextDecoder.Decode("", 57716), TextDecoder.Decode("", 58465), TextDecoder.Decode("", 61604), Math.Round(VumaxA, Worksheet.Style), TextDecoder.Decode("", 59037))


                Case BinaryResources.GetInt(2)
                    VumaxA = AS3600_2018_Return_VucMax(W.ConcreteStrength, Report, Worksheet, TotalLength, AggregateSize, Av, dvheight, ShearDepth, Fyt, False) * Ac_shear * Worksheet.Ratio
            End Select

            ' Capacity is the smaller of the summed resistance and AllowShear times the bound;
            ' with AllowShear 0.7 and VumaxA 1000, any sum over 700 returns 700.
            Capacity = Math.Min(Capacity, D.AllowShear * VumaxA)
            AS_Vcap_Rect = Capacity
        End Function





        ''' <summary>
        ''' Repeats the first half of AS_Vcap_Rect, then returns the factored concrete strength
        ''' divided by the shear area as an Object. No steel term or upper bound is applied.
        ''' </summary>
        Function ShearConcreteCapacity(ByRef W As SectionModule.ConcreteSection, ByRef D As ConcreteCodeDefaults.ConcreteCode, ByRef Av As Double, ByRef TotalLength As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Below As Boolean, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2, ByRef AggregateSize As Double, ByVal force As Boolean)
            Dim Caption As String
            Dim Fyt As Double

            With CountryLookup.RebarSteel(1)
                Fyt = .E
            End With
            Dim Asw, PHI_Vc, Avmin As Double
            Dim ShearDepth As Double
            Asw = Return_Asw(W, Caption, Worksheet, Report)
            Dim dvheight As Double
            If Below = False Then
                dvheight = W.Height - W.RStop(1).CentreCoord
            Else
                dvheight = W.Height - W.RSbot(1).CentreCoord
            End If
            Dim Ac_shear As Double
            Ac_shear = AS_ReturnConcreteShearArea(W, Below, Report, Worksheet)
            Select Case D.GeneralType
                Case enumBridgeComponentsType.Beam
                    PHI_Vc = AS_BeamConcreteShearStrength(W, Av, TotalLength, Report, False, Worksheet, Below)

                Case Else
                    If force = False Then Avmin = AS3600_AvMin(W.ConcreteStrength, Report, Ac_shear, D, W.ShearSpacingVertical, W.SteelYieldStrength, dvheight, W.WebThickness, Worksheet)
                    PHI_Vc = AS3600_2018_BeamConcreteShearStrength(W, Av, TotalLength, Report, False, Worksheet, Below, AggregateSize, Fyt, Asw, Avmin, ShearDepth)
            End Select
            ' A shear area of 0 makes this Double division give infinity or NaN instead of
            ' throwing.
            ShearConcreteCapacity = AS_Return_PHI_Vc(D.AllowShear, PHI_Vc, Report, Worksheet) / Ac_shear

        End Function



        ''' <summary>
        ''' Returns V * fv and reports it with both inputs; fv 0.7 and V 200 give 140.
        ''' </summary>
        Function AS_Return_PHI_Vc(ByRef fv As Double, ByRef V As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2) As Double
            AS_Return_PHI_Vc = V * fv
            Report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & "As V>8 lb (1.1 kN) then,                 " & _
                                            "Vc=ф  v  Vc = ", TextDecoder.Decode("", 63536), GeometryHelpers.ConfigTextTwo, "", TextDecoder.Decode("", 60345), TextDecoder.Decode("", 63536), Math.Round(AS_Return_PHI_Vc, Worksheet.Style), Worksheet.Material, Math.Round(fv, Worksheet.Style), Math.Round(V, Worksheet.Style))

        End Function
        ''' <summary>
        ''' Required steel resistance: Vu less a stored multiple of Vc, divided by PHI_v, reported
        ''' before and after being raised to at least Vc.
        ''' </summary>
        Function AS_Shear_Required_SteelResistance_PHI_Vs(ByRef PHI_v As Double, ByRef Vc As Double, ByRef Vu As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2) As Double
            AS_Shear_Required_SteelResistance_PHI_Vs = (Vu - BinaryResources.GetDouble(IndexSeventeen) * Vc) / PHI_v
            Report.Add_FractionTwoByOne("Vu<PHI (Vc+Vs)" & ControlChars.Lf & ",                VS>  Vu - ф Vc  / PHI  , VS volt = ", TextDecoder.Decode("", 59435), TextDecoder.Decode("", 60550), TextDecoder.Decode("", 58187), "", TextDecoder.Decode("", 60114), TextDecoder.Decode("", 57479), "", GeometryHelpers.ConfigTextTwo, "", "", Math.Round(AS_Shear_Required_SteelResistance_PHI_Vs, Worksheet.Style), Worksheet.Material)

            ' Because of this Max the result is never below Vc, even when Vu is smaller than the
            ' concrete share.
            AS_Shear_Required_SteelResistance_PHI_Vs = Max(AS_Shear_Required_SteelResistance_PHI_Vs, Vc)
            Report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 60550), TextDecoder.Decode("", 59435), TextDecoder.Decode("", 60550), TextDecoder.Decode("", 59809), TextDecoder.Decode("", 58069), TextDecoder.Decode("", 57479), Math.Round(AS_Shear_Required_SteelResistance_PHI_Vs, Worksheet.Style), Worksheet.Material)


        End Function
        ''' <summary>
        ''' Returns the 2018 concrete shear strength per unit area. It forms Beta from the shear,
        ''' moment and axial inputs, derives ParameterKV from Beta, and reduces that further when
        ''' AssigntheVstar is below Vstar. It then multiplies the result by the capped square root
        ''' of the strength, converted back to project units. Below only controls the report lines.
        ''' </summary>
        Function AS3600_2018_Return_Vuc(ByRef bfc As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2, ByRef Vu_Bv_x_dv As Double, ByRef TheMomentUu As Double, ByRef Nu As Double, ByRef Av As Double, ByRef TheDv As Double, ByRef Bv As Double, ByVal Below As Boolean, ByRef AssigntheVstar As Double, ByRef Vstar As Double) As Double
            Dim Vu_BVxDv As Double = Vu_Bv_x_dv
            Dim Mu = TheMomentUu
            Dim Vo As Double = BinaryResources.GetDouble(325)

            ' Beta sums the absolute shear term (Vu_Bv_x_dv over Av times Span), the absolute
            ' moment and a stored multiple of Nu, then divides by a stored multiple of Bv * TheDv
            ' * Ratio. A zero in any of those three divides by zero.
            Dim Beta = (Abs(Vu_BVxDv / (Av * Worksheet.Span)) + Abs(Mu) + BinaryResources.GetDouble(392) * Nu) / (BinaryResources.GetDouble(DepthDivisor) * Bv * TheDv * Worksheet.Ratio)
            ' Beta is capped above and then floored below by stored values; because the floor is
            ' applied last, it wins if the two cross.
            Beta = Min(Beta, BinaryResources.GetDouble(1841))
            Beta = Max(Beta, BinaryResources.GetDouble(8))
            If Below Then
                Report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 58098), Math.Round(Beta, BinaryResources.GetInt(IndexNineteen)), TextDecoder.Decode("", 63564))
            End If
            ' Vo is rebuilt from Beta as a linear expression and converted to radians; its initial
            ' stored value is replaced before any use.
            Vo = BinaryResources.GetDouble(327) + BinaryResources.GetDouble(1695) * Beta
            If Below Then
                Report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextThirteen, TextDecoder.Decode("", 58431), TextDecoder.Decode("", 62849), "", GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 58098), Math.Round(Vo, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58423))
            End If

            Vo = GeometryHelpers.ToRadians(Vo)
            Dim FcMpa As Double = Return_FcMPA(bfc, Worksheet)

            ' ParameterKV falls as Beta grows; both of its coefficients are stored values.
            Dim ParameterKV As Double = BinaryResources.GetDouble(BetaFactor) / (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(1685) * Beta)

            ' Only when AssigntheVstar is below Vstar is ParameterKV multiplied by a further
            ' factor in Av * Span; that factor's coefficient depends on whether the MPa strength
            ' is at most a stored limit.
            If AssigntheVstar < Vstar Then
                Dim Factor As Double
                If (FcMpa <= BinaryResources.GetDouble(317)) Then
                    Factor = Max(BinaryResources.GetDouble(9), BinaryResources.GetDouble(155))
                Else
                    Factor = BinaryResources.GetDouble(DepthDivisor)
                End If
                ParameterKV *= BinaryResources.GetDouble(4) / (BinaryResources.GetDouble(9) + Factor * Av * Worksheet.Span)
            End If
            ' The square root of the MPa strength is capped at a stored value, then converted back
            ' with Return_FcFromMPA.
            Dim theMaxVc As Double = Sqrt(FcMpa)
            theMaxVc = Min(theMaxVc, BinaryResources.GetDouble(93))

            ' ParameterKV is floored at a stored value here, after any reduction above.
            AS3600_2018_Return_Vuc = Return_FcFromMPA(theMaxVc, Worksheet) * Max(ParameterKV, BinaryResources.GetDouble(8))
        End Function
        ''' <summary>
        ''' Returns an upper bound per unit area from the same Beta and angle as
        ''' AS3600_2018_Return_Vuc: a stored multiple of bfc times cot(Vo) / (c + cot(Vo)^p), with
        ''' stored c and p. bfc is used as passed, without Return_FcMPA.
        ''' </summary>
        Function AS3600_2018_Return_VucMax(ByRef bfc As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2, ByRef Vu_Bv_x_dv As Double, ByRef TheMomentUu As Double, ByRef Nu As Double, ByRef Av As Double, ByRef TheDv As Double, ByRef Bv As Double, ByVal Below As Boolean) As Double

            Dim Vu_BVxDv As Double = Vu_Bv_x_dv
            Dim Mu = TheMomentUu
            Dim Vo As Double = BinaryResources.GetDouble(325)

            ' Beta has no cap or floor here, so the angle follows it directly.
            Dim Beta = (Abs(Vu_BVxDv / (Av * Worksheet.Span)) + Abs(Mu) + BinaryResources.GetDouble(392) * Nu) / (BinaryResources.GetDouble(DepthDivisor) * Bv * TheDv * Worksheet.Ratio)

            If Below Then

                Report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 57965), Math.Round(Beta, BinaryResources.GetInt(IndexNineteen)), TextDecoder.Decode("", 57669))
            End If


            Vo = BinaryResources.GetDouble(327) + BinaryResources.GetDouble(1695) * Beta
            If Below Then
                Report.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextThirteen, TextDecoder.Decode("", 60515), TextDecoder.Decode("", 60402), "", GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 57965), Math.Round(Vo, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59828))
            End If

            Vo = GeometryHelpers.ToRadians(Vo)
            ' The angle enters only through its cotangent; an angle of 0 makes the cotangent
            ' infinite.
            AS3600_2018_Return_VucMax = BinaryResources.GetDouble(177) * bfc * (GeometryHelpers.cot(Vo) / (BinaryResources.GetDouble(9) + GeometryHelpers.cot(Vo) ^ BinaryResources.GetDouble(DepthDivisor)))
        End Function
        ''' <summary>
        ''' Returns a minimum shear steel area: a stored multiple of the square root of the concrete
        ''' strength, times Ac_shear / DV, divided by the yield strength. Both strengths are taken
        ''' through Return_FcMPA.
        ''' </summary>
        Function AS3600_AvMin(ByRef bfc As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Ac_shear As Double, ByRef W As ConcreteCodeDefaults.ConcreteCode, ByRef s As Double, ByRef Fy As Double, ByRef DV As Double, ByRef Bw As Double, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2) As Double
            Dim FcMpa As Double = Return_FcMPA(bfc, Worksheet)
            Dim FYMpa As Double = Return_FcMPA(Fy, Worksheet)
            ' Ac_shear / DV turns the shear area back into a width, so a DV of 0 divides by zero.
            AS3600_AvMin = BinaryResources.GetDouble(828) * Math.Sqrt(FcMpa) * (Ac_shear / DV) / FYMpa
        End Function
        ''' <summary>
        ''' Returns a minimum tension steel area and appends a text trace to the ByRef Note, which
        ''' is only ever appended to, so the caller's earlier text is kept. Kapa is chosen by
        ''' section shape and combined with the depth ratio, the concrete-to-steel strength ratio, a
        ''' width and the depth.
        ''' </summary>
        Function AS3600_2018_Return_As_min(ByRef Wp As SectionModule.ConcreteSection, ByRef Note As String, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2, ByRef Reporting As FormulaFormatting.FractionBuilder, ByRef Below As Boolean) As Double
            Dim Kapa As Double

            Dim bfComp As Double = Wp.FlangeWidth
            Dim D As Double
            Dim HBar As Double = Wp.Height

            ' Here Below measures depth to the first top bar layer, and not-Below to the first
            ' bottom layer.
            If Below Then
                D = Wp.Height - Wp.RStop(1).CentreCoord
            Else
                D = Wp.Height - Wp.RSbot(1).CentreCoord
            End If
            Dim Temp_Shear_AC As Double
            Dim TempBw As Double = Wp.WebThickness
            ' Kapa starts at 0 and TempBw at the web thickness; only cases that assign Kapa give a
            ' non-zero result.
            Select Case Wp.Type
                Case eShape.FT_Deck_Section, eShape.Chanel_Deck_Section
                    ' The flag passed is the result of comparing If(Below, 1, 0) with a stored
                    ' integer, not Below itself.
                    Kapa = AS3600_2018_ab_Tsections(bfComp, Wp.WebThickness, D, HBar, If(Below, 1, 0) = BinaryResources.GetInt(1))
                Case eShape.RC_Round
                    ' Round sections use a stored Kapa and take the flange width as the width.
                    Kapa = BinaryResources.GetDouble(82)
                    TempBw = Wp.FlangeWidth
                ' Rectangular, box, voided and inverse-T sections leave Kapa at 0, as do Type
                ' values not listed, so the returned area is 0.
                Case eShape.Box_Beam_Ribs, eShape.Voided_Beam, eShape.RC_Rectangular
                Case eShape.InverseT_Precast_Section

                Case eShape.Interior_Precast_Stap_Girder_Section_T, eShape.Interior_Precast_Stap_Girder_Section_T_Partial, eShape.Interior_Precast_Stap_Girder_Section_I, eShape.INV_Precast_Stap_Girder_Section_T_Partial

                    Kapa = AS3600_2018_ab_Tsections(bfComp, Wp.WebThickness, D, HBar, Below)
            End Select
            ' Temp_Shear_AC = Kapa * (HBar / D)^p * (c * ConcreteStrength / SteelYieldStrength) *
            ' width * D, with stored p and c; a D of 0 divides by zero.
            Temp_Shear_AC = Kapa * (HBar / D) ^ BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(IndexSixteen) * Wp.ConcreteStrength / Wp.SteelYieldStrength) * TempBw * D


            ' Note receives the formula and value as text on every call, whether or not the report
            ' below is written.
            Note &= " =  αс"
            Note &= vbCrLf & "A_W, min = 0.08 * " & "| √fс" & " / Fy (bw)d = " & Temp_Shear_AC & vbCrLf & " = " & Temp_Shear_AC & " ;"
            ' Report lines are written only while ShearDesign.IsActive is set.
            If ShearDesign.IsActive Then

                Reporting.Add_SimpleEqual(TextDecoder.Decode("", 63420), TextDecoder.Decode("", 62533), Math.Round(Kapa, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63095))

                Reporting.Add_ThreeParameterMerge(TextDecoder.Decode("", 63420), TextDecoder.Decode("", 61006), TextDecoder.Decode("", 63420), TextDecoder.Decode("", 62533), "", "", "", TextDecoder.Decode("", 59246), "", TextDecoder.Decode("", 58768), "", TextDecoder.Decode("", 61902), TextDecoder.Decode("", 58516), "", "", Math.Round(Temp_Shear_AC, Worksheet.Precision), TextDecoder.Decode("", 57685))

            End If

            AS3600_2018_Return_As_min = Temp_Shear_AC
        End Function
        ''' <summary>
        ''' Returns the T-section factor: a stored base plus (bfComp / Bw less a stored value) times
        ''' a linear term in D / HBar, then raised to at least the base times a power of bfComp /
        ''' Bw. Below selects different coefficients and power, and a Bw of 0 divides by zero.
        ''' </summary>
        Function AS3600_2018_ab_Tsections(ByRef bfComp As Double, ByRef Bw As Double, ByRef D As Double, ByRef HBar As Double, ByVal Below As Boolean) As Double
            If Below Then
                AS3600_2018_ab_Tsections = BinaryResources.GetDouble(82) + (bfComp / Bw - BinaryResources.GetDouble(9)) * (BinaryResources.GetDouble(BetaFactor) * D / HBar - BinaryResources.GetDouble(1012))
                AS3600_2018_ab_Tsections = Max(AS3600_2018_ab_Tsections, BinaryResources.GetDouble(82) * (bfComp / Bw) ^ BinaryResources.GetDouble(1))
            Else
                AS3600_2018_ab_Tsections = BinaryResources.GetDouble(82) + (bfComp / Bw - BinaryResources.GetDouble(9)) * (BinaryResources.GetDouble(1) * D / HBar - BinaryResources.GetDouble(828))
                AS3600_2018_ab_Tsections = Max(AS3600_2018_ab_Tsections, BinaryResources.GetDouble(82) * (bfComp / Bw) ^ BinaryResources.GetDouble(431))
            End If
        End Function


        ''' <summary>
        ''' Returns a slab shear strength. A stored constant plus a term in 1/aU times the root of
        ''' Fc in MPa is capped at a stored multiple of that root. A stored multiple of fcu in MPa
        ''' is added, the sum is multiplied by mc, and the result is converted back to project
        ''' units.
        ''' </summary>
        Function AS3600_2028_Vvo_ShearStrengthSlabs(ByRef Fc As Double, ByRef theUnits As ProjectInfoHelper.ProjectInfo2, ByVal Below As Boolean, ByRef aU As Double, ByRef fcu As Double, ByRef mc As Double) As Double
            Dim FcMpa As Double = Return_FcMPA(fcu, theUnits)

            Dim Zreal = Return_FcMPA(Fc, theUnits)
            ' aU divides the middle term, so it must be non-zero.
            AS3600_2028_Vvo_ShearStrengthSlabs = BinaryResources.GetDouble(1648) + (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(DepthDivisor) / aU) * Math.Sqrt(Zreal)
            AS3600_2028_Vvo_ShearStrengthSlabs = Min(AS3600_2028_Vvo_ShearStrengthSlabs, BinaryResources.GetDouble(186) * Sqrt(Zreal))
            Dim A = mc * (AS3600_2028_Vvo_ShearStrengthSlabs + BinaryResources.GetDouble(5) * FcMpa)
            ' Only systems other than the stored one are converted back with Return_FcFromMPA; in
            ' that system A is returned as computed.
            If theUnits.UnitSystem <> BinaryResources.GetInt(3) Then
                A = Return_FcFromMPA(A, theUnits)
            End If
            Return A
        End Function


        ''' <summary>
        ''' Returns a stored multiple of the square root of Fc in MPa, scaled into the project's
        ''' system by the factor DetermineUnitConvertorFy gives from system 3. The function name is
        ''' the result variable, so the value assigned to it is what returns.
        ''' </summary>
        Function ConcreteTensileStrength(ByRef Fc As Double, ByRef theUnits As ProjectInfoHelper.ProjectInfo2) As Double
            Dim FcMpa As Double = Return_FcMPA(Fc, theUnits)
            Dim fxs As Double = BinaryResources.GetDouble(9)
            ConcreteTensileStrength = BinaryResources.GetDouble(489) * Sqrt(FcMpa)
            ' In the stored system no scaling is applied, and fxs's initial value is never used.
            If theUnits.UnitSystem <> BinaryResources.GetInt(3) Then
                fxs = UnitConversions.DetermineUnitConvertorFy(BinaryResources.GetInt(3), theUnits.UnitSystem)
                ConcreteTensileStrength *= fxs
            End If
        End Function

        ''' <summary>
        ''' Chooses a shear stress routine by CodeData.Index, measured from a stored base. The base,
        ''' base + 2 and base + 5 use a prestress approximation when PostTension is set and their
        ''' own routine otherwise; base + 4 uses the CSA routine, and every other index uses the
        ''' 2011 routine. The chosen value is returned unchanged.
        ''' </summary>
        Function ACI_318_Shear_stress_vc(ByRef Factorresistance As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef AV_CSSBI As Double, ByRef d As Double, ByRef s As Double, ByRef fc As Double, ByRef Bw As Double, ByRef Height As Double, ByRef CodeData As ConcreteCodeDefaults.ConcreteCode, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2, ByRef PostTension As Boolean, ByRef Vp As Double, ByRef Fpc As Double, ByRef fd As Double, Optional ByVal force As Boolean = False) As Double
            Dim Temp As Double
            Select Case CodeData.Index
                Case BinaryResources.GetInt(71)
                    If PostTension Then
                        Temp = ACI_318_2019_Shear_stress_vc_PrestressAprox(Factorresistance, report, Fpc, fd, Vp, Worksheet)
                    Else
                        Temp = ACI_318_2019_Shear_stress_vc(Factorresistance, report, AV_CSSBI, d, s, fc, Bw, Height, Worksheet)
                    End If
                Case BinaryResources.GetInt(71) + 2
                    If PostTension Then
                        Temp = ACI_318_2019_Shear_stress_vc_PrestressAprox(Factorresistance, report, Fpc, fd, Vp, Worksheet)
                    Else
                        Temp = AREMA_2015_Shear_stress_vc(Factorresistance, report, AV_CSSBI, d, s, fc, Bw, Height, Worksheet, Fpc, fd)
                    End If

                Case BinaryResources.GetInt(71) + 5
                    If PostTension Then
                        Temp = ACI_318_2019_Shear_stress_vc_PrestressAprox(Factorresistance, report, Fpc, fd, Vp, Worksheet)
                    Else
                        Temp = AREMA_2021_Shear_stress_vc(Factorresistance, report, AV_CSSBI, d, s, fc, Bw, Height, Worksheet, Fpc, fd, force)
                    End If
                ' PostTension, Vp, Fpc and fd are not passed on this branch.
                Case BinaryResources.GetInt(71) + 4
                    Temp = CSA_23_2019_Shear_stress_vc(Factorresistance, report, AV_CSSBI, d, s, fc, Bw, Height, Worksheet)

                ' The fallback receives only Factorresistance, the report and Worksheet.
                Case Else
                    Temp = ACI_318_2011_Shear_stress_vc(Factorresistance, report, Worksheet)
            End Select
            Return Temp
        End Function


        ''' <summary>
        ''' Returns a concrete shear stress. vc is converted by a MaterialTable d ratio and a stored
        ''' factor; a stored multiple of its square root is divided by that factor, and the result
        ''' is converted back by the inverse d ratio.
        ''' </summary>
        Function ACI_318_2011_Shear_stress_vc(ByRef vc As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef Worksheet As ProjectInfoHelper.ProjectInfo2) As Double
            Dim FcPsi As Double = vc
            ' The forward conversion depends on UnitSystem exceeding a stored integer; the
            ' back-conversion below runs in every case.
            If Worksheet.UnitSystem > BinaryResources.GetInt(0) Then
                FcPsi *= UnitConversions.MaterialTable(Worksheet.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).d
            End If
            FcPsi *= BinaryResources.GetDouble(86)
            report.Add_SimpleEqual("vc = 2√f'c", TextDecoder.Decode("", 58345), Math.Round(FcPsi, BinaryResources.GetInt(3)), TextDecoder.Decode("", 57884))
            ' The report shows this result multiplied back by the stored factor and rounded with a
            ' stored digit count, before the back-conversion.
            ACI_318_2011_Shear_stress_vc = BinaryResources.GetDouble(DepthDivisor) * Sqrt(FcPsi) / BinaryResources.GetDouble(86)
            report.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 63249), "=", "2√", "", "x", TextDecoder.Decode("", 58345), ")^0.5=", Math.Round(ACI_318_2011_Shear_stress_vc * BinaryResources.GetDouble(86), BinaryResources.GetInt(0)), TextDecoder.Decode("", 57884))


            ' Back-conversion by the inverse of the d ratio applied above, then reported rounded
            ' to Worksheet.Style.
            ACI_318_2011_Shear_stress_vc *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).d / UnitConversions.MaterialTable(Worksheet.UnitSystem - BinaryResources.GetInt(0)).d
            report.Add_SimpleEqual("Vc", TextDecoder.Decode("", 60908), Math.Round(ACI_318_2011_Shear_stress_vc, Worksheet.Style), Worksheet.Solvent)

        End Function


    End Class


End Module
