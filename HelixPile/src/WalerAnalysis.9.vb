Partial Module WalerAnalysis
    Partial Public Class Waler
        ''' <summary>
        ''' used for waler segmentation purposes
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ResetWalerBeamAxialStageResults(ByRef str As WalerBeamStageResults, ByRef n As Integer)
            ' Clears the axial results of one stage. ReDim without Preserve gives PI and PJ an
            ' upper bound of n (n + 1 entries), all zero, and drops their old values; Pmax goes
            ' back to zero as well. With n = 4, PI and PJ each hold five zeros afterwards.
            ReDim str.PI(n)
            ReDim str.PJ(n)
            str.Pmax = 0.0
        End Sub
        ''' <summary>
        ''' used for waler segmentation purposes
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ResetWalerBeamStressChecks(ByRef str() As WalerBeamStageResults, ByRef n As Integer)
            ' A Nothing array makes the call a no-op. Otherwise each element is passed in turn,
            ' with the same n, to the ResetWalerBeamStressChecks overload that takes a single
            ' stage result.
            If Not str Is Nothing Then
                For i As Integer = 0 To str.GetUpperBound(0)
                    ResetWalerBeamStressChecks(str(i), n)
                Next i
            End If
        End Sub
        ''' <summary>
        ''' Spreads the current number of points evenly along the straight line between the two
        ''' nodes from GetStartEndNodes. The number of divisions is the current upper bound of
        ''' Results.CoordX, so the arrays must already be sized before this runs.
        ''' </summary>
        Private Sub PassCoordinatesToPoints(ByRef nodes As List(Of NodeTools.Node), ByRef Ysorted As List(Of GeometryHelpers.NodeWithLayers), ByRef WallPerimeters As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of Waler), ByRef ApplyOnWholeWale As Boolean)
            Dim x1, y1, x2, y2 As Double
            Dim n As Integer = Results.CoordX.GetUpperBound(0)
            Dim end_nodes As List(Of NodeTools.Node) = GetStartEndNodes(nodes, Ysorted, WallPerimeters, Walers, ApplyOnWholeWale)
            x1 = end_nodes(0).X
            y1 = end_nodes(0).Y
            x2 = end_nodes(1).X
            y2 = end_nodes(1).Y


            ' Point 0 is the start node. Its SpanLength entry is not set here, and later
            ' refinement code treats it as zero.
            Results.CoordX(0) = x1
            Results.CoordY(0) = y1

            ' Example: end nodes (0,0) and (10,0) with n = 4 give X = 0, 2.5, 5, 7.5, 10 and
            ' SpanLength 2.5, 5, 7.5, 10. SpanLength is the plan distance back to point 0, so it
            ' grows with i.
            For i As Integer = 1 To n
                Results.CoordX(i) = x1 + i * (x2 - x1) / (n)
                Results.CoordY(i) = y1 + i * (y2 - y1) / (n)
                Results.SpanLength(i) = Math.Sqrt((Results.CoordX(i) - Results.CoordX(0)) ^ 2 + (Results.CoordY(i) - Results.CoordY(0)) ^ 2)
            Next i
            ' The last point is set to the end node exactly, so rounding in the division cannot
            ' leave it slightly off. When n = 0 the loop does not run, and this line replaces
            ' point 0 with the end node.
            Results.CoordX(n) = x2
            Results.CoordY(n) = y2
        End Sub
        ''' <summary>
        ''' Plan (X/Y) distance between the first two nodes that GetStartEndNodes returns for the
        ''' chosen ApplyOnWholeWale mode. For example, (0,0) and (3,4) give 5. The list must hold at
        ''' least two nodes.
        ''' </summary>
        Public Function ReturnLength(ByRef nodes As List(Of NodeTools.Node), ByRef Ysorted As List(Of GeometryHelpers.NodeWithLayers), ByRef WallPerimeters As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of Waler), ByVal ApplyOnWholeWale As Boolean) As Double
            Dim x1, y1, x2, y2 As Double

            Dim end_nodes As List(Of NodeTools.Node) = GetStartEndNodes(nodes, Ysorted, WallPerimeters, Walers, ApplyOnWholeWale)

            x1 = end_nodes(0).X
            y1 = end_nodes(0).Y
            x2 = end_nodes(1).X
            y2 = end_nodes(1).Y

            Return Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
        End Function
        ''' <summary>
        ''' Returns the total length of a waler. It accounts for possible waler extension beyond start getIntersectionPoints.
        ''' </summary>
        ''' <param name="ProjectData"></param>
        Public Function ReturnLength(ByRef ProjectData As CountryLookup.ProjectModel, ByVal ApplyOnWholeWale As Boolean) As Double
            ' Passes the project's Connectors list as the Ysorted argument of the list-based
            ' overload.
            Return ReturnLength(ProjectData.Nodes, ProjectData.Connectors, ProjectData.WallPerimeters, ProjectData.Walers, ApplyOnWholeWale)
        End Function
        ''' <summary>
        ''' used for waler segmentation purposes
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CopyWalerBeamStageResults(ByRef strInp As WalerBeamStageResults, ByRef strOutput As WalerBeamStageResults)
            ' Copies every per-node array of the stage result with GeometryHelpers.Array_Copy,
            ' each time with the same third argument. The scalar maxima and their indices are
            ' assigned afterwards.
            GeometryHelpers.Array_Copy(strInp.DYI, strOutput.DYI, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.DYJ, strOutput.DYJ, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.WeightI, strOutput.WeightI, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.WeightJ, strOutput.WeightJ, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.QL, strOutput.QL, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.MI, strOutput.MI, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.MJ, strOutput.MJ, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.VI, strOutput.VI, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.VJ, strOutput.VJ, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.PI, strOutput.PI, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.PJ, strOutput.PJ, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.McapL, strOutput.McapL, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.McapR, strOutput.McapR, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.VcapL, strOutput.VcapL, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.VcapR, strOutput.VcapR, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.StressCheck, strOutput.StressCheck, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.StressCheckM, strOutput.StressCheckM, BinaryResources.GetDouble(3))
            GeometryHelpers.Array_Copy(strInp.StressCheckV, strOutput.StressCheckV, BinaryResources.GetDouble(3))
            strOutput.Mmax = strInp.Mmax
            strOutput.ImaxM = strInp.ImaxM
            strOutput.Vmax = strInp.Vmax
            strOutput.ImaxV = strInp.ImaxV
            strOutput.Pmax = strInp.Pmax
            strOutput.Wmax = strInp.Wmax
            strOutput.StressCheckMax = strInp.StressCheckMax
            strOutput.StressCheckMaxM = strInp.StressCheckMaxM
            strOutput.StressCheckMaxV = strInp.StressCheckMaxV
        End Sub
        Public Sub AnalyzeWalerAllStages(ByRef loadpatterns() As SummaryTableBuilder.DesignSection, ByRef SP As Integer, ByRef projectData As CountryLookup.ProjectModel)

            Try
                ' Order matters in this sequence. ResetNodes sets the division count from the
                ' waler length. PassCoordinatesToPoints lays out evenly spaced points. The two
                ' Refine calls then move or insert points at hydraulic joints, strut and extension
                ' fixities, and single wall items. Only after that does nNodes take the final
                ' point count.
                ResetResults()
                If Name = "" Then Name = ""

                Dim ApplyOnWholeWale As Boolean = False
                ' The whole, extended wale is analysed when either end has an extension type above
                ' zero. A connection to a bracing line overrides this and keeps the analysis on
                ' the waler alone.
                If ExtendWalerEndType > 0 Or ExtendWalerStartType > 0 Then ApplyOnWholeWale = True
                If ConnectToBracingLine Then ApplyOnWholeWale = False
                If ApplyOnWholeWale Then
                    ApplyOnWholeWale = ApplyOnWholeWale
                End If


                ResetNodes(projectData.Nodes, projectData.Connectors, projectData.WallPerimeters, projectData.GeneralInfo, projectData.Walers, ApplyOnWholeWale)

                PassCoordinatesToPoints(projectData.Nodes, projectData.Connectors, projectData.WallPerimeters, projectData.Walers, ApplyOnWholeWale)
                RefineCoordinatesForSupports(projectData.Struts, projectData.Anchors, SP, projectData.Nodes, projectData.Connectors, projectData.WallPerimeters, projectData.Connectors2, projectData.Walers, ApplyOnWholeWale, projectData)

                RefineCoordinatesSingleWallItems(projectData.WallPerimeters, projectData, ApplyOnWholeWale)
                ' Refinement may insert points, so nNodes is read again from the grown SpanLength
                ' array before the stage result arrays are reset.
                nNodes = Results.SpanLength.GetUpperBound(0)
                ResetWalerBeamStageResults()
                Dim RES As New FormulaFormatting.FractionBuilder
                ' Only stages whose IsActive flag is set are analysed, in index order. Each stage
                ' adds to the shared Results maxima.
                For i As Integer = 0 To Me.IsActive.GetUpperBound(0)
                    If IsActive(i) Then AnalyzeStage(i, loadpatterns, SP, projectData.WallPerimeters, projectData, ApplyOnWholeWale)
                Next
            Catch ex As Exception
                ' Any exception stops the remaining stages. It is shown in a message box with the
                ' waler name and the full exception text.
                MsgBox(Name & "" & ex.ToString)
            End Try
        End Sub
        Public Sub AnalyzeWalerAllStages3DFEM(ByRef projectdata As CountryLookup.ProjectModel, ByRef ActiveStages As List(Of Boolean))

        End Sub
        Public Sub ResetForFEM(ByRef projectData As CountryLookup.ProjectModel, ByRef SP As Integer)
            ' Runs the same geometry preparation as AnalyzeWalerAllStages but analyses no stage.
            ' There is no Try block here, so exceptions reach the caller.
            ResetResults()


            Dim ApplyOnWholeWale As Boolean = False
            If ExtendWalerEndType > 0 Or ExtendWalerStartType > 0 Then ApplyOnWholeWale = True
            If ConnectToBracingLine Then ApplyOnWholeWale = False
            If ApplyOnWholeWale Then
                ApplyOnWholeWale = ApplyOnWholeWale
            End If

            ResetNodes(projectData.Nodes, projectData.Connectors, projectData.WallPerimeters, projectData.GeneralInfo, projectData.Walers, ApplyOnWholeWale)
            PassCoordinatesToPoints(projectData.Nodes, projectData.Connectors, projectData.WallPerimeters, projectData.Walers, ApplyOnWholeWale)
            RefineCoordinatesForSupports(projectData.Struts, projectData.Anchors, SP, projectData.Nodes, projectData.Connectors, projectData.WallPerimeters, projectData.Connectors2, projectData.Walers, ApplyOnWholeWale, projectData)
            RefineCoordinatesSingleWallItems(projectData.WallPerimeters, projectData, ApplyOnWholeWale)
            nNodes = Results.SpanLength.GetUpperBound(0)
            ResetWalerBeamStageResults()
        End Sub
        Private Sub ResetNodes(ByRef nodes As List(Of NodeTools.Node), ByRef Ysorted As List(Of GeometryHelpers.NodeWithLayers), ByRef WallPerimeters As List(Of WallModel.WallPerimeter), ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Walers As List(Of Waler), ApplyOnWholeWale As Boolean)
            ' The target spacing ds depends on StrutPositionAnalysis and on whether UnitSystem is
            ' above 1, and each case reads its own BinaryResources value.
            Dim len As Double = ReturnLength(nodes, Ysorted, WallPerimeters, Walers, ApplyOnWholeWale)
            Dim ds As Double = BinaryResources.GetDouble(17)
            If Me.StrutPositionAnalysis > 0 Then ds = BinaryResources.GetDouble(1)
            If GeneralInfo.UnitSystem > 1 Then
                ds = BinaryResources.GetDouble(1)
                If StrutPositionAnalysis > 0 Then ds = BinaryResources.GetDouble(16)
            End If


            ' The division count is the larger of a floor value and length / spacing. CInt then
            ' rounds half to even, so a ratio of 12.5 gives 12 and 13.5 gives 14.
            Me.nNodes = CInt(Math.Max(BinaryResources.GetDouble(137), len / ds))

        End Sub
        Private Sub RefineCoordinatesForSupports(ByRef struts As List(Of StrutHelpers.Strut), ByRef anchors As List(Of AnchorModule2.Anchor), ByRef sp As Integer, ByRef nodes As List(Of NodeTools.Node), ByRef ysorted As List(Of GeometryHelpers.NodeWithLayers), ByRef walerSegments As List(Of WallModel.WallPerimeter), ByRef pileCaps As List(Of BeamJackModule.JackBeam), ByRef walers As List(Of Waler), ByRef ApplyOnWholeWale As Boolean, ByRef projectData As CountryLookup.ProjectModel)
            Dim i As Integer

            'first: what are the unique getIntersectionPoints
            Dim n As Integer = Results.CoordX.GetUpperBound(0)

            ' lUniq holds the distance of each point from point 0, indexed like the coordinate
            ' arrays. Index 0 keeps its default of zero. It is passed ByRef to the refinement
            ' routines, which change and extend it as they work.
            Dim lUniq(n) As Double
            Dim lstr As Double
            For i = 1 To n
                lUniq(i) = Results.SpanLength(i)
            Next i
            lstr = lUniq(n)

            'second: refine first the points due to hyd wale joints existence
            If WalerSectionType = 0 Then RefineCoordinatesPThydWale(Results, lUniq, pileCaps)
            'third: refine due to strut location
            Dim StrutArray() As Integer = Nothing
            Dim StrutPosition() As Double = Nothing
            ' Values 0 and 1 both collect the Length3 distance of every strut fixity found. Any
            ' other value collects no strut positions. StrutArray is resized alongside but is not
            ' filled.
            Select Case StrutPositionAnalysis
                Case 0
                    If struts Is Nothing Then Exit Select
                    Dim Strutin As New List(Of WalerFixity)
                    PositionStrutArraysWalerFixitiesDontLookForActiveStage(struts, Strutin, sp, nodes, ysorted, walerSegments, walers, ApplyOnWholeWale, projectData, -1)
                    If Strutin.Count > 0 Then

                        Dim Nc As Integer = Strutin.Count - 1
                        ReDim Preserve StrutPosition(Nc)
                        ReDim Preserve StrutArray(Nc)
                        For i = 0 To Nc
                            StrutPosition(i) = Strutin(i).Length3
                        Next


                    End If
                Case 1
                    If struts IsNot Nothing Then
                        Dim Strutin As New List(Of WalerFixity)
                        PositionStrutArraysWalerFixitiesDontLookForActiveStage(struts, Strutin, sp, nodes, ysorted, walerSegments, walers, ApplyOnWholeWale, projectData, -1)
                        If Strutin.Count > 0 Then
                            Dim Nc As Integer = Strutin.Count - 1
                            ReDim Preserve StrutPosition(Nc)
                            ReDim Preserve StrutArray(Nc)
                            For i = 0 To Nc
                                StrutPosition(i) = Strutin(i).Length3
                            Next
                        End If
                    End If
            End Select

            Dim iExt As Integer
            Dim LEx As New List(Of WalerFixity)
            If walers IsNot Nothing Then
                ' Extended-waler fixity distances are appended after any strut positions. iExt3 is
                ' -1 when there are no struts, so the new upper bound is count + iExt3. With 2
                ' struts (iExt3 = 1) and 3 extensions, the upper bound becomes 4, and the
                ' extensions fill indices 2, 3 and 4.
                PositionExtendedWalerArraysWalerFixities(walers, -1, LEx, sp, nodes, ysorted, walerSegments, ApplyOnWholeWale, projectData)
                If LEx.Count > 0 Then
                    Dim iExt2 As Integer = LEx.Count, iExt3 As Integer = -1
                    If StrutPosition IsNot Nothing Then iExt3 = StrutPosition.GetUpperBound(0)
                    ReDim Preserve StrutPosition(iExt2 + iExt3)
                    ReDim Preserve StrutArray(iExt2 + iExt3)
                    iExt = iExt3
                    For i = 0 To iExt2 - 1
                        iExt += 1
                        StrutPosition(iExt) = LEx(i).Length3
                    Next
                End If
            End If

            If StrutPosition IsNot Nothing Then
                ' The positions are sorted before insertion. Each insertion extends lUniq, so
                ' every later position is located against the list as already refined.
                GeometryHelpers.Array_Sort(StrutPosition, False)
                For i = 0 To StrutPosition.GetUpperBound(0)
                    RefineCoordinatesPTinsertNew(Results, lUniq, StrutPosition(i))
                Next i
            End If
        End Sub
        ''' <summary>
        ''' Moves the nearest existing interior point onto distance l instead of adding a point. The
        ''' number of nodes never changes, and points 0 and n are never moved.
        ''' </summary>
        Private Sub RefineCoordinatesPT(ByRef WaleAnalysis As AnalysisData, ByRef lUniq() As Double, ByRef l As Double)
            'this sub calculates the x and z coordinates on the waler for a given 'l'
            Dim i As Integer
            Dim n As Integer = WaleAnalysis.CoordX.GetUpperBound(0)
            For i = 0 To n
                ' If l already matches a point distance, nothing changes.
                If lUniq(i) = l Then Exit Sub
            Next
            Dim x, y As Double
            Dim L1, L2 As Double
            L1 = lUniq(n)

            ' x and y lie on the straight chord from point 0 to point n, scaled by l / lUniq(n).
            ' This holds because the points were laid out along that chord.
            x = WaleAnalysis.CoordX(0) + l * (WaleAnalysis.CoordX(n) - WaleAnalysis.CoordX(0)) / L1
            y = WaleAnalysis.CoordY(0) + l * (WaleAnalysis.CoordY(n) - WaleAnalysis.CoordY(0)) / L1

            For i = 1 To n
                ' Only an interval that strictly contains l is acted on, so l outside 0 to
                ' lUniq(n) changes nothing. Example: with lUniq = 0, 2.5, 5, 7.5, 10 and l = 3,
                ' the interval is i = 2. L1 = 0.5 and L2 = 2, so point 1 moves to 3.
                If l > lUniq(i - 1) And l < lUniq(i) Then
                    L1 = l - lUniq(i - 1)
                    L2 = lUniq(i) - l
                    If i > 1 And i < n Then
                        If L1 <= L2 Then
                            WaleAnalysis.CoordX(i - 1) = x
                            WaleAnalysis.CoordY(i - 1) = y
                            WaleAnalysis.SpanLength(i - 1) = l
                            lUniq(i - 1) = l
                        Else
                            WaleAnalysis.CoordX(i) = x
                            WaleAnalysis.CoordY(i) = y
                            WaleAnalysis.SpanLength(i) = l
                            lUniq(i) = l
                        End If
                        Exit Sub
                    ElseIf i = 1 Then
                        WaleAnalysis.CoordX(1) = x
                        WaleAnalysis.CoordY(1) = y
                        WaleAnalysis.SpanLength(i) = l
                        lUniq(1) = l
                        Exit Sub
                    ElseIf i = n Then
                        WaleAnalysis.CoordX(n - 1) = x
                        WaleAnalysis.CoordY(n - 1) = y
                        WaleAnalysis.SpanLength(n - 1) = l
                        lUniq(n - 1) = l
                        Exit Sub
                    End If
                    Exit For
                End If
            Next i

        End Sub
        ''' <summary>
        ''' Inserts a new point at distance l into CoordX, CoordY, SpanLength and lUniq, all at the
        ''' same index, so the four arrays stay parallel.
        ''' </summary>
        Private Sub RefineCoordinatesPTinsertNew(ByRef WaleAnalysis As AnalysisData, ByRef lUniq() As Double, ByRef l As Double)
            'this sub calculates the x and z coordinates on the waler for a given 'l'



            Dim idatFind As Integer = Find_iAtL(l, lUniq)
            ' A negative index from Find_iAtL, or the last index, leaves no segment to split, and
            ' l = 0 at index 0 is the start point itself.
            If idatFind < 0 Then Exit Sub
            Dim n As Integer = lUniq.GetUpperBound(0)

            If idatFind = n Then Exit Sub
            If idatFind = 0 AndAlso l = 0.0 Then Exit Sub

            ' An l that already equals either end of the segment is not inserted again, which also
            ' keeps the division below from using a zero-length gap when l sits on an end.
            If l = lUniq(idatFind) OrElse l = lUniq(idatFind + 1) Then Exit Sub

            Dim x, y As Double
            ' Linear interpolation inside the segment. With points at 2.5 and 5 on the X axis,
            ' index 1 and l = 3, x = 2.5 + 2.5 × 0.5 / 2.5 = 3. The point is then inserted at
            ' index 2.
            x = WaleAnalysis.CoordX(idatFind) + (WaleAnalysis.CoordX(idatFind + 1) - WaleAnalysis.CoordX(idatFind)) * (l - lUniq(idatFind)) / (lUniq(idatFind + 1) - lUniq(idatFind))
            y = WaleAnalysis.CoordY(idatFind) + (WaleAnalysis.CoordY(idatFind + 1) - WaleAnalysis.CoordY(idatFind)) * (l - lUniq(idatFind)) / (lUniq(idatFind + 1) - lUniq(idatFind))

            GeometryHelpers.Array_InsertPoint(WaleAnalysis.CoordX, x, idatFind + 1)
            GeometryHelpers.Array_InsertPoint(WaleAnalysis.CoordY, y, idatFind + 1)
            GeometryHelpers.Array_InsertPoint(WaleAnalysis.SpanLength, l, idatFind + 1)
            GeometryHelpers.Array_InsertPoint(lUniq, l, idatFind + 1)

        End Sub

        Private Sub RefineCoordinatesPThydWale(ByRef WaleAnalysis As AnalysisData, ByRef lUniq() As Double, ByRef pileCaps As List(Of BeamJackModule.JackBeam))
            'this sub refines the getIntersectionPoints on the waler due to the existence of hydraulic joints between two consecutive waler parts.
            If Me.WalerSectionType <> 0 Then Exit Sub
            Dim i As Integer
            Dim x As New List(Of Double)
            ' The joint positions come from getJoints, using the BaseLength of the pileCaps entry
            ' at WL_Index. Each joint then moves its nearest point via RefineCoordinatesPT.
            Dim xGlobalOldUniq As Double = pileCaps(Me.WL_Index).BaseLength
            x = getJoints(xGlobalOldUniq, False, Nothing, Nothing)
            If x.Count > 0 Then
                For i = 0 To x.Count - 1
                    RefineCoordinatesPT(WaleAnalysis, lUniq, x(i))
                Next
            End If
        End Sub
        Private Sub RefineCoordinatesSingleWallItems(ByRef walerSegments As List(Of WallModel.WallPerimeter), ByRef projectData As CountryLookup.ProjectModel, ByVal ApplyOnFullWale As Boolean)
            'this sub refines the getIntersectionPoints along the waler so that they match the positions of displacement control points
            Dim i As Integer
            Dim j As Integer
            Dim lstr As Double
            Dim lFrWaler As New List(Of Double)

            ' LoadAnalysisMode selects the query. Mode 0 passes a filter list of 0 and a
            ' BinaryResources value. Mode 1 passes an empty list. Mode 2 adds nothing. Other
            ' values leave the list empty, and only the extension offset below can add to it.
            Select Case LoadAnalysisMode
                Case 0
                    lFrWaler = walerSegments(WP_Index).SEGS(WS_Index).GetPositionOfSingleWallItems(Me.Elevation, New List(Of Integer) From {0, BinaryResources.GetInt(2)}, projectData)
                    If lFrWaler.Count = 0 Then Exit Sub
                Case 1
                    lFrWaler = walerSegments(WP_Index).SEGS(WS_Index).GetPositionOfSingleWallItems(Me.Elevation, New List(Of Integer), projectData)
                    If lFrWaler.Count = 0 Then Exit Sub
                Case 2
                    Exit Sub
            End Select


            ' With the whole wale analysed, the start node is compared with and without
            ' extensions. When they differ in plan, their distance is added as a position, so a
            ' node falls where the waler proper begins on the extended line.
            If ApplyOnFullWale Then
                Dim stz As List(Of NodeTools.Node) = GetStartEndNodes(projectData.Nodes, projectData.Connectors, walerSegments, projectData.Walers, False)
                Dim stp As List(Of NodeTools.Node) = GetStartEndNodes(projectData.Nodes, projectData.Connectors, walerSegments, projectData.Walers, True)

                Dim endsMatch As Boolean = GeometryHelpers.NodesMatchPlan(stz(0), stp(0), True)
                If Not endsMatch Then
                    lstr = GeometryHelpers.Node_DistancePlan(stp(0), stz(0))
                    GeometryHelpers.ListAddVal(lFrWaler, lstr)
                End If

            End If

            For i = 0 To lFrWaler.Count - 1
                j = Find_iAtX(lFrWaler(i))
                If j >= 0 Then
                    ' Both sides are rounded to the same number of digits, so values that differ
                    ' only by floating-point noise count as equal. If the found point lies before
                    ' the target, the insertion index moves one place forward.
                    If Math.Round(Results.SpanLength(j), BinaryResources.GetInt(3)) < Math.Round(lFrWaler(i), BinaryResources.GetInt(3)) Then j = j + 1
                    If Math.Round(Results.SpanLength(j), BinaryResources.GetInt(3)) <> Math.Round(lFrWaler(i), BinaryResources.GetInt(3)) Then
                        InsertPointOnWalerNodes(j, lFrWaler(i))
                    End If
                End If
            Next

        End Sub
        Private Sub InsertPointOnWalerNodes(ByRef j As Integer, ByRef l As Double)
            Dim n As Integer = Results.SpanLength.GetUpperBound(0)
            Dim j1 As Integer = j - 1, j2 As Integer = j
            ' The new point is interpolated between the points at j - 1 and j, taken before
            ' insertion. At j = 0 it uses points 0 and 1 and extrapolates from them. Example:
            ' SpanLength 0, 2, 4 with X 0, 2, 4, j = 2 and l = 3 gives x = 1 × 2 / 2 + 2 = 3,
            ' inserted at 2.
            If j1 < 0 Then j1 = 0 : j2 = 1
            Dim Length12 As Double = Results.SpanLength(j2) - Results.SpanLength(j1)
            Dim L1 As Double = Results.SpanLength(j1)
            ' SpanLength is shifted first, but L1 and Length12 were read beforehand, and
            ' CoordX/CoordY are still unshifted when x and y are computed.
            GeometryHelpers.Array_InsertPoint(Results.SpanLength, l, j)

            Dim x As Double = (l - L1) * (Results.CoordX(j2) - Results.CoordX(j1)) / (Length12) + Results.CoordX(j1)
            GeometryHelpers.Array_InsertPoint(Results.CoordX, x, j)
            Dim y As Double = (l - L1) * (Results.CoordY(j2) - Results.CoordY(j1)) / (Length12) + Results.CoordY(j1)
            GeometryHelpers.Array_InsertPoint(Results.CoordY, y, j)
        End Sub
        Private Sub AnalyzeStage(ByRef iStg As Integer, ByRef loadpatterns() As SummaryTableBuilder.DesignSection, SP As Integer, ByRef WallPerimeters As List(Of WallModel.WallPerimeter), ByRef projectData As CountryLookup.ProjectModel, ApplyOnWholeWale As Boolean)
            Dim WalerFEM As New FormulaFormatting.FractionBuilder
            Dim NamePrefix As String = "Stage"
            Name.StartsWith(NamePrefix)
            Dim PileIndex As Double
            Dim wq As Double
            Dim imi As Integer = -1, imj As Integer = -1
            Dim iknod As Integer
            Dim IJ_i As Integer
            ' A waler tied to a bracing line takes its loads from that line's loading patterns and
            ' pile point loads. Arching is then run with a zero pile index and -1 for both range
            ' ends.
            If ConnectToBracingLine Then
                Dim wallscti As BracingModel.BracingLine = GetBracingLineByTag(Me.ConnectedBracingLineTag, WallPerimeters)
                If Not wallscti Is Nothing Then
                    With wallscti
                        PassLoadFromLoadPatternsClass(.LoadingPatterns, loadpatterns, iStg)

                    End With

                    PlacePilePointLoadsForBracingLine(iStg, projectData.WallPerimeters, projectData.Nodes, projectData.Connectors, wallscti, loadpatterns, projectData.Anchors, projectData.Struts, projectData.Walers, projectData, True)
                End If


                PerformArchingAnalysis(projectData.WallPerimeters, iStg, projectData.TopoSurfaces, projectData.Nodes, projectData.Connectors, 0.0, -1, -1)

            Else


                ' The support load wq is spread as a uniform weight over nodes iknod to IJ_i.
                ' Without the whole wale, iknod stays 0 and IJ_i is the last element, so every
                ' element is loaded.
                wq = PassLoadFromSupport(projectData.WallPerimeters(WP_Index), loadpatterns, iStg, projectData)
                IJ_i = Me.Results.RES(iStg).MI.GetUpperBound(0)
                If ApplyOnWholeWale Then
                    ' On an extended wale, the loaded range is narrowed to the start and end
                    ' indices returned for the waler's own ends. imi and imj record them for the
                    ' solvers and stay -1 otherwise.
                    iknod = PositionIndexStartPoint(projectData.Nodes, projectData.Connectors, WallPerimeters, projectData.Walers, True, PileIndex)
                    IJ_i = PositionIndexENDPoint(projectData.Nodes, projectData.Connectors, WallPerimeters, projectData.Walers, True)
                    imi = iknod : imj = IJ_i
                End If
                For i As Integer = iknod To IJ_i
                    Me.Results.RES(iStg).WeightI(i) = wq
                    Me.Results.RES(iStg).WeightJ(i) = wq
                Next
                If ApplyOnWholeWale Then
                    'also automatically modeled parallel wall elements.
                    Dim LWsx As List(Of WallModel.WallSegment) = GenerateParallelWallSegmentsWithinExtensions(projectData, SP, iStg, WallPerimeters(Me.WP_Index))
                    If LWsx IsNot Nothing Then
                        If LWsx.Count > 0 Then
                            For Each parWall As WallModel.WallSegment In LWsx
                                PassParallelWallSegmentDistributedLoad(iStg, parWall, projectData, wq)
                            Next
                        End If
                    End If
                End If

                ' The outer ends of the loaded range are zeroed, so the uniform load starts and
                ' stops exactly at those nodes.
                If ApplyOnWholeWale Then
                    Me.Results.RES(iStg).WeightI(iknod) = 0.0
                    Me.Results.RES(iStg).WeightJ(IJ_i) = 0.0
                End If
                PassLoadFromLoadPatterns(LoadingPatterns, loadpatterns, iStg, PileIndex)


                CalculateLineLoadsDueToAdjacentWallSegments(iStg, projectData.WallPerimeters, projectData.Nodes, projectData.Connectors, iknod, IJ_i)
                PlacePilePointLoads(iStg, projectData.WallPerimeters, projectData.Nodes, projectData.Connectors, projectData, PileIndex, iknod, IJ_i)
                If OffsetFromWallType > 0 Then PlaceBracketPointLoads(iStg, projectData.WallPerimeters, projectData.Nodes, projectData.Connectors, projectData, 0.0, iknod, IJ_i)

                PerformArchingAnalysis(projectData.WallPerimeters, iStg, projectData.TopoSurfaces, projectData.Nodes, projectData.Connectors, PileIndex, imi, imj)

                ' Loads from connected walers are added only on the extended model, after arching
                ' has run.
                If ApplyOnWholeWale Then PassLoadOnExtendedWalerFromConnectedWalers(iStg, projectData)


            End If

            AdjustLoadsForWalerCustomAngle(iStg, loadpatterns, WallPerimeters, projectData.DesignLoads)
            Dim SolveByInversion As Boolean = False
            ' A hydraulic section (WalerSectionType 0) needs the pin-joint solver when pin joints
            ' are found. Other sections need it when LocationList has entries.
            If Me.WalerSectionType = 0 Then
                Dim HYDPJ As New List(Of Double)
                HYDPJ = HYDpinJointLocations()
                Dim HYDNLG As New List(Of Double)
                ' The extra joint locations from HYDpinJointLocationsnl are looked up only when
                ' the Connectors2 entry at WL_Index has a SecondaryStress of zero.
                If projectData.Connectors2(WL_Index).SecondaryStress = 0.0 Then HYDNLG = HYDpinJointLocationsnl(HYDPJ, projectData.Nodes, projectData.Connectors, projectData.WallPerimeters, projectData.Walers, ApplyOnWholeWale)
                If HYDPJ.Count > 0 Or HYDNLG.Count > 0 Then SolveByInversion = True
            ElseIf LocationList.Count > 0 Then
                SolveByInversion = True
            End If

            Dim StartWWApplication, EndWWApplication As Integer
            StartWWApplication = Me.StartWalerIndex
            EndWWApplication = Me.EndWalerIndex
            Dim iStartGChecked As Integer = StartWWApplication
            Dim iEndGChecked As Integer = EndWWApplication
            If ApplyOnWholeWale = False Then
                ' An end loaded from the previous waler takes a BinaryResources value as its
                ' application index. With the whole wale, the checked indices come from
                ' GetStartWalerIndex, and the replacement applies only when they match the waler's
                ' own start or end index.
                If StartConnectionIsLoadedFromPreviousWaler Then StartWWApplication = BinaryResources.GetInt(175)
                If EndConnectionIsLoadedFromPreviousWaler Then EndWWApplication = BinaryResources.GetInt(175)
                iStartGChecked = StartWWApplication
                iEndGChecked = EndWWApplication
            Else
                iStartGChecked = GetStartWalerIndex(projectData.Walers, True)
                iEndGChecked = GetStartWalerIndex(projectData.Walers, True)
                If iStartGChecked = Me.StartWalerIndex AndAlso StartConnectionIsLoadedFromPreviousWaler Then StartWWApplication = BinaryResources.GetInt(175)
                If iEndGChecked = Me.EndWalerIndex AndAlso EndConnectionIsLoadedFromPreviousWaler Then EndWWApplication = BinaryResources.GetInt(175)
            End If

            ' A negative application index at either end selects the free-ends solver first.
            ' Otherwise pin joints select the inversion solver, and all remaining cases use the
            ' standard solver.
            If StartWWApplication < 0 Or EndWWApplication < 0 Then
                FEM_SolutionFreeEndsNewTest(iStg, True, WalerFEM, SP, StartWWApplication, EndWWApplication, Me.Results.RES(iStg), projectData, ApplyOnWholeWale, iStartGChecked, iEndGChecked, PileIndex, imi, imj, True)
            ElseIf SolveByInversion Then
                FEM_SolutionWithPinJointsNewTest(iStg, True, WalerFEM, SP, projectData.Nodes, projectData.Connectors, projectData.WallPerimeters, projectData, ApplyOnWholeWale, iStartGChecked, iEndGChecked, PileIndex, imi, imj)
            Else
                FEM_SolutionNewTest(iStg, True, WalerFEM, SP, projectData, ApplyOnWholeWale, iStartGChecked, iEndGChecked, PileIndex, imi, imj)
            End If
            SetMaxMomentShearStage(Me.Results.RES(iStg))
            ' Math.Max keeps the largest moment, shear, deflection and line load reached by any
            ' stage analysed so far.
            Me.Results.MMax = Math.Max(Me.Results.MMax, Me.Results.RES(iStg).Mmax)
            Me.Results.Vmax = Math.Max(Me.Results.Vmax, Me.Results.RES(iStg).Vmax)
            Me.Results.Wmax = Math.Max(Me.Results.Wmax, Me.Results.RES(iStg).Wmax)
            Me.Results.QLmax = Math.Max(Me.Results.QLmax, Me.Results.RES(iStg).QLmax)

        End Sub

        ''' <summary>
        ''' 0: LocationList is assigned to start of something (Bracing line, extended waler, strut)
        ''' </summary>
        ''' <remarks></remarks>
        ''' <summary>
        ''' 0= Earth Action comes from Active Wall Segment (Qi)
        ''' </summary>
        ''' <remarks></remarks>

    End Class
End Module
