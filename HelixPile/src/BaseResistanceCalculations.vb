''' <summary>
''' Works out the base resistance available to a wall footing and writes each step of the working to
''' a formula report. BaseResistance finds the base elevation and samples soil friction and cohesion
''' just below it under the wall. It then gets the effective bearing area and reads the normal
''' pressure at that elevation from the solver results. AvailableBaseRes turns those values into an
''' adhesion-plus-friction resistance. If the project's resistance factor for the case differs from
''' the reference value, the caller rescales the result. It can also store the result back into the
''' stage settings.
''' </summary>
Module BaseResistanceCalculations

    Public Class BaseResistanceCalculator

        Function BaseResistance(ByRef iEL As Integer, ByRef xDir As StageListHelpers.StageSettings, ByRef BaseRes As WallAnalysis.WallSolver, ByRef myZFoot As SummaryTableBuilder.DesignSection, ByRef mySoil As BoringHelpers.Boring, ByRef iCase As Integer,
                                    ByRef gwl As List(Of EarthPressure.SoilLayer2), ByVal STA As SoilCodeDefaults.SoilCodeSet, ByRef sRpt As FormulaFormatting.FractionBuilder, ByVal IsOutput As Boolean, ByRef base_spring As WallAnalysis.RetainingWall, ByRef Sections As CountryLookup.ProjectModel) As Double

            ' HBase does two jobs: it sets the soil sampling depth and it locates the row of
            ' solver results, so both lookups refer to the same base level.
            Dim HBase As Double = xDir.WallBottomActive
            sRpt.Add_SimpleText(TextDecoder.Decode("", 63662) & Math.Round(HBase, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59697) & myZFoot.ProjectInfo.Panel)

            ' Soil is sampled at base_spring.X shifted by a fraction of the wall width, and
            ' slightly offset from HBase. TRET supplies the friction angle and cohesion for
            ' AvailableBaseRes.
            Dim TRET As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(iEL, base_spring.X + base_spring.WallWidth() / BinaryResources.GetDouble(11), HBase - BinaryResources.GetDouble(240), myZFoot, mySoil, gwl, STA, BinaryResources.GetInt(0) <> 0, myZFoot.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Sections.Slabs, Sections, BinaryResources.GetDouble(8))

            Dim Tw() As Double, hw As Double
            If xDir.UseWallAxial = True Then WallDesign.Calc_AxialWallLoadBase(iEL, myZFoot, iCase, Tw, xDir.UseWallAxial, Sections.Walls, Sections.Steel, Sections.Concrete, Sections.RebarSteel, Sections)

            Dim cE As New PileAnalysis.PileSettings(myZFoot.ProjectInfo.UnitSystem)

            ' R_Wall is the effective bearing area. AvailableBaseRes receives it as FB and
            ' multiplies it by cohesion in the adhesion term.
            Dim R_Wall As Double = cE.WallEffective_BearingArea(myZFoot.GetWallSection(iCase, Sections), myZFoot.ProjectInfo, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, hw)

            sRpt.Add_SimpleEqual(TextDecoder.Decode("", 62143), TextDecoder.Decode("", 62743), Math.Round(R_Wall, myZFoot.ProjectInfo.Precision), myZFoot.ProjectInfo.Panel & TextDecoder.Decode("", 63676))

            ' iSoil is the row in BaseRes.RES.EL that matches HBase. The pressure at that row and
            ' column iEL becomes the normal force F0 in AvailableBaseRes.
            Dim iSoil As Integer = WallDesign.Find_iAtEL(BaseRes.RES.EL, HBase)
            Dim pa As Double = AvailableBaseRes(BaseRes.RES.Pressure(iSoil, iEL), R_Wall, TRET.FrictionAngle, BinaryResources.GetInt(0) <> 0, base_spring, TRET.Cohesion, sRpt, myZFoot.ProjectInfo)

            sRpt.Add_SimpleEqual(TextDecoder.Decode("", 63636), TextDecoder.Decode("", 62743), Math.Round(pa, myZFoot.ProjectInfo.Style), TextDecoder.Decode("", 61252) & myZFoot.ProjectInfo.Material & myZFoot.ProjectInfo.Panel & Math.Round(BaseRes.Spacing, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59712))

            ' When case 1's F_RES differs from the reference constant, pa is multiplied by
            ' constant / F_RES. For example, an F_RES twice the constant halves pa.
            If STA.Cases(BinaryResources.GetInt(1)).F_RES <> BinaryResources.GetDouble(9) Then
                pa *= BinaryResources.GetDouble(9) / STA.Cases(BinaryResources.GetInt(1)).F_RES
                sRpt.Add_SimpleEqual(TextDecoder.Decode("", 60400), TextDecoder.Decode("", 61505), Math.Round(STA.Cases(BinaryResources.GetInt(1)).F_RES, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59944))
                sRpt.Add_TwoParameterFraction(TextDecoder.Decode("", 63636), TextDecoder.Decode("", 62743), TextDecoder.Decode("", 62761), TextDecoder.Decode("", 62743), TextDecoder.Decode("", 62091), TextDecoder.Decode("", 61505), Math.Round(pa, myZFoot.ProjectInfo.Style), TextDecoder.Decode("", 61252) & myZFoot.ProjectInfo.Material & myZFoot.ProjectInfo.Panel & Math.Round(BaseRes.Spacing, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59712))
            End If

            ' The result is written into xDir only for output runs. Other calls return pa without
            ' changing the stage settings.
            If IsOutput = True Then xDir.BaseResistanceValue = pa

            Return pa

        End Function

        ''' <summary>
        ''' Returns cohesion × FB × adhesion fraction + F0 × tan(scaled friction angle), where FB is
        ''' the area, deltaPer is the friction angle and c is the cohesion.
        ''' </summary>
        Function AvailableBaseRes(ByRef F0 As Double, ByRef FB As Double, ByRef deltaPer As Double, ByRef IsSideArea As Boolean, ByRef base_spring As WallAnalysis.RetainingWall, ByRef c As Double, ByRef sRpt As FormulaFormatting.FractionBuilder, ByRef proj As ProjectInfoHelper.ProjectInfo2) As Double

            ' A zero or negative normal force returns the constant at once. The cohesion term is
            ' skipped as well, even when c is positive.
            If F0 <= BinaryResources.GetDouble(8) Then
                sRpt.Add_SimpleText(TextDecoder.Decode("", 62855))
                Return BinaryResources.GetDouble(8)
            End If

            Dim adhesionSurf As Double = deltaPer

            ' Base surfaces (IsSideArea False) get an extra scale factor on the angle. Side
            ' surfaces use deltaPer unchanged.
            If IsSideArea = False Then adhesionSurf *= BinaryResources.GetDouble(242)

            ' Math.Tan works in radians, so the product of BaseDeltaPercent, the constants and the
            ' angle must come out in radians.
            Dim DeltaFr As Double = Math.Tan(base_spring.BaseDeltaPercent / BinaryResources.GetDouble(88) * adhesionSurf)

            sRpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 57485) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 63607), "", TextDecoder.Decode("", 57485) & Math.Round(base_spring.BaseDeltaPercent / BinaryResources.GetDouble(88), BinaryResources.GetInt(2)), "", GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63607), "", Math.Round(DeltaFr, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60041))

            sRpt.Add_SimpleEqual(TextDecoder.Decode("", 62789), TextDecoder.Decode("", 60467), Math.Round(F0, proj.Style), TextDecoder.Decode("", 61089) & Math.Round(base_spring.WallSpacing(), BinaryResources.GetInt(2)))

            ' Worked example: c = 10, FB = 2, adhesion fraction 0.5, F0 = 100 and DeltaFr = 0.4
            ' give 10·2·0.5 + 100·0.4 = 10 + 40 = 50.
            Dim adhesionF As Double = c * FB * base_spring.adhesionPer / BinaryResources.GetDouble(88) + F0 * DeltaFr

            sRpt.Add_TwoParameterAdd(TextDecoder.Decode("", 58832), TextDecoder.Decode("", 60223), Math.Round(base_spring.adhesionPer / BinaryResources.GetDouble(88), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60413), TextDecoder.Decode("", 61712), TextDecoder.Decode("", 57485) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 58086), TextDecoder.Decode("", 60467), Math.Round(adhesionF, proj.Style), TextDecoder.Decode("", 61089) & Math.Round(base_spring.WallSpacing(), BinaryResources.GetInt(2)))

            Return adhesionF

        End Function

    End Class

End Module
