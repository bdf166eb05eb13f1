Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Builds the moment-resistance lines in formula and returns the value chosen by
        ''' section.Type and by criteria minus BinaryResources.GetInt(0). section, beamData and
        ''' project are only read here, even though they are passed ByRef. formula is changed only
        ''' by appending lines, in call order. If section.Type or the shifted criteria matches no
        ''' case, Mry keeps its Double default of zero, so the function returns 0 and adds no branch
        ''' lines.
        ''' </summary>
        Public Function ComputeMomentResistanceReport(ByRef section As SteelBeamXml.SteelBeamSection, ByRef beamData As SteelBeamXml.BeamCheckData, ByRef criteria As Integer, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef formula As FormulaFormatting.FractionBuilder) As Double

            ' Lp is the scaled effective length Ly*Ky*Scale divided by rY. Because this is Double
            ' division, an rY of zero gives infinity or NaN rather than an exception.
            Dim Lp As Double = beamData.Ly * beamData.Ky * project.Scale / section.rY
            ' Mp and Mr use the same Fy*Ratio*Span factor and differ only in Zyy versus Syy, so
            ' Mp/Mr equals Zyy/Syy. For example, Zyy 120 and Syy 100 give Mp = 1.2 * Mr.
            Dim Mp As Double = section.Zyy * section.Fy * project.Ratio * project.Span
            Dim Mr As Double = section.Syy * section.Fy * project.Ratio * project.Span
            Dim Mry As Double
            ' Mp and Mr are printed rounded to project.Flags decimals, with project.Packaging as
            ' the trailing text, while the stored values stay unrounded for the branches below.
            ' Math.Round throws ArgumentOutOfRangeException if Flags is outside 0 to 15.
            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 63376), TextDecoder.Decode("", 58280), TextDecoder.Decode("", 61881), TextDecoder.Decode("", 59162), TextDecoder.Decode("", 58283), CStr(Math.Round(Mp, project.Flags)), project.Packaging)
            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61881), TextDecoder.Decode("", 60601), TextDecoder.Decode("", 61881), TextDecoder.Decode("", 59162), TextDecoder.Decode("", 58283), CStr(Math.Round(Mr, project.Flags)), project.Packaging)
            ' Lb is the numerator of Lp without the division by rY. It is printed rounded to
            ' project.Alignment decimals, with project.Finish as the trailing text.
            Dim Lb As Double = beamData.Ly * beamData.Ky * project.Scale
            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 61134), TextDecoder.Decode("", 58283), TextDecoder.Decode("", 59979), TextDecoder.Decode("", 58283), TextDecoder.Decode("", 61134), TextDecoder.Decode("", 58283), CStr(Math.Round(Lb, project.Alignment)), project.Finish)

            ' E divided by BinaryResources.GetDouble(104) is printed on the next line. That line
            ' recomputes the quotient and rounds it to project.Style decimals.
            Dim Lr As Double = section.E / BinaryResources.GetDouble(104)
            formula.Add_SimpleEqual(TextDecoder.Decode("", 57729), TextDecoder.Decode("", 58812), CStr(Math.Round(section.E / BinaryResources.GetDouble(104), project.Style)), project.Solvent)
            ' Types 0 and 3 share one branch. Types 1 and 2 repeat it except in the third criteria
            ' case. Types 5 and 6 ignore criteria and add nothing to formula.
            Select Case section.Type
                Case 0, 3
                    ' criteria is shifted by BinaryResources.GetInt(0) before matching, so the
                    ' cases are relative to that base. A shifted value outside 0 to 3 matches
                    ' nothing and leaves Mry at zero.
                    Select Case criteria - BinaryResources.GetInt(0)
                        ' Offsets 0 and 1 multiply the Zyy-based Mp by
                        ' BinaryResources.GetDouble(247). Offsets 2 and 3 apply the same factor to
                        ' the Syy-based Mr.
                        Case 0, 1
                            formula.Add_SimpleText(TextDecoder.Decode("", 63097))
                            ' The stored Mry is unrounded; only the printed copy on the next line
                            ' is rounded to project.Flags.
                            Mry = BinaryResources.GetDouble(247) * Mp
                            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61649), TextDecoder.Decode("", 61313), "", TextDecoder.Decode("", 63249), TextDecoder.Decode("", 63376), CStr(Math.Round(Mry, project.Flags)), project.Packaging)
                        Case 2
                            formula.Add_SimpleText(TextDecoder.Decode("", 62628))
                            Mry = BinaryResources.GetDouble(247) * Mr
                            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61649), TextDecoder.Decode("", 61313), "", TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61881), CStr(Math.Round(Mry, project.Flags)), project.Packaging)
                        Case 3
                            formula.Add_SimpleText(TextDecoder.Decode("", 58984))
                            Mry = BinaryResources.GetDouble(247) * Mr
                            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61649), TextDecoder.Decode("", 61313), "", TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61881), CStr(Math.Round(Mry, project.Flags)), project.Packaging)
                    End Select
                Case 1
                    ' For type 1, the first two offsets match the type 0 and 3 branch line for
                    ' line. Only offset 3 switches to the Fcr-based resistance below.
                    Select Case criteria - BinaryResources.GetInt(0)
                        Case 0, 1
                            formula.Add_SimpleText(TextDecoder.Decode("", 63097))
                            Mry = BinaryResources.GetDouble(247) * Mp
                            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61649), TextDecoder.Decode("", 61313), "", TextDecoder.Decode("", 63249), TextDecoder.Decode("", 63376), CStr(Math.Round(Mry, project.Flags)), project.Packaging)
                        Case 2
                            formula.Add_SimpleText(TextDecoder.Decode("", 62628))
                            Mry = BinaryResources.GetDouble(247) * Mr
                            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61649), TextDecoder.Decode("", 61313), "", TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61881), CStr(Math.Round(Mry, project.Flags)), project.Packaging)
                        Case 3
                            formula.Add_SimpleText(TextDecoder.Decode("", 58984))
                            ' Fcr scales tP / D by BinaryResources.GetDouble(1613). For example,
                            ' tP 10 and D 200 give GetDouble(1613) * 0.05. A D of zero gives
                            ' infinity.
                            Dim Fcr As Double = BinaryResources.GetDouble(1613) * section.tP / section.D
                            ' This first printout rounds Fcr to BinaryResources.GetInt(2)
                            ' decimals, not project.Style, and happens before any unit scaling.
                            formula.Add_TwoParameterFraction(TextDecoder.Decode("", 59162), TextDecoder.Decode("", 58172), TextDecoder.Decode("", 61161), TextDecoder.Decode("", 58949), TextDecoder.Decode("", 62002), "", CStr(Math.Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62430))
                            ' When the project unit system differs from BinaryResources.GetInt(3),
                            ' Fcr is multiplied by the ratio of MaterialTable d values: the entry
                            ' at UnitSystem - GetInt(0) over the entry at GetInt(0). That first
                            ' index must be in range, or the lookup fails.
                            If project.UnitSystem <> BinaryResources.GetInt(3) Then
                                Fcr *= UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d
                                formula.Add_SimpleEqual(TextDecoder.Decode("", 59162), TextDecoder.Decode("", 58172), CStr(Math.Round(Fcr, project.Style)), project.Solvent)
                            End If
                            ' Mry uses the possibly rescaled Fcr in place of Fy, times Syy, Ratio
                            ' and Span and the same GetDouble(247) factor. It therefore does not
                            ' depend on Mr.
                            Mry = BinaryResources.GetDouble(247) * section.Syy * Fcr * project.Ratio * project.Span
                            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61649), TextDecoder.Decode("", 61623), TextDecoder.Decode("", 61881), TextDecoder.Decode("", 59162), TextDecoder.Decode("", 58172), CStr(Math.Round(Mr, project.Flags)), project.Packaging)
                    End Select
                Case 2
                    Select Case criteria - BinaryResources.GetInt(0)
                        Case 0, 1
                            formula.Add_SimpleText(TextDecoder.Decode("", 63097))
                            Mry = BinaryResources.GetDouble(247) * Mp
                            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61649), TextDecoder.Decode("", 61313), "", TextDecoder.Decode("", 63249), TextDecoder.Decode("", 63376), CStr(Math.Round(Mry, project.Flags)), project.Packaging)
                        Case 2
                            formula.Add_SimpleText(TextDecoder.Decode("", 62628))
                            Mry = BinaryResources.GetDouble(247) * Mr
                            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61649), TextDecoder.Decode("", 61313), "", TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61881), CStr(Math.Round(Mry, project.Flags)), project.Packaging)
                        Case 3
                            formula.Add_SimpleText(TextDecoder.Decode("", 58984))
                            ' Type 2 differs from type 1 only in dividing tP by bf instead of D.
                            ' The unit rescaling and the moment product that follow are the same.
                            Dim Fcr As Double = BinaryResources.GetDouble(1613) * section.tP / section.bf
                            formula.Add_TwoParameterFraction(TextDecoder.Decode("", 59162), TextDecoder.Decode("", 58172), TextDecoder.Decode("", 61161), TextDecoder.Decode("", 58949), TextDecoder.Decode("", 62002), "", CStr(Math.Round(Fcr, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62430))
                            If project.UnitSystem <> BinaryResources.GetInt(3) Then
                                Fcr *= UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d
                                formula.Add_SimpleEqual(TextDecoder.Decode("", 59162), TextDecoder.Decode("", 58172), CStr(Math.Round(Fcr, project.Style)), project.Solvent)
                            End If
                            Mry = BinaryResources.GetDouble(247) * section.Syy * Fcr * project.Ratio * project.Span
                            formula.Add_TwoParameterMultiply(TextDecoder.Decode("", 63249), TextDecoder.Decode("", 61649), TextDecoder.Decode("", 61623), TextDecoder.Decode("", 61881), TextDecoder.Decode("", 59162), TextDecoder.Decode("", 58172), CStr(Math.Round(Mr, project.Flags)), project.Packaging)
                    End Select
                ' Types 5 and 6 always take GetDouble(247) * Mp, whatever criteria is, and add
                ' nothing to formula beyond the common lines above.
                Case 5, 6
                    Mry = BinaryResources.GetDouble(247) * Mp
            End Select
            ' The returned value is unrounded. Callers that compare it get full precision, unlike
            ' the figures printed in formula.
            Return Mry
        End Function

    End Class
End Module
