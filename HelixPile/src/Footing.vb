Partial Module FootingModule

#Region "Class Footing"
    Partial Public Class Footing

#Region "Extra Varibles"


        ''' <summary>
        ''' Bottom elevation of the footing. DrawFullAreaLoads places area-load arrows either here
        ''' or on the top face at BaseElevation + Thickness.
        ''' </summary>
        Public BaseElevation As Double
        Public CenterY As Double
        Public Const ShapeCircular As Integer = 1
#End Region

#Region "Class Footing"
#Region "Basic Varibles"
        Public Width As Double

        Public Length2 As Double

        Public Depth As Double

        ''' <summary>
        ''' DrawFullAreaLoads uses this value twice: as the offset from BaseElevation to the top
        ''' face, and as a factor in the arrow length scale LineMult.
        ''' </summary>
        Public Thickness As Double 'height

        Public Radius As Double
        Public Eccentricity As Double, Eccentricity2 As Double, Depth2 As Double
        ''' <summary>
        ''' plotting foundation
        ''' </summary>
        Public IsActive() As Boolean
#End Region

#Region "Sides"

        Public DetectionSideView As PathDetection.PathShape
        Public BaseSoil As PathDetection.PathShape

#End Region

#Region "Piles"
#End Region

#Region "General Force"
        Public MomentM11 As Double


#End Region

#Region "Alternative Designing"
#End Region
#Region "FEM Designing - Rigid"


        Public Const SideSecond = 2
#End Region


#Region "Mesh Area Loads"


#End Region


#Region "Footing Drawing FEM"
        ''' <summary>
        ''' Draws one result quantity of the PileSprings(ContourNumbering) mesh as a coloured
        ''' contour. P_FCon picks the quantity: 1 Dx, 2 Dy, 3 Dz, 4 Q1, 5 Q2, 6 M11, 7 M22, 8 the Ak
        ''' range. Every quad is painted against the same min/max pair, so colours are comparable
        ''' across the mesh. After the contour, it can overlay the undeformed outline and the
        ''' deformed mesh, then draws a legend through DrawShadeMeasur.
        ''' </summary>
        Public Sub DrawMesh(ByRef ef As Graphics, ByRef my_Color As Color, ByRef ContourNumbering As Integer, ByRef ex As GraphDrawing2.GraphSettings, ByRef gf As Integer, ByRef ff0 As Integer, ByRef ScaleFactor As Double, ByRef Messages As Boolean, ByRef securedSolving As Boolean, ByRef mp As ProjectInfoHelper.ProjectInfo2, ByRef P_FCon As Integer)
            ' The whole drawing, legend included, is skipped when the spring set array does not
            ' exist.
            If PileSprings IsNot Nothing Then
                Dim contourIndex As Integer = Math.Min(ContourNumbering, IsActive.GetUpperBound(0))


                Dim fillBrush As New SolidBrush(my_Color)
                Dim blackPen As New Pen(Color.Black)

                Dim B_ShowMaxMin As Boolean = False

                ' Deformation scale is BinaryResources.GetDouble(9) divided by the larger of
                ' |min(DxMin, DyMin)| and max(Dxmax, Dymax); only the in-plane extremes count
                ' here. Example: DxMin -0.4, DyMin -0.2, Dxmax 0.3, Dymax 0.1 gives a divisor of
                ' 0.4, so the scale is 2.5 times GetDouble(9).
                Dim MaxDeformation As Double = BinaryResources.GetDouble(9) / Math.Max(Math.Abs(Math.Min(PileSprings(ContourNumbering).DxMin, PileSprings(ContourNumbering).DyMin)), Math.Max(PileSprings(ContourNumbering).Dxmax, PileSprings(ContourNumbering).Dymax))

                Dim MaxVal As Double
                Dim MinVal As Double
                Dim ValueString As String

                If IsNothing(PileSprings(ContourNumbering)) = False Then


                    ' The Select runs inside the loop, so MaxVal, MinVal and ValueString are set
                    ' on every quad with the same values. After the loop they describe the chosen
                    ' quantity. With no quads they keep the Double default of 0 and the legend
                    ' gets a zero-width range.
                    For i As Integer = 0 To PileSprings(ContourNumbering).Quads.Count - 1
                        Select Case P_FCon
                            Case 1
                                Call PileSprings(ContourNumbering).Quads(i).PlotDx(gf, ff0, ex, ScaleFactor, ef, PileSprings(ContourNumbering).DxMin, PileSprings(ContourNumbering).Dxmax)
                                MaxVal = PileSprings(ContourNumbering).Dxmax
                                MinVal = PileSprings(ContourNumbering).DxMin
                                ValueString = "Dx " & mp.Finish & " [" & "cm" & "]"

                            Case 2
                                Call PileSprings(ContourNumbering).Quads(i).PlotDy(gf, ff0, ex, ScaleFactor, ef, PileSprings(ContourNumbering).DyMin, PileSprings(ContourNumbering).Dymax)
                                MaxVal = PileSprings(ContourNumbering).Dymax
                                MinVal = PileSprings(ContourNumbering).DyMin
                                ValueString = "Dy " & mp.Finish & " [" & "cm" & "]"

                            Case 3
                                ' The Dz contour takes its colour range from AgMin/AgMax. This is
                                ' the only case that sets B_ShowMaxMin. That flag reaches
                                ' DrawShadeMeasur as ispositive, and getColor receives its
                                ' negation.
                                Call PileSprings(ContourNumbering).Quads(i).PlotDz(gf, ff0, ex, ScaleFactor, ef, PileSprings(ContourNumbering).AgMin, PileSprings(ContourNumbering).AgMax)
                                MaxVal = PileSprings(ContourNumbering).AgMax
                                MinVal = PileSprings(ContourNumbering).AgMin
                                ValueString = "Dz " & mp.Finish & " [" & "cm" & "]"
                                B_ShowMaxMin = True

                            Case 4
                                Call PileSprings(ContourNumbering).Quads(i).PlotQ1(gf, ff0, ex, ScaleFactor, ef, PileSprings(ContourNumbering).ArMin, PileSprings(ContourNumbering).ArMax)
                                MaxVal = PileSprings(ContourNumbering).ArMax
                                MinVal = PileSprings(ContourNumbering).ArMin
                                ValueString = "Q1 " & mp.Material & " " & mp.Panel & " [" & "kN" & "]"

                            Case 5
                                Call PileSprings(ContourNumbering).Quads(i).PlotQ2(gf, ff0, ex, ScaleFactor, ef, PileSprings(ContourNumbering).AsMin, PileSprings(ContourNumbering).AsMax)
                                MaxVal = PileSprings(ContourNumbering).AsMax
                                MinVal = PileSprings(ContourNumbering).AsMin
                                ValueString = "Q2 " & mp.Material & " " & mp.Panel & " [" & "kN" & "]"

                            Case 6
                                Call PileSprings(ContourNumbering).Quads(i).Plotm11(gf, ff0, ex, ScaleFactor, ef, PileSprings(ContourNumbering).AoMin, PileSprings(ContourNumbering).AoMax)
                                MaxVal = PileSprings(ContourNumbering).AoMax
                                MinVal = PileSprings(ContourNumbering).AoMin
                                ValueString = "M11" & mp.Packaging & " " & mp.Panel & " [" & "kN.m" & "]"

                            Case 7
                                Call PileSprings(ContourNumbering).Quads(i).Plotm22(gf, ff0, ex, ScaleFactor, ef, PileSprings(ContourNumbering).ApMin, PileSprings(ContourNumbering).ApMax)
                                MaxVal = PileSprings(ContourNumbering).ApMax
                                MinVal = PileSprings(ContourNumbering).ApMin
                                ValueString = "M22" & mp.Packaging & " " & mp.Panel & " [" & "kN.m" & "]"

                            Case 8
                                ' Case 8 plots with the AkMin/AkMax range and feeds the same pair
                                ' to the legend.
                                Call PileSprings(ContourNumbering).Quads(i).PlotRec(gf, ff0, ex, ScaleFactor, ef, PileSprings(ContourNumbering).AkMin, PileSprings(ContourNumbering).AkMax)
                                MaxVal = PileSprings(ContourNumbering).AkMax
                                MinVal = PileSprings(ContourNumbering).AkMin
                        End Select

                    Next

                    ' Overlays are drawn after the contour pass because GDI+ paints in call order;
                    ' moving them above the contour loop would hide them under the filled quads.
                    If LateralPileDrawing.DrawingSettings.ShowStressRatios Then
                        For i As Integer = 0 To PileSprings(ContourNumbering).Quads.Count - 1
                            Call PileSprings(ContourNumbering).Quads(i).PlotOriginal(gf, ff0, ex, ScaleFactor, ef)
                        Next
                    End If
                    ' The deformed mesh uses the MaxDeformation factor worked out above from the
                    ' Dx/Dy extremes.
                    If UnitConversions.GroupFlag Then
                        For i As Integer = 0 To PileSprings(ContourNumbering).Quads.Count - 1
                            Call PileSprings(ContourNumbering).Quads(i).PlotDeformedMesh(gf, ff0, ex, ScaleFactor, ef, MaxDeformation)
                        Next
                    End If
                End If

                ' Legend x and y origin both come from the same resource value, so the legend sits
                ' on a diagonal offset from the drawing corner.
                Dim pis As Integer = BinaryResources.GetInt(45)
                Dim pis2 As Integer = BinaryResources.GetInt(45)


                ' A legend is drawn only when a quantity was selected. With P_FCon of 0 or below,
                ' the overlays above can still be drawn, but neither contour nor legend is.
                If P_FCon > 0 Then

                    ' Colour arguments are R1 = GetInt(444), R2 = G1 = G2 = B1 = 0 and B2 =
                    ' GetInt(444). Labels are rounded to 2 decimal places.
                    Call DrawShadeMeasur(ef, pis, pis2, BinaryResources.GetInt(26), BinaryResources.GetInt(1083), MinVal, MaxVal, BinaryResources.GetInt(21), ValueString, BinaryResources.GetFloat(5), BinaryResources.GetInt(444), 0, 0, 0, 0, BinaryResources.GetInt(444), 2, B_ShowMaxMin)

                End If
            End If
        End Sub

        ''' <summary>
        ''' Same flow as DrawMesh, but for FeSlabs(ContourNumbering), with results held in
        ''' ShellCoordinators(ContourNumbering). The slab's Plot receives P_FCon and the result set,
        ''' so the per-quantity colouring is chosen inside Plot. This method only picks the legend
        ''' range and title afterwards.
        ''' </summary>
        Public Sub DrawMeshPY(ByRef ef As Graphics, ByRef my_Color As Color, ByRef ContourNumbering As Integer, ByRef ex As GraphDrawing2.GraphSettings, ByRef gf As Integer, ByRef ff0 As Integer, ByRef ScaleFactor As Double, ByRef Messages As Boolean, ByRef securedSolving As Boolean, ByRef mp As ProjectInfoHelper.ProjectInfo2, ByRef Fep As SummaryTableBuilder.DesignSection, ByRef P_FCon As Integer)

            Dim contourIndex As Integer = Math.Min(ContourNumbering, IsActive.GetUpperBound(0))


            Dim fillBrush As New SolidBrush(my_Color)
            Dim blackPen As New Pen(Color.Black)


            Dim MaxVal As Double
            Dim MinVal As Double
            Dim ValueString As String


            Dim MaxDeformation As Double = BinaryResources.GetDouble(8)

            ' biggestDef is the largest absolute extreme over Dx, Dy and Dz, counting both ends of
            ' each range. It starts from GetDouble(8), so any extreme not above that start value
            ' is ignored.
            Dim biggestDef As Double = BinaryResources.GetDouble(8)
            biggestDef = Math.Max(biggestDef, Math.Max(Math.Abs(ShellCoordinators(ContourNumbering).Dxmin), Math.Abs(ShellCoordinators(ContourNumbering).Dxmax)))
            biggestDef = Math.Max(biggestDef, Math.Max(Math.Abs(ShellCoordinators(ContourNumbering).Dymin), Math.Abs(ShellCoordinators(ContourNumbering).Dymax)))
            biggestDef = Math.Max(biggestDef, Math.Max(Math.Abs(ShellCoordinators(ContourNumbering).Dzmin), Math.Abs(ShellCoordinators(ContourNumbering).Dzmax)))

            ' If no extreme exceeded the start value, biggestDef still equals it, and the scale is
            ' set to that value rather than dividing by it. Otherwise the scale is
            ' GetDouble(11)/biggestDef. Example: Dz extremes -1.2/0.4 dominating Dx and Dy give
            ' GetDouble(11)/1.2.
            If biggestDef = BinaryResources.GetDouble(8) Then
                MaxDeformation = BinaryResources.GetDouble(8)
            Else
                MaxDeformation = BinaryResources.GetDouble(11) / biggestDef
            End If

            ' Contour plotting and the legend below share the P_FCon > 0 condition, so a
            ' non-positive selection draws at most the outline and deformed overlays.
            If P_FCon > 0 Then
                FeSlabs(ContourNumbering).Plot(gf, ff0, ex, ScaleFactor, ef, P_FCon, ShellCoordinators(ContourNumbering))
            End If

            If LateralPileDrawing.DrawingSettings.ShowStressRatios Then
                FeSlabs(ContourNumbering).PlotOriginal(gf, ff0, ex, ScaleFactor, ef)
            End If

            If UnitConversions.GroupFlag Then
                FeSlabs(ContourNumbering).PlotDeformedMesh(gf, ff0, ex, ScaleFactor, ef, MaxDeformation)
            End If

            Dim pis As Integer = BinaryResources.GetInt(45)
            Dim pis2 As Integer = BinaryResources.GetInt(45)

            Dim B_ShowMaxMin As Boolean = False

            ' Legend range and title per quantity come straight from the shell result extremes.
            ' B_ShowMaxMin is never set in this method, so the legend always gets ispositive
            ' False.
            Select Case P_FCon
                Case 1

                    MaxVal = ShellCoordinators(ContourNumbering).Dxmax
                    MinVal = ShellCoordinators(ContourNumbering).Dxmin
                    ValueString = "Dx " & mp.Finish & " [" & "cm" & "]"

                Case 2

                    MaxVal = ShellCoordinators(ContourNumbering).Dymax
                    MinVal = ShellCoordinators(ContourNumbering).Dymin
                    ValueString = "Dy " & mp.Finish & " [" & "cm" & "]"

                Case 3

                    MaxVal = ShellCoordinators(ContourNumbering).Dzmax
                    MinVal = ShellCoordinators(ContourNumbering).Dzmin
                    ValueString = "Dz " & mp.Finish & " [" & "cm" & "]"


                Case 4

                    MaxVal = ShellCoordinators(ContourNumbering).q1max
                    MinVal = ShellCoordinators(ContourNumbering).q1min
                    ValueString = "Q1 " & mp.Material & " " & mp.Panel & " [" & "kN" & "]"

                Case 5

                    MaxVal = ShellCoordinators(ContourNumbering).q2max
                    MinVal = ShellCoordinators(ContourNumbering).q2min
                    ValueString = "Q2 " & mp.Material & " " & mp.Panel & " [" & "kN" & "]"

                Case 6

                    MaxVal = ShellCoordinators(ContourNumbering).m11max
                    MinVal = ShellCoordinators(ContourNumbering).m11min
                    ValueString = "M11" & mp.Packaging & " " & mp.Panel & " [" & "kN.m" & "]"

                Case 7

                    MaxVal = ShellCoordinators(ContourNumbering).m22max
                    MinVal = ShellCoordinators(ContourNumbering).m22min
                    ValueString = "M22" & mp.Packaging & " " & mp.Panel & " [" & "kN.m" & "]"

                ' REC uses a fixed legend range from GetDouble(3) to GetDouble(9) instead of
                ' result extremes.
                Case 8
                    MaxVal = BinaryResources.GetDouble(9)
                    MinVal = BinaryResources.GetDouble(3)
                    ValueString = "REC" & mp.Solvent & "[-]"

            End Select

            If P_FCon > 0 Then

                Call DrawShadeMeasur(ef, pis, pis2, BinaryResources.GetInt(26), BinaryResources.GetInt(1083), MinVal, MaxVal, BinaryResources.GetInt(21), ValueString, BinaryResources.GetFloat(5), BinaryResources.GetInt(444), 0, 0, 0, 0, BinaryResources.GetInt(444), 2, B_ShowMaxMin)

            End If

        End Sub

        ''' <summary>
        ''' Same flow as DrawMeshPY, but every input comes from Fep.FemModel. It plots the slab of
        ''' Foundations(0) against ShellResults and reads legend ranges from ShellResults. The model
        ''' must therefore hold at least one foundation.
        ''' </summary>
        Public Sub DrawMeshFEM(ByRef ef As Graphics, ByRef my_Color As Color, ByRef ContourNumbering As Integer, ByRef ex As GraphDrawing2.GraphSettings, ByRef gf As Integer, ByRef ff0 As Integer, ByRef ScaleFactor As Double, ByRef Messages As Boolean, ByRef securedSolving As Boolean, ByRef mp As ProjectInfoHelper.ProjectInfo2, ByRef Fep As SummaryTableBuilder.DesignSection, ByRef P_FCon As Integer)

            Dim contourIndex As Integer = Math.Min(ContourNumbering, IsActive.GetUpperBound(0))


            Dim fillBrush As New SolidBrush(my_Color)
            Dim blackPen As New Pen(Color.Black)

            Dim MaxVal As Double
            Dim MinVal As Double
            Dim ValueString As String

            ' The deformed-mesh factor is taken from the model's getScale rather than computed
            ' from result extremes as in the other two drawing methods.
            Dim mult As Double = Fep.FemModel.getScale()

            If P_FCon > 0 Then
                Call Fep.FemModel.Foundations(0).slab.Plot(gf, ff0, ex, ScaleFactor, ef, P_FCon, Fep.FemModel.ShellResults)

            End If

            If LateralPileDrawing.DrawingSettings.ShowStressRatios Then
                Call Fep.FemModel.Foundations(0).slab.PlotOriginal(gf, ff0, ex, ScaleFactor, ef)
            End If

            If UnitConversions.GroupFlag Then
                Call Fep.FemModel.Foundations(0).slab.PlotDeformedMesh(gf, ff0, ex, ScaleFactor, ef, mult)
            End If

            Dim pis As Integer = BinaryResources.GetInt(45)
            Dim pis2 As Integer = BinaryResources.GetInt(45)

            Dim B_ShowMaxMin As Boolean = False

            Select Case P_FCon
                Case 1

                    MaxVal = Fep.FemModel.ShellResults.Dxmax
                    MinVal = Fep.FemModel.ShellResults.Dxmin
                    ValueString = "Dx " & mp.Finish & " [" & "cm" & "]"

                Case 2

                    MaxVal = Fep.FemModel.ShellResults.Dymax
                    MinVal = Fep.FemModel.ShellResults.Dymin
                    ValueString = "Dy " & mp.Finish & " [" & "cm" & "]"

                Case 3

                    MaxVal = Fep.FemModel.ShellResults.Dzmax
                    MinVal = Fep.FemModel.ShellResults.Dzmin
                    ValueString = "Dz " & mp.Finish & " [" & "cm" & "]"


                Case 4

                    MaxVal = Fep.FemModel.ShellResults.q1max
                    MinVal = Fep.FemModel.ShellResults.q1min
                    ValueString = "Q1 " & mp.Material & " " & mp.Panel & " [" & "kN" & "]"

                Case 5

                    MaxVal = Fep.FemModel.ShellResults.q2max
                    MinVal = Fep.FemModel.ShellResults.q2min
                    ValueString = "Q2 " & mp.Material & " " & mp.Panel & " [" & "kN" & "]"

                Case 6

                    MaxVal = Fep.FemModel.ShellResults.m11max
                    MinVal = Fep.FemModel.ShellResults.m11min
                    ValueString = "M11" & mp.Packaging & " " & mp.Panel & " [" & "kN.m" & "]"

                Case 7

                    MaxVal = Fep.FemModel.ShellResults.m22max
                    MinVal = Fep.FemModel.ShellResults.m22min
                    ValueString = "M22" & mp.Packaging & " " & mp.Panel & " [" & "kN.m" & "]"

                ' Fixed legend range from GetDouble(3) to GetDouble(9), titled VM.
                Case 8
                    MaxVal = BinaryResources.GetDouble(9)
                    MinVal = BinaryResources.GetDouble(3)
                    ValueString = "VM " & mp.Solvent & "[-]"

            End Select

            If P_FCon > 0 Then

                Call DrawShadeMeasur(ef, pis, pis2, BinaryResources.GetInt(26), BinaryResources.GetInt(1083), MinVal, MaxVal, BinaryResources.GetInt(21), ValueString, BinaryResources.GetFloat(5), BinaryResources.GetInt(444), 0, 0, 0, 0, BinaryResources.GetInt(444), 2, B_ShowMaxMin)

            End If

        End Sub
#End Region

        ''' <summary>
        ''' Draws a vertical legend of Num_Cubes equal boxes stacked downward from (xx, yy). Boxes
        ''' are coloured by ColorMath.getColor. Value labels start at MinVal at the top box and rise
        ''' by del per box, with MaxVal placed at the bottom edge and the title above. The Try/Catch
        ''' swallows any drawing or conversion error, so a failed legend never stops the caller's
        ''' plot.
        ''' </summary>
        Public Sub DrawShadeMeasur(ByRef f As Graphics, ByRef xx As Integer, ByRef yy As Integer, ByRef Width_Cube As Integer, ByRef Height_Cover As Integer, ByRef MinVal As Double, ByRef MaxVal As Double, ByRef Num_Cubes As Integer, ByRef Tit As String,
                                   ByRef fac As Single, ByRef R1 As Integer, ByRef R2 As Integer, ByRef G1 As Integer, ByRef G2 As Integer, ByRef B1 As Integer, ByRef B2 As Integer, ByVal space_intervals As Integer, ByRef ispositive As Boolean)


            Dim pen1 As New Pen(Color.Black)

            Dim ip As New SolidBrush(Color.Red)

            Dim fnt As New Font("", fac)

            Dim fnt2 As New SolidBrush(Color.Black)

            ip.Color = Color.FromArgb(R1, G1, B1)
            Dim txt As String

            Dim Cube_Num, CubeX1, CubeY1, CubeWidth, CubeDY, TextFromXlengh, SmallTicks, SmallTicksNum As Integer

            Dim Step_R, Step_G, Step_B As Double

            ' Label step. Example: MinVal -2, MaxVal 4, Num_Cubes 6 gives del 1, so labels read
            ' -2, -1, 0, 1, 2, 3 on the box tops and 4 at the bottom.
            Dim del As Double = (MaxVal - MinVal) / Num_Cubes

            Try

                Cube_Num = Num_Cubes
                CubeX1 = xx
                CubeWidth = Width_Cube
                TextFromXlengh = CubeX1 + Width_Cube + 5

                Step_R = (R2 - R1) / Cube_Num
                Step_G = (G2 - G1) / Cube_Num
                Step_B = (B2 - B1) / Cube_Num

                ' VB's / yields a Double that is rounded into the Integer CubeDY. Example:
                ' Height_Cover 300 and 21 boxes give 14.29, which becomes 14, so the boxes fill
                ' 294 pixels while the MaxVal label is still placed at yy + Height_Cover. With
                ' Num_Cubes 0 the quotient is infinite, the conversion throws OverflowException,
                ' and the Catch leaves the legend undrawn.
                CubeDY = Height_Cover / Cube_Num

                ' When boxes are shorter than GetInt(26), labels are thinned to one every
                ' SmallTicks boxes. SmallTicks is min(GetDouble(11), GetDouble(96)/CubeDY),
                ' rounded to Integer.
                SmallTicks = 1
                If CubeDY < BinaryResources.GetInt(26) Then
                    SmallTicks = Math.Min(BinaryResources.GetDouble(11), BinaryResources.GetDouble(96) / CubeDY)
                End If

                ' Starting the counter one below SmallTicks makes box 0 always labelled. With
                ' SmallTicks 3, labels and ticks fall on boxes 0, 3, 6 and so on.
                SmallTicksNum = SmallTicks - 1
                For i As Integer = 0 To Cube_Num - 1

                    Dim Cube_R As Integer = R1 + Step_R * i
                    Dim Cube_G As Integer = G1 + Step_G * i
                    Dim Cube_B As Integer = B1 + Step_B * i

                    ' i/(Cube_Num - 1) runs from 0 at the top box to 1 at the bottom, so the
                    ' colour parameter moves evenly downward from GetDouble(9). The fourth
                    ' argument passes the negation of ispositive.
                    ip.Color = ColorMath.getColor(BinaryResources.GetDouble(9) - i / (Cube_Num - 1), 0, 1, Not ispositive)

                    CubeY1 = yy + CubeDY * i
                    f.FillRectangle(ip, CubeX1, CubeY1, CubeWidth, CubeDY)
                    f.DrawRectangle(pen1, CubeX1, CubeY1, CubeWidth, CubeDY)


                    ' Math.Round to space_intervals decimals, then implicit conversion of the
                    ' Double to text for DrawString.
                    txt = Math.Round(MinVal + i * del, space_intervals)

                    SmallTicksNum += 1

                    If SmallTicksNum = SmallTicks Then
                        f.DrawString(txt, fnt, fnt2, (TextFromXlengh), (CubeY1 - 5))
                        f.DrawLine(pen1, (CubeX1 + CubeWidth), CubeY1, ((CubeX1 + CubeWidth) + 5), CubeY1)
                        SmallTicksNum = 0
                    End If

                Next

                ' The closing MaxVal label sits on the bottom edge of the legend area, below the
                ' last box label.
                txt = Math.Round(MaxVal, space_intervals)
                f.DrawString(txt, fnt, fnt2, (TextFromXlengh), (yy + Height_Cover - 5))

                ' The title is drawn 5 pixels left of the boxes and GetInt(42) pixels above them.
                f.DrawString(Tit, fnt, fnt2, (xx - 5), (yy - BinaryResources.GetInt(42)))

            Catch ex As Exception

            End Try

        End Sub


        ''' <summary>
        ''' Draws area-load arrows on the footing section cut at y = GetDouble(17)*(W1+L1).
        ''' ReturnListOfIntersectsAtY returns x positions, which are read in pairs (i, i+1) as
        ''' segments of the cut, so an even count is expected. With Shell_It, full-area loads are
        ''' summed and drawn as one band per segment. Otherwise every load is drawn on its own,
        ''' full-area or not.
        ''' </summary>
        Public Sub DrawFullAreaLoads(ByRef e As Graphics, ByRef Plane As Integer, ByRef rank As Integer, ByVal LineTick As Integer,
                                     ByRef cx As GraphDrawing2.GraphSettings, ByVal Proj_Info As ProjectInfoHelper.ProjectInfo2, ByRef b_secureplot As Boolean, ByRef mytab As Integer, ByRef fnt As Font, ByRef Fpr As SummaryTableBuilder.DesignSection, ByVal Shell_It As Boolean, ByRef W1 As Double, ByRef L1 As Double)

            ' With no area loads there is nothing to draw, and the code set and intersections are
            ' never built.
            If Me.MyAreaLoads.Count = 0 Then Exit Sub

            Dim ListOfIntersects As New List(Of Double)

            Dim FootYIntersect As Double = BinaryResources.GetDouble(17) * (W1 + L1)

            ListOfIntersects = ReturnListOfIntersectsAtY(FootYIntersect)

            Dim TotalPressure As Double = BinaryResources.GetDouble(8)

            Dim LineMult As Double

            ' ms starts from default code values and is then filled with the user code for this
            ' Plane from Fpr. Both ReturnDesignPressure calls use it.
            Dim ms As New SoilCodeDefaults.SoilCodeSet

            Call SoilCodeDefaults.Reset_SoilCode(ms)
            Call Fpr.Return_TempUserCode(Plane, Fpr.Return_UserCodeIndex(), ms)

            ' A cut that misses the footing outline yields no segments, so nothing is drawn.
            If ListOfIntersects.Count = 0 Then Exit Sub

            If Shell_It Then

                For Each nf In MyAreaLoads

                    If nf.IsFullAreaLoad = False Then Continue For


                    ' Only loads flagged IsFullAreaLoad contribute. Each design pressure is
                    ' evaluated for this Plane with the user code set.
                    TotalPressure = TotalPressure + nf.ReturnDesignPressure(Plane, ms, 1)

                Next

                ' If the summed pressure still equals its start value, drawing stops here, which
                ' also avoids the division by it just below.
                If TotalPressure = BinaryResources.GetDouble(8) Then Exit Sub

                ' Arrow scale per unit pressure is GetDouble(83)*Thickness*YScale/|total|.
                ' Example: Thickness 0.5, YScale 100 and total -25 give 2 times GetDouble(83). The
                ' arrow for the whole total therefore spans GetDouble(83)*Thickness in screen
                ' units whatever the load size.
                LineMult = BinaryResources.GetDouble(83) * Thickness * cx.YScale / Math.Abs(TotalPressure)

                ' Step 2 walks the intersections as entry/exit pairs, so each iteration draws one
                ' continuous segment of the cut.
                For i As Integer = 0 To ListOfIntersects.Count - 1 Step 2

                    ' The sign of the total picks the face. Totals below GetDouble(8) are drawn on
                    ' the base, all others on the top face.
                    Dim ZCoord As Double = BaseElevation + Thickness
                    If TotalPressure < BinaryResources.GetDouble(8) Then ZCoord = BaseElevation

                    Call DrawFullAreaLoadSide(e, TotalPressure, rank, LineTick, cx, Fpr.ProjectInfo, LineMult, b_secureplot, mytab, fnt, System.Drawing.Color.Red, ListOfIntersects(i), ListOfIntersects(i + 1), ZCoord, True)

                Next

            Else

                ' This branch resets ms to default code values, discarding the user code loaded
                ' above. Separate loads are therefore evaluated with defaults.
                Call SoilCodeDefaults.Reset_SoilCode(ms)

                For Each nf In MyAreaLoads

                    ' TotalPressure is overwritten for each load rather than summed. Each load
                    ' gets its own arrows, and its own face choice below.
                    TotalPressure = nf.ReturnDesignPressure(Plane, ms, 1)

                    For i As Integer = 0 To ListOfIntersects.Count - 1 Step 2

                        Dim ZCoord As Double = BaseElevation + Thickness
                        If TotalPressure < BinaryResources.GetDouble(8) Then ZCoord = BaseElevation

                        Call DrawFullAreaLoadSide(e, TotalPressure, rank, LineTick, cx, Fpr.ProjectInfo, LineMult, b_secureplot, mytab, fnt, System.Drawing.Color.Red, ListOfIntersects(i), ListOfIntersects(i + 1), ZCoord, True)

                    Next

                Next

            End If

        End Sub


#End Region
    End Class

#End Region

End Module
