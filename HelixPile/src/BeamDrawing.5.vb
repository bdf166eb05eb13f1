Imports System.Drawing.Drawing2D

Partial Friend Module BeamDrawing

    Partial Public Class WallElement

        Public Sub Draw_ShearEnvelopeGlobal(ByRef gfx As System.Drawing.Graphics, ByRef element As WallElement, ByVal settings As GraphDrawing2.GraphSettings, ByVal xScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef plotArea As GraphDrawing2.GraphSettings, ByRef labelFont As Font, ByRef showValues As Boolean, ByRef section As SummaryTableBuilder.DesignSection, ByRef walls() As WallDesign.Wall, ByRef stageIndex As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim linePen As New Pen(Color.DarkBlue) With {.Width = 2}
            Dim textBrush As New SolidBrush(Color.Black)
            Dim valueBrush As New SolidBrush(Color.Black)

            Dim index, pointIndex As Integer
            Dim title As String
            Dim savedSymbols As Boolean
            Dim decimals As Integer = 1
            Dim thickness As Double

            Try


                ' The layer's ShowSymbols flag is shared state. It is saved here and written back
                ' after the Try block, so the restore still runs when drawing throws.
                savedSymbols = GroundLayers(20).ShowSymbols
                GroundLayers(20).ShowSymbols = False
                ' WallProperty maps the stage to an index into walls. That wall's S value is
                ' handed to the graph routine in the thickness position.
                thickness = walls(element.WallProperty(stageIndex)).S

                ' Each row of ShearI gets three slots: two hold the values at one level and the
                ' third stays at zero. With ShearI rows 0..4, pointCount = 4*3+1 = 13, so values
                ' and levels run 0..13. The rows fill slots 0-1, 3-4, ... 12-13, while slots 2, 5,
                ' 8 and 11 keep value 0 and level 0.
                Dim pointCount As Integer = (element.ShearI.GetUpperBound(0) * 3) + 1
                ' A second dimension of 0 gives a single-series column, which is the shape
                ' Draw_NewSinglePointGraph takes as its values.
                Dim values(pointCount, 0) As Double
                Dim levels(pointCount) As Double
                title = info.Material & "" & info.Panel

                ' Area fill is requested only when the design section uses springs, and both graph
                ' calls below share this flag.
                Dim fillArea As Boolean
                fillArea = False


                ''Draw Envelope Block

                If section.UseSprings Then fillArea = True

                ' This loop is bounded by Costs, and slot index*3+1 must stay inside the arrays
                ' sized from ShearI. Otherwise the index error lands in the empty Catch and the
                ' rest of the plot is not drawn.
                For index = 0 To element.Costs.GetUpperBound(0) Step 1
                    pointIndex = index * 3
                    values(pointIndex, 0) = element.EnvelopeMaxPrimary(index)
                    values(pointIndex + 1, 0) = element.Costs(index)
                    ' Both points of a pair share one elevation, so each level carries two values
                    ' at the same height.
                    levels(pointIndex) = element.Elevations(index)
                    levels(pointIndex + 1) = element.Elevations(index)
                Next

                Draw_NewSinglePointGraph(gfx, 0, values, levels, thickness, settings, GroundLayers(20), xScale, element.XPosition, originX, originY, showValues, title, 1, GroundLayers(20).FillBrush, False, plotArea, decimals, element.ElasticModulusMajor, element.Compliance, labelFont, fillArea)

                ' The second pass overwrites only the value slots, and the levels keep the
                ' elevations from the first loop. Slots beyond EnvelopeMinSecondary's range keep
                ' the values written by the first pass.
                For index = 0 To element.EnvelopeMinSecondary.GetUpperBound(0) Step 1
                    pointIndex = index * 3
                    values(pointIndex, 0) = element.EnvelopeMaxSecondary(index)
                    values(pointIndex + 1, 0) = element.EnvelopeMinSecondary(index)
                Next

                ' This call uses the same styling and arguments as the first one, so the two
                ' curves differ only in their values.
                Draw_NewSinglePointGraph(gfx, 0, values, levels, thickness, settings, GroundLayers(20), xScale, element.XPosition, originX, originY, showValues, title, 1, GroundLayers(20).FillBrush, False, plotArea, decimals, element.ElasticModulusMajor, element.Compliance, labelFont, fillArea)


            Catch ex As Exception
            End Try

            ' Restores the layer's symbol setting whatever happened inside the Try.
            GroundLayers(20).ShowSymbols = savedSymbols

        End Sub
        ''' <summary>
        ''' When DrawCurve is set, plots the stage's axial force column against the element
        ''' elevations, with each value divided by 9.8. It uses the layer 74 style and the layer 19
        ''' fill brush. Value labels follow UnitConversions.ShowMeshLines rather than the showValues
        ''' argument.
        ''' </summary>
        Public Sub Draw_AxialForce(ByRef gfx As System.Drawing.Graphics, ByVal stageIndex As Integer, ByRef element As WallElement, ByVal settings As GraphDrawing2.GraphSettings, ByVal xScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef showValues As Boolean, ByRef plotArea As GraphDrawing2.GraphSettings, ByRef labelFont As Font, ByRef walls() As WallDesign.Wall, ByRef info As ProjectInfoHelper.ProjectInfo2)

            Dim linePen As New Pen(Color.Black) With {.Width = 2}
            Dim textBrush As New SolidBrush(Color.Black)
            Dim valueBrush As New SolidBrush(Color.Black)
            Dim markerBrush As New SolidBrush(Color.Blue)


            Dim maxForce, minForce As Double
            Dim index As Integer
            Dim title As String
            Dim decimals As Integer

            ' This is read before the DrawCurve test, so walls and WallProperty(stageIndex) must
            ' be valid even when nothing is drawn.
            Dim thickness As Double = walls(element.WallProperty(stageIndex)).S


            decimals = 1

            If settings.DrawCurve = True Then


                If UnitConversions.ShowMeshLines = True Then
                    maxForce = element.AxialForceMax(stageIndex)
                    minForce = element.AxialForceMin(stageIndex)
                    For index = 0 To element.Elevations.GetUpperBound(0)
                        Dim startForce As Double = element.AxialForce(index, stageIndex)
                        Dim endForce As Double = element.AxialForce(index, stageIndex)
                    Next

                End If

                title = info.Material & "" & info.Panel
                ' index is first used to size the one-column values array from AxialForce's row
                ' count, then reused as the loop counter.
                index = element.AxialForce.GetUpperBound(0)
                Dim values(index, 0) As Double

                For index = 0 To element.AxialForce.GetUpperBound(0)
                    ' Example: a stored force of 98 is plotted as 98 / 9.8 = 10.
                    values(index, 0) = element.AxialForce(index, stageIndex) / 9.8
                Next

                ' Unlike the envelope plot, no fill flag or capacity arrays are passed, and labels
                ' use one decimal.
                Draw_NewSinglePointGraph(gfx, 0, values, element.Elevations, thickness, settings, GroundLayers(74), xScale, element.XPosition, originX, originY, UnitConversions.ShowMeshLines, title, GroundLayers(74).Priority, GroundLayers(19).FillBrush, False, plotArea, decimals, labelFont)

            End If

        End Sub
        ''' <summary>
        ''' Works on this instance's own arrays rather than on an element argument. It draws the
        ''' AxialGrid and AxialLoadJ columns for the stage, which PassParatieResults fills from the
        ''' first and second axial entry of each row, as a double-point graph in the layer 80 style.
        ''' When ShowMeshLines is on, it then labels the most negative and most positive of those
        ''' values at their elevations, joined with wz.dl and the title built from the project info.
        ''' </summary>
        Public Sub Draw_Hoop(ByRef gfx As System.Drawing.Graphics, ByVal stageIndex As Integer, ByVal settings As GraphDrawing2.GraphSettings, ByVal xScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef plotArea As GraphDrawing2.GraphSettings, ByRef labelFont As Font, ByRef stageSettings As StageListHelpers.StageSettings, ByRef walls() As WallDesign.Wall, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim linePen As New Pen(Color.DarkBlue) With {.Width = 2}
            Dim fillBrush As New SolidBrush(Color.Black)
            Dim index, labelY, labelX As Integer
            Dim textBrush As New SolidBrush(Color.Black)
            Dim yScale As Double = settings.YScale
            Dim maxValue, minValue, maxLevel, minLevel As Double
            Dim title, label As String
            Dim decimals As Integer = 1
            Dim thickness As Double = walls(WallProperty(stageIndex)).S

            Dim lastIndex As Integer
            Dim labelWidth As Double

            lastIndex = ShearI.GetUpperBound(0)

            title = info.Material & "" & info.Panel


            ' The full two-dimensional arrays are passed with stageIndex, so the graph routine
            ' picks the stage column itself. Its own value labels are switched off here, and only
            ' the extreme labels below are drawn.
            Draw_NewDoublePointGraph(gfx, stageIndex, AxialGrid, AxialLoadJ, Elevations, thickness, settings, GroundLayers(80), xScale, XPosition, originX, originY, False, title, GroundLayers(80).Priority, GroundLayers(80).FillBrush, False, plotArea, decimals, labelFont)

            If UnitConversions.ShowMeshLines Then
                ' minValue and maxValue start at 0, so the minimum only moves for negative values
                ' and the maximum only for positive ones. Both columns are scanned in the same
                ' pass, and a later equal value does not replace the recorded level.
                For index = 0 To AxialGrid.GetUpperBound(0)
                    If AxialGrid(index, stageIndex) < minValue Then
                        minValue = AxialGrid(index, stageIndex)
                        minLevel = Elevations(index)
                    End If

                    If AxialGrid(index, stageIndex) > maxValue Then
                        maxValue = AxialGrid(index, stageIndex)
                        maxLevel = Elevations(index)
                    End If

                    If AxialLoadJ(index, stageIndex) < minValue Then
                        minValue = AxialLoadJ(index, stageIndex)
                        minLevel = Elevations(index)
                    End If

                    If AxialLoadJ(index, stageIndex) > maxValue Then
                        maxValue = AxialLoadJ(index, stageIndex)
                        maxLevel = Elevations(index)
                    End If

                Next



                ' Screen y grows downward from Ymax. Example: originY 50, Ymax 0, level -5 and
                ' yScale 10 give 50 + 5*10 = 100. labelX and labelY are Integer, so the positions
                ' are rounded to whole pixels.
                labelY = originY + (settings.Ymax - minLevel) * yScale
                labelX = plotArea.CustomPosition.X + minValue * xScale

                ' Skipped when no value went below zero. The label is right-aligned 4 px left of
                ' the point using its measured width, and raised 9 px.
                If minValue < 0 Then

                    label = System.Math.Round(minValue, decimals) & wz.dl & title
                    labelWidth = gfx.MeasureString(label, labelFont).Width
                    gfx.DrawString(label, labelFont, textBrush, labelX - 4 - labelWidth, labelY - 9)
                End If

                labelY = originY + (settings.Ymax - maxLevel) * yScale
                labelX = plotArea.CustomPosition.X + maxValue * xScale

                ' The maximum label uses a fixed 9 px gap to the right of the point instead of a
                ' measured width.
                If maxValue > 0 Then

                    label = System.Math.Round(maxValue, decimals) & wz.dl & title
                    labelWidth = 9
                    gfx.DrawString(label, labelFont, textBrush, labelX + labelWidth, labelY - 9)

                End If

            End If


        End Sub
        ''' <summary>
        ''' Draws a vertical strip of coloured bars, one per segment between consecutive elevations.
        ''' Each bar's colour comes from the rounded ratio of MomentI to the matching moment
        ''' capacity at the stage. Zero or negative moments are divided by StiffnessMatrix and
        ''' positive ones by ModulusTop, which CopyWallCapToElement fills from CapacityNegative and
        ''' CapacityPositive. With ShowMeshLines on, the largest J-end ratio is written beside the
        ''' strip at its elevation.
        ''' </summary>
        Public Sub Draw_MomentRatio(ByRef gfx As System.Drawing.Graphics, ByVal stageIndex As Integer, ByRef element As WallElement, ByVal settings As GraphDrawing2.GraphSettings, ByVal originX As Double, ByVal originY As Double, ByRef labelFont As Font, ByRef walls() As WallDesign.Wall)

            Dim linePen As New Pen(Color.Black) With {.Width = 2}
            Dim index, barLeft, barRight, barTop, barBottom, barWidth, barHeight As Integer
            Dim textBrush As New SolidBrush(Color.Black)
            Dim outlineBrush As New SolidBrush(Color.Black)
            Dim ratioI, ratioJ As Double
            Dim X_Scale As Double = settings.XScale
            Dim EL_Scale As Double = settings.YScale
            Dim ratioBrush As New SolidBrush(Color.Blue)
            Dim roundedRatio As Double
            ' These are the defaults for the control label: if no ratio exceeds 0, the label reads
            ' 0 at the element top.
            Dim controlLevel As Double = element.Top
            Dim ControlRatio As Double = 0
            Dim Width As Double = walls(element.WallProperty(stageIndex)).Width

            If settings.DrawCurve = True Then

                Dim objGraphicsPath As New GraphicsPath

                ' Left edge in pixels. Example: originX 10, XPosition 2, Xmin 0 and X_Scale 20
                ' give 10 + 2*20 = 50.
                barLeft = originX + (element.XPosition - settings.Xmin) * X_Scale
                barRight = barLeft + Width * X_Scale
                barTop = originY + (settings.Ymax - element.Elevations(0)) * EL_Scale
                ' The minimum bar width is 9.8, which becomes 10 when stored in the Integer
                ' barWidth.
                barWidth = Math.Max(Width * X_Scale, 9.8)


                ' Starts at 1 because each bar spans from Elevations(index-1), held in barTop, to
                ' Elevations(index). So n+1 elevations give n bars, and row 0's moments never
                ' colour a bar.
                For index = 1 To element.Elevations.GetUpperBound(0)

                    barBottom = originY + (settings.Ymax - element.Elevations(index)) * EL_Scale
                    ' Bars are at least 2 px tall, so very short segments stay visible.
                    barHeight = Math.Max(Math.Abs(barTop - barBottom), 2)

                    Try

                        ' The sign picks the capacity. Example: MomentI -150 with StiffnessMatrix
                        ' -300 gives 0.5, and MomentI 200 with ModulusTop 400 also gives 0.5.
                        ' Dividing a Double by a zero capacity yields infinity or NaN rather than
                        ' throwing.
                        If element.MomentI(index, stageIndex) <= 0 Then
                            ratioI = Math.Abs(element.MomentI(index, stageIndex) / element.StiffnessMatrix(index, stageIndex))
                        Else
                            ratioI = Math.Abs(element.MomentI(index, stageIndex) / element.ModulusTop(index, stageIndex))
                        End If

                        If element.MomentJ(index, stageIndex) <= 0 Then
                            ratioJ = Math.Abs(element.MomentJ(index, stageIndex) / element.StiffnessMatrix(index, stageIndex))
                        Else
                            ratioJ = Math.Abs(element.MomentJ(index, stageIndex) / element.ModulusTop(index, stageIndex))
                        End If

                        ' The control value follows the J-end ratio, while the colour follows the
                        ' I-end ratio.
                        If UnitConversions.ShowMeshLines = True Then
                            If ratioJ > ControlRatio Then
                                controlLevel = element.Elevations(index)
                                ControlRatio = ratioJ
                            End If
                        End If

                        ' The ratio is rounded to a whole number before the colour lookup, using
                        ' Math.Round's default round-half-to-even rule. So 0.4 and 0.5 both give
                        ' 0, and 0.6 and 1.5 give 1 and 2.
                        roundedRatio = Math.Round(ratioI, 0)
                        ratioBrush.Color = UnitConversions.interpolatedColor(roundedRatio)

                    Catch Ex As Exception
                        ' Any failure while reading the arrays or looking up the colour paints
                        ' that bar red instead of aborting the strip.
                        ratioBrush.Color = Color.Red
                    End Try

                    ' The extra pixel of height extends the bar one pixel past barBottom, where
                    ' the next bar starts, so consecutive bars overlap and leave no gap.
                    gfx.FillRectangle(ratioBrush, barLeft, barTop, barWidth, barHeight + 1)
                    barTop = barBottom

                Next

                If UnitConversions.ShowMeshLines Then
                    barBottom = originY + (settings.Ymax - controlLevel) * EL_Scale - 9
                    ' The text sits 4 px right of the strip and 9 px above the control elevation.
                    gfx.DrawString(Math.Round(ControlRatio, 2), labelFont, textBrush, barRight + 4, barBottom)
                End If

            End If

        End Sub
        ''' <summary>
        ''' Draws the same bar strip as Draw_MomentRatio, but coloured by the stage's StressCheck
        ''' values with no sign-based capacity choice. The control label is found in a separate pass
        ''' after drawing. It shows the largest StressCheck over all rows, including row 0, which no
        ''' bar shows.
        ''' </summary>
        Public Sub Draw_CombinedRatio(ByRef gfx As System.Drawing.Graphics, ByVal stageIndex As Integer, ByRef element As WallElement, ByVal settings As GraphDrawing2.GraphSettings, ByVal originX As Double, ByVal originY As Double, ByRef labelFont As Font, ByRef walls() As WallDesign.Wall)

            Dim controlLevel, EL_Scale As Double
            Dim index, barLeft, barRight, barTop, barBottom, barWidth, barHeight As Integer
            Dim linePen As New Pen(Color.Black) With {.Width = 2}
            Dim textBrush As New SolidBrush(Color.Black)
            Dim outlineBrush As New SolidBrush(Color.Black)

            Dim roundedRatio As Double

            Dim ControlRatio As Double
            Dim X_Scale As Double = settings.XScale
            Dim ratioBrush As New SolidBrush(Color.Blue)
            Dim wallWidth As Double = walls(element.WallProperty(stageIndex)).Width

            EL_Scale = settings.YScale

            If settings.DrawCurve = True Then

                Dim objGraphicsPath As New GraphicsPath

                barLeft = originX + (element.XPosition - settings.Xmin) * X_Scale
                barRight = barLeft + wallWidth * X_Scale
                barTop = originY + (settings.Ymax - element.Elevations(0)) * EL_Scale
                barWidth = Math.Max(wallWidth * X_Scale, 9.8)

                For index = 1 To element.Elevations.GetUpperBound(0)

                    barBottom = originY + (settings.Ymax - element.Elevations(index)) * EL_Scale
                    barHeight = Math.Max(Math.Abs(barTop - barBottom), 2)

                    Try

                        ' Example: a StressCheck of 0.87 rounds to 1 before the colour lookup. Any
                        ' exception turns the bar red.
                        roundedRatio = Math.Round(element.StressCheck(index, stageIndex), 0)
                        ratioBrush.Color = UnitConversions.interpolatedColor(roundedRatio)

                    Catch Ex As Exception
                        ratioBrush.Color = Color.Red
                    End Try

                    gfx.FillRectangle(ratioBrush, barLeft, barTop, barWidth, barHeight + 1)
                    barTop = barBottom

                Next

                If UnitConversions.ShowMeshLines Then
                    controlLevel = element.Top
                    ControlRatio = 0
                    ' Only strictly positive values replace the defaults, so if every value is at
                    ' or below 0 the label reads 0 at element Top. On ties, the first row found is
                    ' kept.
                    For index = 0 To element.Elevations.GetUpperBound(0)
                        If element.StressCheck(index, stageIndex) > ControlRatio Then
                            controlLevel = element.Elevations(index)
                            ControlRatio = element.StressCheck(index, stageIndex)
                        End If
                    Next

                    barBottom = originY + (settings.Ymax - controlLevel) * EL_Scale - 9
                    gfx.DrawString(Math.Round(ControlRatio, 2), labelFont, textBrush, barRight + 4, barBottom)

                End If

            End If

        End Sub
        ''' <summary>
        ''' Draws the same bar strip and control label as Draw_CombinedRatio, driven by StressCheckV
        ''' instead of StressCheck.
        ''' </summary>
        Public Sub Draw_ShearRatio(ByRef gfx As System.Drawing.Graphics, ByVal stageIndex As Integer, ByRef element As WallElement, ByVal settings As GraphDrawing2.GraphSettings, ByVal originX As Double, ByVal originY As Double, ByRef labelFont As Font, ByRef walls() As WallDesign.Wall)

            Dim controlLevel, EL_Scale As Double
            Dim index, barLeft, barRight, barTop, barBottom, barWidth, barHeight As Integer
            Dim linePen As New Pen(Color.Black) With {.Width = 2}
            Dim textBrush As New SolidBrush(Color.Black)
            Dim outlineBrush As New SolidBrush(Color.Black)

            Dim roundedRatio As Double

            Dim ControlRatio As Double
            Dim X_Scale As Double = settings.XScale
            Dim ratioBrush As New SolidBrush(Color.Blue)
            Dim wallWidth As Double = walls(element.WallProperty(stageIndex)).Width

            EL_Scale = settings.YScale

            If settings.DrawCurve = True Then

                Dim objGraphicsPath As New GraphicsPath

                barLeft = originX + (element.XPosition - settings.Xmin) * X_Scale
                barRight = barLeft + wallWidth * X_Scale
                barTop = originY + (settings.Ymax - element.Elevations(0)) * EL_Scale
                barWidth = Math.Max(wallWidth * X_Scale, 9.8)

                For index = 1 To element.Elevations.GetUpperBound(0)

                    barBottom = originY + (settings.Ymax - element.Elevations(index)) * EL_Scale
                    barHeight = Math.Max(Math.Abs(barTop - barBottom), 2)

                    Try

                        ' The rounded whole-number ratio picks the bar colour, and errors fall
                        ' back to red.
                        roundedRatio = Math.Round(element.StressCheckV(index, stageIndex), 0)
                        ratioBrush.Color = UnitConversions.interpolatedColor(roundedRatio)

                    Catch Ex As Exception
                        ratioBrush.Color = Color.Red
                    End Try

                    gfx.FillRectangle(ratioBrush, barLeft, barTop, barWidth, barHeight + 1)
                    barTop = barBottom

                Next

                If UnitConversions.ShowMeshLines Then
                    controlLevel = element.Top
                    ControlRatio = 0
                    ' The scan includes row 0 and keeps the first row that holds the largest
                    ' positive StressCheckV.
                    For index = 0 To element.Elevations.GetUpperBound(0)
                        If element.StressCheckV(index, stageIndex) > ControlRatio Then
                            controlLevel = element.Elevations(index)
                            ControlRatio = element.StressCheckV(index, stageIndex)
                        End If
                    Next

                    barBottom = originY + (settings.Ymax - controlLevel) * EL_Scale - 9
                    gfx.DrawString(Math.Round(ControlRatio, 2), labelFont, textBrush, barRight + 4, barBottom)

                End If

            End If

        End Sub

        ''' <summary>
        ''' When DrawCurve is set, plots the stage's StressCheck column as a single-point graph with
        ''' two decimals. It uses the layer 76 style, the layer 74 priority and the layer 19 fill
        ''' brush. The value 9.8 is passed where the other plots pass wall thickness.
        ''' </summary>
        Public Sub Draw_WallCombinedRatioDiagram(ByRef gfx As System.Drawing.Graphics, ByVal stageIndex As Integer, ByRef element As WallElement, ByVal settings As GraphDrawing2.GraphSettings, ByVal xScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef showValues As Boolean, ByRef plotArea As GraphDrawing2.GraphSettings, ByRef labelFont As Font)

            Dim linePen As New Pen(Color.Black) With {.Width = 2}
            Dim textBrush As New SolidBrush(Color.Black)
            Dim valueBrush As New SolidBrush(Color.Black)
            Dim markerBrush As New SolidBrush(Color.Blue)

            Dim index, lastIndex As Integer
            Dim title As String
            Dim ratio As Double
            Dim decimals As Integer = 2

            If settings.DrawCurve = True Then

                If UnitConversions.ShowMeshLines = True Then
                    lastIndex = element.Elevations.GetUpperBound(0)
                    For index = 0 To lastIndex
                        ratio = element.StressCheck(index, stageIndex) / 9.8
                        ratio = element.StressCheck(index, stageIndex)

                    Next

                End If

                title = wz.ch
                ' values is sized from StressCheck's rows but filled over AxialForce's rows, so
                ' AxialForce must have no more rows than StressCheck.
                index = element.StressCheck.GetUpperBound(0)
                Dim values(index, 0) As Double


                For index = 0 To element.AxialForce.GetUpperBound(0)
                    values(index, 0) = element.StressCheck(index, stageIndex)
                Next

                ' Value labels follow ShowMeshLines, not the showValues argument.
                Draw_NewSinglePointGraph(gfx, 0, values, element.Elevations, 9.8, settings, GroundLayers(76), xScale, element.XPosition, originX, originY, UnitConversions.ShowMeshLines, title, GroundLayers(74).Priority, GroundLayers(19).FillBrush, False, plotArea, decimals, labelFont)
            End If

        End Sub

        ''' <summary>
        ''' The shear counterpart of Draw_WallCombinedRatioDiagram: plots StressCheckV for the stage
        ''' in the layer 77 style, with the same priority, fill and fixed 9.8 width.
        ''' </summary>
        Public Sub Draw_WallShearRatioDiagram(ByRef gfx As System.Drawing.Graphics, ByVal stageIndex As Integer, ByRef element As WallElement, ByVal settings As GraphDrawing2.GraphSettings, ByVal xScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef showValues As Boolean, ByRef plotArea As GraphDrawing2.GraphSettings, ByRef labelFont As Font)

            Dim linePen As New Pen(Color.Black) With {.Width = 2}
            Dim textBrush As New SolidBrush(Color.Black)
            Dim valueBrush As New SolidBrush(Color.Black)
            Dim markerBrush As New SolidBrush(Color.Blue)

            Dim index, lastIndex As Integer
            Dim title As String
            Dim ratio As Double
            Dim decimals As Integer = 2

            If settings.DrawCurve = True Then

                If UnitConversions.ShowMeshLines = True Then
                    lastIndex = element.StressCheckV.GetUpperBound(0)
                    For index = 0 To lastIndex
                        ratio = element.StressCheckV(index, stageIndex) / 9.8
                        ratio = element.StressCheckV(index, stageIndex)

                    Next

                End If

                title = wz.ci
                ' Both the sizing and the filling use StressCheckV's row range, so no other array
                ' bounds this loop.
                index = element.StressCheckV.GetUpperBound(0)
                Dim values(index, 0) As Double


                For index = 0 To element.StressCheckV.GetUpperBound(0)
                    values(index, 0) = element.StressCheckV(index, stageIndex)
                Next

                Draw_NewSinglePointGraph(gfx, 0, values, element.Elevations, 9.8, settings, GroundLayers(77), xScale, element.XPosition, originX, originY, UnitConversions.ShowMeshLines, title, GroundLayers(74).Priority, GroundLayers(19).FillBrush, False, plotArea, decimals, labelFont)
            End If

        End Sub

        ''' <summary>
        ''' The moment counterpart: plots StressCheckM for the stage in the layer 43 style, with the
        ''' other graph arguments as in the combined and shear diagrams.
        ''' </summary>
        Public Sub Draw_WallMomentRatioDiagram(ByRef gfx As System.Drawing.Graphics, ByVal stageIndex As Integer, ByRef element As WallElement, ByVal settings As GraphDrawing2.GraphSettings, ByVal xScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef showValues As Boolean, ByRef plotArea As GraphDrawing2.GraphSettings, ByRef labelFont As Font)

            Dim linePen As New Pen(Color.Black) With {.Width = 2}
            Dim textBrush As New SolidBrush(Color.Black)
            Dim valueBrush As New SolidBrush(Color.Black)
            Dim markerBrush As New SolidBrush(Color.Blue)

            Dim index, lastIndex As Integer
            Dim title As String
            Dim ratio As Double
            Dim decimals As Integer = 2

            If settings.DrawCurve = True Then

                If UnitConversions.ShowMeshLines = True Then
                    lastIndex = element.Elevations.GetUpperBound(0)
                    For index = 0 To lastIndex
                        ratio = element.StressCheckM(index, stageIndex) / 9.8
                        ratio = element.StressCheckM(index, stageIndex)

                    Next

                End If

                title = wz.cj
                index = element.StressCheckM.GetUpperBound(0)
                Dim values(index, 0) As Double


                ' Filled over the rows of Elevations, so StressCheckM must have at least that many
                ' rows.
                For index = 0 To element.Elevations.GetUpperBound(0)
                    values(index, 0) = element.StressCheckM(index, stageIndex)
                Next

                Draw_NewSinglePointGraph(gfx, 0, values, element.Elevations, 9.8, settings, GroundLayers(43), xScale, element.XPosition, originX, originY, UnitConversions.ShowMeshLines, title, GroundLayers(74).Priority, GroundLayers(19).FillBrush, False, plotArea, decimals, labelFont)
            End If

        End Sub

        ''' <summary>
        ''' Builds the beam definition text for this element at the given stage through
        ''' PAR_GEN_BEAM. The section thickness comes from PAR_GEN_WALL_TH for the stage's wall
        ''' property. For wall type 17, the first user beam supplies both the thickness and a
        ''' material string instead. The chosen thickness is also written back through the thickness
        ''' argument.
        ''' </summary>
        Public Function GenerateParatieBeam(ByRef script As String, ByRef wallNames() As String, ByRef walls() As WallDesign.Wall, ByRef designDepth As Double, ByRef materialName As String, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef unitLabel As String, ByRef sectionLabel As String, ByRef stageIndex As Integer, ByRef thickness As Double, ByVal mode As Integer, ByRef retainingWall As WallAnalysis.RetainingWall, ByRef project As CountryLookup.ProjectModel, ByVal isFinal As Boolean) As String
            Dim propertyIndex As Integer = WallProperty(stageIndex)
            Dim trTop, rotTop, trBot, rotBot, topFixity, bottomFixity, beam As String
            Dim wallThickness As Double
            Dim beamMaterial As String

            ' materialName stays the beam material unless the type-17 branch below replaces it.
            wallThickness = PAR_GEN_WALL_TH(walls(propertyIndex), designDepth, info.UnitSystem, info, unitLabel, sectionLabel, False, mode, retainingWall, project, isFinal)
            beamMaterial = materialName
            If walls(propertyIndex).WallType = 17 Then
                wallThickness = walls(propertyIndex).UserBeams(0).Thickness
                ' The user material index is placed between wz.eo and wz.cp to form the material
                ' text.
                beamMaterial = wz.eo & CStr(walls(propertyIndex).UserBeams(0).UserMatIndex) & wz.cp

            End If

            thickness = wallThickness

            ' Every component starts as wz.eg and is switched to wz.fa only where its FIX flag is
            ' False. Each end string is translation followed by rotation. Example: FIX_TR_top True
            ' and FIX_ROT_top False give wz.eg & wz.fa.
            trTop = wz.eg
            rotTop = wz.eg
            trBot = wz.eg
            rotBot = wz.eg

            If FIX_ROT_bot = False Then rotBot = wz.fa

            If FIX_ROT_top = False Then rotTop = wz.fa

            If FIX_TR_bot = False Then trBot = wz.fa

            If FIX_TR_top = False Then trTop = wz.fa

            topFixity = trTop & rotTop

            bottomFixity = trBot & rotBot

            ' The beam spans this element's Bottom to Top and is named from wallNames at
            ' WallIndex. IsSlave is passed through unchanged.
            beam = PAR_GEN_BEAM(script, wallNames(WallIndex), Bottom, Top, beamMaterial, wallThickness, bottomFixity, topFixity, IsSlave)

            Return beam

        End Function

        ''' <summary>
        ''' Returns text only at stages where the element's active state changes. It returns the
        ''' wz.fb form when the element becomes active and the wz.awy form when it becomes inactive,
        ''' each with prefix, beam name and wz.afd. Example with IsActive F, T, T, F: stage 0 gives
        ''' empty text, stage 1 the wz.fb form, stage 2 empty text and stage 3 the wz.awy form.
        ''' </summary>
        Public Function AddParatieBeam(ByRef beamName As String, ByRef stageIndex As Integer, ByRef prefix As String) As String
            Dim command As String = ""

            ' Stage 0 has no previous stage to compare with, so it produces text only when the
            ' element is active.
            If stageIndex = 0 Then
                If IsActive(stageIndex) = True Then
                    command = prefix & wz.fb & beamName & wz.afd

                End If
            Else
                If IsActive(stageIndex) <> IsActive(stageIndex - 1) Then
                    If IsActive(stageIndex) = True Then
                        command = prefix & wz.fb & beamName & wz.afd
                    Else
                        command = prefix & wz.awy & beamName & wz.afd
                    End If

                End If
            End If

            If command <> "" Then
                Return command
            Else
                Return ""
            End If

        End Function

    End Class


End Module
