Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' Writes the zone and ratio derivation to MyReport and returns a dragdown code. Two ratios
        ''' pick the code, d_L/d₁ and d₀/d₁, plus L/λ in one branch. MyReport is written without a
        ''' Nothing check, so it must be supplied.
        ''' </summary>
        Public Function PROVERBS_METHOD(ByRef ArrayIndex As Integer, ByRef SoildID As SummaryTableBuilder.DesignSection, ByRef MyWall_Index As Integer, ByRef Y_MudLine As Double, ByRef FLEX As Double, ByRef MyReport As FormulaFormatting.FractionBuilder, ByRef ProvMaxAmplitude_Bottom As Integer, ByRef R As CountryLookup.ProjectModel) As Integer

            ' Both MyWall_Index and ArrayIndex must be valid indexes, because the stage is read
            ' straight from the wall's stage list.
            Dim Stage As StageListHelpers.StageSettings = SoildID.Walls(MyWall_Index).Stages(ArrayIndex)
            Dim WallBottom_SoilTypeLayerIndex As Double = Stage.WallBottomActive


            ' Walls without UseRT_Wall use FLEX in place of the stage's WallBottomActive value.
            If SoildID.Walls(MyWall_Index).MyWall.UseRT_Wall = False Then

                WallBottom_SoilTypeLayerIndex = FLEX

            End If
            Dim WallTop_SoilLayerActive = Stage.WallTopActive

            GeometryHelpers.ToRadians(BETA)

            With MyReport
                .Add_SimpleText("Assumed Net Inertia of Each Zone")
            End With


            ' LTE takes the class-level Hsi. It is reported as d₀ and is the numerator of the
            ' second ratio.
            Dim LTE As Double = Hsi

            Dim BermWidth As Double
            Dim Berm_Thck As Double
            Dim D_Surface As Double
            ' Return_BermHeightAndBaseWidth fills Berm_Thck, BermWidth and D_Surface through ByRef
            ' and returns the berm length. It must run before Depth_Lev1 and L_Eff, which read
            ' those outputs.
            Dim BermLength As Double = Return_BermHeightAndBaseWidth(Stage, ProvMaxAmplitude_Bottom, Berm_Thck, BermWidth, D_Surface, SoildID.ProjectInfo)


            ' Depth_Lev1 divides both ratios. A zero gives an infinite or NaN ratio, because
            ' Double division does not throw.
            Dim Depth_Lev1 As Double = Y_MudLine - SurfaceCalculations.Y_SurfaceGeneral(ArrayIndex, BermWidth, SoildID, R)

            ' L_Eff is a resource factor times (D_Surface + Berm_Thck). It is read only in the
            ' irregular-wave L/λ test.
            Dim L_Eff As Double = BinaryResources.GetDouble(17) * (D_Surface + Berm_Thck)

            Dim P1_Div_P2_Vertex As Double
            Dim D0_Div_P2_Vertex As Double

            With MyReport
                .Add_SimpleEqual("d", "₁", Math.Round(Depth_Lev1, BinaryResources.GetInt(2)), SoildID.ProjectInfo.pan)
                .Add_SimpleEqual("d", "L", Math.Round(BermLength, BinaryResources.GetInt(2)), SoildID.ProjectInfo.pan)
                .Add_SimpleEqual("d", "₀", Math.Round(LTE, BinaryResources.GetInt(2)), SoildID.ProjectInfo.pan)
                .Add_SimpleEqual("L", "₀", Math.Round(D_Surface, BinaryResources.GetInt(2)), SoildID.ProjectInfo.pan)
                .Add_SimpleEqual("L", "₀", Math.Round(D_Surface, BinaryResources.GetInt(2)), SoildID.ProjectInfo.pan)
                .Add_FractionTwoByOne("L", "₁", "L", "₀", "", "2", "₀", "", "L+2L₀", "", "", Math.Round(L_Eff, BinaryResources.GetInt(2)), SoildID.ProjectInfo.pan)

                P1_Div_P2_Vertex = BermLength / Depth_Lev1
                D0_Div_P2_Vertex = LTE / Depth_Lev1

                .Add_FractionSimple("d", "L", "", "d", "L", "", "", "d", "₁", "", "", Math.Round(P1_Div_P2_Vertex, BinaryResources.GetInt(2)), "")
                .Add_FractionSimple("d", "d₀", "", "d", "₀", "", "", "d", "₁", "", "", Math.Round(D0_Div_P2_Vertex, BinaryResources.GetInt(2)), "")
            End With


            ' The four return codes come from resources. BeginBerm and Penetration read the same
            ' index, so they return the same value.
            Dim FoundDepth_At_BeginBerm As Integer = BinaryResources.GetInt(18)
            Dim FoundDepth_At_MudLine As Integer = BinaryResources.GetInt(19)
            Dim FoundDepth_At_Dragdown As Integer = BinaryResources.GetInt(25)
            Dim FoundDepth_At_Penetration As Integer = BinaryResources.GetInt(18)


            ' When the first ratio is at or below this threshold, the zones do not coalesce and
            ' d₀/d₁ alone chooses between the begin-berm and mudline codes.
            If P1_Div_P2_Vertex <= BinaryResources.GetDouble(5) Then

                If D0_Div_P2_Vertex < BinaryResources.GetDouble(103) Then

                    MyReport.Add_SimpleText("Zones Do not coalesce. No Localized Dragdown")

                    Return FoundDepth_At_BeginBerm
                Else
                    MyReport.Add_SimpleText("Zones Do not coalesce. Localized Dragdown")
                    Return FoundDepth_At_MudLine
                End If
            Else

                With MyReport
                    .Add_SimpleText("Zones coalesce. Proceeding to Penetration, if Applicable")
                End With

                ' A first ratio at or above this bound returns -1 before any wave length is
                ' computed. The pressure routine shows a warning for a negative result.
                If P1_Div_P2_Vertex >= BinaryResources.GetDouble(247) Then
                    MyReport.Add_SimpleText("Zones do not urbanize (insufficient backfill). Dragdown at assumed mudline.")
                    Return -1
                End If
                ' ReturnWaveLength may write to MyReport. It runs for both wave branches, although
                ' only the irregular middle band reads Lambda_Tau.
                Dim Lambda_Tau As Double = ReturnWaveLength(WaveLengthMethod, SoildID.ProjectInfo, MyReport)

                ' Resource 111 serves twice: here it splits regular from irregular waves, and
                ' below it is the upper edge of the middle d₀/d₁ band.
                If P1_Div_P2_Vertex < BinaryResources.GetDouble(111) Then
                    'REGULAR Waves

                    MyReport.Add_SimpleText("Zones Urbanize. Regular Wave Determination")
                    ' The three d₀/d₁ bands have inclusive lower edges, and together they cover
                    ' every non-NaN value. The low band returns begin-berm, the middle band
                    ' returns mudline, and the top band returns -1.
                    If D0_Div_P2_Vertex < BinaryResources.GetDouble(82) Then
                        MyReport.Add_SimpleText("Ratio d₀/d₁ < 0.82. Set Dragdown to Begin Berm")
                        Return FoundDepth_At_BeginBerm
                    ElseIf D0_Div_P2_Vertex >= BinaryResources.GetDouble(82) And D0_Div_P2_Vertex < BinaryResources.GetDouble(111) Then
                        MyReport.Add_SimpleText("0.82 <= d₀/d₁ < 1.11. Set Dragdown to Mudline")
                        Return FoundDepth_At_MudLine
                    Else
                        MyReport.Add_SimpleText("d₀/d₁ >= 1.11. Invalid Equation.")
                        Return -1
                    End If
                Else
                    'IRREGULAR  Waves

                    MyReport.Add_SimpleText("Zones Urbanize. Irregular Wave Determination")
                    ' These are the same three d₀/d₁ bands as the regular case. Here the low band
                    ' returns the penetration code, the middle band defers to L/λ, and the top
                    ' band returns the dragdown code.
                    If D0_Div_P2_Vertex < BinaryResources.GetDouble(82) Then
                        MyReport.Add_SimpleText("d₀/d₁ < 0.82. Set Dragdown to Top of Wall.")
                        Return FoundDepth_At_Penetration

                    ElseIf D0_Div_P2_Vertex >= BinaryResources.GetDouble(82) And D0_Div_P2_Vertex < BinaryResources.GetDouble(111) Then


                        ' A zero Lambda_Tau with a positive L_Eff gives +Infinity, which lands in
                        ' the top L/λ band.
                        Dim L_div_LAMBDA As Double = L_Eff / Lambda_Tau

                        MyReport.Add_FractionSimple("L", "λ", "", "L", "₁", "", "", "λ", "₂", "", "", Math.Round(L_div_LAMBDA, BinaryResources.GetInt(2)), "₃")


                        ' The L/λ bands are at or below the first bound, then up to and including
                        ' the second, then above it. Every non-NaN value matches one of them.
                        If L_div_LAMBDA <= BinaryResources.GetDouble(469) Then

                            MyReport.Add_SimpleText("L/δ<4.69. Set Dragdown to Top of Wall.")
                            Return FoundDepth_At_Penetration
                        ElseIf L_div_LAMBDA > BinaryResources.GetDouble(469) And L_div_LAMBDA <= BinaryResources.GetDouble(22) Then
                            MyReport.Add_SimpleText("4.6≤L/δ≤22. Set bottom of Wall.")
                            Return FoundDepth_At_MudLine
                        ElseIf L_div_LAMBDA > BinaryResources.GetDouble(22) Then

                            MyReport.Add_SimpleText("L/δ>22. Set Dragdown to the most conservative.")
                            Return FoundDepth_At_Dragdown
                        End If

                    ElseIf D0_Div_P2_Vertex >= BinaryResources.GetDouble(111) Then

                        MyReport.Add_SimpleText("d₀/d₁ > 1.11. Set Dragdown to most conservative.")
                        Return FoundDepth_At_Dragdown
                    End If
                End If
            End If
            ' Every branch above returns for any non-NaN ratio. This line is reached only when a
            ' NaN ratio fails every comparison.
            Return 0
        End Function

    End Class
End Module
