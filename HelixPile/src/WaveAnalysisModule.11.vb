Option Compare Text

Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings

        Public Const ModeOne As Integer = 1
        Public Const ModeFive As Integer = 5
        Public Const SideCode2 As Integer = 2

        ''' <summary>
        ''' Calculate Overtop Overtoppage flow.
        ''' </summary>
        Public Function OvertopFlowRate(ByRef stageIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef rgi As WallAnalysis.WallSolver, ByRef ddd As Double, ByRef z1 As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef def As Integer, ByRef ok As Integer, ByRef Overtopautonomic As CountryLookup.ProjectModel) As Double
            ok = BinaryResources.GetInt(1)
            ' When EuroTopEquation is at or below the threshold from BinaryResources.GetInt(1),
            ' the method returns a resource-supplied value at once. In that case nothing is
            ' written to the report, and ok keeps the value it was just given.
            If EuroTopEquation <= BinaryResources.GetInt(1) Then Return BinaryResources.GetDouble(3)
            report.Add_SimpleText("*************************************************************************************")


            ' The stage picked by stageIndex supplies every surface lookup below. rdtop is the
            ' water level ddd minus the surface height at the solver's ForceAg position, and DVtop
            ' is ddd minus z1. Both feed the ratios used to pick an equation.
            Dim rgi1 = designSection.Stages(stageIndex)
            Dim s As Double = SurfaceCalculations.Y_SurfaceNoWalls(rgi.ForceAg, rgi1)
            Dim r As Double = rgi.RES.Top
            Dim rdtop As Double = ddd - s
            Dim DVtop As Double = ddd - z1
            report.Add_SimpleEqual("$", "Driving Head above surface top", Math.Round(rdtop, BinaryResources.GetInt(2)), designSection.ProjectInfo.pan & "m")
            report.Add_SimpleEqual("Hs", "Driving Head above surface top", Math.Round(rdtop, BinaryResources.GetInt(2)), designSection.ProjectInfo.pan & "m")

            GeometryHelpers.ToRadians(BETA)
            Dim bermheight As Double, Bt As Double, google As Double
            ' Return_BermHeightAndBaseWidth fills bermheight, google and Bt by reference, in that
            ' argument order. google is later used as the horizontal position where DVbottom is
            ' measured, so swapping these outputs would change the equation choice.
            Return_BermHeightAndBaseWidth(rgi1, def, bermheight, google, Bt, designSection.ProjectInfo, stageIndex, rgi.RES.x)
            report.Add_SimpleEqual("Br", "Berm Height", Math.Round(bermheight, BinaryResources.GetInt(2)), designSection.ProjectInfo.pan & "m")
            report.Add_SimpleEqual("Bt", "Berm Height", Math.Round(Bt, BinaryResources.GetInt(2)), designSection.ProjectInfo.pan & "m")


            report.Add_SimpleEqual("Bb", "Berm Height", Math.Round(Bt, BinaryResources.GetInt(2)), designSection.ProjectInfo.pan & "m")


            ' z is a resource factor times (Bt + bermheight), which the report labels 0.2(Bt +
            ' Br). It is only reported and plays no part in choosing or evaluating the equation.
            Dim z As Double = BinaryResources.GetDouble(17) * (Bt + bermheight)
            report.Add_FractionTwoByOne("R", "Bt + Br", "5", "R  ≤  0.2(Bt + Br)", "", "0.2(Bt + Br)", "", "", "", "", "", Math.Round(z, BinaryResources.GetInt(2)), designSection.ProjectInfo.pan & "minimum")

            ' DVbottom is the water level minus the surface height at the google position. It is a
            ' divisor in AW1, so a zero value gives an infinite or NaN ratio under Double
            ' arithmetic rather than an exception.
            Dim DVbottom As Double = ddd - SurfaceCalculations.Y_SurfaceNoWalls(google, rgi1)
            ' ReturnWaveLength also writes its own lines to the report. The steepness is Hmo / L:
            ' for example, Hmo 2.0 and L 50.0 give 0.04, and that value is passed to the last four
            ' equation routines.
            Dim L As Double = ReturnWaveLength(WaveLengthMethod, designSection.ProjectInfo, report)

            Dim SlopeOfDikecrist As Double = Hmo / L
            report.Add_SimpleEqual("Hmo ", " Average significant wave height", Math.Round(Hmo, BinaryResources.GetInt(2)), designSection.ProjectInfo.pan)
            report.Add_FractionSimple("Sop ", "Average Wave Steepness", "", "Hmo", "L", "", "", "", "", "", "", Math.Round(SlopeOfDikecrist, BinaryResources.GetInt(2)), "Fixed value at")
            ' summedoption starts as the configured EuroTopEquation code. Unless the automatic
            ' branch below runs, that code goes straight to the dispatch at the end.
            Dim summedoption As Integer = EuroTopEquation
            Dim drier_side_distance As Double

            ' drier_side_distance is the solver's RES.Top minus the water level; for example, 6.5
            ' - 4.0 gives 2.5. It is the second argument to every equation routine and the
            ' numerator of A5.
            drier_side_distance = rgi.RES.Top - ddd
            report.Add_TwoParameterSubtract("lb", "Distance between water level", "surface bottom", "=", "surface lower end", "Hs", Math.Round(drier_side_distance, BinaryResources.GetInt(2)), designSection.ProjectInfo.pan)

            ' openBerm begins from the low byte of a resource integer. The AlphaMode cases below
            ' may overwrite it, and it decides which sub-branch of the automatic selection runs.
            Dim openBerm As Boolean = (BinaryResources.GetInt(0) And &HFF) <> 0
            Dim myangle As Double


            ' In mode 0 the slope angle comes back through myangle by reference. The flag passed
            ' to SingleStageSurfaceAlpha depends on whether def is at or below the GetInt(1)
            ' threshold.
            Select Case AlphaMode
                Case 0
                    Dim betb As Boolean
                    If def <= BinaryResources.GetInt(1) Then
                        betb = SoilSpringSetup.SingleStageSurfaceAlpha(myangle, rgi1, BinaryResources.GetInt(0) <> 0)
                    Else
                        betb = SoilSpringSetup.SingleStageSurfaceAlpha(myangle, rgi1, BinaryResources.GetInt(1) <> 0)
                    End If


                    ' When an angle is found, a rounded angle equal to a resource value is treated
                    ' as vertical. Otherwise the magnitude of its tangent is checked against a
                    ' resource limit. Beyond that limit the method returns a resource fallback
                    ' immediately, with ok still holding its initial value.
                    If betb Then

                        report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "alpha", Math.Round(GeometryHelpers.DEG(myangle), BinaryResources.GetInt(3)), "deg")
                        If Math.Round(myangle, BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) Then
                            openBerm = (BinaryResources.GetInt(1) And &HFF) <> 0
                            report.Add_SimpleText("Vertical")
                        Else
                            report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "alpha", Math.Round(GeometryHelpers.DEG(myangle), BinaryResources.GetInt(3)), "deg <90")
                            If Math.Abs(Math.Tan(myangle)) <= BinaryResources.GetDouble(16) Then
                                report.Add_SimpleText("B1 ≤ 3.75")
                                openBerm = (BinaryResources.GetInt(0) And &HFF) <> 0
                            Else
                                report.Add_SimpleText("Error value is>3.75 is missing, then default value=100m")
                                Return BinaryResources.GetDouble(192)
                            End If
                        End If
                    Else
                        ' When no angle is found, the report records this and openBerm is reset
                        ' from GetInt(0), as in the steep-limit pass case.
                        report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "alpha", Math.Round(GeometryHelpers.DEG(myangle), BinaryResources.GetInt(3)), "deg >90")
                        report.Add_SimpleText(" Lower surface protection is not adequate")
                        openBerm = (BinaryResources.GetInt(0) And &HFF) <> 0
                    End If
                ' In the other handled mode, openBerm comes from GetInt(1) without any angle
                ' lookup. For any other AlphaMode, openBerm keeps the value set before the Select.
                Case BinaryResources.GetInt(3)
                    openBerm = (BinaryResources.GetInt(1) And &HFF) <> 0
                    report.Add_SimpleText(TextDecoder.Decode("", 59708))
            End Select

            ' Automatic selection runs only when EuroTopEquation equals GetInt(0). It first sets
            ' the code to GetInt(3), the first dispatch case. A5 is the crest height over Hmo; for
            ' example, 2.5 / 2.0 gives 1.25, and that value later chooses between the small and
            ' standard variants.
            If EuroTopEquation = BinaryResources.GetInt(0) Then
                summedoption = BinaryResources.GetInt(3)
                report.Add_SimpleText("Barcelon Formula")
                Dim A5 = drier_side_distance / Hmo
                report.Add_FractionSimple("lb", "*", "Hs", "*", "", "tanalpha", Math.Round(A5, BinaryResources.GetInt(2)), "Fixed value at")

                ' When openBerm is False, summedoption stays at GetInt(3), so the first equation
                ' routine is used.
                If openBerm Then
                    report.Add_SimpleText("=====berm< Wb=====")

                    ' AW1 = DVtop / DVbottom; for example, 1.5 / 6.0 gives 0.25. Comparing it with
                    ' a resource threshold selects between the two sub-trees.
                    Dim AW1 = DVtop / DVbottom
                    report.Add_FractionSimple("Br", "*", "Hs", "*", "", "L", Math.Round(AW1, BinaryResources.GetInt(2)), "Fixed value at")
                    If AW1 > BinaryResources.GetDouble(111) Then

                        report.Add_SimpleText("===============")

                        ' A10 uses the WaveLength field, not the local L, and a resource exponent
                        ' on DVbottom. Below its threshold, A5 decides between codes CodeFifteen
                        ' and 16; otherwise code 2 applies.
                        Dim A10 = DVbottom ^ BinaryResources.GetDouble(PowerExponent) / (Hmo * WaveLength)
                        report.Add_FractionOneByTwo("1", "Sop * Hmo * L", "2", "deg)", "", "L", "", "", "", "", "", Math.Round(A10, BinaryResources.GetInt(2)), "if value is <=")
                        If A10 < BinaryResources.GetDouble(618) Then
                            If A5 < BinaryResources.GetDouble(897) Then
                                summedoption = BinaryResources.GetInt(CodeFifteen)
                                report.Add_SimpleText("SMALL OVER=====================================================")
                            Else
                                summedoption = BinaryResources.GetInt(16)
                                report.Add_SimpleText("TANGENT SMALL ================================================================")
                            End If
                        Else
                            summedoption = BinaryResources.GetInt(2)
                            report.Add_SimpleText("TANGENT ================================================================")
                        End If
                    Else
                        report.Add_SimpleText("=====berm============")

                        ' A01 = DVbottom * DVtop / (Hmo * WaveLength). Below its threshold code 2
                        ' applies; otherwise A5 again chooses between codes 17 and 18.
                        Dim A01 = (DVbottom * DVtop) / (Hmo * WaveLength)
                        report.Add_FractionTwoByTwo("Br * Hs", "", "Sop * Hmo * L", "", "", "", "", "", "", "", "", "", "", "", Math.Round(A01, BinaryResources.GetInt(2)), "if value is <=")
                        If A01 < BinaryResources.GetDouble(58) Then
                            summedoption = BinaryResources.GetInt(2)
                            report.Add_SimpleText("RED BARCELON")
                        Else
                            If A5 < BinaryResources.GetDouble(897) Then
                                summedoption = BinaryResources.GetInt(17)
                                report.Add_SimpleText("SMALL OVER=====================================================")
                            Else
                                summedoption = BinaryResources.GetInt(18)
                                report.Add_SimpleText("SMALL=====================================================")
                            End If
                        End If
                    End If
                End If
            End If


            ' ok receives the final code so the caller knows which equation produced the result.
            ' Its descriptive text is added only when OverTopMethodString returns a non-empty
            ' string.
            ok = summedoption
            Dim eurotopie As String = OverTopMethodString(summedoption)
            If eurotopie <> "" Then report.Add_SimpleText(eurotopie)
            ' Subtracting GetInt(3) maps the code onto cases 0 to 5. The first two routines take
            ' only Hmo and the freeboard. The next two add DVbottom and the steepness, and the
            ' last two also take DVtop.
            Select Case summedoption - BinaryResources.GetInt(3)
                Case 0
                    Return q_EQ_6_49(Hmo, drier_side_distance, designSection.ProjectInfo, report)
                Case 1
                    Return q_EQ_6_50(Hmo, drier_side_distance, designSection.ProjectInfo, report)

                Case 2
                    Return q_EQ_6_51(Hmo, drier_side_distance, DVbottom, SlopeOfDikecrist, designSection.ProjectInfo, report)
                Case 3

                    Return q_EQ_6_52(Hmo, drier_side_distance, DVbottom, SlopeOfDikecrist, designSection.ProjectInfo, report)
                Case 4
                    Return q_EQ_6_53(Hmo, drier_side_distance, SlopeOfDikecrist, DVtop, DVbottom, designSection.ProjectInfo, report)
                Case 5
                    Return q_EQ_6_54(Hmo, drier_side_distance, SlopeOfDikecrist, DVtop, DVbottom, designSection.ProjectInfo, report)

            End Select
        End Function
    End Class
End Module
