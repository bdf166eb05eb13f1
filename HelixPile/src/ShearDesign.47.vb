Partial Module ShearDesign
    Partial Public Class ShearCalculator


        '----------------------Columns--------------------
#Region "Columns"

#Region "Column Shear Capacity"
        ''' <summary>
        ''' Works out the shear capacity of a rectangular column. It combines a concrete part, found
        ''' from a tabulated stress times the shear area, with a factored stirrup part. That sum is
        ''' checked against a maximum-stress limit, then against the required stirrup force, the
        ''' spacing limits and the minimum stirrup area. Each step is written to EQLoadDesign.
        ''' Failures, Message, Output and SpacingLimit are returned through ByRef arguments, and
        ''' bottomDirection picks which reinforcement layer sets the effective depth.
        ''' </summary>
        Public Function IS456_2000_Vcap_Rect(ByRef ShearDwg As SectionModule.ConcreteSection, DesignForce As Double, Vu_kN As Double, ByRef Failures As Boolean, ByRef Output As String, InputUnit As Integer, ByRef SpacingLimit As Double, ByRef Message As Boolean, ByRef SectionPropertiesTable As ConcreteCodeDefaults.ConcreteCode, Pu_kN As Double, ByRef ConsiderAxial As Boolean, ByRef EQLoadDesign As FormulaFormatting.FractionBuilder, ByRef ShearReportingString As ProjectInfoHelper.ProjectInfo2, ByRef Reduction As Boolean, ByRef bottomDirection As Boolean) As Double

            ' Spacing limit for the stirrups. It is assigned only when the net stirrup demand Atr
            ' is above the threshold constant; otherwise it keeps its default value, and that
            ' default is what SpacingLimit reports.
            Dim Stirrup_Capacity_limited_by_spacing As Double
            ' Set only when InputUnit differs from the reference unit index. The back-conversion
            ' at the end is guarded by the same test, so it reads the convertor only when the
            ' convertor was created.
            Dim lUnit_Conversion As UnitConversions.UnitConversion
            ' Keeps its default when Reduction is set and Atr does not exceed the threshold, so
            ' the later Math.Max leaves Atr unchanged in that case.
            Dim MinShear As Double
            'Determine the Shear Properties of the Section
            Dim Av As Double = ShearDwg.ShearSpacingVertical
            Dim d_Shear As Double
            Dim lo As Double, pw As String, pf As Double, pct As Double, AxialFactor As Double
            Dim Ve_factor As Double, Ve As Double, Ast As Double, Acv As Double, Pus As Double, Ac As Double, Vc_Unfactored As Double, AllowableShear As Double
            Dim ShearSteelTable As ProjectInfoHelper.ProjectInfo2, Atr As Double, taucmax As Double, Vc As Double, tc_perc As Double, SteelRatio As Double, Vc_kN As Double

            ' ShearDwg.Copy(b) runs before any unit change, and ModifyUnits is later called on b,
            ' so the unit conversion acts on b rather than on ShearDwg.
            Dim b As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            ShearDwg.Copy(b)
            ' Ac is the gross area read before conversion and then scaled by CrossSectionArea. It
            ' feeds only the axial-force increase factor.
            Ac = b.Area
            ' d_Shear is the section height minus the centre coordinate of the first bar in the
            ' chosen layer (top when bottomDirection is False, bottom otherwise). lo is a multiple
            ' of that same bar's diameter and later caps the stirrup spacing.
            If bottomDirection = False Then
                d_Shear = b.Height - b.RStop(BinaryResources.GetInt(1)).CentreCoord
                lo = BinaryResources.GetDouble(487) * b.RStop(BinaryResources.GetInt(1)).Bar.Diameter
            Else
                d_Shear = b.Height - b.RSbot(BinaryResources.GetInt(1)).CentreCoord
                lo = BinaryResources.GetDouble(487) * b.RSbot(BinaryResources.GetInt(1)).Bar.Diameter
            End If
            ' Called on ShearDwg, not on b, with the depth just derived; nothing here stores its
            ' result.
            ShearDwg.Return_ACI_pw(d_Shear)
            ' Av is reassigned from the vertical spacing read at declaration to the horizontal
            ' spacing. This value is compared against the spacing limit and passed to the
            ' stirrup-capacity and minimum-steel helpers.
            Av = b.ShearSpacingHorizontal
            ' Ast, the stirrup steel area returned by Return_Asw, is the area used in the stirrup
            ' capacity and in the minimum-area comparison.
            Ast = Return_Asw(b, pw, ShearReportingString, EQLoadDesign)


            ' Acv, the concrete shear area, multiplies the concrete stress and the maximum stress,
            ' and divides the longitudinal steel area to give the steel ratio.
            Acv = ACI_ReturnConcreteShearArea(b, CBool(BinaryResources.GetInt(0)), EQLoadDesign, bottomDirection, ShearReportingString)


            'Convert the Design forces into unit to be used for checking
            If InputUnit <> BinaryResources.GetInt(3) Then
                ' The convertor maps from the material-table entry for InputUnit to the base
                ' entry. Forces are scaled by its PoissonRatio field, moments by Moment, lengths
                ' by Dx and areas by CrossSectionArea.
                lUnit_Conversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(InputUnit - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(0)))
                ' Converts b itself, so later reads of strength, height and bar data from b are in
                ' the same units as the scaled forces.
                b.ModifyUnits(lUnit_Conversion, CBool(BinaryResources.GetInt(1)))
                Vu_kN = Vu_kN * lUnit_Conversion.PoissonRatio
                Pu_kN = Pu_kN * lUnit_Conversion.PoissonRatio
                DesignForce = DesignForce * lUnit_Conversion.Moment
                Av = Av * lUnit_Conversion.Dx
                Ast = Ast * lUnit_Conversion.CrossSectionArea
                Ac = Ac * lUnit_Conversion.CrossSectionArea
                lo = lo * lUnit_Conversion.Dx
            End If
            ' AllowableShear is only reported. Ve_factor scales the stirrup capacity. Pus, the
            ' steel yield strength from b, goes to the stirrup-capacity and minimum-steel helpers.
            AllowableShear = SectionPropertiesTable.AllowShear
            Ve_factor = BinaryResources.GetDouble(1884)
            Pus = b.SteelYieldStrength

            ' These report lines record the stirrup area and the allowable shear; they do not
            ' change the result.
            EQLoadDesign.Add_TwoParameterMultiply(TextDecoder.Decode("", 61081), TextDecoder.Decode("", 58537), TextDecoder.Decode("", 62633), "", ShearDwg.ShearRebar.Name, "", Math.Round(Ast, BinaryResources.GetInt(IndexFifteen)), TextDecoder.Decode("", 62398))
            EQLoadDesign.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 62371), Math.Round(AllowableShear, BinaryResources.GetInt(2)), "")

            ' ShearSteelTable is reset before use. Its Ratio, Style and Material fields are then
            ' read for the concrete capacity, rounding and unit labels, and it is passed to
            ' helpers as an argument.
            ShearSteelTable = Nothing
            ProjectInfoHelper.ResetProjectInfo(ShearSteelTable, BinaryResources.GetInt(3))

            ' Steel ratio is the total longitudinal bar area over Acv; for example 2400 over
            ' 160000 gives 0.015. Together with concrete strength, this picks the concrete stress
            ' from the table helper.
            SteelRatio = b.ReturnTotalLongBarArea() / Acv
            Vc_Unfactored = IS456_TcTable19_MPA(SteelRatio, b.ConcreteStrength)

            EQLoadDesign.Add_SimpleEqual(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 57913), Math.Round(Vc_Unfactored, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62145))

            ' With Reduction set, the table stress is multiplied by the IS456_SlabShearKc factor,
            ' found from the section height times a constant. For example, a stress of 0.5 with a
            ' factor of 1.2 becomes 0.6.
            If Reduction = True Then
                EQLoadDesign.Add_SimpleText(TextDecoder.Decode("", 62854))
                pf = b.Height * BinaryResources.GetDouble(85)
                pct = IS456_SlabShearKc(pf)
                EQLoadDesign.Add_SimpleEqual(TextDecoder.Decode("", 59125), TextDecoder.Decode("", 57913), Math.Round(pct, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57427))

                Vc_Unfactored = Vc_Unfactored * pct
                EQLoadDesign.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 57913), TextDecoder.Decode("", 59125), TextDecoder.Decode("", 57913), GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 57913), Math.Round(Vc_Unfactored, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60247))
            End If

            ' The axial increase applies only when ConsiderAxial is set and Pu_kN exceeds the
            ' threshold constant; otherwise the stress from the table, and any reduction, stands
            ' as is.
            If ConsiderAxial = True AndAlso Pu_kN > BinaryResources.GetDouble(8) Then
                AxialFactor = IS456_ShearIncreaseAxial(Pu_kN, Ac, b.ConcreteStrength, ShearSteelTable)
                EQLoadDesign.Add_SimpleEqual(GeometryHelpers.ConfigTextTen, "", Math.Round(AxialFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62128))
                Vc_Unfactored = Vc_Unfactored * AxialFactor
                EQLoadDesign.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 57913), GeometryHelpers.ConfigTextTen, "", GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 57913), Math.Round(Vc_Unfactored, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60247))
            End If

            ' Concrete capacity is stress times Acv times the table's Ratio field, so Vc is in the
            ' same force units as Ve and the limit below.
            Vc = Vc_Unfactored * Acv * ShearSteelTable.Ratio

            EQLoadDesign.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57433), TextDecoder.Decode("", 57913), Math.Round(AllowableShear, BinaryResources.GetInt(2)), "", Math.Round(Vc_Unfactored, BinaryResources.GetInt(2)), "", Math.Round(Vc, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63626))
            'find the shear reinforcement if required to satisfy shear demand
            Ve = Ve_factor * IS456_Vs_COL(Av, Ast, Pus, d_Shear, BinaryResources.GetDouble(8), EQLoadDesign, ShearSteelTable)

            ' Ve, the stirrup capacity from IS456_Vs_COL scaled by Ve_factor, is only reported
            ' here, rounded to the table's Style.
            EQLoadDesign.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57433), TextDecoder.Decode("", 62111), Math.Round(Ve_factor, BinaryResources.GetInt(2)), "", TextDecoder.Decode("", 57433), TextDecoder.Decode("", 62111), Math.Round(Ve, ShearSteelTable.Style), ShearSteelTable.Material)

            'find the Maximum shear
            tc_perc = IS456_TcMaxMPa(b.ConcreteStrength)   ' it will give in MPa
            ' The maximum stress from IS456_TcMaxMPa becomes a force limit when multiplied by Acv;
            ' for example 2.8 times 160000 gives 448000.
            EQLoadDesign.Add_SimpleEqual(GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 62309), Math.Round(tc_perc, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61214))
            taucmax = tc_perc * Acv
            EQLoadDesign.Add_TwoParameterMultiply(TextDecoder.Decode("", 57433), TextDecoder.Decode("", 61787), GeometryHelpers.ConfigTextSeventeen, TextDecoder.Decode("", 62309), TextDecoder.Decode("", 58315), TextDecoder.Decode("", 60169), Math.Round(taucmax, ShearSteelTable.Style), ShearSteelTable.Material & TextDecoder.Decode("", 61747))
            'sum the force to be resisted by the section
            Vc_kN = Ve + Vc
            ' Combined capacity: for example Ve 60 and Vc 80 give 140, which is compared with the
            ' maximum limit next.
            EQLoadDesign.Add_TwoParameterAdd(TextDecoder.Decode("", 57433), TextDecoder.Decode("", 62112), TextDecoder.Decode("", 57433), TextDecoder.Decode("", 62111), TextDecoder.Decode("", 57433), TextDecoder.Decode("", 57913), Math.Round(Vc_kN, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59830))

            ' When the combined capacity exceeds the maximum limit, the failure flag and Output
            ' text are set, and all stirrup checks are skipped. The method then returns Ve + Vc as
            ' already summed.
            If Vc_kN > taucmax Then
                Failures = CBool(BinaryResources.GetInt(1))
                EQLoadDesign.Add_SimpleEqual(TextDecoder.Decode("", 62308) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57433), TextDecoder.Decode("", 62111), Math.Round(Ve, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61006))

                EQLoadDesign.Add_SimpleText(TextDecoder.Decode("", 62749))
                Output = Output & TextDecoder.Decode("", 62204)
            Else
                ' This is only a report note when the demand exceeds the concrete capacity; the
                ' subtraction below runs either way.
                If Math.Abs(Vu_kN) > Vc Then
                    EQLoadDesign.Add_SimpleText(TextDecoder.Decode("", 62342) & Math.Round(Vu_kN, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60007))
                End If

                ' Atr is the force left for the stirrups and is negative when concrete alone
                ' suffices. Because the absolute value is used, Vu -120 with Vc 80 gives 40.
                Atr = Math.Abs(Vu_kN) - Vc
                EQLoadDesign.Add_TwoParameterSubtract(TextDecoder.Decode("", 58678), TextDecoder.Decode("", 58193), TextDecoder.Decode("", 57433), TextDecoder.Decode("", 60650), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57433), TextDecoder.Decode("", 57913), Math.Round(Atr, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59830))
                ' Without Reduction the minimum stirrup force is always computed; with Reduction
                ' it is computed only when Atr is above the threshold.
                If Reduction = False Then
                    'Calculate the minimum shear steel
                    MinShear = IS456_MinVsReq(Acv, Pus, ShearSteelTable, EQLoadDesign, Av)
                ElseIf Atr > BinaryResources.GetDouble(8) Then
                    MinShear = IS456_MinVsReq(Acv, Pus, ShearSteelTable, EQLoadDesign, Av)
                End If

                ' The required stirrup force is never below the minimum; for example Atr -10 with
                ' MinShear 25 becomes 25.
                Atr = Math.Max(Atr, MinShear)
                EQLoadDesign.Add_TwoParameterMaxComma(TextDecoder.Decode("", 57433), TextDecoder.Decode("", 63378), TextDecoder.Decode("", 57433), TextDecoder.Decode("", 58193), TextDecoder.Decode("", 57433), TextDecoder.Decode("", 58483), Math.Round(Atr, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59830))


                ' When the provided stirrup capacity is below the requirement, failure is flagged
                ' and the returned capacity is replaced by a resource constant. The spacing and
                ' minimum-area checks are skipped.
                If Ve < Atr Then
                    Failures = CBool(BinaryResources.GetInt(1))
                    EQLoadDesign.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57433), TextDecoder.Decode("", 58420), TextDecoder.Decode("", 57433), TextDecoder.Decode("", 62111), TextDecoder.Decode("", 57433), TextDecoder.Decode("", 57913), Math.Round(Vc_kN, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59830))


                    EQLoadDesign.Add_SimpleText(TextDecoder.Decode("", 59957))

                    Vc_kN = BinaryResources.GetDouble(8)

                Else

                    'Check Stirrup Spacing ratio
                    If Atr > BinaryResources.GetDouble(8) Then
                        ' The limit is the smaller of a multiple of d_Shear and a fixed cap, then
                        ' also lo. For example, candidate values of 300, 450 and 320 leave 300.
                        Stirrup_Capacity_limited_by_spacing = Math.Min(BinaryResources.GetDouble(234) * d_Shear, BinaryResources.GetDouble(195))
                        EQLoadDesign.Add_TwoParameterMinComma(TextDecoder.Decode("", 62154), TextDecoder.Decode("", 61787), TextDecoder.Decode("", 62933), "", TextDecoder.Decode("", 62259), "", Math.Round(Stirrup_Capacity_limited_by_spacing, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63129))


                        Stirrup_Capacity_limited_by_spacing = Math.Min(Stirrup_Capacity_limited_by_spacing, lo)


                        EQLoadDesign.Add_TwoParameterMinComma(TextDecoder.Decode("", 62154), TextDecoder.Decode("", 61787), TextDecoder.Decode("", 58310), TextDecoder.Decode("", 61787), TextDecoder.Decode("", 62162), "", Math.Round(Stirrup_Capacity_limited_by_spacing, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63129))

                    End If

                    ' SpacingExceeded gates the minimum-area check, so a spacing failure is not
                    ' followed by the area check that would reassign Failures.
                    Dim SpacingExceeded As Boolean = False
                    ' Without Reduction the spacing check runs whatever Atr is. With Reduction it
                    ' runs only when Atr is above the threshold, and it adds a stirrup-diameter
                    ' check against the section height divided by a constant.
                    If Reduction = False Then
                        If Av > Stirrup_Capacity_limited_by_spacing Then


                            Failures = CBool(BinaryResources.GetInt(1))
                            Message = CBool(BinaryResources.GetInt(1))
                            Vc_kN = Ve + Vc
                            Output = Output & TextDecoder.Decode("", 58061)

                            EQLoadDesign.Add_SimpleText(TextDecoder.Decode("", 60701))
                            EQLoadDesign.Add_SimpleText(TextDecoder.Decode("", 62749))
                            SpacingExceeded = True
                        End If

                        'SPACING OF THE STIRRUPS CHECK REDUCED Vc AND Reduction True
                    ElseIf Atr > BinaryResources.GetDouble(8) Then

                        If Av > Stirrup_Capacity_limited_by_spacing Then
                            Failures = CBool(BinaryResources.GetInt(1))
                            Message = CBool(BinaryResources.GetInt(1))
                            Vc_kN = Ve + Vc
                            Output = Output & TextDecoder.Decode("", 58828)
                            EQLoadDesign.Add_SimpleText(TextDecoder.Decode("", 60701))
                            EQLoadDesign.Add_SimpleText(TextDecoder.Decode("", 62749))
                            SpacingExceeded = True
                        ElseIf b.ShearRebar.Diameter > b.Height / BinaryResources.GetDouble(93) Then
                            Failures = CBool(BinaryResources.GetInt(1))
                            Message = CBool(BinaryResources.GetInt(1))
                            Vc_kN = Ve + Vc
                            Output = Output & TextDecoder.Decode("", 58252)
                            EQLoadDesign.Add_SimpleText(TextDecoder.Decode("", 60031))
                        End If

                    End If

                    ' The minimum stirrup area comes from IS456_MinAsReq, using Acv, spacing Av
                    ' and Pus, and is compared with the provided stirrup area Ast.
                    If SpacingExceeded = False Then
                        'CHECK IF SHEAR REINFORCEMENT IS PROVIDED
                        '--------------------------------------
                        Dim MinAsw As Double = IS456_MinAsReq(Acv, Av, Pus, ShearSteelTable, EQLoadDesign)
                        If Ast < MinAsw Then
                            Failures = CBool(BinaryResources.GetInt(1))
                            EQLoadDesign.Add_SimpleText(TextDecoder.Decode("", 58893))

                            ' Output is assigned here rather than appended, so any text it held
                            ' before is replaced on this path.
                            Output = TextDecoder.Decode("", 60415)

                            Failures = CBool(BinaryResources.GetInt(1))

                        Else
                            ' The only branch that assigns Failures from GetInt(0) and returns the
                            ' full Ve + Vc after all checks.
                            Failures = CBool(BinaryResources.GetInt(0))

                            Vc_kN = Ve + Vc
                            EQLoadDesign.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57433), TextDecoder.Decode("", 58420), TextDecoder.Decode("", 57433), TextDecoder.Decode("", 62111), TextDecoder.Decode("", 57433), TextDecoder.Decode("", 57913), Math.Round(Vc_kN, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60888))

                        End If
                    End If
                End If
            End If

            ' SpacingLimit takes the limit in working units; it is rescaled below when a
            ' conversion was applied on entry.
            SpacingLimit = Stirrup_Capacity_limited_by_spacing
            If InputUnit <> BinaryResources.GetInt(3) Then
                ' The result and spacing are multiplied by a resource constant over the same
                ' PoissonRatio and Dx factors used on entry.
                Vc_kN = Vc_kN * (BinaryResources.GetDouble(9) / lUnit_Conversion.PoissonRatio)
                SpacingLimit = SpacingLimit * (BinaryResources.GetDouble(9) / lUnit_Conversion.Dx)
                EQLoadDesign.Add_SimpleEqual(TextDecoder.Decode("", 58566), TextDecoder.Decode("", 61787), Math.Round(Stirrup_Capacity_limited_by_spacing, ShearReportingString.Alignment), ShearReportingString.Finish)
                EQLoadDesign.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57433), TextDecoder.Decode("", 58420), Math.Round(Vc_kN, BinaryResources.GetInt(2)), ShearReportingString.Material)
            End If

            ' Returns Ve + Vc on the limit-exceeded, spacing-failure and passing paths, and the
            ' resource constant on the under-capacity path.
            IS456_2000_Vcap_Rect = Vc_kN
        End Function
#End Region


#End Region

    End Class


End Module
