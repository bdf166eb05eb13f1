Partial Module ShearDesign

    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Arguments are positional. Callers here pass the concrete strength as d, a spacing as Aw
        ''' and the steel strength as s; the result is floored only when memberType equals
        ''' GetDouble(8).
        ''' </summary>
        Public Function AREMA_AvMin(ByRef d As Double, ByRef solution As FormulaFormatting.FractionBuilder, ByRef rho As Double,
                                    ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef Aw As Double, ByRef s As Double,
                                    ByRef Vc As Double, ByRef Av As Double,
                                    ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef memberType As Double) As Double

            Dim d_i As Double = d
            Dim s_i As Double = s
            Dim Av_i As Double = Av
            Dim Aw_i As Double = Aw

            ' Under a non-base unit system, d and s are converted by the L ratio and Av and Aw by
            ' the Dx ratio, from the UnitSystem − GetInt(0) table entry to the GetInt(1) entry.
            If units.UnitSystem > BinaryResources.GetInt(0) Then
                d_i *= UnitConversions.MaterialTable(units.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L
                s_i *= UnitConversions.MaterialTable(units.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).L
                Av_i *= UnitConversions.MaterialTable(units.UnitSystem - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx
                Aw_i *= UnitConversions.MaterialTable(units.UnitSystem - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx
            End If
            Dim output_solution As FormulaFormatting.FractionBuilder = solution

            'Eq 8.2.3-3 AREMA 2020
            output_solution.Add_SimpleText("")
            ' Only d_i and s_i take the GetDouble(86) factor. Aw_i keeps its converted value, and
            ' Av enters the formula as passed.
            d_i *= BinaryResources.GetDouble(86)
            s_i *= BinaryResources.GetDouble(86)

            output_solution.Add_SimpleEqual("", "", CStr(Math.Round(d_i, BinaryResources.GetInt(3))), "")
            ' vci feeds only the report line; the returned value does not depend on it.
            Dim vci = Math.Sqrt(d_i)
            output_solution.Add_TwoParameterLastParenthesesPower("", "", "", "", "", "", "", CStr(Math.Round(vci, BinaryResources.GetInt(0))), "")
            Dim Avmin As Double
            ' Avmin is proportional to Av·Aw_i and inversely to s_i: doubling Aw_i doubles it, and
            ' doubling s_i halves it.
            Avmin = BinaryResources.GetDouble(98) * Av * Aw_i / s_i
            output_solution.Add_FractionTwoByOne("", "", "", "", "", "", "", "", "", "", "", CStr(Math.Round(Avmin, BinaryResources.GetInt(2))), "")
            Dim Vmin = Avmin
            ' The inner If yields 1 or 0 from the memberType test, and that is compared with
            ' GetInt(1). When it matches, Math.Max floors Vmin at GetDouble(1883).
            If If(memberType = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                Dim Avmin_pt5rho = BinaryResources.GetDouble(1883)
                output_solution.Add_SimpleEqual("", "", CStr(Math.Round(Avmin_pt5rho, BinaryResources.GetInt(2))), "")
                Vmin = Math.Max(Vmin, Avmin_pt5rho)
            End If
            ' Converts the result back with the inverse CrossSectionArea ratio. The
            ' back-conversion and its report line run only under a non-base unit system.
            If units.UnitSystem > BinaryResources.GetInt(0) Then
                Vmin *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).CrossSectionArea / UnitConversions.MaterialTable(units.UnitSystem - BinaryResources.GetInt(0)).CrossSectionArea

                output_solution.Add_SimpleEqual("", "", CStr(Math.Round(Vmin, units.Precision + BinaryResources.GetInt(0))), units.Texture)
            End If
            Return Vmin
        End Function
        ''' <summary>
        ''' GetDouble(10) appears in both numerator and denominator, so it cancels when nonzero. The
        ''' ratio grows with Asp and Ds, and falls with Dc^DepthDivisor and with the last argument.
        ''' A zero Dc or last argument gives Infinity or NaN.
        ''' </summary>
        Public Function SpiralVolumetricRatio(ByRef Dc As Double, ByRef Ds As Double, ByRef Asp As Double, ByRef Fyh As Double) As Double

            Return Asp * Ds * BinaryResources.GetDouble(10) / (BinaryResources.GetDouble(10) * Dc ^ BinaryResources.GetDouble(DepthDivisor) * BinaryResources.GetDouble(1) * Fyh)

        End Function
        ''' <summary>
        ''' Math.Min caps fy at GetDouble(98), so a yield strength above that value no longer lowers
        ''' the required ratio. The result also scales with rho and with d0/dc less GetDouble(9).
        ''' </summary>
        Public Function AREMA_MinSpiralVolumeRatioUSunits(ByRef d0 As Double, ByRef dc As Double, ByRef rho As Double, ByRef fy As Double) As Double

            Return BinaryResources.GetDouble(IndexTwentyThree) * (d0 / dc - BinaryResources.GetDouble(9)) * rho / Math.Min(fy, BinaryResources.GetDouble(98))

        End Function
        ''' <summary>
        ''' Dispatches on beamSection.Type. Type 0 passes IsRetaining through; types 1 and 2 pass
        ''' the GetInt(1) &lt;&gt; 0 flag in its place; type 4 uses the circular routine. Any other
        ''' type leaves V_capacity at Double's default of 0. The message and status filled by the
        ''' callees are not returned.
        ''' </summary>
        Public Function IS456_2000_BeamShearCapacity(ByRef beamSection As SectionModule.ConcreteSection, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef solution As FormulaFormatting.FractionBuilder, ByRef col_section_force As BeamLoadFunctions.BeamLoad,
                                                     ByRef IsAdditionaHorzInCompZone As Boolean, ByRef IsAdditionalVertInCompZone As Boolean,
                                                     ByRef Av As Double,
                                                     IsBalAreaExactlyEqualToBalDepthArea As Boolean,
                                                     ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef IsRetaining As Boolean) As Double
            Dim V_capacity As Double
            Dim message As String = Nothing
            Dim status As Boolean
            Select Case beamSection.Type
                Case 0
                    V_capacity = IS456_2000_Vcap_Rect(beamSection, col_section_force.MomentX, col_section_force.ShearX, IsAdditionalVertInCompZone, message, units.UnitSystem, Av, IsBalAreaExactlyEqualToBalDepthArea, code, col_section_force.AxialForce, IsAdditionaHorzInCompZone, solution, units, IsRetaining, status)
                Case 1, 2
                    V_capacity = IS456_2000_Vcap_Rect(beamSection, col_section_force.MomentX, col_section_force.ShearX, IsAdditionalVertInCompZone, message, units.UnitSystem, Av, IsBalAreaExactlyEqualToBalDepthArea, code, col_section_force.AxialForce, IsAdditionaHorzInCompZone, solution, units, BinaryResources.GetInt(1) <> 0, status)
                Case 4
                    V_capacity = IS456_2000_Vu_CIRCOL(beamSection, col_section_force.MomentX, col_section_force.ShearX, beamSection.IsSpiral, IsAdditionalVertInCompZone, message, units.UnitSystem, Av, IsBalAreaExactlyEqualToBalDepthArea, code, col_section_force.AxialForce, IsAdditionaHorzInCompZone, solution, units)
            End Select
            Return V_capacity

        End Function
        ''' <summary>
        ''' Math.Min applies the GetDouble(83) upper bound first, then Math.Max applies the
        ''' GetDouble(8) lower bound. A zero denominator with a positive numerator gives Infinity,
        ''' which the upper bound caps. A 0/0 quotient is NaN, which passes through both bounds
        ''' unchanged.
        ''' </summary>
        Public Function IS456_ShearIncreaseAxial(ByRef VEd_compressive As Double, ByRef VEd_flexural As Double, ByRef Ast As Double, ByRef units As ProjectInfoHelper.ProjectInfo2) As Double
            Return Math.Max(Math.Min(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * VEd_compressive / (VEd_flexural * Ast * units.Ratio), BinaryResources.GetDouble(83)), BinaryResources.GetDouble(8))
        End Function
    End Class

End Module
