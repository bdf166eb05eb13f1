Option Compare Text

Partial Friend Module WaveAnalysisModule


    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' Return Overtopping Flow Rate Q [l/s/m] for Dike config with Berm
        ''' </summary>
        Public Function OvertopFlowRate(ByRef i As Integer, ByRef stage As SummaryTableBuilder.DesignSection, ByRef fx As FootingModule.Footing, ByRef BermHeightWithOvertopping As Double, ByRef BermHeight As Double, ByRef f As FormulaFormatting.FractionBuilder,
                                        ByRef Exported_Intersection_Method As Integer, ByRef selection As Integer, ByRef DikeSectors As List(Of SlabReinforcement.SlabPoint)) As Double
            ' ReturnVal is the value handed back at the end: either the stored constant from the
            ' short branch or the rate chosen by the equation switch below. Only the slope check
            ' in AlphaMode 0 leaves earlier, at 94.
            Dim ReturnVal As Double
            ' selection is ByRef and is reset on entry, so the caller gets a defined value even
            ' when the equation branch is skipped or the method returns early. It is overwritten
            ' with the chosen equation code at 167.
            selection = BinaryResources.GetInt(1)

            ' When EuroTopEquation is at or below this stored threshold, nothing is written to the
            ' report and the stored constant is returned as the rate.
            If Me.EuroTopEquation <= BinaryResources.GetInt(1) Then
                ReturnVal = BinaryResources.GetDouble(3)
            Else
                f.Add_SimpleText("")

                Dim _Water As StageListHelpers.StageSettings = stage.Stages(i)
                Dim WaterHeight As Double = BermHeight
                ' FinalSectionX comes from one end of DikeSectors, or from an element counted back
                ' from the end when Exported_Intersection_Method exceeds the threshold.
                ' DikeSectors must hold enough points for either index, or the List indexer
                ' throws.
                Dim FinalSectionX As Double = DikeSectors(BinaryResources.GetInt(1)).X
                If Exported_Intersection_Method > BinaryResources.GetInt(1) Then FinalSectionX = DikeSectors(DikeSectors.Count - BinaryResources.GetInt(0)).X

                ' Both depths are measured downward from BermHeightWithOvertopping.
                ' DepthFromBermBigerThanZ0 feeds the berm-length ratio, the ψ0 product and the
                ' last two rate equations.
                Dim DepthFromBerm As Double = (BermHeightWithOvertopping - WaterHeight)
                Dim DepthFromBermBigerThanZ0 As Double = (BermHeightWithOvertopping - BermHeight)
                f.Add_SimpleEqual("Dm",
                                  " = ",
                                  CStr(Math.Round(DepthFromBerm, BinaryResources.GetInt(2))),
                                  stage.ProjectInfo.pan & " m")

                f.Add_SimpleEqual("Dm",
                                  "",
                                  CStr(Math.Round(DepthFromBerm, BinaryResources.GetInt(2))),
                                  stage.ProjectInfo.pan & " m")

                GeometryHelpers.ToRadians(BETA)

                Dim Height_of_Berm As Double
                Dim BaseWidth_Berm As Double
                Dim Max_Coord_Berm As Double
                ' Return_BermHeightAndBaseWidth fills Height_of_Berm, BaseWidth_Berm and
                ' Max_Coord_Berm through ByRef, so it must run before any of them is reported or
                ' used.
                Return_BermHeightAndBaseWidth(_Water, Exported_Intersection_Method, Height_of_Berm, BaseWidth_Berm, Max_Coord_Berm, stage.ProjectInfo, i, FinalSectionX)

                f.Add_SimpleEqual("",
                                  "hb**",
                                  CStr(Math.Round(Height_of_Berm, BinaryResources.GetInt(2))),
                                  stage.ProjectInfo.pan & " m (It has been calculated from Outputs of this section)")

                f.Add_SimpleEqual("",
                                  "B",
                                  CStr(Math.Round(Max_Coord_Berm, BinaryResources.GetInt(2))),
                                  stage.ProjectInfo.pan & " m ")

                f.Add_SimpleEqual("",
                                  "Max(B)",
                                  CStr(Math.Round(Max_Coord_Berm, BinaryResources.GetInt(2))),
                                  stage.ProjectInfo.pan & " m ")

                ' Bb is a stored factor times the sum of the berm's maximum coordinate and its
                ' height; it is only written to the report.
                Dim Bb As Double = (BinaryResources.GetDouble(17) * (Max_Coord_Berm + Height_of_Berm))
                f.Add_FractionTwoByOne("", "Bb", "", "hb**", "", "", "B", "", "", "", "", CStr(Math.Round(Bb, BinaryResources.GetInt(2))), stage.ProjectInfo.pan & " m")

                ' Delta_X_Berm is the overtopping level minus the surface elevation that
                ' SurfaceCalculations gives for this stage at the berm base width. It feeds ψ, ψ0,
                ' Lm/Lw and four of the six rate equations.
                Dim Delta_X_Berm As Double = BermHeightWithOvertopping - SurfaceCalculations.Y_SurfaceGeneral(i, BaseWidth_Berm, stage)

                ' ReturnWaveLength also writes its own steps to f. s_om is the wave steepness Hmo
                ' / LW, so an LW of zero makes it infinite.
                Dim LW As Double = ReturnWaveLength(WaveLengthMethod, stage.ProjectInfo, f)
                Dim s_om As Double = Hmo / LW

                f.Add_SimpleEqual("Hs", "", CStr(Math.Round(Hmo, BinaryResources.GetInt(2))), stage.ProjectInfo.pan)
                f.Add_FractionSimple("S", "", "", "Hs", "", "", "", "", "", "", "", CStr(Math.Round(s_om, BinaryResources.GetInt(2))), " ")

                ' Evaluate_Q starts as the configured EuroTopEquation and is replaced only inside
                ' the berm classification that begins at 115.
                Dim Evaluate_Q As Integer = EuroTopEquation

                ' Delta_zr is the freeboard: the footing's side-wall top minus the overtopping
                ' level. It is negative when the wall top lies below that level.
                Dim Delta_zr As Double = fx.GetSideWallElevationTOP() - BermHeightWithOvertopping
                f.Add_TwoParameterSubtract("Δzr", "zT - (hb-zs)", " - ", "", " - ", " = ", CStr(Math.Round(Delta_zr, BinaryResources.GetInt(2))), stage.ProjectInfo.pan)
                Dim Free_OvertoppingCase As Boolean = CBool(BinaryResources.GetInt(0))
                Dim Alpha2 As Double
                ' AlphaMode decides how Free_OvertoppingCase is set: mode 0 derives it from the
                ' surface slope, the other listed mode sets it directly, and any other value keeps
                ' the initial flag from 76.
                Select Case Me.AlphaMode
                    Case 0

                        ' SingleStageSurfaceAlpha fills Alpha2 in radians, since DEG converts it
                        ' for display, and reports success. Its third argument is chosen by
                        ' comparing Exported_Intersection_Method with the same threshold used at
                        ' 25.
                        If SoilSpringSetup.SingleStageSurfaceAlpha(Alpha2, _Water, If(Exported_Intersection_Method <= BinaryResources.GetInt(1), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)) = True Then
                            f.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, " = ", CStr(Math.Round(GeometryHelpers.DEG(Alpha2), BinaryResources.GetInt(3))), "")
                            ' The angle is rounded before the exact comparison, so values that
                            ' differ only past the rounding digits still match the stored angle.
                            If Math.Round(Alpha2, BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) Then
                                Free_OvertoppingCase = CBool(BinaryResources.GetInt(1))
                                f.Add_SimpleText("The structure is safe about Overtopping")
                            Else
                                f.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, " = ", CStr(Math.Round(GeometryHelpers.DEG(Alpha2), BinaryResources.GetInt(3))), " < 90 (for Dike)")
                                ' For angles that do not match, a slope tangent at or below the
                                ' stored limit sets the flag. A steeper slope ends the method at
                                ' 94 with a stored value, and selection keeps the value set at 15.
                                If Math.Abs(Math.Tan(Alpha2)) <= BinaryResources.GetDouble(16) Then
                                    f.Add_SimpleText("slope is too small so overtopping can't occurred")
                                    Free_OvertoppingCase = CBool(BinaryResources.GetInt(0))

                                Else
                                    f.Add_SimpleText("slope is large enough for overtopping free flow or submerged")
                                    Return BinaryResources.GetDouble(192)
                                End If

                            End If

                        Else
                            ' On failure Alpha2 is printed with whatever value
                            ' SingleStageSurfaceAlpha left in it.
                            f.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, " = ", CStr(Math.Round(GeometryHelpers.DEG(Alpha2), BinaryResources.GetInt(3))),
                                              " ( for Dike ) where is no overtopping for this stop or soil cover inhibits overtopping")

                            f.Add_SimpleText("Find Q conditions for Dike:")
                            Free_OvertoppingCase = CBool(BinaryResources.GetInt(0))

                        End If


                    Case BinaryResources.GetInt(3)
                        Free_OvertoppingCase = CBool(BinaryResources.GetInt(1))
                        f.Add_SimpleText("Find Q conditions :")

                End Select

                ' Berm classification runs only for this one EuroTopEquation value. Evaluate_Q
                ' first takes a default code, then a free-overtopping case refines it.
                If Me.EuroTopEquation = BinaryResources.GetInt(0) Then

                    Evaluate_Q = BinaryResources.GetInt(3)

                    f.Add_SimpleText("Berm Selected")

                    ' Relative freeboard: for example, Delta_zr = 1.5 m and Hmo = 0.75 m give
                    ' Rc_Rm_om = 2.0. This value decides between the submerged and the cover/free
                    ' codes below.
                    Dim Rc_Rm_om As Double = Delta_zr / Hmo
                    f.Add_FractionSimple("", "", "Δzr", "zT - (hb-zs)", "Hs", "", CStr(Math.Round(Rc_Rm_om, BinaryResources.GetInt(2))), " ")

                    ' When the flag is False, Evaluate_Q keeps the default from 117.
                    If Free_OvertoppingCase = True Then
                        f.Add_SimpleText("Free Overtopping Case")
                        ' The ratio of depth to Delta_X_Berm separates long berms from small ones.
                        ' For example, 0.6 m / 2.0 m = 0.3 is compared with the stored threshold
                        ' at 128.
                        Dim Lm_over_LW As Double = DepthFromBermBigerThanZ0 / Delta_X_Berm
                        f.Add_FractionSimple("", "Lm/Lw", "Dm", "", "Hs", "", CStr(Math.Round(Lm_over_LW, BinaryResources.GetInt(2))), " ")
                        If Lm_over_LW > BinaryResources.GetDouble(111) Then 'Long Berm 
                            f.Add_SimpleText("Long Berm")
                            ' The long-berm ψ divides Delta_X_Berm raised to the configured
                            ' exponent by Hmo times the class's WaveLength member, not the LW
                            ' computed at 66.
                            Dim psi As Double = (Delta_X_Berm ^ BinaryResources.GetDouble(PowerExponent)) / (Hmo * WaveLength)
                            f.Add_FractionOneByTwo("ψ=", "", "", "", "", "Hs", "", "", "", "", "", CStr(Math.Round(psi, BinaryResources.GetInt(2))), " ")
                            If psi < BinaryResources.GetDouble(618) Then
                                If Rc_Rm_om < BinaryResources.GetDouble(897) Then
                                    Evaluate_Q = BinaryResources.GetInt(CodeFifteen)
                                    f.Add_SimpleText("Submerge Bank Condition")
                                Else
                                    Evaluate_Q = BinaryResources.GetInt(16)
                                    f.Add_SimpleText("Require Soil Cover")
                                End If

                            Else
                                Evaluate_Q = BinaryResources.GetInt(2)
                                f.Add_SimpleText("Free Overtoping Conditions")
                            End If
                        Else 'Small Berm
                            f.Add_SimpleText("Small Berm")
                            ' The small-berm ψ0 is the product of Delta_X_Berm and depth over
                            ' Hmo·WaveLength. Below its threshold the berm is treated as free
                            ' overtopping; otherwise relative freeboard picks one of two codes.
                            Dim Psi0 As Double = (Delta_X_Berm * DepthFromBermBigerThanZ0) / (Hmo * WaveLength)
                            f.Add_FractionTwoByTwo("ψ=", "", "", "", "", "Dm", "", "", "Hs", "", "", "", "", "", CStr(Math.Round(Psi0, BinaryResources.GetInt(2))), " ")
                            If Psi0 < BinaryResources.GetDouble(58) Then
                                Evaluate_Q = BinaryResources.GetInt(2)
                                f.Add_SimpleText("Free Overtopping Condition for small berm")
                            Else
                                If Rc_Rm_om < BinaryResources.GetDouble(897) Then
                                    Evaluate_Q = BinaryResources.GetInt(17)
                                    f.Add_SimpleText("submerged condition")
                                Else
                                    Evaluate_Q = BinaryResources.GetInt(18)
                                    f.Add_SimpleText("free overtopping of small berm")
                                End If

                            End If
                        End If
                    End If

                End If

                selection = Evaluate_Q

                ' An empty label from OverTopMethodString adds nothing to the report.
                Dim OvertopEquaStr As String = OverTopMethodString(Evaluate_Q)
                If OvertopEquaStr <> "" Then f.Add_SimpleText(OvertopEquaStr)
                Dim OvertopRate As Double
                ' Subtracting the stored offset maps the codes onto cases 0 to 5. The first two
                ' equations use only Hmo and Delta_zr, the next two add Delta_X_Berm and s_om, and
                ' the last two add the berm depth. Any code outside these cases leaves OvertopRate
                ' at its Double default of 0.
                Select Case Evaluate_Q - BinaryResources.GetInt(3)
                    Case 0
                        OvertopRate = q_EQ_6_49(Hmo, Delta_zr, stage.ProjectInfo, f)
                    Case 1
                        OvertopRate = q_EQ_6_50(Hmo, Delta_zr, stage.ProjectInfo, f)
                    Case 2
                        OvertopRate = q_EQ_6_51(Hmo, Delta_zr, Delta_X_Berm, s_om, stage.ProjectInfo, f)
                    Case 3
                        OvertopRate = q_EQ_6_52(Hmo, Delta_zr, Delta_X_Berm, s_om, stage.ProjectInfo, f)
                    Case 4
                        OvertopRate = q_EQ_6_53(Hmo, Delta_zr, s_om, DepthFromBermBigerThanZ0, Delta_X_Berm, stage.ProjectInfo, f)
                    Case 5
                        OvertopRate = q_EQ_6_54(Hmo, Delta_zr, s_om, DepthFromBermBigerThanZ0, Delta_X_Berm, stage.ProjectInfo, f)
                End Select
                ReturnVal = OvertopRate

            End If

            Return ReturnVal
        End Function

    End Class

End Module
