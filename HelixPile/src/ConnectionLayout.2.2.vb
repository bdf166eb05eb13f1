Imports System.Math
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab
Imports DeepEx
Imports DeepEx.Api

Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms
Imports System
Imports DeepEx.DeepExMath

Partial Module ConnectionLayout

    Partial Public Class ConnectionRegenerator

        ''' <summary>
        ''' Rebuilds all strut connections in three steps, and the order matters. Stale connections
        ''' are removed first so SetForAllStruts cannot match and update them. Then every strut's
        ''' start and end connection is created or refreshed, and finally the waler-to-waler
        ''' connections are set. withRecommend is passed on and decides between recommended welds
        ''' and adjusting the existing ones.
        ''' </summary>
        Public Shared Sub RegenAll(withRecommend As Boolean,
                               ByRef MainModel As CountryLookup.ProjectModel)

            RemoveNonMatchingConnections(MainModel.Ledgers, MainModel.Walers, MainModel.Struts)
            SetForAllStruts(MainModel.Ledgers, MainModel.Walers, MainModel.Struts, MainModel.WallPerimeters, CountryLookup.Project3D.GeneralInfo, MainModel.Nodes, MainModel.Connectors, withRecommend, MainModel)
            SetWalerToWalerConnections(MainModel.Ledgers, MainModel)

        End Sub
        ''' <summary>
        ''' Runs the same clean-up as RegenAll, but refreshes only the struts whose flag in
        ''' changedToRegen is True, and leaves waler-to-waler connections alone. changedToRegen is
        ''' indexed in step with MainModel.Struts.
        ''' </summary>
        Public Shared Sub RegenOnlyChangedStrutConnections(withRecommend As Boolean,
                                       ByRef MainModel As CountryLookup.ProjectModel, ByRef changedToRegen As List(Of Boolean))

            RemoveNonMatchingConnections(MainModel.Ledgers, MainModel.Walers, MainModel.Struts)

            Dim renewedStruts As New List(Of StrutHelpers.Strut)
            ' The loop bounds and step come from the resource table. Each flagged position selects
            ' the strut at the same index.
            For s = BinaryResources.GetInt(1) To changedToRegen.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If changedToRegen(s) = True Then renewedStruts.Add(MainModel.Struts(s))
            Next
            ' SetForAllStruts runs only when the number of selected struts exceeds the threshold
            ' read from the resource table.
            If renewedStruts.Count > BinaryResources.GetInt(1) Then
                SetForAllStruts(MainModel.Ledgers, MainModel.Walers, renewedStruts, MainModel.WallPerimeters, CountryLookup.Project3D.GeneralInfo,
                                                      MainModel.Nodes, MainModel.Connectors, withRecommend, MainModel)


            End If
        End Sub

        ''' <summary>
        ''' Walks the connections from the end toward the start, so RemoveAt does not shift indices
        ''' still to be visited. A connection is dropped when its strut (or, in the other tag mode,
        ''' its second waler) or its waler can no longer be found by tag. It is also dropped when
        ''' its waler is not of section type SHSmm, or when the waler at its WL_Index has one of
        ''' three section types read from the resource table. Survivors get their plate sizes reset.
        ''' Any exception ends the whole pass silently.
        ''' </summary>
        Public Shared Sub RemoveNonMatchingConnections(ByRef connections As List(Of SteelConnection), ByRef walers As List(Of WalerAnalysis.Waler), ByRef struts As List(Of StrutHelpers.Strut))
            Try
                If connections.Count = 0 Then Exit Sub
                For index As Integer = connections.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                    Dim conn As SteelConnection = connections(index)
                    Dim connWaler As WalerAnalysis.Waler
                    ' Case 0 treats STRUT_TAG as a strut tag. The other case, chosen by a resource
                    ' value, looks STRUT_TAG up among the walers instead.
                    Select Case conn.STRUT_TAG_TYPE
                        Case 0
                            Dim connStrut As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(struts, conn.STRUT_TAG)
                            connWaler = WalerAnalysis.Waler.ReturnFromTag(walers, conn.WALER_TAG)
                            If connStrut Is Nothing Or connWaler Is Nothing Then
                                connections.RemoveAt(index)
                                Continue For
                            End If
                            If connWaler.WalerSectionType = WalerSectionTypes.SHSmm Then
                                If walers(connWaler.WL_Index).WalerSectionType = BinaryResources.GetInt(2) Or walers(connWaler.WL_Index).WalerSectionType = BinaryResources.GetInt(0) Or walers(connWaler.WL_Index).WalerSectionType = BinaryResources.GetInt(3) Then
                                    connections.RemoveAt(index)
                                    Continue For
                                End If
                            Else
                                connections.RemoveAt(index)
                                Continue For
                            End If
                        Case BinaryResources.GetInt(0)
                            Dim otherWaler As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(walers, conn.STRUT_TAG)
                            connWaler = WalerAnalysis.Waler.ReturnFromTag(walers, conn.WALER_TAG)
                            If otherWaler Is Nothing Or connWaler Is Nothing Then
                                connections.RemoveAt(index)
                                Continue For
                            End If
                            If connWaler.WalerSectionType = WalerSectionTypes.SHSmm Then
                                If walers(connWaler.WL_Index).WalerSectionType = BinaryResources.GetInt(2) Or walers(connWaler.WL_Index).WalerSectionType = BinaryResources.GetInt(0) Or walers(connWaler.WL_Index).WalerSectionType = BinaryResources.GetInt(3) Then
                                    connections.RemoveAt(index)
                                    Continue For
                                End If
                            Else
                                connections.RemoveAt(index)
                                Continue For
                            End If
                    End Select
                    ' Reached only by connections that passed every check. The plate reset takes
                    ' the project from CountryLookup.Project3D.
                    conn.ResetPlateSizes(CountryLookup.Project3D)
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' For each strut in the given list, creates or refreshes the connection at its start waler
        ''' and then at its end waler. The list can be a subset of the model's struts, as
        ''' RegenOnlyChangedStrutConnections passes.
        ''' </summary>
        Public Shared Sub SetForAllStruts(ByRef connections As List(Of SteelConnection), ByRef walers As List(Of WalerAnalysis.Waler), ByRef struts As List(Of StrutHelpers.Strut), ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef generalInfo As ProjectInfoHelper.ProjectInfo2, ByRef nodes As List(Of NodeTools.Node), ByRef layerNodes As List(Of GeometryHelpers.NodeWithLayers), withRecommend As Boolean, ByRef mainModel As CountryLookup.ProjectModel)
            For Each strutItem As StrutHelpers.Strut In struts
                SetStartStrutConnection(connections, walers, strutItem, perimeters, generalInfo, nodes, layerNodes, withRecommend, mainModel)
                SetEndStrutConnection(connections, walers, strutItem, perimeters, generalInfo, nodes, layerNodes, withRecommend, mainModel)
            Next
        End Sub

        ''' <summary>
        ''' Finds the connection matching this strut's tag and its start waler's tag, or creates a
        ''' new one. Geometry is built, and a new connection added, only when the start waler is of
        ''' section SHSmm and its design load type differs from a resource value. A new connection
        ''' that fails this test is discarded, while a matched one still gets its tags written.
        ''' </summary>
        Public Shared Sub SetStartStrutConnection(ByRef connections As List(Of SteelConnection), ByRef walers As List(Of WalerAnalysis.Waler), ByRef strutItem As StrutHelpers.Strut, ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef generalInfo As ProjectInfoHelper.ProjectInfo2, ByRef nodes As List(Of NodeTools.Node), ByRef layerNodes As List(Of GeometryHelpers.NodeWithLayers), withRecommend As Boolean, ByRef mainModel As CountryLookup.ProjectModel)
            Dim conn As SteelConnection
            Dim walerTag As String = walers(strutItem.WL1_Index).Tag
            conn = SteelConnection.ReturnMatch(connections, strutItem.Tag, walerTag)
            Dim isNew As Boolean
            If conn Is Nothing Then
                ' isNew is assigned only on this creation path. For a matched connection it keeps
                ' its default False, so a connection is never added twice.
                isNew = BinaryResources.GetInt(0) <> 0
                conn = New SteelConnection(mainModel.GeneralInfo, BinaryResources.GetInt(0) <> 0)
            End If
            conn.STRUT_TAG = strutItem.Tag
            conn.WALER_TAG = walerTag
            Dim startWaler As WalerAnalysis.Waler = walers(strutItem.WL1_Index)
            ' SectionModulus is given the waler's Elevation value, and only inside this branch.
            If startWaler.WalerSectionType = WalerSectionTypes.SHSmm AndAlso mainModel.DesignLoads(startWaler.WL_Index).Type <> BinaryResources.GetInt(0) Then
                conn.SectionModulus = startWaler.Elevation
                SetFromWalerAndStrut(conn, startWaler, strutItem, perimeters, nodes, layerNodes, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, walers, generalInfo, withRecommend, mainModel)
                If isNew Then
                    connections.Add(conn)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Handles the end waler only for GENERALTYPE 0 struts that use a second waler. Unlike the
        ''' start version, the tags and SectionModulus are written after SetFromWalerAndStrut and
        ''' only when the waler passes the SHSmm and design-load test.
        ''' </summary>
        Public Shared Sub SetEndStrutConnection(ByRef connections As List(Of SteelConnection), ByRef walers As List(Of WalerAnalysis.Waler), ByRef strutItem As StrutHelpers.Strut, ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef generalInfo As ProjectInfoHelper.ProjectInfo2, ByRef nodes As List(Of NodeTools.Node), ByRef layerNodes As List(Of GeometryHelpers.NodeWithLayers), withRecommend As Boolean, ByRef mainModel As CountryLookup.ProjectModel)
            Dim walerTag As String
            Dim isNew As Boolean
            If strutItem.GENERALTYPE = 0 AndAlso strutItem.UseWaleN2 Then
                walerTag = walers(strutItem.WL2_Index).Tag
                Dim conn As SteelConnection = SteelConnection.ReturnMatch(connections, strutItem.Tag, walerTag)
                If conn Is Nothing Then
                    isNew = BinaryResources.GetInt(0) <> 0
                    conn = New SteelConnection(mainModel.GeneralInfo, BinaryResources.GetInt(0) <> 0)
                End If
                Dim endWaler As WalerAnalysis.Waler = walers(strutItem.WL2_Index)
                If endWaler.WalerSectionType = WalerSectionTypes.SHSmm AndAlso mainModel.DesignLoads(endWaler.WL_Index).Type <> BinaryResources.GetInt(0) Then
                    SetFromWalerAndStrut(conn, endWaler, strutItem, perimeters, nodes, layerNodes, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, walers, generalInfo, withRecommend, mainModel)
                    conn.STRUT_TAG = strutItem.Tag
                    conn.WALER_TAG = walerTag
                    conn.SectionModulus = endWaler.Elevation
                    If isNew Then
                        connections.Add(conn)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Refresh entry point for an existing connection. It looks up the connection's waler by
        ''' WALER_TAG, works out which strut end it sits on, and calls the full overload with the
        ''' model-level lists. atStart takes its alternative value only when the strut uses a second
        ''' waler whose tag equals this connection's WALER_TAG.
        ''' </summary>
        Public Shared Sub SetFromWalerAndStrut(ByRef conn As SteelConnection, ByRef strutItem As StrutHelpers.Strut, withRecommend As Boolean, ByRef mainModel As CountryLookup.ProjectModel)
            Dim connWaler As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(mainModel.Walers, conn.WALER_TAG)
            Dim atStart As Boolean = BinaryResources.GetInt(0) <> 0
            If strutItem.GENERALTYPE = 0 AndAlso strutItem.UseWaleN2 AndAlso mainModel.Walers(strutItem.WL2_Index).Tag = conn.WALER_TAG Then
                atStart = BinaryResources.GetInt(1) <> 0
            End If
            SetFromWalerAndStrut(conn, connWaler, strutItem, mainModel.WallPerimeters, mainModel.Nodes, mainModel.Connectors, atStart, BinaryResources.GetInt(1) <> 0, mainModel.Walers, CountryLookup.Project3D.GeneralInfo, withRecommend, mainModel)
        End Sub

        ''' <summary>
        ''' Builds the connection geometry in order. It finds the strut's horizontal angle relative
        ''' to the waler normal (AngHOR), sizes the stiffener plates from the waler section, finds
        ''' the offsets along the waler where stiffener pairs go, sets the welds and their plan
        ''' drawing paths, then positions the stiffeners. Stiffeners are kept as top and bottom
        ''' pairs at consecutive indices, one pair per offset. Surplus pairs are trimmed, missing
        ''' pairs are created, and existing pairs are only moved.
        ''' </summary>
        Public Shared Sub SetFromWalerAndStrut(ByRef conn As SteelConnection, ByRef connWaler As WalerAnalysis.Waler, ByRef strutItem As StrutHelpers.Strut, ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef nodes As List(Of NodeTools.Node), ByRef layerNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef atStart As Boolean, refreshOnly As Boolean, ByRef walers As List(Of WalerAnalysis.Waler), ByRef generalInfo As ProjectInfoHelper.ProjectInfo2, withRecommend As Boolean, ByRef mainModel As CountryLookup.ProjectModel)
            Dim removeSideWelds As Boolean
            Dim strutBeam As SteelBeamXml.SteelBeamSection = Nothing
            Dim startOffset As Double
            Dim endOffset As Double
            Dim walerNodes As New List(Of NodeTools.Node)
            ' The waler's start and end nodes give its direction. For the GENERALTYPE matching a
            ' resource value, they are replaced by the nodes of the strut named in
            ' StartConnectionItemTag, if that strut is found.
            walerNodes = connWaler.GetStartEndNodes(nodes, layerNodes, perimeters, walers, BinaryResources.GetInt(0) <> 0)
            ' A name is generated only when the current one is empty, so an existing name is kept
            ' on regeneration.
            If conn.NAME = "" Then
                conn.NAME = TextDecoder.Decode("", 63722) & connWaler.Name & TextDecoder.Decode("", 59338) & strutItem.Name
            End If
            ' Position along the waler where the strut meets it. The stiffener offsets below are
            ' placed around this value.
            Dim distance As Double = strutItem.DistanceFromStartWaleNode(connWaler, atStart, nodes, layerNodes, perimeters, walers, BinaryResources.GetInt(0) <> 0)
            Dim strutNodes As New List(Of NodeTools.Node)
            strutNodes = strutItem.GetStartEndNodes(BinaryResources.GetInt(1), nodes, CountryLookup.Project3D.GeneralInfo, walers, BinaryResources.GetInt(1) <> 0, mainModel, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            If strutItem.GENERALTYPE = BinaryResources.GetInt(2) Then
                Dim startStrut As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(mainModel.Struts, strutItem.StartConnectionItemTag)
                If startStrut IsNot Nothing Then
                    walerNodes = startStrut.GetStartEndNodes(BinaryResources.GetInt(1), nodes, generalInfo, walers, BinaryResources.GetInt(1) <> 0, mainModel, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                End If
            End If

            ' The waler angle always uses walerNodes in the order given. The strut angle uses its
            ' nodes in one order at the start end and the reverse order at the other end.
            Dim walerAngle As Double = GeometryHelpers.FindAnglefromX(walerNodes(BinaryResources.GetInt(1)), walerNodes(BinaryResources.GetInt(0)))
            Dim normalAngle As Double = walerAngle + BinaryResources.GetDouble(12)
            Dim strutAngle As Double
            If atStart Then
                strutAngle = GeometryHelpers.FindAnglefromX(strutNodes(BinaryResources.GetInt(0)), strutNodes(BinaryResources.GetInt(1)))
            Else
                strutAngle = GeometryHelpers.FindAnglefromX(strutNodes(BinaryResources.GetInt(1)), strutNodes(BinaryResources.GetInt(0)))
            End If
            ' relativeAngle is the strut angle minus the waler normal angle. AngHOR converts it by
            ' a ratio of two resource values and is wrapped back into range by adding or
            ' subtracting resource constants when it falls outside the bounds.
            Dim relativeAngle As Double = -(normalAngle - strutAngle)
            conn.AngHOR = relativeAngle * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
            If conn.AngHOR < BinaryResources.GetDouble(466) Then
                conn.AngHOR = BinaryResources.GetDouble(719) + conn.AngHOR
            ElseIf conn.AngHOR > BinaryResources.GetDouble(90) Then
                conn.AngHOR = conn.AngHOR - BinaryResources.GetDouble(90)
            End If

            connWaler.Return_MyPlanWidth(mainModel.DesignLoads, mainModel.Connectors2, connWaler.WL_Index, mainModel, BinaryResources.GetInt(0) <> 0)
            Dim waleBeam As SteelBeamXml.SteelBeamSection = connWaler.Return_SteelBeam(mainModel.DesignLoads, mainModel.Connectors2, connWaler.WL_Index)
            Dim walerZ As Double = connWaler.Elevation
            ' Plate width, height and thickness start from the waler section dimensions (D, tf,
            ' bf, tw) scaled by resource factors. topZ and bottomZ place the top and bottom plates
            ' above and below the waler elevation, converted to model units through Span.
            Dim plateWidth As Double = waleBeam.D - BinaryResources.GetDouble(11) * waleBeam.tf
            Dim plateHeight As Double = BinaryResources.GetDouble(17) * (waleBeam.bf - waleBeam.tw)
            Dim plateThickness As Double = waleBeam.tf
            Dim topZ As Double = walerZ + plateHeight * generalInfo.Span
            Dim bottomZ As Double = walerZ - waleBeam.tw / BinaryResources.GetDouble(11) * generalInfo.Span
            Dim stiffenerWeld As Double = conn.StiffenerWeld
            Dim offsets As New List(Of Double)
            ' Strut plan width in drawing units. For beam type 1, the connection beam depth is
            ' raised to at least this width plus a weld allowance.
            Dim strutWidth As Double = strutItem.PlanWidth(mainModel) * generalInfo.Scale

            ' Only StrutSectionType 0 is handled. For any other type, strutBeam stays Nothing and
            ' offsets stays empty, so the stiffener loop has no offsets to place.
            Select Case strutItem.StrutSectionType
                Case 0
                    ' Beam type 0 uses the corner's beam data. Types 1 to 3 use the connection's
                    ' own beam, and type 1 first enlarges D to the strut width plus the weld
                    ' allowance, rounded to the alignment precision.
                    Select Case conn.ConnectionBeamType
                        Case 0
                            strutBeam = mainModel.Corners(strutItem.SP_Index).BeamData
                        Case 1
                            If conn.Beam.D <= strutWidth + conn.ConnectorWeld * BinaryResources.GetDouble(85) Then
                                conn.Beam.D = Math.Round(strutWidth + conn.ConnectorWeld * BinaryResources.GetDouble(85), generalInfo.Alignment - BinaryResources.GetInt(0))
                            End If
                            strutBeam = conn.Beam
                            strutBeam.IsFlat = BinaryResources.GetInt(0) <> 0
                        Case 2, 3
                            strutBeam = conn.Beam
                            strutBeam.IsFlat = BinaryResources.GetInt(0) <> 0
                    End Select
                    ' Each beam shape sets a half spacing for two offsets around distance, rounded
                    ' to the alignment precision and scaled by Span. Dividing by the absolute
                    ' cosine of relativeAngle spreads the offsets further apart for a skewed
                    ' strut: a cosine of 0.5 doubles the spacing. Every Case Else shape requests
                    ' removal of side welds, and a non-flat one gets a single offset at distance.
                    ' Plate thickness is raised to the thicker of the waler flange and the strut
                    ' part.
                    Select Case strutBeam.Type
                        Case BinaryResources.GetInt(0)
                            Dim halfSpacing As Double = Math.Round(BinaryResources.GetDouble(247) * strutBeam.D / BinaryResources.GetDouble(11) / Math.Abs(Math.Cos(relativeAngle)), generalInfo.Alignment) * generalInfo.Span
                            offsets.Add(distance - halfSpacing)
                            offsets.Add(distance + halfSpacing)
                            plateThickness = Math.Max(plateThickness, strutBeam.tP)
                        Case BinaryResources.GetInt(3)
                            If Not strutBeam.IsFlat Then
                                Dim halfSpacing As Double = Math.Round((strutBeam.bf - strutBeam.tP) / BinaryResources.GetDouble(11) / Math.Abs(Math.Cos(relativeAngle)), generalInfo.Alignment) * generalInfo.Span
                                offsets.Add(distance - halfSpacing)
                                offsets.Add(distance + halfSpacing)
                                plateThickness = Math.Max(plateThickness, strutBeam.tP)
                            Else
                                Dim halfSpacing As Double = Math.Round((strutBeam.D - strutBeam.tP) / BinaryResources.GetDouble(11) / Math.Abs(Math.Cos(relativeAngle)), generalInfo.Alignment) * generalInfo.Span
                                offsets.Add(distance - halfSpacing)
                                offsets.Add(distance + halfSpacing)
                                plateThickness = Math.Max(plateThickness, strutBeam.tP)
                            End If
                        Case Else
                            removeSideWelds = BinaryResources.GetInt(0) <> 0
                            If strutBeam.IsFlat Then
                                Dim halfSpacing As Double = Math.Round((strutBeam.D - strutBeam.tf) / BinaryResources.GetDouble(11) / Math.Abs(Math.Cos(relativeAngle)), generalInfo.Alignment) * generalInfo.Span
                                offsets.Add(distance - halfSpacing)
                                offsets.Add(distance + halfSpacing)
                                plateThickness = Math.Max(plateThickness, strutBeam.tf)
                            Else
                                plateThickness = Math.Max(plateThickness, strutBeam.tw)
                                offsets.Add(distance)
                            End If
                    End Select
            End Select

            ' Thickness is scaled by a resource factor and then raised to the next multiple of a
            ' step, strictly above it. Int floors and then one step is added, so with step 5 both
            ' 10 and 11 become 15. The step is fixed in one unit system and scaled by Span in the
            ' other.
            plateThickness *= BinaryResources.GetDouble(234)
            Dim roundStep As Double
            If generalInfo.UnitSystem = BinaryResources.GetInt(0) Then
                plateThickness = Int(plateThickness / BinaryResources.GetDouble(467)) * BinaryResources.GetDouble(467) + BinaryResources.GetDouble(467)
            Else
                roundStep = BinaryResources.GetDouble(457) * generalInfo.Span
                plateThickness = Int(plateThickness / roundStep) * roundStep + roundStep
            End If

            ' Removes welds with SideIndex 0, walking from the end backward so RemoveAt keeps the
            ' remaining indices valid. This runs only when the beam shape asked for it and the
            ' connection has a weld on the side given by the resource value.
            If removeSideWelds Then
                If conn.IncludesWeldOnSide(BinaryResources.GetInt(1)) Then
                    For w As Integer = conn.StrutWelds.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                        If conn.StrutWelds(w).SideIndex = 0 Then
                            conn.StrutWelds.RemoveAt(w)
                        End If
                    Next
                End If
            End If

            ' withRecommend replaces the welds with recommended ones. Otherwise the existing strut
            ' welds are kept and each has its length adjusted to the current angle.
            If withRecommend Then
                SetRecommendedWelds(conn, strutItem, relativeAngle, mainModel)
            Else
                For Each strutWeldItem As Global.HelixPile.SteelConnection.Weld In conn.StrutWelds
                    AdjustWeldLength(strutItem, strutWeldItem, relativeAngle, conn, mainModel)
                Next
            End If

            ' The drawing node is cloned before any bearing-plate offset. The welds are drawn from
            ' the original strut end, while the offset node is passed as the weld position.
            ' startOffset starts at zero, so the node moves one plate thickness along the waler
            ' angle minus a resource angle.
            If atStart Then
                Dim drawNode As NodeTools.Node = strutNodes(BinaryResources.GetInt(1)).Clone(BinaryResources.GetInt(1) <> 0)
                ' A tag longer than the resource length threshold counts as a plate reference. A
                ' tag that matches no plate leaves the node unchanged.
                If strutItem.AttachedStartPlateTag.Length > BinaryResources.GetInt(3) Then
                    Dim startPlate As SlopeStability2.BearingPlate = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(mainModel.BearingPlates, strutItem.AttachedStartPlateTag)
                    If startPlate IsNot Nothing Then
                        startOffset += startPlate.Thickness * CountryLookup.Project3D.GeneralInfo.Span
                        strutNodes(BinaryResources.GetInt(1)) = GeometryHelpers.OffSetNodeObj(strutNodes(BinaryResources.GetInt(1)), startOffset, walerAngle - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                    End If
                End If
                SetWeldDrawingPathsPlan(conn, strutItem, relativeAngle, atStart, generalInfo, walerAngle, strutNodes(BinaryResources.GetInt(1)), connWaler, drawNode, mainModel)
            Else
                Dim drawNode As NodeTools.Node = strutNodes(BinaryResources.GetInt(0)).Clone(BinaryResources.GetInt(1) <> 0)
                If strutItem.AttachedEndPlateTag.Length > BinaryResources.GetInt(3) Then
                    Dim endPlate As SlopeStability2.BearingPlate = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(mainModel.BearingPlates, strutItem.AttachedEndPlateTag)
                    If endPlate IsNot Nothing Then
                        endOffset += endPlate.Thickness * CountryLookup.Project3D.GeneralInfo.Span
                        strutNodes(BinaryResources.GetInt(0)) = GeometryHelpers.OffSetNodeObj(strutNodes(BinaryResources.GetInt(0)), endOffset, walerAngle - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                    End If
                End If
                SetWeldDrawingPathsPlan(conn, strutItem, relativeAngle, atStart, generalInfo, walerAngle, strutNodes(BinaryResources.GetInt(0)), connWaler, drawNode, mainModel)
            End If

            ' lastIndex estimates the last pair index from the stiffener count. When it exceeds
            ' the last offset index, the stiffeners after position lastKept are removed, so the
            ' list holds no more pairs than there are offsets.
            Dim lastIndex As Integer = CInt(conn.Stiffeners.Count / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(9))
            Dim lastOffset As Integer = offsets.Count - BinaryResources.GetInt(0)
            Dim lastKept As Integer = offsets.Count * BinaryResources.GetInt(3) - BinaryResources.GetInt(0)
            If lastIndex > lastOffset Then
                lastIndex = conn.Stiffeners.Count - BinaryResources.GetInt(0)
                conn.Stiffeners.RemoveRange(lastKept + BinaryResources.GetInt(0), lastIndex - lastKept)
            End If
            lastIndex = conn.Stiffeners.Count - BinaryResources.GetInt(0)
            ' Inner and outer depths measure across the waler from the flange thickness to the
            ' depth minus the flange, in model units.
            Dim innerDepth As Double = waleBeam.tf * generalInfo.Span
            Dim outerDepth As Double = (waleBeam.D - waleBeam.tf) * generalInfo.Span
            ' Plate sizes are reset before the loop, so the loop only writes positions and
            ' outlines.
            conn.ResetPlateSizes(mainModel)

            ' For each offset, projects an inner and an outer point across the waler at that
            ' offset. Pairs beyond the current list are created as new top and bottom plates.
            ' Otherwise the existing pair is moved and keeps its size and name. Both plates of a
            ' pair share plan X and Y and differ only in Z.
            For k As Integer = BinaryResources.GetInt(1) To lastOffset Step BinaryResources.GetInt(0)
                Dim topInner As NodeTools.Node = ProjectionNode(walerNodes(BinaryResources.GetInt(1)), walerNodes(BinaryResources.GetInt(0)), offsets(k), innerDepth)
                topInner.Z = topZ
                Dim topOuter As NodeTools.Node = ProjectionNode(walerNodes(BinaryResources.GetInt(1)), walerNodes(BinaryResources.GetInt(0)), offsets(k), outerDepth)
                topOuter.Z = topZ
                Dim bottomInner As NodeTools.Node = topInner.Clone(BinaryResources.GetInt(1) <> 0)
                Dim bottomOuter As NodeTools.Node = topOuter.Clone(BinaryResources.GetInt(1) <> 0)
                bottomInner.Z = bottomZ
                bottomOuter.Z = bottomZ
                ' A pair's top plate sits at position k times a resource multiple, with the bottom
                ' plate directly after it. A new pair is created only when that position is past
                ' the current last index.
                If k * BinaryResources.GetInt(3) > lastIndex Then
                    Dim topPlate As New Global.HelixPile.SteelConnection.StiffenerPlate With {.T = plateThickness, .Weld = stiffenerWeld, .Width = plateWidth, .Height = plateHeight}
                    topPlate.Name = TextDecoder.Decode("", 63096) & CStr(k + BinaryResources.GetInt(0)) & TextDecoder.Decode("", 62818)
                    topPlate.N1.X = topInner.X
                    topPlate.N1.Y = topInner.Y
                    topPlate.N1.Z = topInner.Z
                    topPlate.N2.X = topOuter.X
                    topPlate.N2.Y = topOuter.Y
                    topPlate.N2.Z = topOuter.Z
                    Dim bottomPlate As New Global.HelixPile.SteelConnection.StiffenerPlate With {.T = plateThickness, .Weld = stiffenerWeld, .Width = plateWidth, .Height = plateHeight}
                    bottomPlate.Name = TextDecoder.Decode("", 63096) & CStr(k + BinaryResources.GetInt(0)) & TextDecoder.Decode("", 60798)
                    bottomPlate.N1.X = topInner.X
                    bottomPlate.N1.Y = topInner.Y
                    bottomPlate.N1.Z = bottomZ
                    bottomPlate.N2.X = topOuter.X
                    bottomPlate.N2.Y = topOuter.Y
                    bottomPlate.N2.Z = bottomZ
                    ' The bottom plate gets its LocationType from the resource table, while the
                    ' top plate keeps its default. DrawConnectionPlan fills LocationType 0 plates
                    ' and adds them to the hit-test path, and draws LocationType 1 plates as
                    ' outlines only.
                    bottomPlate.LocationType = BinaryResources.GetInt(0)
                    ' SetPath is called after all node coordinates are written, so each outline is
                    ' built from the final positions that DrawStiffenerPlan later reads.
                    topPlate.SetPath(generalInfo)
                    bottomPlate.SetPath(generalInfo)
                    conn.Stiffeners.Add(topPlate)
                    conn.Stiffeners.Add(bottomPlate)
                Else
                    Dim plateIndex As Integer = k * BinaryResources.GetInt(3)
                    Dim topPlate As Global.HelixPile.SteelConnection.StiffenerPlate = conn.Stiffeners(plateIndex)
                    topPlate.N1.X = topInner.X
                    topPlate.N1.Y = topInner.Y
                    topPlate.N1.Z = topInner.Z
                    topPlate.N2.X = topOuter.X
                    topPlate.N2.Y = topOuter.Y
                    topPlate.N2.Z = topOuter.Z
                    Dim bottomPlate As Global.HelixPile.SteelConnection.StiffenerPlate = conn.Stiffeners(plateIndex + BinaryResources.GetInt(0))
                    bottomPlate.LocationType = BinaryResources.GetInt(0)
                    bottomPlate.N1.X = topInner.X
                    bottomPlate.N1.Y = topInner.Y
                    bottomPlate.N1.Z = bottomZ
                    bottomPlate.N2.X = topOuter.X
                    bottomPlate.N2.Y = topOuter.Y
                    bottomPlate.N2.Z = bottomZ
                    topPlate.SetPath(generalInfo)
                    bottomPlate.SetPath(generalInfo)
                End If
            Next
        End Sub

    End Class


End Module
