Partial Module WallModel

    Partial Public Class WallSegment

#Region "22. Bracing Elements"

        'Each Line has an initial vertical distance = Length1 from the segment reference point
        'Lines placed by water levels have initial vertical distance Length1 = 0

        'Each Bracing Line has a corresponding line in the wall item Dimension.z-value (waleElevation) which defines the level of the line. 
        'However I can use a custom Waleload application which might load waleloads not in series. So 
        'Each Bracing line is connected with DSi and WallIndexi

        Public Function GetWallItemPositionBottom(ByRef myProject As CountryLookup.ProjectModel, ByVal AddMissingEndNodes As Boolean, Optional ByVal UseRelatedWallSect As Boolean = False) As List(Of NodeTools.Node)

            ' Builds the bottom point of each wall item along this segment in plan coordinates.
            ' The start vertex Z is the reference elevation for the reference points, and both end
            ' vertices become candidate end nodes later.
            Dim myVertex1 = Me.GetStartVertexDX(myProject.Nodes, myProject.Connectors, True, myProject)
            Dim myVertex2 = Me.GetEndVertexDX(myProject.Nodes, myProject.Connectors, True)
            Dim myZ = myVertex1.Z

            Dim TheVIndex As List(Of Integer)
            ' The reference points are local to the segment. The code treats x as the distance
            ' along the segment from the start vertex (x = 0 at the start, x = plan length at the
            ' end) and z as the vertical offset.
            Dim SegmentBasicVertices As List(Of DeepExLink.Vertex) = myProject.DxLink.GetSegmentReferencePoints(Me.Tag, TheVIndex, False, myZ, False)

            ' When asked, each reference point is shifted so that positions follow the width of
            ' the related wall section assigned to the matching item.
            If (UseRelatedWallSect) AndAlso (SegmentBasicVertices IsNot Nothing) Then
                'Modify Positions for eventual different related wall width
                Dim SegDx = Me.GetSegmentDx(myProject)
                Dim myDxItemList = SegDx.GetItemList
                Dim LastNode = SegmentBasicVertices.Count - 1
                If (myDxItemList IsNot Nothing) Then
                    For i = 0 To myDxItemList.Count - 1
                        ' Only items that have a matching reference point are shifted. Extra items
                        ' in the list are ignored.
                        If i <= LastNode Then
                            Dim TheWsect = myDxItemList(i).GetWallSection.getTag 'return tag of section
                            Dim TheSindex = WallDesign.Wall.ReturnIndexFromTag(myProject.Walls, TheWsect)
                            If TheSindex >= 0 Then
                                ' The related section is found by its tag. Its draw offset X is
                                ' subtracted from the point's distance along the segment. If the
                                ' tag is not found (index below zero), the point keeps its
                                ' position.
                                Dim TheOffset = myProject.Walls(TheSindex).GetDrawOffset(myProject.GeneralInfo).X

                                SegmentBasicVertices(i).x -= TheOffset
                            End If
                        End If
                    Next
                End If

            End If

            'Use QA for the following results
            Dim HasNode1 As Boolean = False
            ' The start node counts as present only when the first reference point lies exactly at
            ' distance zero.
            If SegmentBasicVertices(0).x = 0.0 Then HasNode1 = True
            Dim HasNodeL As Boolean = False
            Dim L = GeometryHelpers.Node_DistancePlan(myVertex1, myVertex2)
            ' The end is compared at two decimals. For example, a plan length of 12.3449 rounds to
            ' 12.34, so a last point at 12.34 counts as the end node.
            If Math.Round(SegmentBasicVertices(SegmentBasicVertices.Count - 1).x, 2) = Math.Round(L, 2) Then HasNodeL = True

            'Vertical L1 is fixed
            Dim BPosV As New List(Of NodeTools.Node)
            ' The segment angle from the X axis is used later to turn the local distances into
            ' plan directions.
            Dim AngleFromX As Double = GeometryHelpers.FindAnglefromX(myVertex1, myVertex2)
            Dim L1 = Me.Length1

            Dim SegDx1 = Me.GetSegmentDx(myProject)

            For Each v In SegmentBasicVertices
                ' Reference points are lifted by the segment's transform Z, so the depths below
                ' are measured from that level.
                v.z += SegDx1.Transform.Position.z ' Potrei scegliere di lavorare solo con vertici globali
            Next

            ' The default depth L1 is Length1. It is replaced by the first item's Dimension.z from
            ' the segment's own items or, when that list is empty or the segment has no Items
            ' object, by the first item in the linked segment. A negative value from the linked
            ' segment falls back to Length1. If Items exists but its ItemList is Nothing, L1 stays
            ' Length1.
            If Me.Items IsNot Nothing Then
                If Me.Items.ItemList IsNot Nothing Then
                    If Me.Items.ItemList.Count > 0 Then
                        L1 = Me.Items.ItemList(0).Dimension.z
                    ElseIf SegDx1 IsNot Nothing Then
                        L1 = SegDx1.ItemList(0).Dimension.z
                        If L1 < 0.0 Then L1 = Me.Length1
                    End If
                End If
            ElseIf SegDx1 IsNot Nothing Then
                L1 = SegDx1.ItemList(0).Dimension.z
                If L1 < 0.0 Then L1 = Me.Length1
            End If

            ' L1 is rounded to two decimals, so it matches the per-item depths rounded below.
            L1 = Math.Round(L1, 2)

            ' Both end vertices are lowered by the default depth, so any end nodes added later sit
            ' at the item bottoms instead of the top.
            myVertex1.Z -= L1
            myVertex2.Z -= L1

            Dim ji As Integer = -1

            ' Each point uses the depth of the linked item with the same index when it exists and
            ' is not negative, otherwise L1. For example, a point with z 0 and an item depth of
            ' 8.456 gives a node Z of -8.46.
            For Each v In SegmentBasicVertices
                ji += 1
                Dim L1j = L1
                If SegDx1 IsNot Nothing Then
                    If SegDx1.ItemList.Count - 1 >= ji Then
                        L1j = Math.Round(SegDx1.ItemList(ji).Dimension.z, 2)
                        If L1j < 0.0 Then L1j = L1
                    End If
                End If
                ' Nodes are built in local coordinates, with X along the segment and Y = 0, and
                ' are rotated and translated below.
                BPosV.Add(New NodeTools.Node(False) With {.X = v.x, .Y = 0.0, .Z = v.z - L1j})
            Next

            If AngleFromX <> 0.0 Then
                ' Rotating about the origin by the segment angle puts the local distances along
                ' the segment direction. Adding the start vertex then places them in the plan.
                GeometryHelpers.Rotate_CoordinatesMult(BPosV, 0.0, 0.0, AngleFromX)
            End If

            For Each p In BPosV
                p.X += myVertex1.X
                p.Y += myVertex1.Y
            Next

            ' Missing end nodes are inserted only on request. The start vertex keeps its lowered
            ' Z, and the end vertex takes the Z of the last computed node so that it matches the
            ' last item bottom.
            If AddMissingEndNodes Then
                If Not HasNode1 Then
                    BPosV.Insert(0, myVertex1)
                End If
                If Not HasNodeL Then
                    If BPosV.Count > 0 Then
                        myVertex2.Z = BPosV(BPosV.Count - 1).Z
                    End If
                    BPosV.Add(myVertex2)
                End If
            End If

            '' New fix for bug: PlanNode must have same X or Y-Coordinate as Node1/Node2 if equal
            If BPosV.Count > 1 Then
                ' If the first and last nodes share X exactly (or Y exactly), every node is given
                ' that same coordinate. This removes the rounding left by the rotation on segments
                ' that run along an axis.
                If BPosV(0).X = BPosV(BPosV.Count - 1).X Then
                    For j = 1 To BPosV.Count - 1
                        BPosV(j).X = BPosV(0).X
                    Next
                End If
                If BPosV(0).Y = BPosV(BPosV.Count - 1).Y Then
                    For j = 1 To BPosV.Count - 1
                        BPosV(j).Y = BPosV(0).Y
                    Next
                End If
            End If

            Return BPosV

        End Function

        ''' <summary>
        ''' this function give the plan vertex at the height of a wall itema. wall sgment related.
        ''' </summary>
        ''' <param name="WallItemDxa"></param>
        ''' <param name="WallSegmentDx"></param>
        ''' <param name="myProject"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPlanNodeAtWallitem(ByRef WallItemDxa As DeepExLink.WallItemDx, ByRef WallSegmentDx As DeepExLink.WallSegmentDx, ByRef myProject As CountryLookup.ProjectModel) As NodeTools.Node

            ' The position along the segment is the item's transform x plus half the width of its
            ' supported wall section. For example, x = 2.0 and width 0.6 give 2.3. With no
            ' matching section, only x is used.
            Dim TheWalltobeSupported = WallDesign.Wall.ReturnFromTag(myProject.Walls, WallItemDxa.SectionTag)
            Dim W1 As Double = 0.0
            If TheWalltobeSupported IsNot Nothing Then
                W1 = TheWalltobeSupported.Width / 2
            End If
            Dim NewPos = WallItemDxa.Transform.Position.x + W1

            Dim Pj = Me.GetStartVertexDX(myProject.Nodes, myProject.Connectors)
            Dim Pk = Me.GetEndVertexDX(myProject.Nodes, myProject.Connectors)
            Dim Pforce = New NodeTools.Node(False)
            ' Pforce is filled from the segment's start and end vertices and the position along
            ' the segment worked out above.
            GeometryHelpers.Find_NodeBetweenNodes(Pj, Pk, NewPos, Pforce, False)

            Dim EleW = Pj.Z

            'Find the elevation at reference point
            'Find the elevation at plan node (use Vertex members X and Z because also gzBar is Vertex)
            Dim TheVIndex As List(Of Integer)
            ' The start vertex elevation is passed as the reference level for the reference
            ' points.
            Dim SegmentBasicVertices As List(Of DeepExLink.Vertex) = myProject.DxLink.GetSegmentReferencePoints(Me.Tag, TheVIndex, False, EleW, False)


            'Check the case when i have no vertices: merge/split a wall without updating the related positions
            If SegmentBasicVertices Is Nothing Then
                myProject.InitializeFromProject()
                SegmentBasicVertices = myProject.DxLink.GetSegmentReferencePoints(Me.Tag, TheVIndex, False, EleW, False)
            End If


            For j = 0 To WallSegmentDx.ItemList.Count - 1
                If WallSegmentDx.ItemList(j).Tag = WallItemDxa.Tag Then
                    Pforce.Z = EleW + SegmentBasicVertices(j).z

                    Exit For
                End If
            Next

            ' The node is returned with the start vertex elevation as its Z.
            Pforce.Z = EleW
            Return Pforce

        End Function

        'Given a BraceLine find the corresponding wall and section
        Public Function GetDSindex(ByRef myWallperimeter As WallPerimeter) As Integer
            ' Both index getters switch on the same UseCustomDS flag. A custom segment uses its
            ' own design section and wall indices, and any other segment inherits both from its
            ' perimeter.
            If Me.UseCustomDS Then
                Return Me.DSindex
            Else
                Return myWallperimeter.DS_Index
            End If
        End Function
        Public Function GetWallindex(ByRef myWallperimeter As WallPerimeter) As Integer
            If Me.UseCustomDS Then
                Return Me.WallIndex
            Else
                Return myWallperimeter.W_Index
            End If
        End Function

        Public Sub SetBracingLinesFromDS(ByRef myWallperimeter As WallPerimeter, ByRef DSi() As SummaryTableBuilder.DesignSection, ByRef TRIBUTARYLINES As List(Of NodeTools.Node), ByRef TRIBUTARYPOLYLINES As List(Of GeometryHelpers.NodeWithLayers), ByRef myProject As CountryLookup.ProjectModel)

            ' Existing lines are cleared before rebuilding, so repeated calls replace the lines
            ' instead of adding to them. The chosen index must be valid in the DSi array.
            Dim DSindex = Me.GetDSindex(myWallperimeter)
            Dim WallIndex = Me.GetWallindex(myWallperimeter)
            Me.BracingLines.Clear()
            Me.SetBracingLinesFromDS(myWallperimeter, DSi(DSindex), TRIBUTARYLINES, TRIBUTARYPOLYLINES, WallIndex, myProject)

        End Sub
        Public Sub SetAnchorCoordinatesFromBracingLines(ByRef myProject As CountryLookup.ProjectModel)
            If Me.BracingLines.Count = 0 Then Exit Sub

            ' Each line's supports (anchors and struts in the project) have their elevations
            ' adjusted to the line.
            For i = 0 To Me.BracingLines.Count - 1
                ShoringSupportModule.WalerSupportCalculations.BracedLinePositioning.BraceLineAdjustSupportElevationOnLine(Me.BracingLines(i), myProject.Anchors, myProject.Struts)
            Next
        End Sub
        'Set BracingLines from DSi and WallSegment (WallSegmentDx)
        Public Sub SetBracingLinesFromDS(ByRef myWallperimeter As WallPerimeter, ByRef DSi As SummaryTableBuilder.DesignSection, ByRef TRIBUTARYLINES As List(Of NodeTools.Node), ByRef TRIBUTARYPOLYLINES As List(Of GeometryHelpers.NodeWithLayers), ByRef WallIndex As Integer, ByRef myProject As CountryLookup.ProjectModel)

            Dim theSupLevels_atDS As New List(Of Integer)
            ' Each support level at this wall, with stages excluded, becomes one bracing line at
            ' that support's elevation.
            theSupLevels_atDS = DSi.ListOfSupportsAtWallWithoutStages(WallIndex, True)
            If theSupLevels_atDS.Count > 0 Then
                For i = 0 To theSupLevels_atDS.Count - 1
                    Dim myBrae As New BracingModel.BracingLine
                    myBrae = Me.SetBracingLineBasic(DSi.Supports2(theSupLevels_atDS(i)).Elevation, TRIBUTARYLINES, TRIBUTARYPOLYLINES, theSupLevels_atDS(i))
                    ' Names number the lines from 1 and round the elevation. For example, the
                    ' first support at 3.456 gives "Line_n1__z=3.46".
                    myBrae.Name = "Line_n" + CStr(i + 1) + "__z=" + CStr(Math.Round(DSi.Supports2(theSupLevels_atDS(i)).Elevation, 2))
                    ' The tag set while building the line is kept, because keepGivenTag is True.
                    Me.AddBracingLine(myProject, myBrae, True)
                Next
            End If
        End Sub

        Public Sub AddBracingLine(ByRef myProject As CountryLookup.ProjectModel, ByRef B_Line As BracingModel.BracingLine, Optional ByVal keepGivenTag As Boolean = False)
            ' Unless the caller keeps the tag, a new tag is generated from the project's wall
            ' count.
            If Not keepGivenTag Then
                B_Line.SetTag(myProject.WallCount, True)
            End If
            Me.BracingLines.Add(B_Line)
        End Sub

        Public Sub AddBracingLine(ByRef myProject As CountryLookup.ProjectModel, ByVal Zi As Double, ByVal Newname As String, ByRef TRIBUTARYLINES As List(Of NodeTools.Node), ByRef TRIBUTARYPOLYLINES As List(Of GeometryHelpers.NodeWithLayers))
            Dim myBrae As New BracingModel.BracingLine
            ' A support index of -1 builds the line without a wale loading pattern.
            myBrae = SetBracingLineBasic(Zi, TRIBUTARYLINES, TRIBUTARYPOLYLINES, -1)
            myBrae.Name = Newname
            Me.AddBracingLine(myProject, myBrae, True)
        End Sub

        'Retrieve the 2 points of the PL
        Public Function SetBracingLineBasic(ByRef Zi As Double,
                                            ByRef TRIBUTARYLINES As List(Of NodeTools.Node),
                                            ByRef TRIBUTARYPOLYLINES As List(Of GeometryHelpers.NodeWithLayers),
                                            ByRef SupportIndex As Integer) As BracingModel.BracingLine

            Dim myBrae As New BracingModel.BracingLine
            ' The line runs between the segment's start and end vertices, taken from the tributary
            ' node lists, at elevation Zi.
            Dim P1 = Me.GetStartVertexDX(TRIBUTARYLINES, TRIBUTARYPOLYLINES)
            Dim P2 = Me.GetEndVertexDX(TRIBUTARYLINES, TRIBUTARYPOLYLINES)
            myBrae.SetFromTwoNodes(P1, P2, Zi)
            If SupportIndex >= 0 Then
                ' The loading pattern uses the segment's own DSindex field, together with the
                ' given support index.
                myBrae.SetWaleLoadingPatternFromOne(Me.DSindex, SupportIndex, P1, P2, True)
            End If
            Return myBrae
        End Function

        'Set Support Coordinates from Point to plan vertices
        Public Sub ResetBracingLineCoordinates(ByRef myProject As CountryLookup.ProjectModel)
            If Me.BracingLines.Count = 0 Then Exit Sub
            ' Every line's drawing coordinates are recomputed from the segment's current end
            ' vertices in the project.
            Dim P1 = Me.GetStartVertexDX(myProject.Nodes, myProject.Connectors)
            Dim P2 = Me.GetEndVertexDX(myProject.Nodes, myProject.Connectors)

            For Each v In Me.BracingLines
                v.SetPTdrawCoordinatesFromPoints(P1, P2)
            Next
        End Sub

        'Reset GroupNodeNumbers
        Public Sub ResetBracingLineTags(ByRef myProject As CountryLookup.ProjectModel)
            If Me.BracingLines.Count = 0 Then Exit Sub

            For j = 0 To Me.BracingLines.Count - 1
                ' Every line gets a fresh tag from the project's wall count.
                Me.BracingLines(j).SetTag(myProject.WallCount, True)
            Next
        End Sub

        'Reset GroupNodeNumbers
        Public Sub ResetBracingLineTags(ByRef OtherTagsNeedUpdateAsWell As List(Of String), ByRef myProject As CountryLookup.ProjectModel)
            If Me.BracingLines.Count = 0 Then Exit Sub

            For j = 0 To Me.BracingLines.Count - 1
                ' Each old tag is collected before retagging, so the caller can find the items
                ' that still refer to it.
                OtherTagsNeedUpdateAsWell.Add(Me.BracingLines(j).Tag)
                Me.BracingLines(j).SetTag(myProject.WallCount, True)
            Next
        End Sub


        'Return Bracing line from Tag
        Public Function ReturnMathingBracingLine(ByRef Tag As String) As BracingModel.BracingLine

            If Me.BracingLines Is Nothing Then Return Nothing

            ' A linear search returns the first line whose tag matches. It returns Nothing when
            ' there is no match or no list.
            For Each l In Me.BracingLines
                If l.Tag = Tag Then Return l
            Next

            Return Nothing

        End Function

        Public Function SegmentMatchesPerimeterNodes(ByRef ItemSection As Perimeters2.Perimeter) As Boolean
            ' A match is found if any perimeter point has this segment's start node with the start
            ' IsVar flag, or its end node with the end IsVar flag. And does not short-circuit, so
            ' both parts of each test are evaluated.
            For i = 0 To ItemSection.Points.Count - 1

                If ItemSection.IsVAR(i) = Me.IsVar1 And ItemSection.NodeIndexAt(i) = Me.StartNodeId Then
                    Return True

                ElseIf ItemSection.IsVAR(i) = Me.IsVar2 And ItemSection.NodeIndexAt(i) = Me.EndNodeId Then
                    Return True
                End If
            Next
            Return False

        End Function

        'Returns the Real Item relative position with respect to the Wll Segment Reference Point
        'The relative position is in local coordinates ( X along the item width, Y along its Length and Z vertical element)
        Public Function GetWallItemDXRelativePosition(ByRef WallItemDxa As DeepExLink.WallItemDx, ByVal WithRelWallSectOffset As Boolean) As DeepExLink.Vertex
            'Find Section position

            Dim GlobPos = WallItemDxa.Transform.Position
            Dim RefOffs As DeepExLink.Vertex
            ' Any exception while reading the section reference point leaves RefOffs as Nothing,
            ' and the half-dimension fallback below is used.
            Try
                RefOffs = WallItemDxa.GetWallSection.GetReferencePoint
            Catch ex As Exception

            End Try

            Dim Result = GlobPos.Clone

            If WithRelWallSectOffset Then
                If RefOffs IsNot Nothing Then
                    Result.x += RefOffs.x
                    Result.y += RefOffs.y
                Else
                    ' Without a reference point, the offset is half the item's size. For example,
                    ' dimensions 0.6 by 1.0 add 0.3 to x and 0.5 to y.
                    Result.x += WallItemDxa.Dimension.x / 2
                    Result.y += WallItemDxa.Dimension.y / 2
                End If
            End If

            Return Result

        End Function

#Region "Write and read XML"

        'Write
        Public Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter,
                       ByRef mainTagName As String, ByRef SubTagName As String, ByRef myList As List(Of WallSegment), ByRef myProject As CountryLookup.ProjectModel)
            w.WriteStartElement(mainTagName)
            ' The Count attribute receives the SubTagName text.
            w.WriteAttributeString("Count", SubTagName)

            If myList IsNot Nothing Then
                Dim i As Integer = -1
                For Each b In myList
                    i += 1
                    ' Each segment is written under the element name "BracingLine", together with
                    ' its zero-based position in the list.
                    b.WriteToXML(w, "BracingLine", i, myProject)
                Next
            End If
            w.WriteEndElement()

        End Sub

        'Read
        Public Shared Sub ReadXMLlist(ByRef nl As System.Xml.XmlNodeList,
                      ByRef myList As List(Of WallSegment), ByRef myProject As CountryLookup.ProjectModel)

            ' The list is cleared first. Only child nodes named "BaceL" are read, each into a new
            ' segment, and all other names are skipped.
            myList.Clear()

            For Each node As System.Xml.XmlNode In nl
                Dim nodeName = node.LocalName
                Select Case nodeName
                    Case "BaceL"
                        Dim myBracingLine As New WallSegment("BaceL")
                        myBracingLine.ReadXML(node.ChildNodes, myProject)
                        myList.Add(myBracingLine)

                End Select
            Next
        End Sub

#End Region

#End Region

    End Class

End Module
