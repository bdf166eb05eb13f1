Imports System.Math

Partial Module PlanDrawing
    Partial Public Class PlanRenderer

        ''' <summary>
        ''' Draws a strut in plan. For an active stage it draws one beam, or two members with flange
        ''' braces between them, through PlanRenderer2.DrawPlan_Beam. Only when angle equals a
        ''' resource value does it go on to draw unbraced-length ticks and a prestress label along a
        ''' horizontal line.
        ''' </summary>
        Public Shared Sub DrawPlan_Strut(ByRef canvas As Graphics, ByRef support As SoilReinforcement.Support, ByRef section As StrutFunctions.StrutSection, ByRef stage As Integer, ByVal originX As Integer, ByVal originY As Integer, ByRef yCoord As Double, ByRef graph As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef design As SummaryTableBuilder.DesignSection, ByRef xCoord As Double, ByRef angle As Double, ByRef model As CountryLookup.ProjectModel)
            'Purpose: draw strut  plan 
            Dim sectionIndex, startPixel, endPixel, linePixel, lineEndPixel, pixel, pixelTop, pixelBottom As Integer
            Dim linePen As New Pen(Color.DimGray)
            Dim flangePen As New Pen(Color.DimGray)
            Dim zoomX, zoomY As Double
            Dim directionX, directionY As Integer
            Dim refX, refY As Double
            Dim label As String
            Dim labelX, lowerTickTop, lowerTickBottom As Single
            Dim labelBrush As New SolidBrush(Color.LightGray)
            zoomX = graph.XScale
            zoomY = graph.YScale
            'defines the axis directions and reference coordinates for the given beam
            If graph.ReverseXAxis = False Then
                ' Unreversed axes measure from Xmin. Reversed axes measure from Xmax with
                ' direction -1, so pixels grow from the maximum end. graph.DrawCurve picks the Y
                ' direction and reference the same way.
                directionX = BinaryResources.GetInt(0)
                refX = graph.Xmin
            Else
                directionX = -1
                refX = graph.Xmax
            End If
            If graph.DrawCurve = False Then
                directionY = BinaryResources.GetInt(0)
                refY = graph.Ymin
            Else
                directionY = -1
                refY = graph.Ymax
            End If
            Dim path As New Drawing2D.GraphicsPath
            Dim braceSpacingV, braceSpacingH, outerSize, innerSize As Double
            Dim widthScale As Double = projectInfo.Span
            Dim beam As New SteelBeamXml.SteelBeamSection()
            Dim rotation As Double

            Dim HstrFirst As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim HstrSeco As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim FlgBrFirst As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim FlgBrSeco As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim zoom, scaledSpan As Double

            ' Beams are drawn only for stages where the support is active. An inactive strut draws
            ' no beam here.
            If support.IsActive(stage) = True Then
                HstrFirst.Y = yCoord : HstrFirst.X = xCoord
                zoom = graph.XScale
                scaledSpan = zoom * widthScale
                ' The beam section and its rotation come from model.Corners(sectionIndex), not
                ' from the section argument, which is used only for the sizes further down.
                StrutFunctions.Pass_Strut_To_Beam(model.Corners(sectionIndex), beam)
                rotation = model.Corners(sectionIndex).BeamData.Rotation
                If model.Corners(sectionIndex).IsDoubleMember = False Then
                    ' The second end is the free length along the plan direction angle, shortened
                    ' by the cosine of support.Angle times a resource ratio. For example, xCoord =
                    ' 0, angle = 0 and Lfree = 5 leave Y at yCoord and put X at 5 times that
                    ' cosine.
                    HstrSeco.Y = yCoord + support.Lfree * Sin(angle) * Cos(support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) : HstrSeco.X = xCoord + support.Lfree * Cos(angle) * Cos(support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    PlanRenderer2.DrawPlan_Beam(canvas, beam, originX, originY, graph, zoom, scaledSpan, HstrFirst, HstrSeco, rotation, BinaryResources.GetDouble(8), BinaryResources.GetInt(1), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Nothing, Brushes.Crimson, BinaryResources.GetInt(0))
                Else
                    ' For a double member, each line is moved off the strut axis by Hspace times a
                    ' resource factor along the perpendicular (sin angle, -cos angle). FlgBr uses
                    ' the opposite sign, so the two members sit on either side of the axis.
                    HstrFirst.Y = yCoord - model.Corners(sectionIndex).Hspace * BinaryResources.GetDouble(17) * Cos(angle) : HstrFirst.X = xCoord + model.Corners(sectionIndex).Hspace * BinaryResources.GetDouble(17) * Sin(angle)
                    HstrSeco.Y = yCoord + support.Lfree * Sin(angle) * Cos(support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - model.Corners(sectionIndex).Hspace * BinaryResources.GetDouble(17) * Cos(angle) : HstrSeco.X = xCoord + support.Lfree * Cos(angle) * Cos(support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + model.Corners(sectionIndex).Hspace * BinaryResources.GetDouble(17) * Sin(angle)
                    PlanRenderer2.DrawPlan_Beam(canvas, beam, originX, originY, graph, zoom, scaledSpan, HstrFirst, HstrSeco, rotation, BinaryResources.GetDouble(8), BinaryResources.GetInt(1), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Nothing, Brushes.Crimson, BinaryResources.GetInt(0))

                    FlgBrFirst.Y = yCoord + model.Corners(sectionIndex).Hspace * BinaryResources.GetDouble(17) * Cos(angle) : FlgBrFirst.X = xCoord - model.Corners(sectionIndex).Hspace * BinaryResources.GetDouble(17) * Sin(angle)
                    FlgBrSeco.Y = yCoord + support.Lfree * Sin(angle) * Cos(support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + model.Corners(sectionIndex).Hspace * BinaryResources.GetDouble(17) * Cos(angle) : FlgBrSeco.X = xCoord + support.Lfree * Cos(angle) * Cos(support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - model.Corners(sectionIndex).Hspace * BinaryResources.GetDouble(17) * Sin(angle)
                    PlanRenderer2.DrawPlan_Beam(canvas, beam, originX, originY, graph, zoom, scaledSpan, FlgBrFirst, FlgBrSeco, rotation, BinaryResources.GetDouble(8), BinaryResources.GetInt(1), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Nothing, Brushes.Crimson, BinaryResources.GetInt(0))
                    ' The flange braces need both members' end nodes, so this call comes only
                    ' after all four nodes are set.
                    DrawPlan_StrutFlangeBracesDoubleStrut(canvas, model.Corners(sectionIndex), originX, originY, graph, zoom, scaledSpan, HstrFirst, HstrSeco, FlgBrFirst, FlgBrSeco)
                End If
            End If
            ' The tick and label drawing below runs only for this one angle value. Any other angle
            ' ends after the plan beams.
            If angle <> BinaryResources.GetDouble(10) Then
                Exit Sub
            End If
            ' Maps world X to pixels as origin + (value - ref) * direction * zoom. With the
            ' reversed axis (ref = Xmax = 10, direction -1), originX = 40, BaseOffset = 3 and
            ' zoomX = 20 give 40 + 7 * 20 = 180.
            startPixel = originX + (support.BaseOffset - refX) * directionX * zoomX
            'horizontal projection of CipBeam start on the plan view
            linePixel = originY + (yCoord - refY) * directionY * zoomY
            'vertical projection of CipBeam on the plan view
            endPixel = originX + (support.BaseOffset + support.Lfree - refX) * directionX * zoomX
            'horizontal projection of CipBeam end on the plan view

            lineEndPixel = (linePixel)
            ' Outer and inner sizes depend on the section type. A flat wide flange uses its depth
            ' and the depth less a multiple of tf. Any other wide flange uses bf and tw. Type
            ' GetInt(0) uses D and D less a multiple of tP. Other types leave both sizes at zero.
            If section.BeamData.Type = PileAnalysisModule4.BeamSectionTypes.WIDE_FLANGE_SECTION Then
                If section.BeamData.IsFlat = True Then
                    outerSize = section.BeamData.D
                    innerSize = section.BeamData.D - BinaryResources.GetDouble(11) * section.BeamData.tf
                    flangePen.DashStyle = BinaryResources.GetInt(1)
                Else
                    outerSize = section.BeamData.bf
                    innerSize = section.BeamData.tw
                    flangePen.DashStyle = BinaryResources.GetInt(0)
                End If
            ElseIf section.BeamData.Type = BinaryResources.GetInt(0) Then
                outerSize = section.BeamData.D
                innerSize = section.BeamData.D - BinaryResources.GetDouble(11) * section.BeamData.tP
                flangePen.DashStyle = BinaryResources.GetInt(0)
            End If
            linePen.Color = Color.DimGray
            linePen.DashStyle = BinaryResources.GetInt(0)
            ' Active struts switch the pens to black and size the upper and lower pixel extents
            ' from the section sizes. Inactive struts only thin the line pen, and Math.Max keeps
            ' its width from dropping below the resource floor.
            If support.IsActive(stage) = True Then
                linePen.DashStyle = BinaryResources.GetInt(1)
                linePen.Color = Color.Black
                flangePen.Color = Color.Black
                labelBrush.Color = Color.LightGray
                linePen.Width = BinaryResources.GetFloat(0)

                pixelTop = innerSize * widthScale / BinaryResources.GetDouble(11) * zoomY
                pixelBottom = outerSize * widthScale / BinaryResources.GetDouble(11) * zoomY
            Else
                linePen.Width = Math.Max(linePen.Width - BinaryResources.GetFloat(2), BinaryResources.GetFloat(0))
            End If
            ' Inactive struts skip the bracing marks and go straight to the prestress check.
            If Not support.IsActive(stage) = True Then
                GoTo CheckPrestress
            End If
            linePen.Width = BinaryResources.GetFloat(0)
            linePen.Color = Color.White
            'label bracings of active struts
            If support.UseCustomUnbraced = False Then
                GoTo CheckPrestress
            End If
            linePen.Color = Color.Green
            linePen.Width = BinaryResources.GetFloat(2)
            ' The sign of the step follows the pixel direction, so the For loops below still run
            ' from startPixel to endPixel when the axis is reversed. Only the forward branch
            ' clamps the lengths to a minimum.
            If endPixel > startPixel Then
                braceSpacingV = Math.Max(support.LuV, BinaryResources.GetDouble(9)) * zoomX
                braceSpacingH = Math.Max(support.LuH, BinaryResources.GetDouble(9)) * zoomX
            Else
                braceSpacingV = -support.LuV * zoomX
                braceSpacingH = -support.LuH * zoomX
            End If
            ' These values replace the section-based extents set earlier: short ticks above and
            ' below linePixel, leaving a gap around the line itself.
            pixelTop = linePixel - BinaryResources.GetInt(17)
            pixelBottom = linePixel - BinaryResources.GetInt(3)
            lowerTickTop = linePixel + BinaryResources.GetInt(3)
            lowerTickBottom = linePixel + BinaryResources.GetInt(17)
            ' A tick pair is drawn at every vertical unbraced length. For example, startPixel =
            ' 100, endPixel = 300 and a step of 80 give ticks at 100, 180 and 260.
            For pixel = startPixel To endPixel Step CInt(braceSpacingV)
                canvas.DrawLine(linePen, pixel, pixelTop, pixel, pixelBottom)
                canvas.DrawLine(linePen, pixel, lowerTickTop, pixel, lowerTickBottom)
            Next
            ' Circles mark every horizontal unbraced length, offset from the tick position on the
            ' line.
            For pixel = startPixel To endPixel Step CInt(braceSpacingH)
                canvas.DrawEllipse(linePen, pixel - BinaryResources.GetInt(3), linePixel - BinaryResources.GetInt(3), BinaryResources.GetInt(15), BinaryResources.GetInt(15))
            Next

CheckPrestress:
            'check strut prestressing
            If support.IsPrestressed(stage) = True Then
                Dim labelFont As New Font(TextDecoder.Decode("", 57361), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(0), FontStyle))
                If design.Geometry.UnitSystem = BinaryResources.GetInt(0) Then label = TextDecoder.Decode("", 62134) & Math.Round(support.Prestress(stage) / support.Spacing) & TextDecoder.Decode("", 62016) Else label = TextDecoder.Decode("", 62134) & Math.Round(support.Prestress(stage) / support.Spacing) & TextDecoder.Decode("", 60392)
                labelX = (startPixel + endPixel) / BinaryResources.GetDouble(11) - label.Length * BinaryResources.GetInt(16)
                pixelBottom = (linePixel + lineEndPixel) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(95)
                canvas.DrawString(label, labelFont, labelBrush, labelX, pixelBottom)
            End If
            linePen.Width = BinaryResources.GetFloat(2)
            linePen.Color = Color.DimGray
            Return
        End Sub
        Public Shared Sub DrawPlan_WalerStressChecks(ByRef canvas As Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef walers As List(Of WalerAnalysis.Waler), ByRef stage As Integer, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef labelX As Integer, ByRef labelY As Integer, ByRef drawAll As Boolean, ByRef perimeterIndex As Integer, ByRef model As CountryLookup.ProjectModel)
            'Purpose: draw waler stress checks based on elevation.
            Dim stageIndex, index As Integer
            ' When drawAll is set, every waler active at the stage is drawn, whatever its
            ' elevation.
            If drawAll = True Then
                For index = BinaryResources.GetInt(1) To walers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' The stage index is clamped to the upper bound of IsActive, so stages beyond
                    ' the array use its last entry.
                    stageIndex = Math.Min(walers(index).IsActive.GetUpperBound(BinaryResources.GetInt(1)), stage)
                    If walers(index).IsActive(stageIndex) = False Then Continue For
                    walers(index).DrawStressCheck(canvas, stage, model.DesignLoads, model.WallPerimeters, model.Nodes, graph, projectInfo, labelX, labelY, model.Connectors, model.Connectors2, model)
                Next
                Exit Sub
            End If
            Dim drawIt As Boolean
            Dim lowestLevel As Double
            ' model.BaseElevation is used as the tolerance for matching a waler's elevation to the
            ' lowest level.
            Dim tolerance As Double = model.BaseElevation
            Try
                ' The lowest level is computed from model.Walers for the given perimeter, not from
                ' the walers argument.
                lowestLevel = CountryLookup.ProjectModel.Return_3D_LowestLevel(stage, model.Walers, perimeterIndex, model)
                For index = BinaryResources.GetInt(1) To walers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    stageIndex = Math.Min(stage, walers(index).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                    If walers(index).IsActive(stageIndex) = False Then Continue For
                    drawIt = BinaryResources.GetInt(1) <> 0
                    ' Walers within tolerance of the lowest level are skipped in this path. All
                    ' other active walers are drawn.
                    If GeometryHelpers.VAL_IsWithinTolerance(walers(index).Elevation, lowestLevel, tolerance) = True Then drawIt = BinaryResources.GetInt(0) <> 0
                    If drawIt = False Then Continue For
                    walers(index).DrawStressCheck(canvas, stage, model.DesignLoads, model.WallPerimeters, model.Nodes, graph, projectInfo, labelX, labelY, model.Connectors, model.Connectors2, model)
                Next
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Checks are made in order: a scale equal to a resource value first, then each pixel
        ''' coordinate against its lower bound, then against the plot extent in pixels. For example,
        ''' XScale = 50 over a range of 10 gives an upper X limit of 500, so xPixel = 520 takes the
        ''' out-of-range branch.
        ''' </summary>
        Public Shared Function IsWithinGraphLimits(ByRef graph As GraphDrawing2.GraphSettings, ByRef xPixel As Integer, ByRef yPixel As Integer) As Boolean
            'Purpose: confirm that the given location is within the bounds of the plot area.
            If graph.XScale = BinaryResources.GetDouble(8) Then
                IsWithinGraphLimits = BinaryResources.GetInt(0)
            ElseIf graph.YScale = BinaryResources.GetDouble(8) Then
                IsWithinGraphLimits = BinaryResources.GetInt(0)
            ElseIf xPixel < BinaryResources.GetInt(1) Then
                IsWithinGraphLimits = BinaryResources.GetInt(1)
            ElseIf xPixel > CInt(graph.XScale * (graph.Xmax - graph.Xmin)) Then
                IsWithinGraphLimits = BinaryResources.GetInt(1)
            ElseIf yPixel < BinaryResources.GetInt(1) Then
                IsWithinGraphLimits = BinaryResources.GetInt(1)
            ElseIf yPixel > CInt(graph.YScale * (graph.Ymax - graph.Ymin)) Then
                IsWithinGraphLimits = BinaryResources.GetInt(1)
            Else
                IsWithinGraphLimits = BinaryResources.GetInt(0)
            End If
        End Function
        ''' <summary>
        ''' Flange braces between the two members of a double strut (first member First1→First2,
        ''' second Second1→Second2), drawn as the 3D strut plan draws them when the section's
        ''' flanges are braced.
        ''' </summary>
        Public Shared Sub DrawPlan_StrutFlangeBracesDoubleStrut(ByRef canvas As Graphics, ByRef section As StrutFunctions.StrutSection, ByVal originX As Integer, ByVal originY As Integer, ByRef graph As GraphDrawing2.GraphSettings, ByRef zoom As Double, ByRef scaledSpan As Double, ByRef First1 As NodeTools.Node, ByRef First2 As NodeTools.Node, ByRef Second1 As NodeTools.Node, ByRef Second2 As NodeTools.Node)
            If Not section.FlangeIsBraced Then Exit Sub
            ' DrawPlan_FlangeBraces reads no field of the strut it is called on.
            Dim braceDrawer As New StrutHelpers.Strut()
            ' The start nodes of both members are passed first and the end nodes second, not
            ' member by member as this method receives them.
            braceDrawer.DrawPlan_FlangeBraces(canvas, First1, Second1, First2, Second2, graph, section, zoom, originX, originY, CountryLookup.GeneralInfo())
        End Sub
    End Class
End Module
