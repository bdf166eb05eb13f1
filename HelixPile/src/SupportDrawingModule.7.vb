Imports System.Math
Imports System.Drawing.Drawing2D
Imports ZedGraph

Partial Module SupportDrawingModule
    Partial Public Class BoringSectionRenderer

        ''' <summary>
        ''' Draws one boring as a labelled table column and returns its final pixel width through
        ''' BoringTableWidth. A first pass over the layers picks the strength values and builds the
        ''' text lines. That pass also widens the column to the widest measured line and estimates
        ''' each layer's text-block height in DepthText. A second pass draws the rectangles,
        ''' elevation labels and centred text using those arrays. Nothing is drawn unless DrawCurve
        ''' is set. Every SoilTypeIndex must be valid for theLayers.
        ''' </summary>
        Public Shared Sub DrawBoringSectionTableFormat(ByRef oGraphics As Graphics, ByRef BoringSection As BoringHelpers.Boring, ByVal InputSoilProfilesLimits As GraphSettings, _
                                           ByVal LeftX As Double, ByVal TopY As Double, StageNo As Integer, ByRef plListIn As SummaryTableBuilder.DesignSection, _
                                           ByRef UseTransparent As Boolean, ByRef TransparencyColor As Integer, ByRef SectionTitleFont As Font, _
                                           ByRef PropertyFont As Font, ByRef ShowRightSideLayerDepth As Boolean, ByRef BoringTableWidth As Integer, ByRef theLayers As List(Of EarthPressure.SoilLayer2))

            Dim ShowStiffness As Boolean
            Dim i As Integer
            Dim Stroke As Pen = New Pen(Color.Black)
            Stroke.Width = BinaryResources.GetFloat(0)
            Dim X As Integer, Y As Integer, YC As Integer, YTitle As Integer, YFINAL As Integer
            Dim BrushFill As SolidBrush = New SolidBrush(Color.Black)
            Dim BrushText As SolidBrush = New SolidBrush(Color.Black)
            Dim theText As String
            Dim y0 As Double = InputSoilProfilesLimits.YScale
            Dim totLayers As Integer = BoringSection.Nlayers()
            Dim LayerHeight As Integer
            Dim Width As Integer = BinaryResources.GetInt(21)
            Dim curCu As Double, curPhi As Double
            Dim ps As String, theElevText As String
            Dim fSizeTitle As Integer, fSizeProperty As Integer
            ' Rounding digits for the cohesion text. Projects whose UnitSystem equals the resource
            ' value get a different digit count.
            Dim BoringTableSigDigits As Integer = BinaryResources.GetInt(0)
            If plListIn.ProjectInfo.UnitSystem = BinaryResources.GetInt(15) Then
                BoringTableSigDigits = BinaryResources.GetInt(2)
            End If
            'need to adjust for font
            fSizeTitle = CInt(SectionTitleFont.Size + BinaryResources.GetFloat(6))
            fSizeProperty = CInt(PropertyFont.Size + BinaryResources.GetFloat(6))

            ' Per-layer arrays sized from Nlayers. The first pass fills them and the second pass
            ' only reads them, so both loops must cover the same index range.
            Dim sphi(totLayers + BinaryResources.GetInt(0) - 1) As String
            Dim sst(totLayers + BinaryResources.GetInt(0) - 1) As String
            Dim scu(totLayers + BinaryResources.GetInt(0) - 1) As String
            Dim sMat(totLayers + BinaryResources.GetInt(0) - 1) As String
            Dim sDrainage(totLayers + BinaryResources.GetInt(0) - 1) As String

            ' cu and PHI hold the values actually chosen for display, not the raw layer
            ' properties. The second pass tests them to decide whether the strength lines appear.
            Dim cu(totLayers + BinaryResources.GetInt(0) - 1) As Double
            Dim PHI(totLayers + BinaryResources.GetInt(0) - 1) As Double
            Dim DepthText(totLayers + BinaryResources.GetInt(0) - 1) As Integer
            Dim theText2 As String = ""

            ' theText2 is inserted into the undrained strength label only when springs are in use.
            If plListIn.UseSprings Then
                theText2 = TextDecoder.Decode("", 58006)
            End If

            ' ShowStiffness starts False and is set only when springs or FE are in use. It gates
            ' both the stiffness line and its space in DepthText.
            If plListIn.UseSprings Then
                ShowStiffness = CBool(BinaryResources.GetInt(0))
            End If

            If plListIn.UseFE() Then
                ShowStiffness = CBool(BinaryResources.GetInt(0))
            End If

            Dim UseSpringsFlag As Boolean = plListIn.UseSprings

            ' ShowMaterials follows the shared flag but can be overridden by the comparison
            ' against BoringHelpers.ValueThree. It controls the elevation labels, property lines
            ' and their reserved height.
            Dim ShowMaterials As Boolean = UnitConversions.HasUnsavedChanges
            If (UnitConversions.ShowMeshNodes < CBool(BinaryResources.GetInt(1))) = BoringHelpers.ValueThree Then ShowMaterials = CBool(BinaryResources.GetInt(1))

            If InputSoilProfilesLimits.DrawCurve Then
                Y = CInt(TopY - (InputSoilProfilesLimits.Ymax - BoringSection.Layers(BinaryResources.GetInt(0)).EL) * y0)
                ' YC is the bottom pixel row of the window; the last layer is stretched down to
                ' it.
                YC = CInt(Math.Abs(InputSoilProfilesLimits.Ymax - InputSoilProfilesLimits.Ymin) * y0 + TopY)
                X = CInt(LeftX)
                ' First pass: measure and prepare only, without drawing. Width grows monotonically
                ' from its resource default, so the column is never narrower than that default.
                For i = BinaryResources.GetInt(0) To totLayers Step BinaryResources.GetInt(0)
                    curCu = Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).Cohesion, BoringTableSigDigits - BinaryResources.GetInt(0))
                    curPhi = Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).FrictionAngle, BinaryResources.GetInt(3))
                    ps = TextDecoder.Decode("", 62524)
                    sDrainage(i) = ""
                    Dim SuFlag As String = ""
                    ' Only layers of the matched soil type get the stage-dependent labels and
                    ' values. Other layers keep the rounded cohesion, rounded friction angle, the
                    ' default label and an empty drainage suffix.
                    If theLayers(BoringSection.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                        Select Case plListIn.Walls(BinaryResources.GetInt(1)).Stages(StageNo).UndrainedAnalysis
                            Case 0
                                ps = TextDecoder.Decode("", 60113)
                                curCu = theLayers(BoringSection.Layers(i).SoilTypeIndex).Cohesion
                                curPhi = theLayers(BoringSection.Layers(i).SoilTypeIndex).FrictionAngle
                                ' In drained mode with both stiffness and springs active, cohesion
                                ' is replaced by the resource value. The friction angle becomes
                                ' ConstantVolumeFrictionAngle, marked by SuFlag in the friction
                                ' label.
                                If ShowStiffness And plListIn.UseSprings Then
                                    curCu = BinaryResources.GetDouble(8)
                                    curPhi = theLayers(BoringSection.Layers(i).SoilTypeIndex).ConstantVolumeFrictionAngle
                                    SuFlag = TextDecoder.Decode("", 61134)
                                End If
                                sDrainage(i) = TextDecoder.Decode("", 59018)
                            Case 1
                                ps = TextDecoder.Decode("", 61104) & theText2 & TextDecoder.Decode("", 60037)
                                curCu = theLayers(BoringSection.Layers(i).SoilTypeIndex).UndrainedShearStrength
                                curPhi = BinaryResources.GetDouble(8)
                                sDrainage(i) = TextDecoder.Decode("", 62407)
                            ' Setting 2 chooses per layer. Undrained layers show undrained shear
                            ' strength and the resource friction value. Drained layers fall back
                            ' to the drained label and cohesion, with the same spring substitution
                            ' as case 0.
                            Case 2
                                ps = TextDecoder.Decode("", 61104) & theText2 & TextDecoder.Decode("", 60037)
                                curCu = theLayers(BoringSection.Layers(i).SoilTypeIndex).UndrainedShearStrength
                                If theLayers(BoringSection.Layers(i).SoilTypeIndex).IsUndrained Then
                                    curPhi = BinaryResources.GetDouble(8)
                                    sDrainage(i) = TextDecoder.Decode("", 62407)
                                Else
                                    sDrainage(i) = TextDecoder.Decode("", 59018)
                                    ps = TextDecoder.Decode("", 60113)
                                    curCu = theLayers(BoringSection.Layers(i).SoilTypeIndex).Cohesion
                                    If ShowStiffness And plListIn.UseSprings Then
                                        curCu = BinaryResources.GetDouble(8)
                                        curPhi = theLayers(BoringSection.Layers(i).SoilTypeIndex).ConstantVolumeFrictionAngle
                                        SuFlag = TextDecoder.Decode("", 61134)
                                    End If
                                End If
                            ' Setting 3 pairs undrained shear strength with the layer's own FRu
                            ' rather than the resource friction value, and flags the friction
                            ' label with SuFlag.
                            Case 3
                                ps = TextDecoder.Decode("", 61104) & theText2 & TextDecoder.Decode("", 60037)
                                curCu = theLayers(BoringSection.Layers(i).SoilTypeIndex).UndrainedShearStrength
                                curPhi = theLayers(BoringSection.Layers(i).SoilTypeIndex).FRu
                                SuFlag = TextDecoder.Decode("", 63359)
                        End Select
                    End If
                    sst(i) = TextDecoder.Decode("", 61037) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).UnitWeightTotal, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.UnitWeightUnit
                    ' The strength line is built only when the chosen cu exceeds the resource
                    ' threshold; otherwise scu(i) is left unset.
                    If curCu > BinaryResources.GetDouble(8) Then
                        scu(i) = ps & Math.Round(curCu, BoringTableSigDigits) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.StressUnit
                        ' Without springs, for matched-type layers labelled undrained, a stage
                        ' setting other than the resource value and UseClaySVEslope set, the line
                        ' is rebuilt. It then shows SuStart, the slope fClaySVEslope and the
                        ' layer's undrained shear strength, and cu(i) later records SuStart.
                        If Not UseSpringsFlag AndAlso (theLayers(BoringSection.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) And ps.StartsWith(TextDecoder.Decode("", 61104))) Then
                            If plListIn.Walls(BinaryResources.GetInt(1)).Stages(StageNo).UndrainedAnalysis <> BinaryResources.GetInt(2) Then
                                If theLayers(BoringSection.Layers(i).SoilTypeIndex).UseClaySVEslope Then
                                    curCu = theLayers(BoringSection.Layers(i).SoilTypeIndex).SuStart
                                    scu(i) = ps & Math.Round(curCu, BoringTableSigDigits) & plListIn.ProjectInfo.StressUnit & TextDecoder.Decode("", 57602) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).fClaySVEslope, BinaryResources.GetInt(2)) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 58523) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).UndrainedShearStrength, BoringTableSigDigits) & plListIn.ProjectInfo.StressUnit
                                End If
                            End If
                        End If
                    End If
                    ' The friction line always carries SuFlag, with a trailing suffix chosen by
                    ' whether StageCount equals the resource value.
                    If UnitConversions.StageCount <> BinaryResources.GetInt(0) Then
                        sphi(i) = TextDecoder.Decode("", 58891) & SuFlag & TextDecoder.Decode("", 60037) & Math.Round(curPhi, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57763)
                    Else
                        sphi(i) = TextDecoder.Decode("", 58891) & SuFlag & TextDecoder.Decode("", 60037) & Math.Round(curPhi, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63579)
                    End If

                    ' Width is widened to fit the name in the title font and the unit-weight line.
                    ' For rock layers using a strength model, it also fits the intact-strength
                    ' line that the second pass draws.
                    Width = CInt(Math.Max(Width, oGraphics.MeasureString(theLayers(BoringSection.Layers(i).SoilTypeIndex).Name, SectionTitleFont).Width))
                    Width = CInt(Math.Max(Width, oGraphics.MeasureString(sst(i), PropertyFont).Width))
                    If theLayers(BoringSection.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) AndAlso theLayers(BoringSection.Layers(i).SoilTypeIndex).RockStrengthModel >= BinaryResources.GetInt(0) Then
                        Width = CInt(Math.Max(Width, oGraphics.MeasureString(GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 57539) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).IntactStrength, BinaryResources.GetInt(3)) & plListIn.ProjectInfo.ModulusUnit, PropertyFont).Width))
                    End If
                    cu(i) = curCu
                    PHI(i) = curPhi
                    ' DepthText estimates the text-block height used for vertical centring.
                    ' Example with fSizeTitle=14 and fSizeProperty=12 and ShowMaterials off:
                    ' positive cu adds nothing, positive phi adds 12, the title adds 14, giving
                    ' 26.
                    If curCu > BinaryResources.GetDouble(8) Then
                        Width = CInt(Math.Max(Width, oGraphics.MeasureString(scu(i), PropertyFont).Width))
                        If ShowMaterials Then
                            DepthText(i) = DepthText(i) + fSizeProperty
                        End If
                    End If
                    If curPhi > BinaryResources.GetDouble(8) Then
                        DepthText(i) += fSizeProperty
                        If ShowMaterials Then
                            Width = CInt(Math.Max(Width, oGraphics.MeasureString(sphi(i), PropertyFont).Width))
                        End If
                    End If

                    DepthText(i) += fSizeTitle
                    ' With ShowMaterials on, a further resource multiple of fSizeProperty is
                    ' reserved, plus one line more when stiffness is shown.
                    If ShowMaterials Then DepthText(i) += BinaryResources.GetInt(3) * fSizeProperty
                    ' The stiffness line is built from the layer's Model. When both springs and FE
                    ' are in use, the FE block runs second and its text replaces the spring text.
                    If ShowMaterials And ShowStiffness Then
                        DepthText(i) += fSizeProperty
                        If plListIn.UseSprings Then
                            Select Case theLayers(BoringSection.Layers(i).SoilTypeIndex).Model
                                Case 0
                                    sMat(i) = TextDecoder.Decode("", 61006) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.ModulusUnit & TextDecoder.Decode("", 61113) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).EurRatio, BinaryResources.GetInt(0))
                                Case 1
                                    sMat(i) = TextDecoder.Decode("", 61006) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.ModulusUnit & TextDecoder.Decode("", 62632) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).EurRatio, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 58097) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ModulusExponent, BinaryResources.GetInt(2))
                                Case 2
                                    sMat(i) = TextDecoder.Decode("", 59988) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).InterfaceFriction, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.SubgradeUnit & TextDecoder.Decode("", 57528) & plListIn.ProjectInfo.LengthUnit & TextDecoder.Decode("", 58028) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).rkur, BinaryResources.GetInt(0))
                                Case 3
                                    sMat(i) = TextDecoder.Decode("", 61006) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.ModulusUnit & TextDecoder.Decode("", 57797) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ShearModulusG0, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.ModulusUnit & TextDecoder.Decode("", 61950) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 63300) & theLayers(BoringSection.Layers(i).SoilTypeIndex).Gamma70 & TextDecoder.Decode("", 62632) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).EurRatio, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 58097) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ModulusExponent, BinaryResources.GetInt(2))
                                Case 4
                                    sMat(i) = TextDecoder.Decode("", 61006) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1))
                            End Select
                        End If

                        If plListIn.UseFE() Then
                            Select Case theLayers(BoringSection.Layers(i).SoilTypeIndex).Model
                                Case 0, 2
                                    sMat(i) = TextDecoder.Decode("", 61006) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.ModulusUnit
                                Case 1
                                    sMat(i) = TextDecoder.Decode("", 61006) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.ModulusUnit & TextDecoder.Decode("", 62632) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).EurRatio, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 58097) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ModulusExponent, BinaryResources.GetInt(2))
                                Case 3
                                    sMat(i) = TextDecoder.Decode("", 61006) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.ModulusUnit & TextDecoder.Decode("", 57797) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ShearModulusG0, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.ModulusUnit & TextDecoder.Decode("", 61950) & GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 63300) & theLayers(BoringSection.Layers(i).SoilTypeIndex).Gamma70 & TextDecoder.Decode("", 62632) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).EurRatio, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 58097) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ModulusExponent, BinaryResources.GetInt(2))
                                Case 4
                                    sMat(i) = TextDecoder.Decode("", 61006) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1))
                            End Select
                        End If

                        'Finally, display stiffness if control an elastoplastic spring was chosen
                        If plListIn.UseSprings And plListIn.ControlESP Then
                            If (plListIn.Walls(BinaryResources.GetInt(1)).Stages(StageNo).UndrainedAnalysis < BinaryResources.GetInt(0)) = CBool(BinaryResources.GetInt(1)) And theLayers(BoringSection.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                                If theLayers(BoringSection.Layers(i).SoilTypeIndex).SimpleClayType = 0 Then
                                    If plListIn.Walls(BinaryResources.GetInt(1)).Stages(StageNo).UndrainedAnalysis = BinaryResources.GetInt(0) Then
                                        sMat(i) = TextDecoder.Decode("", 59202) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).Eu, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.ModulusUnit
                                    ElseIf plListIn.Walls(BinaryResources.GetInt(1)).Stages(StageNo).UndrainedAnalysis = BinaryResources.GetInt(3) And theLayers(BoringSection.Layers(i).SoilTypeIndex).IsUndrained Then
                                        sMat(i) = TextDecoder.Decode("", 59202) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).Eu, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.ModulusUnit
                                    End If
                                ElseIf theLayers(BoringSection.Layers(i).SoilTypeIndex).SimpleClayType = BinaryResources.GetInt(0) Then
                                    If plListIn.Walls(BinaryResources.GetInt(1)).Stages(StageNo).UndrainedAnalysis = BinaryResources.GetInt(0) Then
                                        sMat(i) = TextDecoder.Decode("", 58308) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).Kwu, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.SubgradeUnit & TextDecoder.Decode("", 57528) & plListIn.ProjectInfo.LengthUnit & TextDecoder.Decode("", 61729)
                                    ElseIf plListIn.Walls(BinaryResources.GetInt(1)).Stages(StageNo).UndrainedAnalysis = BinaryResources.GetInt(3) And theLayers(BoringSection.Layers(i).SoilTypeIndex).IsUndrained Then
                                        sMat(i) = TextDecoder.Decode("", 58308) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).Kwu, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.SubgradeUnit & TextDecoder.Decode("", 57528) & plListIn.ProjectInfo.LengthUnit & TextDecoder.Decode("", 61729)
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next
                ' A resource padding is added once after all layers are measured. The result goes
                ' back to the caller, so other columns can be laid out beside this one.
                Width = Width + BinaryResources.GetInt(42)

                BoringTableWidth = Width
                ' For right-side depth labels, the column is shifted left by its full width, so
                ' its right edge sits at LeftX and the elevation labels fall to its left.
                If ShowRightSideLayerDepth Then X -= Width

                ' Second pass: draw each layer using the widths, strings and heights prepared
                ' above.
                For i = BinaryResources.GetInt(0) To totLayers Step BinaryResources.GetInt(0)

                    ' Top row of the layer. Example: TopY=40, Ymax=10, EL=4, y0=5 gives 40+6*5=70.
                    Y = CInt(TopY + (InputSoilProfilesLimits.Ymax - BoringSection.Layers(i).EL) * y0)

                    YFINAL = Y
                    BrushFill.Color = theLayers(BoringSection.Layers(i).SoilTypeIndex).Color

                    If UseTransparent Then BrushFill.Color = Color.FromArgb(TransparencyColor, BrushFill.Color.R, BrushFill.Color.G, BrushFill.Color.B)
                    ' Height comes from the elevation drop to the next layer, held at or above a
                    ' resource minimum. A layer crossing Ymin is recomputed from the gap between
                    ' its top and Ymin, and the last layer fills down to YC.
                    If i < totLayers Then
                        LayerHeight = CInt(Math.Max(BinaryResources.GetDouble(8), (BoringSection.Layers(i).EL - BoringSection.Layers(i + BinaryResources.GetInt(0)).EL) * y0))
                        If BoringSection.Layers(i).EL > InputSoilProfilesLimits.Ymin And BoringSection.Layers(i + BinaryResources.GetInt(0)).EL < InputSoilProfilesLimits.Ymin Then
                            LayerHeight = CInt(Math.Max(BinaryResources.GetDouble(8), BoringSection.Layers(i).EL - InputSoilProfilesLimits.Ymin))
                        End If
                    Else
                        LayerHeight = Math.Max(BinaryResources.GetInt(1), YC - Y)
                    End If
                    ' Layers starting below Ymin are skipped after their height is known, so
                    ' nothing below the window is drawn.
                    If BoringSection.Layers(i).EL < InputSoilProfilesLimits.Ymin Then Continue For
                    oGraphics.FillRectangle(BrushFill, X, Y, Width, LayerHeight)
                    oGraphics.DrawRectangle(Stroke, X, Y, Width, LayerHeight)

                    ' The elevation of each layer's top boundary is labelled, except for the first
                    ' layer, and only with ShowMaterials on. The label sits to the right of the
                    ' column, or measured to end just left of it when the column was shifted.
                    If i > BinaryResources.GetInt(0) Then
                        If ShowMaterials Then
                            theElevText = Math.Round(BoringSection.Layers(i).EL, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61950) & plListIn.ProjectInfo.LengthUnit
                            If Not ShowRightSideLayerDepth Then
                                oGraphics.DrawString(theElevText, PropertyFont, BrushText, X + Width + BinaryResources.GetInt(3), Y - PropertyFont.Size)
                            Else
                                oGraphics.DrawString(theElevText, PropertyFont, BrushText, X - oGraphics.MeasureString(theElevText, PropertyFont).Width - BinaryResources.GetFloat(2), Y - PropertyFont.Size)
                            End If
                        End If
                    End If
                    ' The text block is centred vertically: Y plus the spare height (LayerHeight
                    ' minus DepthText) times the same resource factor used for horizontal
                    ' centring. The clamp keeps the block from starting above the rectangle when
                    ' DepthText exceeds LayerHeight.
                    YFINAL = CInt(Y + (LayerHeight - DepthText(i)) * BinaryResources.GetDouble(17))
                    YFINAL = Math.Max(YFINAL, Y)

                    theText = theLayers(BoringSection.Layers(i).SoilTypeIndex).Name & sDrainage(i)
                    ' Each line is centred on the column by measuring its rendered width with the
                    ' given font. YFINAL then advances by one line height after every line drawn.
                    oGraphics.DrawString(theText, SectionTitleFont, BrushText, CSng(X + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(theText, SectionTitleFont).Width), CSng(YFINAL))
                    YFINAL = YFINAL + fSizeTitle

                    ' Rock layers using a strength model get four extra lines: strength index, Mi,
                    ' disturbance and intact strength. Each line advances YFINAL by a resource
                    ' multiple of fSizeProperty, and ShowRock is set for the test below.
                    Dim ShowRock As Boolean = CBool(BinaryResources.GetInt(0))
                    If theLayers(BoringSection.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(16) AndAlso theLayers(BoringSection.Layers(i).SoilTypeIndex).RockStrengthModel >= BinaryResources.GetInt(0) Then
                        ShowRock = CBool(BinaryResources.GetInt(1))
                        theText = TextDecoder.Decode("", 60206) & theLayers(BoringSection.Layers(i).SoilTypeIndex).GeologicalStrengthIndex
                        oGraphics.DrawString(theText, PropertyFont, BrushText, CSng(X - BinaryResources.GetInt(21) + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(theText, PropertyFont).Width), CSng(YFINAL))
                        YFINAL = YFINAL + BinaryResources.GetInt(3) * fSizeProperty
                        theText = TextDecoder.Decode("", 62275) & theLayers(BoringSection.Layers(i).SoilTypeIndex).HoekBrownMi
                        oGraphics.DrawString(theText, PropertyFont, BrushText, CSng(X - BinaryResources.GetInt(21) + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(theText, PropertyFont).Width), CSng(YFINAL))
                        YFINAL = YFINAL + BinaryResources.GetInt(3) * fSizeProperty
                        theText = TextDecoder.Decode("", 57615) & theLayers(BoringSection.Layers(i).SoilTypeIndex).HoekBrownDisturbance
                        oGraphics.DrawString(theText, PropertyFont, BrushText, CSng(X - BinaryResources.GetInt(21) + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(theText, PropertyFont).Width), CSng(YFINAL))
                        YFINAL = YFINAL + BinaryResources.GetInt(3) * fSizeProperty
                        theText = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 57539) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).IntactStrength, BinaryResources.GetInt(3)) & plListIn.ProjectInfo.ModulusUnit
                        oGraphics.DrawString(theText, PropertyFont, BrushText, CSng(X - BinaryResources.GetInt(21) + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(theText, PropertyFont).Width), CSng(YFINAL))
                        YFINAL = YFINAL + BinaryResources.GetInt(3) * fSizeProperty
                    End If

                    ' Property lines are drawn only with ShowMaterials on. The unit-weight line is
                    ' drawn whenever it is non-empty. The cu and phi lines are drawn only when
                    ' ShowRock was set above and their values exceed the threshold.
                    If ShowMaterials Then
                        If sst(i) <> "" Then
                            oGraphics.DrawString(sst(i), PropertyFont, BrushText, CSng(X + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(sst(i), PropertyFont).Width), CSng(YFINAL))
                            YFINAL = YFINAL + fSizeProperty
                        End If

                        If ShowRock Then
                            If cu(i) > BinaryResources.GetDouble(8) Then
                                oGraphics.DrawString(scu(i), PropertyFont, BrushText, CSng(X + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(scu(i), PropertyFont).Width), CSng(YFINAL))
                                YFINAL = YFINAL + fSizeProperty
                            End If
                            If PHI(i) > BinaryResources.GetDouble(8) Then
                                oGraphics.DrawString(sphi(i), PropertyFont, BrushText, CSng(X + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(sphi(i), PropertyFont).Width), CSng(YFINAL))
                                YFINAL = YFINAL + fSizeProperty
                            End If
                        End If
                        ' The stiffness line is offset left by the same amount as the rock lines,
                        ' and advances YFINAL by a resource multiple of the property line height.
                        If ShowStiffness Then
                            oGraphics.DrawString(sMat(i), PropertyFont, BrushText, CSng(X - BinaryResources.GetInt(21) + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(sMat(i), PropertyFont).Width), CSng(YFINAL))
                            YFINAL = YFINAL + BinaryResources.GetInt(3) * fSizeProperty
                        End If

                        ' The soil-change note for this layer and stage is drawn near the
                        ' rectangle's top-left corner. Any exception from building it is
                        ' swallowed, so the remaining layers still draw.
                        Try
                            theText = SoilChangeFunctions.RETURN_SoilChangeString(plListIn.SoilChanges, BoringSection.Layers(i).SoilTypeIndex, StageNo, plListIn.ProjectInfo.UnitSystem, theLayers, i, BoringSection, plListIn.ProjectInfo)
                            If theText <> "" Then oGraphics.DrawString(theText, PropertyFont, BrushText, CSng(X + BinaryResources.GetInt(45)), CSng(Y + BinaryResources.GetInt(3)))
                        Catch ex As Exception

                        End Try

                        ' The anisotropy note is drawn at the current YFINAL only when
                        ' AnisotropyMode exceeds the resource threshold and matches one of the two
                        ' cases. YFINAL advances one property line whenever the outer test passes.
                        If theLayers(BoringSection.Layers(i).SoilTypeIndex).AnisotropyMode > BinaryResources.GetInt(1) Then
                            Select Case theLayers(BoringSection.Layers(i).SoilTypeIndex).AnisotropyMode
                                Case BinaryResources.GetInt(0)
                                    oGraphics.DrawString(TextDecoder.Decode("", 60526) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).AnisotropyRatio, BinaryResources.GetInt(2)), PropertyFont, BrushText, CSng(X + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(TextDecoder.Decode("", 62015) & Math.Round(theLayers(BoringSection.Layers(i).SoilTypeIndex).AnisotropyRatio, BinaryResources.GetInt(2)), PropertyFont).Width), CSng(YFINAL))
                                Case BinaryResources.GetInt(3)
                                    oGraphics.DrawString(TextDecoder.Decode("", 59723), PropertyFont, BrushText, CSng(X + Width / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * oGraphics.MeasureString(TextDecoder.Decode("", 59723), PropertyFont).Width), CSng(YFINAL))
                            End Select
                            YFINAL = YFINAL + fSizeProperty
                        End If
                    End If

                Next

                ' The boring name goes at the bottom of the window, just above row TopY plus (Ymax
                ' minus Ymin) times y0. It is drawn only while ShowTextBoxes is off and uses the
                ' already-shifted X, so it follows the column.
                If Not UnitConversions.ShowTextBoxes Then
                    theText = BoringSection.Name
                    YTitle = CInt(TopY + (InputSoilProfilesLimits.Ymax - InputSoilProfilesLimits.Ymin) * y0)
                    oGraphics.DrawString(theText, SectionTitleFont, BrushText, CSng(X + Width / BinaryResources.GetDouble(11) - theText.Length * BinaryResources.GetDouble(100)), CSng(YTitle - BinaryResources.GetInt(26)))
                End If
            End If

        End Sub

    End Class
End Module
