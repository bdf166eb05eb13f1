Partial Module WalerAnalysis
    Partial Public Class Waler





        ''' <summary>
        ''' Sizes the wale's steel beam for the governing condition. It picks the stage with the
        ''' highest stress check and the point within that stage with the highest check. It factors
        ''' the end forces at that point and passes them, with the unbraced lengths there, to
        ''' SteelBeamXml.Optimize_Steel_Beam, whose Boolean result is returned.
        ''' </summary>
        Public Function OptimizeWaler(ByRef stageIndex As Integer, ByRef wale As WaleSectionModule.WaleSection, ByRef codeIndex As Integer, ByVal firstOption As Boolean, ByVal secondOption As Boolean, ByRef limitA As Double, ByRef limitB As Double, ByRef outputA As Double, ByRef outputB As Double, ByRef outputC As Double, ByRef outputD As Double, ByRef outputE As Double, ByRef outputF As Double, ByRef design As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel) As Boolean
            ' The critical stage index sets both the structural safety factor and the stage whose
            ' moments and axial forces are read below.
            Dim criticalStageIndex As Integer = Me.CriticalStage()
            Dim safetyFactor As Double = Me.GetFS_Structural(criticalStageIndex, design)
            ' The service flag comes from the steel code selected in design.MySteelCode. The
            ' optimizer itself is given the code record at codeIndex, so the two may differ.
            If SteelCodes.CodeRecords(design.MySteelCode).IsService Then safetyFactor = BinaryResources.GetDouble(9)
            Dim pointIndex As Integer = -1
            Dim segmentLengths As Double()
            Dim sNames As Integer()
            Dim sizeCodes As Integer()
            Dim hasLS As Integer()
            Dim minLS As Integer()
            Dim unbracedLengths As Double()
            Dim lbParams As Double()
            Dim extraValues As Double()
            Dim minorMoments As Double()
            ' The method fills the arrays through ByRef arguments. Of them, only unbracedLengths,
            ' lbParams and minorMoments are read later, each at the critical stress point. So each
            ' must reach at least that index.
            Me.GenerateUnbracedLengthsAndIndexes(segmentLengths, sNames, sizeCodes, hasLS, minLS, pointIndex, criticalStageIndex, stageIndex, unbracedLengths, lbParams, project, BinaryResources.GetInt(0) <> 0, extraValues, minorMoments)
            ' The check data starts as a default structure. Each field is then set from resource
            ' values, and a field that is set more than once keeps its last value. Those last
            ' values are what Optimize_Steel_Beam receives.
            Dim beamCheck As SteelBeamXml.BeamCheckData = Nothing
            beamCheck.Kx = BinaryResources.GetDouble(9)
            beamCheck.Ky = BinaryResources.GetDouble(9)
            beamCheck.FlexuralCapacity = BinaryResources.GetDouble(9)
            beamCheck.ShearCapacity = BinaryResources.GetDouble(9)
            beamCheck.Eccentricity = BinaryResources.GetDouble(9)
            beamCheck.AppliedLoad = BinaryResources.GetDouble(8)
            beamCheck.PhiFactor = BinaryResources.GetDouble(8)
            beamCheck.Eccentricity = BinaryResources.GetDouble(9)
            beamCheck.FlexuralCapacity = BinaryResources.GetDouble(9)
            beamCheck.ShearCapacity = BinaryResources.GetDouble(9)
            beamCheck.Kx = BinaryResources.GetDouble(9)
            beamCheck.Ky = BinaryResources.GetDouble(9)
            beamCheck.IsBraced = BinaryResources.GetInt(0) <> 0
            ' PhiFactor is the only check parameter here that depends on the section: a resource
            ' value minus the wale's Beta. The timber path uses the same resource value without
            ' subtracting Beta.
            beamCheck.PhiFactor = BinaryResources.GetDouble(198) - wale.Beta
            beamCheck.IsSwayFrame = BinaryResources.GetInt(0) <> 0
            ' The size standard is read from the project's design section at a resource-given
            ' index, not from the design argument.
            Dim sizeStandard As Integer = project.DesignSections(BinaryResources.GetInt(1)).SizeStandard
            Dim beamShare As Double = BinaryResources.GetDouble(9)
            ' With several beams, each beam carries only its share of the force. For example,
            ' nBeams = 3 divides the base share by three before it scales the moment and axial
            ' force.
            If wale.UseMultipleBeams Then
                beamShare = BinaryResources.GetDouble(9) / wale.nBeams
            End If

            ' Elastic modulus and yield stress are copied from the project's steel material into
            ' the beam before optimizing, so the check uses the material currently assigned to the
            ' wale.
            wale.BM.E = project.Steel(wale.SteelMatIndex).E
            wale.BM.Fy = project.Steel(wale.SteelMatIndex).Ft(BinaryResources.GetInt(1))
            Dim criticalPoint As Integer = Me.ReturnCriticalStressPoint(criticalStageIndex)
            ' Lb and Ly both take the unbraced length at the critical point, while Lx and Ltotal
            ' take the lbParams value at the same point.
            beamCheck.Lb = unbracedLengths(criticalPoint)
            beamCheck.Lx = lbParams(criticalPoint)
            beamCheck.Ly = unbracedLengths(criticalPoint)
            beamCheck.Ltotal = lbParams(criticalPoint)
            Dim load As BeamLoadFunctions.BeamLoad
            Dim message As String
            Dim capacity As Double = BinaryResources.GetDouble(9)
            ' Takes the larger absolute end moment, then scales it by share and safety factor. For
            ' example, MI = -120, MJ = 80, share 0.5 and factor 1.5 give 120 × 0.5 × 1.5 = 90.
            load.MomentX = Math.Max(Math.Abs(Me.Results.RES(criticalStageIndex).MI(criticalPoint)), Math.Abs(Me.Results.RES(criticalStageIndex).MJ(criticalPoint))) * beamShare * safetyFactor
            ' The axial force follows the same rule as the moment: the larger absolute of the
            ' I-end and J-end values, times share and safety factor.
            load.AxialForce = Math.Max(Math.Abs(Me.Results.RES(criticalStageIndex).PI(criticalPoint)), Math.Abs(Me.Results.RES(criticalStageIndex).PJ(criticalPoint))) * beamShare * safetyFactor
            ' The minor-axis moment is taken as generated, without the beam share or the safety
            ' factor applied.
            load.MomentY = minorMoments(criticalPoint)
            ' The title passed to the optimizer joins decoded text, the waler's Name, the
            ' elevation rounded to a resource-given number of decimals, and
            ' project.GeneralInfo.Panel.
            Dim title As String = TextDecoder.Decode("", 63361) & Name & TextDecoder.Decode("", 58288) & CStr(Math.Round(Elevation, BinaryResources.GetInt(2))) & project.GeneralInfo.Panel
            Return SteelBeamXml.Optimize_Steel_Beam(wale.BM, load, beamCheck, message, SteelCodes.CodeRecords(codeIndex), firstOption, secondOption, limitA, limitB, project.GeneralInfo.UnitSystem, project.GeneralInfo, sizeStandard, wale.SteelMatIndex, capacity, stageIndex, title, project.Steel, Nothing, BinaryResources.GetDouble(3), BinaryResources.GetInt(1) <> 0)
        End Function

        ''' <summary>
        ''' Timber counterpart of OptimizeWaler with the same critical stage, critical point and
        ''' load derivation. The differences: the beam share is never divided by a beam count,
        ''' PhiFactor is not reduced by Beta, and DesignCalculator.Optimize returns an Integer
        ''' rather than a Boolean.
        ''' </summary>
        Public Function OptimizeWalerTimber(ByRef stageIndex As Integer, ByRef timber As TimberSectionLibrary.TimberSection, ByRef codeIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel) As Integer
            Dim criticalStageIndex As Integer = Me.CriticalStage()
            Dim safetyFactor As Double = Me.GetFS_Structural(criticalStageIndex, design)
            ' Here the service flag is read from the timber code at codeIndex, the same code later
            ' passed to the calculator.
            If TimberDesignModule.TimberDesignCodes(codeIndex).IsService Then safetyFactor = BinaryResources.GetDouble(9)
            Dim pointIndex As Integer = -1
            Dim segmentLengths As Double()
            Dim sNames As Integer()
            Dim sizeCodes As Integer()
            Dim hasLS As Integer()
            Dim minLS As Integer()
            Dim unbracedLengths As Double()
            Dim lbParams As Double()
            Dim extraValues As Double()
            Dim minorMoments As Double()
            Me.GenerateUnbracedLengthsAndIndexes(segmentLengths, sNames, sizeCodes, hasLS, minLS, pointIndex, criticalStageIndex, stageIndex, unbracedLengths, lbParams, project, BinaryResources.GetInt(0) <> 0, extraValues, minorMoments)
            Dim beamCheck As SteelBeamXml.BeamCheckData = Nothing
            beamCheck.Kx = BinaryResources.GetDouble(9)
            beamCheck.Ky = BinaryResources.GetDouble(9)
            beamCheck.FlexuralCapacity = BinaryResources.GetDouble(9)
            beamCheck.ShearCapacity = BinaryResources.GetDouble(9)
            beamCheck.Eccentricity = BinaryResources.GetDouble(9)
            beamCheck.AppliedLoad = BinaryResources.GetDouble(8)
            beamCheck.PhiFactor = BinaryResources.GetDouble(8)
            beamCheck.Eccentricity = BinaryResources.GetDouble(9)
            beamCheck.FlexuralCapacity = BinaryResources.GetDouble(9)
            beamCheck.ShearCapacity = BinaryResources.GetDouble(9)
            beamCheck.Kx = BinaryResources.GetDouble(9)
            beamCheck.Ky = BinaryResources.GetDouble(9)
            beamCheck.IsBraced = BinaryResources.GetInt(0) <> 0
            beamCheck.PhiFactor = BinaryResources.GetDouble(198)
            beamCheck.IsSwayFrame = BinaryResources.GetInt(0) <> 0
            ' There is no multiple-beam branch here, so the full base share applies to the timber
            ' section.
            Dim beamShare As Double = BinaryResources.GetDouble(9)
            Dim criticalPoint As Integer = Me.ReturnCriticalStressPoint(criticalStageIndex)
            beamCheck.Lb = unbracedLengths(criticalPoint)
            beamCheck.Lx = lbParams(criticalPoint)
            beamCheck.Ly = unbracedLengths(criticalPoint)
            beamCheck.Ltotal = lbParams(criticalPoint)
            Dim load As BeamLoadFunctions.BeamLoad
            ' Same derivation as the steel path. For example, MI = 40, MJ = -65, share 1 and
            ' factor 1.4 give 65 × 1 × 1.4 = 91.
            load.MomentX = Math.Max(Math.Abs(Me.Results.RES(criticalStageIndex).MI(criticalPoint)), Math.Abs(Me.Results.RES(criticalStageIndex).MJ(criticalPoint))) * beamShare * safetyFactor
            load.AxialForce = Math.Max(Math.Abs(Me.Results.RES(criticalStageIndex).PI(criticalPoint)), Math.Abs(Me.Results.RES(criticalStageIndex).PJ(criticalPoint))) * beamShare * safetyFactor
            load.MomentY = minorMoments(criticalPoint)
            Dim calculator As New TimberDesignModule.DesignCalculator
            ' The calculator receives safetyFactor as its own argument in addition to loads that
            ' were already multiplied by it.
            Return calculator.Optimize(project.Bearings, timber, load, beamCheck, project.GeneralInfo, TimberDesignModule.TimberDesignCodes(codeIndex), safetyFactor, TextDecoder.Decode("", 59502), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, project.StructuralMaterials)
        End Function

        ''' <summary>
        ''' Returns the stage with the strictly largest StressCheckMax, so a tie keeps the earlier
        ''' stage. For example, maxima 0.3, 0.8, 0.8 select the first 0.8. If no stage exceeds zero,
        ''' the default Integer 0 is returned.
        ''' </summary>
        Public Function CriticalStage() As Integer
            Dim stageIndex As Integer
            Dim maxCheck As Double
            ' The upper bound comes from IsActive rather than Results.RES, so RES must have at
            ' least as many entries. Start index and step are resource values.
            For stage As Integer = BinaryResources.GetInt(1) To Me.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If Me.Results.RES(stage).StressCheckMax > maxCheck Then
                    maxCheck = Me.Results.RES(stage).StressCheckMax
                    stageIndex = stage
                End If
            Next
            Return stageIndex
        End Function

        ''' <summary>
        ''' Scans the stage's StressCheck array and returns the point with the strictly largest
        ''' value, keeping the first on ties. If every check is zero or negative, it returns 0.
        ''' </summary>
        Public Function ReturnCriticalStressPoint(ByRef stage As Integer) As Integer
            Dim pointIndex As Integer
            Dim maxCheck As Double
            For point As Integer = BinaryResources.GetInt(1) To Me.Results.RES(stage).StressCheck.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If Me.Results.RES(stage).StressCheck(point) > maxCheck Then
                    maxCheck = Me.Results.RES(stage).StressCheck(point)
                    pointIndex = point
                End If
            Next
            Return pointIndex
        End Function

        ''' <summary>
        ''' Sets up a drawing window whose width covers the waler's total length plus margins and
        ''' whose height covers one row per enabled diagram. It derives one scale for both axes,
        ''' then forwards to the full overload with that scale and a span-based offset.
        ''' </summary>
        Public Sub DrawHorizontalStackReport(ByRef canvas As Graphics, ByRef stageIndex As Integer, ByRef wales As List(Of WaleSectionModule.WaleSection), ByRef height As Integer, ByRef width As Integer, ByRef originX As Double, ByRef originY As Double, ByRef drawFlag As Boolean, ByRef options() As Boolean, ByRef mode As Integer, ByRef jackBeams As List(Of BeamJackModule.JackBeam), ByRef nodes As List(Of NodeTools.Node), ByRef layerNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef project As CountryLookup.ProjectModel)
            Dim graph As New GraphDrawing2.GraphSettings
            Dim info As New ProjectInfoHelper.ProjectInfo2
            Dim totalLength As Double = Me.ReturnLength(nodes, layerNodes, perimeters, project.Walers, BinaryResources.GetInt(0) <> 0)
            info.UnitSystem = project.GeneralInfo.UnitSystem
            Dim rowHeight As Double = BinaryResources.GetDouble(381)
            Dim rowStep As Double = BinaryResources.GetDouble(381)
            ' The row height and step use a second pair of resource values when the unit system
            ' index is above the resource threshold.
            If info.UnitSystem > BinaryResources.GetInt(0) Then
                rowHeight = BinaryResources.GetDouble(382) : rowStep = BinaryResources.GetDouble(382)
            End If
            Dim margin As Double = rowHeight
            Dim totalHeight As Double
            Dim diagramCount As Integer
            ' Each of five option flags adds one diagram row. The count then sets how tall the
            ' window must be.
            If options(BinaryResources.GetInt(2)) = True Then diagramCount = diagramCount + BinaryResources.GetInt(0)
            If options(BinaryResources.GetInt(19)) = True Then diagramCount = diagramCount + BinaryResources.GetInt(0)
            If options(BinaryResources.GetInt(20)) = True Then diagramCount = diagramCount + BinaryResources.GetInt(0)
            If options(BinaryResources.GetInt(74)) = True Then diagramCount = diagramCount + BinaryResources.GetInt(0)
            If options(BinaryResources.GetInt(21)) = True Then diagramCount = diagramCount + BinaryResources.GetInt(0)
            ' For example, a row height of 2 with three enabled diagrams gives 2 + 3 × 2 = 8 in
            ' drawing units.
            totalHeight = Math.Abs(rowHeight) + diagramCount * Math.Abs(rowStep)
            ' The left, right and top margins are the row height divided by a resource value and
            ' rounded, so the waler sits inside the border rather than on it.
            info.Left = -Math.Round(Math.Abs(margin / BinaryResources.GetDouble(11)), BinaryResources.GetInt(1))
            info.Right = Math.Round(totalLength + Math.Abs(margin / BinaryResources.GetDouble(11)), BinaryResources.GetInt(1))
            info.Top = Math.Round(totalHeight + Math.Abs(margin / BinaryResources.GetDouble(11)), BinaryResources.GetInt(1))
            info.Bottom = margin
            ' The scale comes from the horizontal extent only, so the waler length fills the
            ' canvas width. The top is then recomputed from the canvas height to keep both axes at
            ' one scale.
            Dim scale As Double = width / (info.Right - info.Left)
            info.Top = info.Bottom + height / scale
            ProjectInfoHelper.ResetProjectInfo(info, project.GeneralInfo.UnitSystem)
            ' Right and Top are recomputed after ResetProjectInfo. Whatever the reset leaves, the
            ' window then matches the canvas size at the chosen scale.
            info.Right = info.Left + width / scale
            info.Top = info.Bottom + height / scale
            graph.Xmin = info.Left
            graph.Xmax = info.Right
            graph.Ymax = info.Top
            graph.Ymin = info.Bottom
            graph.XScale = scale
            graph.YScale = scale

            graph.ShowLabels = BinaryResources.GetInt(0) <> 0
            Dim rotation As Double = BinaryResources.GetDouble(198)
            Dim graphScale As Double = graph.XScale
            ' The offset is the project's span converted to pixels at the graph scale.
            Dim offset As Double = project.GeneralInfo.Span * graphScale
            Me.DrawHorizontalStackReport(canvas, stageIndex, wales, graph, info, height, width, originX, originY, graphScale, offset, drawFlag, options, rotation, BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, mode, jackBeams, nodes, layerNodes, perimeters, project)
        End Sub

        ''' <summary>
        ''' Draws one stage of the waler as a stacked report. The plan comes first, then one diagram
        ''' row per enabled option, then the stress-gradient band, a dimension line labelled with
        ''' length, section and angle, and finally the strut and anchor reactions. Each row is
        ''' placed by stepping rowPosition.
        ''' </summary>
        Public Sub DrawHorizontalStackReport(ByRef canvas As Graphics, ByRef stageIndex As Integer, ByRef wales As List(Of WaleSectionModule.WaleSection), ByRef graph As GraphDrawing2.GraphSettings, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef height As Integer, ByRef width As Integer, ByRef originX As Double, ByRef originY As Double, ByRef scale As Double, ByRef offset As Double, ByRef drawFlag As Boolean, ByRef options As Boolean(), ByRef rotation As Double, ByRef verticalOffset As Double, ByRef showAll As Boolean, ByRef mode As Integer, ByRef jackBeams As List(Of BeamJackModule.JackBeam), ByRef nodes As List(Of NodeTools.Node), ByRef layerNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef project As CountryLookup.ProjectModel)
            Dim drawLoads As Boolean = BinaryResources.GetInt(0) <> 0
            Dim totalLength As Double = Me.ReturnLength(nodes, layerNodes, perimeters, project.Walers, BinaryResources.GetInt(0) <> 0)
            ' The two nodes span the waler from X = 0 to its total length. They supply the screen
            ' endpoints for the dimension line and the extent for the stress gradient.
            Dim startNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0), endNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim diagramCount As Integer
            endNode.X = totalLength
            Dim diagramScale As Double
            Dim rowPosition As Double = BinaryResources.GetDouble(381)
            Dim rowStep As Double = BinaryResources.GetDouble(381)
            If info.UnitSystem > BinaryResources.GetInt(0) Then
                rowPosition = BinaryResources.GetDouble(382) : rowStep = BinaryResources.GetDouble(382)
            End If
            ' Unlike the first overload, the count starts at a resource value rather than zero
            ' before the enabled diagrams are added.
            diagramCount = BinaryResources.GetInt(1)
            If options(BinaryResources.GetInt(2)) = True Then diagramCount = diagramCount + BinaryResources.GetInt(0)
            If options(BinaryResources.GetInt(19)) = True Then diagramCount = diagramCount + BinaryResources.GetInt(0)
            If options(BinaryResources.GetInt(20)) = True Then diagramCount = diagramCount + BinaryResources.GetInt(0)
            If options(BinaryResources.GetInt(74)) = True Then diagramCount = diagramCount + BinaryResources.GetInt(0)
            If options(BinaryResources.GetInt(21)) = True Then diagramCount = diagramCount + BinaryResources.GetInt(0)
            If diagramCount > BinaryResources.GetInt(0) Then
                ' Row spacing is the canvas height left below the bottom margin, split over the
                ' rows and converted to drawing units. It is negative so rows go downward. For
                ' example, height 600, Bottom × XScale = 50, rows = 5 and XScale 10 give
                ' -(550)/(50) = -11.
                rowPosition = -(height - info.Bottom * graph.XScale) / ((diagramCount + BinaryResources.GetInt(2)) * graph.XScale) : rowStep = rowPosition
            End If
            Dim planOffset As Double, startX As Double, startY As Double, endX As Double, endY As Double, planWidth As Double
            Dim walerResults As AnalysisData
            Dim upperIndex As Integer
            Dim diagramHeight As Double
            Dim tempWaler As Waler

            ' When WalerSectionType is not the resource value, this waler's plan is drawn
            ' directly. Otherwise a copy is drawn, so regenerating segments and offsetting by the
            ' jack beam affect only the copy.
            If WalerSectionType <> BinaryResources.GetInt(0) Then
                Me.DrawPlan(BinaryResources.GetInt(0) <> 0, stageIndex, canvas, wales, startNode, endNode, graph, info, originX, originY, scale, offset, rotation, verticalOffset, showAll, drawFlag, BinaryResources.GetInt(1) <> 0, jackBeams, project, BinaryResources.GetInt(1) <> 0)
            Else
                tempWaler = New Waler(BinaryResources.GetInt(1) <> 0, project)
                Me.CopyTo(tempWaler, BinaryResources.GetInt(0) <> 0, project)
                ' Segments are regenerated between the start and end nodes only when the copy
                ' already has a segment list.
                If tempWaler.Segments IsNot Nothing Then tempWaler.Segments = tempWaler.generateHydWaleSegList(startNode, endNode)
                ' The plan is shifted by the primary jack beam's depth times the span, in the
                ' negative direction.
                planOffset = -jackBeams(Me.WL_Index).PrimaryBeam.D * project.GeneralInfo.Span
                tempWaler.DrawPlan(BinaryResources.GetInt(0) <> 0, stageIndex, canvas, wales, startNode, endNode, graph, info, originX, originY, scale, offset, rotation, planOffset, BinaryResources.GetInt(0) <> 0, drawFlag, BinaryResources.GetInt(1) <> 0, jackBeams, project, BinaryResources.GetInt(1) <> 0)
            End If
            ' Converts drawing to screen coordinates. X grows right from Xmin, and Y is flipped
            ' because screen Y grows downward. For example, Ymax 10, node Y 4, scale 20 and
            ' originY 30 give 30 + 6 × 20 = 150.
            startX = originX + (startNode.X - graph.Xmin) * scale
            startY = originY + (graph.Ymax - startNode.Y) * scale
            endX = originX + (endNode.X - graph.Xmin) * scale
            endY = originY + (graph.Ymax - endNode.Y) * scale
            ' The plan width is used three times: to shift the line-load row, to place the stress
            ' band, and to offset the dimension line.
            planWidth = Return_MyPlanWidth(wales, jackBeams, Me.WL_Index, project, BinaryResources.GetInt(0) <> 0)

            rowStep = rowPosition
            ' Builds a one-stage AnalysisData holding the chosen stage's results, with CoordX and
            ' SpanLength copied from this waler. The diagram routines below read the stage at the
            ' same resource index used for the copy here.
            upperIndex = Me.Results.SpanLength.GetUpperBound(BinaryResources.GetInt(1))
            Me.resetBasicWalerResults(walerResults, upperIndex)
            ReDim walerResults.RES(BinaryResources.GetInt(0) - 1)
            Me.CopyWalerBeamStageResults(Me.Results.RES(stageIndex), walerResults.RES(BinaryResources.GetInt(1)))
            ReDim walerResults.CoordX(upperIndex + BinaryResources.GetInt(0) - 1)
            ReDim walerResults.CoordY(upperIndex + BinaryResources.GetInt(0) - 1)
            ReDim walerResults.SpanLength(upperIndex + BinaryResources.GetInt(0) - 1)
            For index As Integer = BinaryResources.GetInt(1) To upperIndex Step BinaryResources.GetInt(0)
                walerResults.CoordX(index) = Me.Results.SpanLength(index) : walerResults.SpanLength(index) = Me.Results.SpanLength(index)
            Next
            ' If anything goes wrong drawing the start note, for instance an index beyond
            ' project.Walers, the exception is caught and the note is skipped. The rest of the
            ' report still draws.
            If Me.StartWalerIndex >= BinaryResources.GetInt(1) Then
                Try
                    Me.DrawAxisNoteVertical(canvas, originX, originY, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), graph, TextDecoder.Decode("", 58845) & project.Walers(Me.StartWalerIndex).Name, Brushes.Black, UnitConversions.ValueFont)
                Catch ex As Exception
                End Try
            End If
            If Me.EndWalerIndex >= BinaryResources.GetInt(1) Then
                Try
                    ' The end note sits one font height past the waler's end, converted from
                    ' pixels to drawing units.
                    Dim noteX As Double = totalLength + UnitConversions.ValueFont.Height / graph.XScale
                    Me.DrawAxisNoteVertical(canvas, originX, originY, noteX, BinaryResources.GetDouble(8), graph, TextDecoder.Decode("", 58845) & project.Walers(Me.EndWalerIndex).Name, Brushes.Black, UnitConversions.ValueFont)
                Catch ex As Exception
                End Try
            End If

            rowStep = rowPosition
            ' Diagram height is a resource fraction of the row step. It is made absolute because
            ' rowStep is negative after the layout step above.
            diagramHeight = Math.Abs(rowStep * BinaryResources.GetDouble(234))
            rowPosition += BinaryResources.GetDouble(17) * rowStep

            Dim planShift As Double
            ' The line-load row is pushed down by a fraction of the plan width so it clears the
            ' plan. Adding planShift back afterwards keeps the later rows in their normal places.
            If options(BinaryResources.GetInt(2)) Then
                planShift = planWidth * BinaryResources.GetDouble(11)
                rowPosition = rowPosition - planShift
                ' Each diagram's scale comes from the maximum across all project walers. The same
                ' quantity therefore draws at the same scale on every waler's report.
                diagramScale = DrawScale_LineLoad(project.Walers, info, graph, diagramHeight)
                Me.Draw_Waler_LineLoad(canvas, BinaryResources.GetInt(1), walerResults, graph, diagramScale, originX, originY, UnitConversions.GroundLayers(BinaryResources.GetInt(2)).FillBrush, rowPosition, project.GeneralInfo, drawLoads)
                Me.DrawAxisNoteVertical(canvas, originX, originY, BinaryResources.GetDouble(8), -rowPosition, graph, TextDecoder.Decode("", 63172), Brushes.Black, UnitConversions.ValueFont)
                ' Besides the line-load diagram, the loading assumed from the wall perimeter's
                ' design sections is drawn at the same row.
                Me.DrawHorizontalDSloadingAssume(canvas, stageIndex, project.WallPerimeters(Me.WP_Index), originX, originY, project.DesignSections, -rowPosition, graph, project.GeneralInfo)
                rowPosition += rowStep + planShift
            End If
            ' Each enabled diagram is drawn at the current rowPosition and then moves it one
            ' rowStep further. The drawing order fixes the row order, not the order in which the
            ' flags were counted.
            If options(BinaryResources.GetInt(19)) Then
                diagramScale = DrawScale_Moment(project.Walers, info, graph, diagramHeight)
                Me.Draw_Waler_Moments(canvas, BinaryResources.GetInt(1), walerResults, graph, diagramScale, originX, originY, UnitConversions.GroundLayers(BinaryResources.GetInt(19)).FillBrush, rowPosition, project.GeneralInfo, drawLoads)
                Me.DrawAxisNoteVertical(canvas, originX, originY, BinaryResources.GetDouble(8), -rowPosition, graph, TextDecoder.Decode("", 58136), Brushes.Black, UnitConversions.ValueFont)
                rowPosition = rowPosition + rowStep
            End If
            If options(BinaryResources.GetInt(20)) Then
                diagramScale = DrawScale_Shears(project.Walers, info, graph, diagramHeight)
                Me.Draw_Waler_Shears(canvas, BinaryResources.GetInt(1), walerResults, graph, diagramScale, originX, originY, UnitConversions.GroundLayers(BinaryResources.GetInt(20)).FillBrush, rowPosition, project.GeneralInfo, drawLoads)
                Me.DrawAxisNoteVertical(canvas, originX, originY, BinaryResources.GetDouble(8), -rowPosition, graph, TextDecoder.Decode("", 58914), Brushes.Black, UnitConversions.ValueFont)
                rowPosition = rowPosition + rowStep
            End If
            If options(BinaryResources.GetInt(21)) Then
                diagramScale = DrawScale_Displacement(project.Walers, info, graph, diagramHeight)
                Me.Draw_Waler_Displacements(canvas, BinaryResources.GetInt(1), walerResults, graph, diagramScale, originX, originY, UnitConversions.GroundLayers(BinaryResources.GetInt(19)).FillBrush, rowPosition, project.GeneralInfo, drawLoads)
                Me.DrawAxisNoteVertical(canvas, originX, originY, BinaryResources.GetDouble(8), -rowPosition, graph, TextDecoder.Decode("", 58326), Brushes.Black, UnitConversions.ValueFont)
                rowPosition = rowPosition + rowStep
            End If
            If options(BinaryResources.GetInt(74)) Then
                diagramScale = DrawScale_axial(project.Walers, info, graph, diagramHeight)
                Me.Draw_Waler_Axial(canvas, BinaryResources.GetInt(1), walerResults, graph, diagramScale, originX, originY, UnitConversions.GroundLayers(BinaryResources.GetInt(74)).FillBrush, rowPosition, project.GeneralInfo, drawLoads)
                Me.DrawAxisNoteVertical(canvas, originX, originY, BinaryResources.GetDouble(8), -rowPosition, graph, TextDecoder.Decode("", 59130), Brushes.Black, UnitConversions.ValueFont)
                rowPosition = rowPosition + rowStep
            End If

            ' Places the stress band a plan-width fraction plus part of a row step from the axis,
            ' less a fixed pixel amount converted to drawing units. Copying the value to every
            ' point makes the band a straight line.
            walerResults.CoordY(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(11) * planWidth + Math.Abs(rowStep) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(85) / graph.XScale
            upperIndex = walerResults.CoordY.GetUpperBound(BinaryResources.GetInt(1))
            For index As Integer = BinaryResources.GetInt(1) To upperIndex Step BinaryResources.GetInt(0)
                walerResults.CoordY(index) = walerResults.CoordY(BinaryResources.GetInt(1))
            Next

            ' The stress gradient uses the flattened CoordY, so it draws along that fixed level
            ' over the waler's length.
            Me.DrawStressGradient(canvas, stageIndex, walerResults, project.DesignLoads, originX, originY, startNode, endNode, graph, BinaryResources.GetInt(1), project.Connectors2, Me.WL_Index, project)

            ' The plan width in pixels is subtracted from the resource value to form the dimension
            ' line's offset argument.
            Dim dimensionOffset As Integer = CInt(planWidth * graph.XScale)
            Dim label As String
            ' The label joins the rounded total length, project.GeneralInfo.Panel and the section
            ' description. The angle part is appended only when the azimuth, less a resource
            ' value, is not the resource threshold.
            label = TextDecoder.Decode("", 61938) & Math.Round(totalLength, BinaryResources.GetInt(2)) & project.GeneralInfo.Panel
            Dim description As String
            description = TextDecoder.Decode("", 62419) & Me.ReturnWaleDescription(project.DesignLoads(Me.WL_Index), BinaryResources.GetInt(0) <> 0, project)
            label = label & description
            Dim angle As Double = WaleSegment_AzAngle(project.DesignLoads, project.DesignSections, project.WallPerimeters) - BinaryResources.GetDouble(198)
            If angle <> BinaryResources.GetDouble(8) Then label = label & TextDecoder.Decode("", 58549) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 57630) & Math.Round(angle, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 61822)
            GraphDrawing2.DrawDimension(canvas, startX, startY, endX, endY, BinaryResources.GetInt(26), BinaryResources.GetInt(1) - dimensionOffset, label, Color.Black, UnitConversions.LabelFont)
            ' The nodes are moved to the stress band's level before DrawMyDimensions, so those
            ' dimensions line up with the band.
            startNode.Y = walerResults.CoordY(BinaryResources.GetInt(1)) : endNode.Y = startNode.Y
            Me.DrawMyDimensions(canvas, graph, originX, originY, stageIndex, mode, startNode, endNode, project, BinaryResources.GetInt(0) <> 0)
            ' The largest strut or anchor reaction is scaled to a fixed fraction of one row step
            ' in pixels. When that maximum equals the resource threshold, the base scale is kept.
            diagramScale = BinaryResources.GetDouble(22)
            Dim maxReaction As Double = PlanDrawing.PlanRenderer.DrawPlan_MaxSupportReaction(project.Struts, project.Anchors)
            If maxReaction <> BinaryResources.GetDouble(8) Then diagramScale = BinaryResources.GetDouble(22) * Math.Abs(rowStep) * graph.XScale / Math.Abs(maxReaction)
            Me.DrawHorizontalStack_SupportReactions(canvas, stageIndex, mode, project.Struts, project.Anchors, originX, originY, graph, -planWidth / BinaryResources.GetDouble(11), diagramScale, nodes, layerNodes, perimeters, project)

        End Sub

        ''' <summary>
        ''' Returns pixels per unit of line load, so the largest load across all walers fills a
        ''' resource fraction of distance. For example, distance 5, XScale 20 and a maximum of 50
        ''' give the fraction × 100 / 50. With no walers or a zero maximum it returns 0, while the
        ''' other scale functions fall back to a resource value.
        ''' </summary>
        Public Function DrawScale_LineLoad(ByRef walers As List(Of Waler), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef graph As GraphDrawing2.GraphSettings, ByRef distance As Double) As Double
            Dim axialVar2 As Double
            ' The maximum is found by calling ReturnMaxLineLoad on the list's entry at the
            ' resource index, passing the whole list.
            If walers IsNot Nothing Then axialVar2 = walers(BinaryResources.GetInt(1)).ReturnMaxLineLoad(walers)
            Dim axialVar3 As Double
            If axialVar2 <> BinaryResources.GetDouble(8) Then axialVar3 = BinaryResources.GetDouble(17) * distance * graph.XScale / axialVar2
            Return axialVar3
        End Function

        ''' <summary>
        ''' Same rule as the line-load scale, using the largest displacement across all walers. The
        ''' default remains a resource value when there is no maximum.
        ''' </summary>
        Public Function DrawScale_Displacement(ByRef walers As List(Of Waler), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef graph As GraphDrawing2.GraphSettings, ByRef distance As Double) As Double
            Dim axialVar2 As Double
            Dim axialVar3 As Double = BinaryResources.GetDouble(9)
            If walers IsNot Nothing Then axialVar2 = walers(BinaryResources.GetInt(1)).ReturnMaxDisplacements(walers)
            If axialVar2 <> BinaryResources.GetDouble(8) Then axialVar3 = BinaryResources.GetDouble(17) * distance * graph.XScale / axialVar2
            Return axialVar3
        End Function

        ''' <summary>
        ''' Same rule, using the largest moment across all walers, so moment rows on every waler
        ''' share one scale.
        ''' </summary>
        Public Function DrawScale_Moment(ByRef walers As List(Of Waler), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef graph As GraphDrawing2.GraphSettings, ByRef distance As Double) As Double
            Dim axialVar2 As Double
            Dim axialVar3 As Double = BinaryResources.GetDouble(9)
            If walers IsNot Nothing Then axialVar2 = walers(BinaryResources.GetInt(1)).ReturnMaxMoments(walers)
            If axialVar2 <> BinaryResources.GetDouble(8) Then axialVar3 = BinaryResources.GetDouble(17) * distance * graph.XScale / axialVar2
            Return axialVar3
        End Function

        ''' <summary>
        ''' Same rule, using the largest shear across all walers.
        ''' </summary>
        Public Function DrawScale_Shears(ByRef walers As List(Of Waler), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef graph As GraphDrawing2.GraphSettings, ByRef distance As Double) As Double
            Dim axialVar2 As Double
            Dim axialVar3 As Double = BinaryResources.GetDouble(9)
            If walers IsNot Nothing Then axialVar2 = walers(BinaryResources.GetInt(1)).ReturnMaxShears(walers)
            If axialVar2 <> BinaryResources.GetDouble(8) Then axialVar3 = BinaryResources.GetDouble(17) * distance * graph.XScale / axialVar2
            Return axialVar3
        End Function

        ''' <summary>
        ''' Same rule for axial force, except that the maximum is first multiplied by a resource
        ''' factor before it sets the scale.
        ''' </summary>
        Public Function DrawScale_axial(ByRef walers As List(Of Waler), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef graph As GraphDrawing2.GraphSettings, ByRef distance As Double) As Double
            Dim axialVar2 As Double
            Dim axialVar3 As Double = BinaryResources.GetDouble(9)
            If walers IsNot Nothing Then axialVar2 = walers(BinaryResources.GetInt(1)).ReturnMaxAxial(walers) * BinaryResources.GetDouble(83)
            If axialVar2 <> BinaryResources.GetDouble(8) Then axialVar3 = BinaryResources.GetDouble(17) * distance * graph.XScale / axialVar2
            Return axialVar3
        End Function

        ' The wale's section as the plan labels it: the steel beam's designation (with the count
        ' when several beams are used) or the concrete section's shape, and with detailed the
        ' section's name before it.
        Public Function ReturnWaleDescription(ByRef section As WaleSectionModule.WaleSection, ByVal detailed As Boolean, ByRef project As CountryLookup.ProjectModel) As String
            ' For steel the count prefix appears only when more than one beam is used. For
            ' example, nBeams 2 with DES "W12" gives "2xW12", and detailed with Name "WA" gives
            ' "WA (2xW12)". A non-steel section without a shape gives an empty description.
            Dim d As String = ""
            If section.Type = 0 Then
                d = section.BM.DES
                If section.UseMultipleBeams AndAlso section.nBeams > 1 Then d = section.nBeams & "x" & d
            ElseIf section.SL IsNot Nothing Then
                d = section.SL.ReturnDescribeShape()
            End If
            If detailed AndAlso Not String.IsNullOrEmpty(section.Name) Then d = section.Name & " (" & d & ")"
            Return d
        End Function

        ''' <summary>
        ''' Looks up the wale at this waler's WL_Index in the list and describes it with the section
        ''' overload.
        ''' </summary>
        Public Function ReturnWaleDescription(ByVal detailed As Boolean, ByRef wales As List(Of WaleSectionModule.WaleSection), ByRef project As CountryLookup.ProjectModel) As String
            Return Me.ReturnWaleDescription(wales(WL_Index), detailed, project)
        End Function

    End Class


End Module
