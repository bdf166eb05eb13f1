Partial Friend Module ShearDesign

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' Returns a stirrup quantity in one of two ways, chosen by Code. When Code equals resource
        ''' constant 8 it uses a straight product. Otherwise it uses an inclined form built on an
        ''' angle Theta. Each path writes its fraction line to Rep, rounded to U.Style decimals, so
        ''' the report line matches the value returned.
        ''' </summary>
        Private Function IS456_Vs_COL(ByRef Area_mm2 As Double, ByRef Fy_MPa As Double, ByRef Depth_mm As Double, ByRef D_mm As Double, ByRef Code As Double, ByRef Rep As FormulaFormatting.FractionBuilder, ByRef U As ProjectInfoHelper.ProjectInfo2) As Double
            Dim AsForChannel As Double
            If Code = BinaryResources.GetDouble(8) Then

                ' Straight path: Fy times Depth times D, divided by Area, then scaled by U.Ratio.
                ' An Area_mm2 of zero gives an infinite Double rather than an exception, because
                ' every operand is Double.
                AsForChannel = Fy_MPa * Depth_mm * D_mm / Area_mm2 * U.Ratio
                With Rep
                    .Add_FractionTwoByOne("c", "sv", "d", TextDecoder.Decode("", 58488), "", "d", TextDecoder.Decode("", 61194), "", "g", "", "", CStr(Math.Round(AsForChannel, U.Style)), U.Material & TextDecoder.Decode("", 58294))
                End With
                ' Returning here skips the angle work below, so this case adds exactly one line to
                ' Rep.
                Return AsForChannel


            End If

            ' Theta is in radians, from Math.Atan of resource constant IndexSeventeen times Area
            ' over D. With D of zero and a positive Area the ratio is infinite and Atan gives pi/2
            ' instead of failing.
            Dim Theta As Double = Math.Atan(BinaryResources.GetDouble(IndexSeventeen) * Area_mm2 / D_mm)
            With Rep
                .Add_TwoParameterFraction("a", "", "da", TextDecoder.Decode("", 58488), "dd", "", CStr(Math.Round(BinaryResources.GetDouble(IndexSeventeen) * Area_mm2 / D_mm)), TextDecoder.Decode("", 59375))
                ' The reported angle is Theta scaled by the ratio of resource constants 90 and 10,
                ' rounded to resource integer 2 decimals, with a degree sign appended. The
                ' calculation below keeps Theta in radians.
                .Add_SimpleEqual(GeometryHelpers.ConfigTextThirteen, "", TextDecoder.Decode("", 61140), CStr(Math.Round(Theta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))) & "°")
            End With

            ' Sin plus Cos of Theta multiplies the straight-path product. The factor is 1 at Theta
            ' 0 and about 1.414 at 45 degrees, so for Theta between 0 and 90 degrees this result
            ' is never below the unscaled product.
            AsForChannel = Fy_MPa * Depth_mm * (Math.Sin(Theta) + Math.Cos(Theta)) * D_mm / Area_mm2

            With Rep
                .Add_FractionTwoByOne("c", "sv", "d", "c", "", "d", TextDecoder.Decode("", 61194), "", "g", TextDecoder.Decode("", 58488), "", CStr(Math.Round(AsForChannel, U.Style)), U.Material & TextDecoder.Decode("", 62367))
            End With

            Return AsForChannel

        End Function

        ''' <summary>
        ''' Minimum stirrup value: the result of IS456_MinAsReq is multiplied by Height_mm and
        ''' U.Ratio, then reported with U.Style rounding. Width_mm, Fy and Height_mm are passed in
        ''' that order, as IS456_MinAsReq's first three parameters.
        ''' </summary>
        Private Function IS456_MinVsReq(ByRef Width_mm As Double, ByRef Height_mm As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Rep As FormulaFormatting.FractionBuilder, ByRef Fy As Double) As Double
            Dim MIN_As_REQ As Double = IS456_MinAsReq(Width_mm, Fy, Height_mm, U, Rep) * Height_mm * U.Ratio
            With Rep
                .Add_TwoParameterMultiply("c", "s", "d", "min", "d", "s", CStr(Math.Round(MIN_As_REQ, U.Style)), U.Material)
            End With
            Return MIN_As_REQ

        End Function

        ''' <summary>
        ''' Because AsMinReq multiplies Prat back by WidthORDiameter, the result reduces to resource
        ''' constant BetaFactor times Section_Area_mm2, divided by resource constant 1884 times Fck.
        ''' For example, 60000 over 300 gives Prat 200, and 200 times 300 is again 60000.
        ''' WidthORDiameter therefore only changes the reported Prat line.
        ''' </summary>
        Public Function IS456_MinAsReq(ByRef Section_Area_mm2 As Double, ByRef WidthORDiameter As Double, ByRef Height As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Rep As FormulaFormatting.FractionBuilder) As Double
            ' A WidthORDiameter of zero makes Prat infinite, and the product below becomes NaN
            ' (infinity times zero). No exception is raised.
            Dim Prat As Double = Section_Area_mm2 / WidthORDiameter
            With Rep
                .Add_FractionSimple("Pmin", "d", "", TextDecoder.Decode("", 58162), "", "", "", "d", TextDecoder.Decode("", 58239), "", "", CStr(Math.Round(Prat, U.Alignment)), U.Finish)
            End With
            ' The Height parameter is the value converted to Fck by Return_FcMPA together with U.
            Dim Fck As Double = Return_FcMPA(Height, U)
            Dim AsMinReq As Double = BinaryResources.GetDouble(BetaFactor) * Prat * WidthORDiameter / (BinaryResources.GetDouble(1884) * Fck)
            With Rep
                ' The display is rounded with U.Precision, while Prat above used U.Alignment. The
                ' returned AsMinReq is unrounded.
                .Add_FractionSimple(TextDecoder.Decode("", 58162), "s", "", "Pmin", TextDecoder.Decode("", 58239), "", "", "y", "g", "", "", CStr(Math.Round(AsMinReq, U.Precision)), U.Texture & TextDecoder.Decode("", 61328))
            End With
            Return AsMinReq

        End Function

        ''' <summary>
        ''' Formula: resource constant 489 times (Fck over Fy minus resource constant 9) times Pz,
        ''' divided by the smaller of SpiralDiameter_mm and resource constant 1885. Math.Min caps
        ''' the divisor, so every diameter above that constant gives the same ratio. A zero diameter
        ''' or zero Fy yields an infinite or NaN Double.
        ''' </summary>
        Public Function IS456_2000_MinSpiralVolumeRatioUSunits(ByRef Fck As Double, ByRef Fy As Double, ByRef Pz As Double, ByRef SpiralDiameter_mm As Double) As Double
            Return BinaryResources.GetDouble(489) * (Fck / Fy - BinaryResources.GetDouble(9)) * Pz / Math.Min(SpiralDiameter_mm, BinaryResources.GetDouble(1885))
        End Function

        ''' <summary>
        ''' Concrete shear strength: the fraction is turned into a percentage with resource constant
        ''' 88, then one fixed-grade row is used or two adjacent rows are interpolated by strength.
        ''' Strengths at or below constant 96 take the M15 row, and those at or above constant 359
        ''' take the M40 row. Values outside that span are clamped, not extrapolated.
        ''' </summary>
        Public Function IS456_TcTable19_MPA(ByRef PercentSteelFraction As Double, ByRef FckMpa As Double) As Double
            Dim Effective_PPercent As Double = BinaryResources.GetDouble(88) * PercentSteelFraction
            Dim Tc_MinFck20AndUP As Double
            ' The end clamps are tested before any interpolation bracket, so a strength exactly at
            ' either limit never reaches Find_VALinBetweenX.
            If (FckMpa <= BinaryResources.GetDouble(96)) Then

                Tc_MinFck20AndUP = IS456_TcM15(Effective_PPercent, FckMpa)
            ElseIf (FckMpa >= BinaryResources.GetDouble(359)) Then
                Tc_MinFck20AndUP = IS456_TcM40(Effective_PPercent, FckMpa)
            Else
                Dim Tcx1 As Double
                Dim Tcx2 As Double
                ' Each bracket test builds a 0/1 flag with If and compares it to resource integer
                ' 1. The brackets run 97 to 288 for M20/M25, 288 to 195 for M25/M30, 195 to 316
                ' for M30/M35 and 316 to 359 for M35/M40. If none matches, the Double default of 0
                ' is returned.
                If (If(FckMpa >= BinaryResources.GetDouble(97), 0, 1) = BinaryResources.GetInt(1)) And (If(FckMpa <= BinaryResources.GetDouble(288), 0, 1) = BinaryResources.GetInt(1)) Then

                    Tcx1 = IS456_TcM20(Effective_PPercent, FckMpa)
                    Tcx2 = IS456_TcM25(Effective_PPercent, FckMpa)
                    ' The lower-grade point (strength, Tcx1) is always passed first and the
                    ' higher-grade point second, matching the order in which Tcx1 and Tcx2 are
                    ' computed.
                    Tc_MinFck20AndUP = GeometryHelpers.Find_VALinBetweenX(FckMpa, BinaryResources.GetDouble(97), Tcx1, BinaryResources.GetDouble(288), Tcx2)
                ElseIf FckMpa > BinaryResources.GetDouble(288) And (If(FckMpa <= BinaryResources.GetDouble(195), 0, 1) = BinaryResources.GetInt(1)) Then

                    Tcx1 = IS456_TcM25(Effective_PPercent, FckMpa)
                    Tcx2 = IS456_TcM30(Effective_PPercent, FckMpa)
                    Tc_MinFck20AndUP = GeometryHelpers.Find_VALinBetweenX(FckMpa, BinaryResources.GetDouble(288), Tcx1, BinaryResources.GetDouble(195), Tcx2)

                ElseIf FckMpa > BinaryResources.GetDouble(195) And (If(FckMpa <= BinaryResources.GetDouble(316), 0, 1) = BinaryResources.GetInt(1)) Then

                    Tcx1 = IS456_TcM30(Effective_PPercent, FckMpa)
                    Tcx2 = IS456_TcM35(Effective_PPercent, FckMpa)
                    Tc_MinFck20AndUP = GeometryHelpers.Find_VALinBetweenX(FckMpa, BinaryResources.GetDouble(195), Tcx1, BinaryResources.GetDouble(316), Tcx2)

                ElseIf FckMpa > BinaryResources.GetDouble(316) And (If(FckMpa <= BinaryResources.GetDouble(359), 0, 1) = BinaryResources.GetInt(1)) Then
                    Tcx1 = IS456_TcM35(Effective_PPercent, FckMpa)
                    Tcx2 = IS456_TcM40(Effective_PPercent, FckMpa)
                    Tc_MinFck20AndUP = GeometryHelpers.Find_VALinBetweenX(FckMpa, BinaryResources.GetDouble(316), Tcx1, BinaryResources.GetDouble(359), Tcx2)

                ElseIf FckMpa > BinaryResources.GetDouble(96) And FckMpa < BinaryResources.GetDouble(97) Then
                    Tcx1 = IS456_TcM15(Effective_PPercent, FckMpa)
                    Tcx2 = IS456_TcM20(Effective_PPercent, FckMpa)
                    Tc_MinFck20AndUP = GeometryHelpers.Find_VALinBetweenX(FckMpa, BinaryResources.GetDouble(96), Tcx1, BinaryResources.GetDouble(97), Tcx2)
                End If
            End If
            Return Tc_MinFck20AndUP
        End Function

        ' IS 456:2000 Table 19: design shear strength of concrete tc (MPa) for pt percent of tension
        ' steel (0.15 to 3) and grade fck, tc = 0.85 sqrt(0.8 fck) (sqrt(1 + 5 beta) - 1) / (6 beta),
        ' beta = 0.8 fck / (6.89 pt) but not less than 1
        Private Function IS456_TcGrade(ByVal pt As Double, ByVal fck As Double) As Double
            ' pt is clamped to the tabulated range. A pt of 0.05 becomes 0.15, a pt of 4 becomes
            ' 3, and values in between pass unchanged.
            pt = Math.Min(Math.Max(pt, 0.15), 3)
            ' Floor example: fck 20 and pt 3 give 16 / 20.67 = 0.774, which is raised to 1. The
            ' formula then gives 3.4 × 1.449 / 6 ≈ 0.82 MPa.
            Dim beta As Double = Math.Max(0.8 * fck / (6.89 * pt), 1)
            ' Worked example: fck 20 and pt 1 give beta 2.322 and sqrt(12.61) = 3.551. Then 2.551
            ' / 13.93 = 0.183, and times 0.85 × 4 = 3.4 this gives about 0.62 MPa.
            Return 0.85 * Math.Sqrt(0.8 * fck) * (Math.Sqrt(1 + 5 * beta) - 1) / (6 * beta)
        End Function
        ''' <summary>
        ''' The grade is fixed at 15, so the result depends only on pt. IS456_TcTable19_MPA uses
        ''' these fixed-grade rows as the end points of its interpolation.
        ''' </summary>
        Public Function IS456_TcM15(ByVal pt As Double, ByVal fck As Double) As Double
            Return IS456_TcGrade(pt, 15)
        End Function
        Public Function IS456_TcM20(ByVal pt As Double, ByVal fck As Double) As Double
            Return IS456_TcGrade(pt, 20)
        End Function
        Public Function IS456_TcM25(ByVal pt As Double, ByVal fck As Double) As Double
            Return IS456_TcGrade(pt, 25)
        End Function
        Public Function IS456_TcM30(ByVal pt As Double, ByVal fck As Double) As Double
            Return IS456_TcGrade(pt, 30)
        End Function
        Public Function IS456_TcM35(ByVal pt As Double, ByVal fck As Double) As Double
            Return IS456_TcGrade(pt, 35)
        End Function
        ''' <summary>
        ''' This is the top row; IS456_TcTable19_MPA returns it unchanged for every strength at or
        ''' above its upper clamp.
        ''' </summary>
        Public Function IS456_TcM40(ByVal pt As Double, ByVal fck As Double) As Double
            Return IS456_TcGrade(pt, 40)
        End Function

        ' IS 456:2000 Table 20: maximum shear stress tc,max (MPa) of the grade at or below fck
        Public Function IS456_TcMaxMPa(ByVal fck As Double) As Double
            ' Thresholds are checked from the highest down. An fck of 32 stops at the 30 line and
            ' returns 3.5, and anything below 20, including zero or negative input, gets 2.5.
            If fck >= 40 Then Return 4.0
            If fck >= 35 Then Return 3.7
            If fck >= 30 Then Return 3.5
            If fck >= 25 Then Return 3.1
            If fck >= 20 Then Return 2.8
            Return 2.5
        End Function

        ' IS 456:2000 cl. 40.2.1.1: factor k on tc for solid slabs of overall depth D (mm), 1.30 at
        ' 150 mm or less down to 1.00 at 300 mm or more
        Public Function IS456_SlabShearKc(ByVal D As Double) As Double
            ' Examples: D 200 gives 1.6 − 0.4 = 1.2. D 100 gives 1.4, capped to 1.3. D 400 gives
            ' 0.8, raised to 1.0.
            Return Math.Min(Math.Max(1.6 - 0.002 * D, 1.0), 1.3)
        End Function
        ''' <summary>
        ''' The factor Vu is resource constant IndexSeventeen plus SepDist, capped at resource
        ''' constant 9. It multiplies resource constant 1 times the square root of fc in MPa from
        ''' Return_FcMPA. A negative fc makes Math.Sqrt return NaN.
        ''' </summary>
        Public Function IS456_TcTwoWay(ByRef Fck As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef SepDist As Double)
            Dim Vu As Double = Math.Min(BinaryResources.GetDouble(IndexSeventeen) + SepDist, BinaryResources.GetDouble(9))
            Dim fcMpa As Double = Return_FcMPA(Fck, U)
            Dim TcMpa As Double = BinaryResources.GetDouble(1) * Math.Sqrt(fcMpa)
            Dim Vc1 As Double = Vu * TcMpa
            ' The ratio of two MaterialTable density factors is applied only when U.UnitSystem
            ' differs from resource integer 3.
            If U.UnitSystem <> BinaryResources.GetInt(3) Then
                Vc1 = Vc1 * (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(U.UnitSystem).DensityFactor)
            End If

            Return Vc1

        End Function

        ''' <summary>
        ''' Steps: derives the effective depth and shear area Dv from a working copy of the section,
        ''' then the steel ratio and the table-19 stress. Optional slab and axial factors follow,
        ''' then the cap at TcMax and multiplication by DeepFoundation.AllowShear. Each intermediate
        ''' is written to Rep.
        ''' </summary>
        Public Function ConcreteShearCapacity(ByRef BeamData As SectionModule.ConcreteSection, ByVal UN As Integer, ByRef DeepFoundation As ConcreteCodeDefaults.ConcreteCode, ByVal Vu As Double, ByRef IsAxialTension As Boolean, ByRef Rep As FormulaFormatting.FractionBuilder, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef BeamIsSlab As Boolean, ByRef IsColumnStrip As Boolean) As Double
            Dim TotalTensileSteelArea_mm2 As Double
            Dim TotalSmallestSpacing_mm As Double
            Dim D_CLEAR As Double
            Dim Dv As Double
            Dim Stirrups As String = Nothing
            Dim U_Factor As UnitConversions.UnitConversion = Nothing
            ' BeamData.Copy fills BeamDataTemp, and ModifyUnits below acts on BeamDataTemp, not on
            ' BeamData.
            Dim BeamDataTemp = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            BeamData.Copy(BeamDataTemp)
            TotalTensileSteelArea_mm2 = BeamDataTemp.Area
            ' Column strips measure depth from the centre of bottom row index 1; all other cases
            ' measure from top row index 1.
            If IsColumnStrip Then
                D_CLEAR = BeamDataTemp.Height - BeamDataTemp.RSbot(BinaryResources.GetInt(1)).CentreCoord
            Else
                D_CLEAR = BeamDataTemp.Height - BeamDataTemp.RStop(BinaryResources.GetInt(1)).CentreCoord
            End If

            BeamData.Return_ACI_pw(D_CLEAR)
            Call Return_Asw(BeamDataTemp, Stirrups, U, Rep)

            Dim ShearDepthAdded = CBool(BinaryResources.GetInt(0))
            Dv = ACI_ReturnConcreteShearArea(BeamDataTemp, ShearDepthAdded, Rep, IsColumnStrip, U)

            ' U_Factor is set only when UN differs from resource integer 3 and stays Nothing
            ' otherwise. Every later use of U_Factor must sit under this same test.
            If UN <> BinaryResources.GetInt(3) Then
                U_Factor = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(UN - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(0)))
                BeamDataTemp.ModifyUnits(U_Factor, CBool(BinaryResources.GetInt(1)))
                ' Dv was taken above, before ModifyUnits, so moving this block changes which units
                ' Dv is in.
                Vu *= U_Factor.PoissonRatio
                TotalTensileSteelArea_mm2 *= U_Factor.CrossSectionArea
            End If

            Dim vc As Double = DeepFoundation.AllowShear

            With Rep
                .Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, "s", CStr(Math.Round(vc, BinaryResources.GetInt(2))), "")
            End With
            Dim LongReinfDa20Alt As ProjectInfoHelper.ProjectInfo2 = Nothing
            ' LongReinfDa20Alt is reset with resource integer 3 and is used only for the axial
            ' tension factor call.
            ProjectInfoHelper.ResetProjectInfo(LongReinfDa20Alt, BinaryResources.GetInt(3))

            ' The ratio is total longitudinal bar area over Dv. IS456_TcTable19_MPA treats it as a
            ' fraction and scales it by resource constant 88.
            TotalSmallestSpacing_mm = BeamDataTemp.ReturnTotalLongBarArea() / Dv
            Dim TcMpa As Double = IS456_TcTable19_MPA(TotalSmallestSpacing_mm, BeamDataTemp.ConcreteStrength)
            With Rep
                .Add_SimpleEqual(GeometryHelpers.ConfigTextSeventeen, "", CStr(Math.Round(TcMpa, BinaryResources.GetInt(2))), "")
            End With
            If BeamIsSlab Then

                Rep.Add_SimpleText("Includes Slab Depth Modifier")
                ' The slab depth passed is Height times resource constant 85. kc lies between 1.0
                ' and 1.3, so this raises tc by at most 30%.
                Dim Slab_Beta_ShearFactor As Double = IS456_SlabShearKc(BeamDataTemp.Height * BinaryResources.GetDouble(85))
                With Rep
                    .Add_SimpleEqual("kc", "", CStr(Math.Round(Slab_Beta_ShearFactor, BinaryResources.GetInt(2))), "")
                End With
                TcMpa = TcMpa * Slab_Beta_ShearFactor

                With Rep
                    .Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, "", "kc", "", GeometryHelpers.ConfigTextSeventeen, "", CStr(Math.Round(TcMpa, BinaryResources.GetInt(2))), "")
                End With

            End If
            ' The axial factor is applied only when IsAxialTension is set and Vu exceeds resource
            ' constant 8.
            If IsAxialTension AndAlso Vu > BinaryResources.GetDouble(8) Then
                Dim Beta_AxialTensionFactor As Double = IS456_ShearIncreaseAxial(Vu, TotalTensileSteelArea_mm2, BeamDataTemp.ConcreteStrength, LongReinfDa20Alt)
                With Rep
                    .Add_SimpleEqual(GeometryHelpers.ConfigTextTen, "", CStr(Math.Round(Beta_AxialTensionFactor, BinaryResources.GetInt(2))), "")
                End With
                TcMpa = TcMpa * Beta_AxialTensionFactor
                With Rep
                    .Add_TwoParameterMultiply(GeometryHelpers.ConfigTextSeventeen, "", GeometryHelpers.ConfigTextTen, "", GeometryHelpers.ConfigTextSeventeen, "", CStr(Math.Round(TcMpa, BinaryResources.GetInt(2))), "")
                End With

            End If

            'SHEAR CAPACITY
            Dim FinalReturn As Double = TcMpa
            Dim TcMax As Double = IS456_TcMaxMPa(BeamDataTemp.ConcreteStrength)
            With Rep
                .Add_SimpleEqual(GeometryHelpers.ConfigTextSeventeen, "max", CStr(Math.Round(TcMax, BinaryResources.GetInt(2))), "")
            End With
            ' The slab and axial factors are applied before the cap, so TcMax bounds the modified
            ' stress. For example, 0.62 × 1.3 = 0.806 stays under 2.8 for M20 and is then
            ' multiplied by vc.
            FinalReturn = Math.Min(FinalReturn, TcMax) * vc

            ' Uses the same test that set U_Factor, so DensityFactor is read only when U_Factor
            ' exists.
            If UN <> BinaryResources.GetInt(3) Then
                FinalReturn *= BinaryResources.GetDouble(9) / U_Factor.DensityFactor
            End If
            Return FinalReturn

        End Function

    End Class

End Module
