Imports DeepEx.Tools
Imports DeepEx

Partial Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Asv.min , Smax
        ''' </summary>
        Sub Calculate_Provided_Reinf_slabs_One_Way(ByRef Slab As SlabReinforcement.RcSlab, _
                                          ByRef SlabIndex As Integer, _
                                          ByRef Calc_Report As String, _
                                          ByRef bar_dia As Double, _
                                          ByRef DesignCode As ProjectInfoHelper.ProjectInfo2, _
                                          ByRef Output As FormulaFormatting.FractionBuilder, _
        ByRef _DesignCodeCalculationCoefficient As ConcreteCodeDefaults.ConcreteCode, _
        ByRef nVer As MaterialRoutines.Material())
            ' Maxspacing1 and Maxspacing2 receive ByRef outputs from Slab_Return_As_min and
            ' Return_Smax_slab_Place respectively and are kept only for the length of this call.
            Dim Maxspacing1 As Double, Maxspacing2 As Double


            'write the values of spacing as a * d with desired accuracy
            ' In slabs the desired accuracy must be bigger, in order to have equal spacing between adjacent bars
            Dim dy As Double, dx As Double
            ' Spacing_Accuracy is the step that every computed spacing is floored to. It starts
            ' from a stored default and is then chosen by unit system. SI replaces it with another
            ' stored value and unit system 2 keeps the default. Any other system rescales the
            ' default by MaterialTable(1).Dx over MaterialTable(UnitSystem − 1).Dx, a ratio that
            ' would be 1 for unit system 2.
            Dim Spacing_Accuracy As Double = BinaryResources.GetDouble(85)

            If DesignCode.UnitSystem = eUnitSystem.SI Then
                Spacing_Accuracy = BinaryResources.GetDouble(9)
            ElseIf DesignCode.UnitSystem = 2 Then

            Else
                ' Example: with MaterialTable(1).Dx = 1 and MaterialTable(UnitSystem − 1).Dx = 4,
                ' a default step of 5 becomes 1.25.
                Spacing_Accuracy *= UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(DesignCode.UnitSystem - 1).Dx
            End If


            ' Calc_D_Slab receives the section's Dx and Dy ByRef, and dx and dy are read from the
            ' section only after it returns, so they carry whatever values it leaves there.
            Calc_D_Slab(Slab, SlabIndex, Slab.Sections(SlabIndex).Dx, Slab.Sections(SlabIndex).Dy, DesignCode)

            dx = Slab.Sections(SlabIndex).Dx
            dy = Slab.Sections(SlabIndex).Dy


            ' For none or All no case body runs, so Direction, SpacingX(0) and SpacingY(0) keep
            ' their previous values and nothing is added to Calc_Report or Output.
            Select Case Slab.MainDirection

                Case eDirection.none, eDirection.All

                Case eDirection.X
                    ' With main direction X, the main bars are designed with depth dy and
                    ' MomentY(1), and their spacing goes to SpacingY(0); the secondary spacing
                    ' then goes to SpacingX(0).
                    Calc_Report &= vbCrLf & "Main check in y axis"


                    Calc_Report &= vbCrLf
                    Output.Formulas.Add(TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2903)) & TextDecoder.Decode("", 59570))
                    Output.Formulas.Add("")
                    Output.Formulas.Add(TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2904)) & TextDecoder.Decode("", 59570))
                    Output.Formulas.Add(TextDecoder.Decode("", 62999))
                    ' Direction is stored on the section before the edge check, which takes it
                    ' from Slab.Sections(SlabIndex).Direction.
                    Slab.Sections(SlabIndex).Direction = eDirection.X

                    Dim As_min As Double
                    Dim Smin As Double
                    Dim Smax As Double

                    ' Smin and Maxspacing1 come back ByRef; As_min feeds both
                    ' Return_Smax_slab_Place and the edge reinforcement check below.
                    As_min = Slab_Return_As_min(Slab, SlabIndex, Smin, Maxspacing1, dy, Calc_Report, DesignCode, Output, _DesignCodeCalculationCoefficient, bar_dia)



                    Dim Smax1 As Double


                    ' The result held in Smax becomes the main spacing; Smax1 and Maxspacing2 are
                    ' ByRef outputs.
                    Smax = Return_Smax_slab_Place(Slab, SlabIndex, Slab.Sections(SlabIndex).BottomRebars(0), Slab.MomentY(1), As_min, Smax1, Calc_Report, DesignCode, _DesignCodeCalculationCoefficient, Output, Maxspacing2, nVer)
                    ' Flooring to a multiple of the step: Smax = 17.3 with a step of 2.5 gives
                    ' Int(6.92) = 6, so 15 is stored. Int rounds toward negative infinity, and a
                    ' zero Smax stores 0.
                    Slab.Sections(SlabIndex).SpacingY(0) = Int(Smax / Spacing_Accuracy) * Spacing_Accuracy
                    ' Spacing, used in Calc_Report and the report line, is the stored spacing
                    ' multiplied by Spacing_Accuracy once more; the section keeps the floored
                    ' value itself.
                    Dim Spacing As Double = Slab.Sections(SlabIndex).SpacingY(0) * Spacing_Accuracy

                    Calc_Report &= "Spacing = " & Slab.Sections(SlabIndex).BottomRebars2(0).Name & " @" & Spacing


                    Dim Line As String = TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2905)) & TextDecoder.Decode("", 61139)
                    Line &= " R" & Slab.Sections(SlabIndex).BottomRebars2(0).Name & " @" & Spacing & " cm"
                    Output.Formulas.Add(Line)

                    Calc_Report &= vbCrLf
                    Output.Formulas.Add(TextDecoder.Decode("", 63100))


                    'Check for Extra reinforcement at the edges of the slab according to the code

                    If _DesignCodeCalculationCoefficient.IsEC2 = True Then
                        ' The edge check receives the main-direction As_min and the Direction just
                        ' stored on the section; in this case a code that is neither EC2 nor ACI
                        ' skips it.
                        EC2_Calculate_Extra_Reinf_For_edges(Slab, Slab.Sections(SlabIndex).Direction, As_min, Calc_Report, DesignCode, _DesignCodeCalculationCoefficient, Output, nVer)
                    ElseIf _DesignCodeCalculationCoefficient.IsACI = True Then
                        EC2_Calculate_Extra_Reinf_For_edges(Slab, Slab.Sections(SlabIndex).Direction, As_min, Calc_Report, DesignCode, _DesignCodeCalculationCoefficient, Output, nVer)

                    End If


                    ' A blank line separates the main result and edge check from the secondary
                    ' reinforcement block.
                    Output.Add_SimpleText("")


                    '' Secondary reinforcement
                    Dim Smax2 As Double = Slab_MaxSecondaryReinforcementSpacing(Slab.Sections(SlabIndex), Slab.Sections(SlabIndex).SpacingY(0), DesignCode, Output, _DesignCodeCalculationCoefficient)

                    ' The secondary spacing is derived from the SpacingY(0) written above, so this
                    ' must follow the main flooring step. Slab_MaxSecondaryReinforcementSpacing
                    ' returns 0 for codes that are neither EC2 nor ACI, and 0 is then stored here.
                    Slab.Sections(SlabIndex).SpacingX(0) = Int(Smax2 / Spacing_Accuracy) * Spacing_Accuracy
                    Dim Spacing2 As Double = Slab.Sections(SlabIndex).SpacingX(0) * Spacing_Accuracy

                    Output.Formulas.Add("")
                    Output.Formulas.Add(TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2906)) & TextDecoder.Decode("", 59570))
                    Output.Formulas.Add("")
                    Output.Formulas.Add(TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2907)) & TextDecoder.Decode("", 59570))
                    Output.Formulas.Add(TextDecoder.Decode("", 58107))

                    Line = "Based on moment in local y we will provide"
                    Line &= " R" & Slab.Sections(SlabIndex).BottomRebars(0).Name & " @" & Spacing2 & " cm"
                    Output.Formulas.Add(Line)



                ' Mirror of the X case: main bars use dx and MomentX(1) and fill SpacingX(0), and
                ' the secondary spacing fills SpacingY(0).
                Case eDirection.Y

                    Calc_Report &= vbCrLf & "Main check in x axis"


                    Calc_Report &= vbCrLf

                    Slab.Sections(SlabIndex).Direction = eDirection.Y

                    Output.Formulas.Add(TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2906)) & TextDecoder.Decode("", 59570))
                    Output.Formulas.Add("")
                    Output.Formulas.Add(TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2904)) & TextDecoder.Decode("", 59570))
                    Output.Formulas.Add(TextDecoder.Decode("", 58107))

                    Dim As_min As Double
                    Dim Smin As Double
                    Dim Smax As Double

                    As_min = Slab_Return_As_min(Slab, SlabIndex, Smin, Maxspacing1, dx, Calc_Report, DesignCode, Output, _DesignCodeCalculationCoefficient, bar_dia)


                    Dim Smax1 As Double


                    Smax = Return_Smax_slab_Place(Slab, SlabIndex, Slab.Sections(SlabIndex).BottomRebars(0), Slab.MomentX(1), As_min, Smax1, Calc_Report, DesignCode, _DesignCodeCalculationCoefficient, Output, Maxspacing2, nVer)

                    ' Same flooring as in the X case: 12.9 with a step of 2.5 gives Int(5.16) = 5,
                    ' so 12.5.
                    Slab.Sections(SlabIndex).SpacingX(0) = Int(Smax / Spacing_Accuracy) * Spacing_Accuracy


                    Dim Spacing As Double = Slab.Sections(SlabIndex).SpacingX(0) * Spacing_Accuracy

                    Calc_Report &= "Spacing = " & Slab.Sections(SlabIndex).BottomRebars(0).Name & " @" & Spacing & vbCrLf

                    Dim Line As String = TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2905)) & TextDecoder.Decode("", 61139)
                    Line &= " R" & Slab.Sections(SlabIndex).BottomRebars(0).Name & " @" & Spacing & " cm"
                    Output.Formulas.Add(Line)

                    Calc_Report &= vbCrLf
                    Output.Formulas.Add(TextDecoder.Decode("", 63100))


                    'Check for Extra reinforcement at the edges of the slab according to the code

                    'Only EC2 code so far

                    If _DesignCodeCalculationCoefficient.IsEC2 = True Then
                        EC2_Calculate_Extra_Reinf_For_edges(Slab, Slab.Sections(SlabIndex).Direction, As_min, Calc_Report, DesignCode, _DesignCodeCalculationCoefficient, Output, nVer)
                    Else
                        ' Because this is a plain Else, the edge routine runs here for every code,
                        ' while the X case skips codes that are neither EC2 nor ACI.
                        EC2_Calculate_Extra_Reinf_For_edges(Slab, Slab.Sections(SlabIndex).Direction, As_min, Calc_Report, DesignCode, _DesignCodeCalculationCoefficient, Output, nVer)

                    End If
                    Output.Add_SimpleText("")

                    '' Secondary reinforcement
                    Dim Smax2 As Double = Slab_MaxSecondaryReinforcementSpacing(Slab.Sections(SlabIndex), Slab.Sections(SlabIndex).SpacingX(0), DesignCode, Output, _DesignCodeCalculationCoefficient)

                    ' The secondary spacing comes from the SpacingX(0) just stored, so it must be
                    ' computed after it, and it is floored to the same step.
                    Slab.Sections(SlabIndex).SpacingY(0) = Int(Smax2 / Spacing_Accuracy) * Spacing_Accuracy
                    Dim Spacing2 As Double = Slab.Sections(SlabIndex).SpacingY(0) * Spacing_Accuracy
                    Output.Formulas.Add("")
                    Output.Formulas.Add(TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2903)) & TextDecoder.Decode("", 59570))
                    Output.Formulas.Add("")
                    Output.Formulas.Add(TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2907)) & TextDecoder.Decode("", 59570))
                    Output.Formulas.Add(TextDecoder.Decode("", 58107))

                    Line = TextDecoder.Decode("", 59292) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2905)) & TextDecoder.Decode("", 61139)
                    Line &= " R" & Slab.Sections(SlabIndex).BottomRebars2(0).Name & " @" & Spacing2 & " cm"
                    Output.Formulas.Add(Line)

            End Select


        End Sub

    End Class

End Module
