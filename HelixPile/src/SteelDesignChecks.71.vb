Partial Module SteelDesignChecks

    Partial Public Class BeamChecker
        ''' <summary>
        ''' Runs the beam check for one member and records the results in three places. Demand
        ''' stresses and the section classification go into Results.Formulas. Capacities and the
        ''' final ratio are stored on AISCMember. A " - " separated summary comes back through
        ''' Report. AISC_36_16_IsCompact is called before the summary reads the four compactness
        ''' fields of DesAISCSec, because that call overwrites them through ByRef.
        ''' </summary>
        Public Sub AISC_360_16_BeamCheck(ByRef DesAISCSec As SteelBeamXml.SteelBeamSection, ByRef DesAISCMAt As SteelCodes.SteelCode, ByRef DesForce As BeamLoadFunctions.BeamLoad, ByRef AISCMember As SteelBeamXml.BeamCheckData, ByRef Report As String, ByRef Results As FormulaFormatting.FractionBuilder, ByRef Units As ProjectInfoHelper.ProjectInfo2)
            ' Axial stress is force divided by gross area. Because both are Doubles, an area of
            ' zero gives Infinity or NaN instead of an exception. For example, 500 / 50 gives 10.
            Dim AxialStress As Double = DesForce.AxialForce / DesAISCSec.A

            Dim LTBGoverningEquation As String

            Dim Phrase As String
            Dim Summary As String

            ' Each bending stress adds the absolute moment to the absolute value of a second load
            ' field (Offset for x, Spacing for y), multiplies the sum by 0.95 and divides by the
            ' section modulus. Example: MomentX −40, Offset 10, Sxx 200 gives (40 + 10) × 0.95 /
            ' 200 = 0.2375.
            Dim BendingStressX As Double = (System.Math.Abs(DesForce.MomentX) + System.Math.Abs(DesForce.Offset)) * 0.95 / DesAISCSec.Sxx
            Dim BendingStressY As Double = (System.Math.Abs(DesForce.MomentY) + System.Math.Abs(DesForce.Spacing)) * 0.95 / DesAISCSec.Syy

            Dim Formula As String

            ' The demand blocks round with different Units fields: Style for force and stresses,
            ' Precision for area, Flags for moments and Decimals for section moduli.
            ' Units.Material and Units.Pattern supply the unit text, so changing one of these
            ' settings only affects the quantities that use it.
            Formula =
                "P<sub>u</sub> = " & System.Math.Round(DesForce.AxialForce, Units.Style) & " kN<br>" _
                & "A = " & System.Math.Round(DesAISCSec.A, Units.Precision) & " cm<sup>2</sup><br>" _
                & "f<sub>a</sub> = " & System.Math.Round(AxialStress, Units.Style) & Units.Material & "<sup>2</sup><br>" & Units.Texture


            Results.Formulas.Add("<b></b>" & Formula & "<br>")



            Formula =
            "M<sub>ux</sub> = " & System.Math.Round(System.Math.Abs(DesForce.MomentX), Units.Flags) & " kN.m" & "<br>" _
                                  & "M<sub>vlb</sub> = " & System.Math.Round(System.Math.Abs(DesForce.Offset), Units.Flags) & " kN.m" & "<br>" _
                                  & "S<sub>x</sub> = " & System.Math.Round(DesAISCSec.Sxx, Units.Decimals) & Units.Pattern & "<sup>3</sup><br>" _
                                  & "f<sub>bx</sub> = " & System.Math.Round(BendingStressX, Units.Style) & Units.Material & "<sup>2</sup><br>" & Units.Texture

            Results.Formulas.Add("<b></b>" & Formula & "<br>")

            Formula =
                                             "M<sub>uy</sub> = " & System.Math.Round(System.Math.Abs(DesForce.MomentY), Units.Flags) & " kN.m" & "<br>" _
                                                                   & "M<sub>frb</sub> = " & System.Math.Round(System.Math.Abs(DesForce.Spacing), Units.Flags) & " kN.m" & "<br>" _
                                                                   & "S<sub>y</sub> = " & System.Math.Round(DesAISCSec.Syy, Units.Decimals) & Units.Pattern & "<sup>3</sup><br>" _
                                                                   & "f<sub>by</sub> = " & System.Math.Round(BendingStressY, Units.Style) & Units.Material & "<sup>2</sup><br>" & Units.Texture

            Results.Formulas.Add("<b></b>" & Formula & "<br>")

            ' Type 0 and the constants ClassOne and ClassTwo each add one shape label. These are
            ' separate If statements, so a custom section gets "Customized" in addition to any
            ' shape label, and a type that matches none of them gets no shape label.
            Phrase = "Selected Section:" & DesAISCSec.DES & " - "

            If DesAISCSec.Type = 0 Then
                Phrase = Phrase & "W-Shape "
            End If
            If DesAISCSec.Type = ClassOne Then
                Phrase = Phrase & "HSS-Shape "
            End If
            If DesAISCSec.Type = ClassTwo Then
                Phrase = Phrase & "Channel-Shape "
            End If
            If DesAISCSec.IsCustom Then
                Phrase = Phrase & "Customized "
            End If
            Results.Formulas.Add("<b></b>" & Phrase & "<br>")
            ' The section name is appended only after Phrase has been added to Results, so it
            ' appears in the summary but not in the formula list.
            Phrase = Phrase & DesAISCSec.Section & " - "

            Summary = Summary & Phrase & " - "

            ' The Lb and Lp lines reuse Offset and Spacing, the same fields that were added into
            ' the bending moments above. Lp is rounded with no digit count, so it shows as a whole
            ' number.
            Phrase =
                "L<sub>b</sub> = " & System.Math.Round(DesForce.Offset, 2) & " m" & "<br>" _
                & "L<sub>p</sub> = " & System.Math.Round(DesForce.Spacing) & " m" & "<br>"

            Results.Formulas.Add("<b></b>" & Phrase & "<br>")

            Summary = Summary & Phrase & " - "

            Phrase = Check_KLR(DesAISCSec, DesForce, AISCMember)

            Summary = Summary & Phrase

            ' The section's own four compactness fields are passed ByRef, so this call overwrites
            ' them directly; the Select blocks below then read the new values.
            AISC_36_16_IsCompact(DesAISCSec, DesAISCSec.WebIsCompact, DesAISCSec.WebIsCompactB, DesAISCSec.FlangeIsCompact, DesAISCSec.FlangeIsCompactB, Results.Formulas, -1)

            Dim Interaction As Double
            ' Type 0, ClassThree and custom sections report four flags: web and flange, each for
            ' flexure and for axial. ClassOne sections report only the web flag, worded for the
            ' whole section. In each Select, 0, 1 and 2 map to non-compact, compact and slender.
            ' Any other value leaves Phrase unchanged, so the previous text is appended again.
            If DesAISCSec.Type = 0 Or DesAISCSec.Type = ClassThree Or DesAISCSec.IsCustom Then
                Select Case DesAISCSec.WebIsCompact
                    Case 0 : Phrase = "Web is non-compact"
                    Case 1 : Phrase = "Web is compact"
                    Case 2 : Phrase = "Web is slender"
                End Select
                Summary = Summary & Phrase & " - "
                Select Case DesAISCSec.WebIsCompactB
                    Case 0 : Phrase = "Web is non-compact (for axial)"
                    Case 1 : Phrase = "Web is compact (for axial)"
                    Case 2 : Phrase = "Web is slender (for axial)"
                End Select
                Summary = Summary & Phrase & " - "
                Select Case DesAISCSec.FlangeIsCompact
                    Case 0 : Phrase = "Flange is non-compact"
                    Case 1 : Phrase = "Flange is compact"
                    Case 2 : Phrase = "Flange is slender"
                End Select
                Summary = Summary & Phrase & " - "
                Select Case DesAISCSec.FlangeIsCompactB
                    Case 0 : Phrase = "Flange is non-compact (for axial)"
                    Case 1 : Phrase = "Flange is compact (for axial)"
                    Case 2 : Phrase = "Flange is slender (for axial)"
                End Select
                Summary = Summary & Phrase & " - "
            End If
            If DesAISCSec.Type = ClassOne Then
                Select Case DesAISCSec.WebIsCompact
                    Case 0 : Phrase = "Section is non-compact"
                    Case 1 : Phrase = "Section is compact"
                    Case 2 : Phrase = "Section is slender"
                End Select
                Summary = Summary & Phrase & " - "
            End If

            If AxialStress >= 0.2 Then
                Summary = Summary & "Therefore C<sub>r</sub> = " & System.Math.Round(System.Math.Abs(AxialStress), 2) & " MPa - "
            Else
                Summary = Summary & "Therefore C<sub>r</sub> = " & System.Math.Round(System.Math.Abs(AxialStress), 2) & " MPa - "
            End If

            Summary = Summary & "B<sub>rx</sub> = " & System.Math.Round(System.Math.Abs(BendingStressX), 2) & " MPa - "
            Summary = Summary & "B<sub>ry</sub> = " & System.Math.Round(System.Math.Abs(BendingStressY), 2) & " MPa - "

            ' When the axial stress is 0.2 or more, the compression routine supplies the stress
            ' capacity and sets the governing-equation label. Otherwise the tension routine is
            ' used and the label is left unchanged. In both cases the stress is stored in
            ' ShearDemand, and multiplying it by the gross area gives the force capacity Pa.
            If AxialStress >= 0.2 Then
                AISCMember.ShearDemand = Fu_Comp_AISC_360_16(DesAISCSec, AISCMember, DesAISCMAt, LTBGoverningEquation, Results)
                AISCMember.Pa = AISCMember.ShearDemand * DesAISCSec.A
                Summary = Summary & "F<sub>u</sub> = " & System.Math.Round(AISCMember.Pa, 2) & " kN (based on " & LTBGoverningEquation & ") - "
                Results.Formulas.Add("<b></b>" & GeometryHelpers.ConfigTextTwo & "The design tensile strength " & "F<sub>u</sub> = " & System.Math.Round(AISCMember.Pa, 2) & " kN" & "")
            Else
                AISCMember.ShearDemand = Fu_Tens_AISC_360_10(DesAISCSec, Results.Formulas, DesAISCMAt)
                AISCMember.Pa = AISCMember.ShearDemand * DesAISCSec.A
                Summary = Summary & "F<sub>u-axial</sub> = " & System.Math.Round(AISCMember.Pa, 2) & " kN - "
            End If

            ' SlendernessRatio first holds the x-axis moment capacity for the summary. It is
            ' overwritten with Interaction after the final check, so code that reads it afterwards
            ' sees the interaction value. LTBGoverningEquation is passed ByRef to each capacity
            ' call, so each summary piece shows the label left by the call just before it.
            AISCMember.SlendernessRatio = MuX_AISC_360_16(DesAISCSec, AISCMember, DesAISCMAt, LTBGoverningEquation, Results.Formulas)
            Summary = Summary & "M<sub>ux</sub> = " & System.Math.Round(AISCMember.SlendernessRatio, 2) & " kN.m (based on " & LTBGoverningEquation & ")  - "

            AISCMember.TorsionalDemand = MuY_AISC_360_16(DesAISCSec, AISCMember, DesAISCMAt, LTBGoverningEquation, Results.Formulas)
            Summary = Summary & "M<sub>uy</sub> = " & System.Math.Round(AISCMember.TorsionalDemand, 2) & " kN.m (based on " & LTBGoverningEquation & ")  - "

            ' The final check receives the signed axial force and the same combined moments used
            ' for the bending stresses, but without the 0.95 factor. The returned ratio is rounded
            ' to three places, and Interaction is filled through ByRef. Only a ratio above 1.0
            ' fails: for example, 1.0004 rounds to 1.0 and passes.
            AISCMember.StressCheck = System.Math.Round(Check_SteelBeam_AISC_360_16(DesAISCSec, AISCMember, DesAISCMAt, LTBGoverningEquation, DesForce.AxialForce, System.Math.Abs(DesForce.MomentX) + System.Math.Abs(DesForce.Offset), System.Math.Abs(DesForce.MomentY) + System.Math.Abs(DesForce.Spacing), Results, Interaction), 3)
            AISCMember.SlendernessRatio = Interaction
            If AISCMember.StressCheck > 1.0 Then
                Phrase = "Failed"
            Else
                Phrase = "OK"
            End If

            Summary = Summary & "Check= " & AISCMember.StressCheck & " - " & Phrase & " - " & LTBGoverningEquation & " - "

            ' Report is assigned only here, after every capacity call has finished.
            Report = Summary

        End Sub

    End Class

End Module
