Imports System.Xml
Imports DeepExLink

Partial Module CountryLookup

    Partial Public Class ProjectModel

        ''' <summary>
        ''' Maps a numeric component code to the matching project collection and looks the item up
        ''' by Tag. Several codes share one collection, so codes 2 and 10, for example, both search
        ''' Walls. Codes not listed in the Select fall through to the final Return Nothing.
        ''' </summary>
        Public Function ReturnProjectItem(ByRef ProjectComponent As Integer, ByRef Tag As String) As Object

            Select Case ProjectComponent

                Case 2, 10
                    Return WallDesign.Wall.ReturnFromTag(Walls, Tag)
                Case 3, 8
                    ' Corners is indexed by position rather than searched, so Tag must hold an
                    ' integer. For example, Tag "2" returns Corners(2). A non-numeric Tag or an
                    ' index out of range raises an exception, which is caught, and the call
                    ' returns Nothing.
                    Try

                        Dim i As Integer = CInt(Tag)
                        Return Corners(i)

                    Catch ex As Exception

                    End Try
                    Return Nothing
                Case 4, 7
                    ' Slots uses the same positional lookup as Corners: a bad or out-of-range Tag
                    ' is swallowed and gives Nothing.
                    Try

                        Dim i As Integer = CInt(Tag)

                        Return Slots(i)

                    Catch ex As Exception

                    End Try
                    Return Nothing
                Case 6
                    Return BoringHelpers.Boring.ReturnFromTag(Borings, Tag)
                Case 11
                    Return EarthPressure.SoilLayer2.ReturnFromTag(Sleeves, Tag)
                Case 12
                    Return StrutModel.Strut.ReturnFromTag(Hangers, Tag)
                Case 13
                    Return BeamJackModule.JackBeam.ReturnFromTag(Connectors2, Tag)
                Case 20
                    Return NodeTools.Node.ReturnFromTag(Nodes, Tag)
                Case 21
                    Return GeometryHelpers.NodeWithLayers.ReturnFromTag(Connectors, Tag)
                Case 24
                    Return WallModel.WallPerimeter.ReturnFromTag(WallPerimeters, Tag)
                Case 28, 37
                    Return AnchorModule2.Anchor.ReturnFromTag(Anchors, Tag)
                Case 34
                    Return StrutHelpers.Strut.ReturnFromTag(Struts, Tag)
                Case 36
                    Return WalerAnalysis.Waler.ReturnFromTag(Walers, Tag)
                Case 38
                    ConnectionLayout.SteelConnection.ReturnFromTag(Ledgers, Tag)
                Case 40
                    Return SupportGroupUtils.SupportGroup.ReturnFromTag(Excavations, Tag)
                Case 41
                    Return SoilModel.Boring.ReturnFromTag(Pads, Tag)
                Case 42
                    Return BasementWallModule.BasementWall.ReturnFromTag(BasementWalls, Tag)
                Case 35
                    Return SlabHelpers.Slab.ReturnFromTag(DesignSectionLinks, Tag)
                Case Else

            End Select

            Return Nothing

        End Function

        ''' <summary>
        ''' Rebuilds P.Walls with the same upper bound as this project's Walls. Each entry is a
        ''' fresh Wall whose Diaphragm array is sized to one element before CopyWallSection fills it
        ''' from the source wall at the same index.
        ''' </summary>
        Public Sub CopyWallSectionsToProject3D(ByRef P As ProjectModel)

            Dim i As Integer
            Dim ub As Integer = Walls.GetUpperBound(0)
            ReDim P.Walls(ub)

            For i = 0 To ub

                P.Walls(i) = New WallDesign.Wall
                ReDim P.Walls(i).Diaphragm(0)
                WallDesign.CopyWallSection(Walls(i), P.Walls(i), True, True, True)

            Next
        End Sub

        ''' <summary>
        ''' Replaces P.DesignSections with Clone(Me) of each of this project's sections. Any
        ''' sections P held before are discarded, so both arrays end up with the same upper bound.
        ''' </summary>
        Public Sub CopyDesignSectionsToProject3d(ByRef P As ProjectModel)

            Dim ub As Integer = Me.DesignSections.GetUpperBound(0)
            P.DesignSections = Nothing
            ReDim P.DesignSections(ub)

            For i = 0 To ub

                P.DesignSections(i) = DesignSections(i).Clone(Me)


            Next

        End Sub

        ''' <summary>
        ''' Does a partial refresh when both projects hold the same number of design sections. Only
        ''' the indices listed in b are re-cloned. For example, if both have upper bound 2 and b =
        ''' {1}, only P.DesignSections(1) is replaced. If P has no array (pub stays -1), the counts
        ''' differ, or b is empty, the method falls back to a full copy.
        ''' </summary>
        Public Sub CopyDesignSectionsToProject3d_IfNumbersMatch(ByRef P As ProjectModel, ByRef b As List(Of Integer))

            Dim ub As Integer = Me.DesignSections.GetUpperBound(0)
            Dim pub As Integer = -1
            If Not P.DesignSections Is Nothing Then
                pub = P.DesignSections.GetUpperBound(0)
            End If
            If pub <> ub Or b.Count - 1 < 0 Then
                Me.CopyDesignSectionsToProject3d(P)
                Exit Sub
            End If

            ' Each index in b must be within 0..ub, because it addresses both arrays directly.
            For Each i As Integer In b

                P.DesignSections(i) = Me.DesignSections(i).Clone(Me)


            Next

        End Sub

        Public Sub CopyStrutSectionsToProject3D(ByRef P As ProjectModel)

            ' P.Corners is emptied first, so after the loop it has exactly the same count and
            ' order as Corners.
            P.Corners.Clear()

            For h = 0 To Corners.Count - 1

                ' The Add creates slot h so that the indexed assignment on the next line has an
                ' element to overwrite.
                P.Corners.Add(New StrutFunctions.StrutSection)
                P.Corners(h) = CopyStrut(Corners(h))

            Next

        End Sub

        Public Function CopyStrut(ByRef S As StrutFunctions.StrutSection) As StrutFunctions.StrutSection

            Return S

        End Function

        ''' <summary>
        ''' FEM input is considered present as soon as an FeModel object exists, whatever it
        ''' contains.
        ''' </summary>
        Public Function HasFEM3DInput() As Boolean

            If IsNothing(FeModel) Then Return False
            Return True

        End Function

        ''' <summary>
        ''' The 3D FEM stage data is refreshed only when three conditions all hold: an FeModel
        ''' exists, the module-level IsDirty flag is set, and the model properties enable UseFEM3D.
        ''' </summary>
        Public Sub update3DFEM(ByRef SR As Integer)

            If IsNothing(FeModel) = True Then Exit Sub
            If CountryLookup.IsDirty = False Or Me.ModelProperties.UseFEM3D = False Then Exit Sub
            UpdateFromProject3D(SR)

        End Sub

        ''' <summary>
        ''' Currently the only work done is resizing the FEM stage property list; SR is passed
        ''' through but not read here.
        ''' </summary>
        Friend Sub UpdateFromProject3D(ByRef SR As Integer)

            Me.UpdateStagePropertiesFEM() 'only FEM

        End Sub

        ''' <summary>
        ''' Keeps Project3D.StageProperties at exactly MaxNumberOfStages() + 1 entries, one per
        ''' stage index from 0. For example, with 4 stages and 3 entries, new items are added for i
        ''' = 3 and 4, giving 5 entries. With 2 stages and 6 entries, 6 - 1 - 2 = 3 items are
        ''' removed from the end.
        ''' </summary>
        Friend Sub UpdateStagePropertiesFEM()

            If CountryLookup.Project3D.MaxNumberOfStages() > CountryLookup.Project3D.StageProperties.Count - 1 Then
                For i As Integer = CountryLookup.Project3D.StageProperties.Count To CountryLookup.Project3D.MaxNumberOfStages()
                    CountryLookup.Project3D.StageProperties.Add(New HelixPile.FEM3D_Stage_properties)
                Next
            ElseIf CountryLookup.Project3D.MaxNumberOfStages() < CountryLookup.Project3D.StageProperties.Count - 1 Then
                For i As Integer = 1 To CountryLookup.Project3D.StageProperties.Count - 1 - CountryLookup.Project3D.MaxNumberOfStages()
                    ' Removal always takes the last entry, so settings for the lower stage indices
                    ' are kept.
                    CountryLookup.Project3D.StageProperties.RemoveAt(CountryLookup.Project3D.StageProperties.Count - 1)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Reports results only while IsDirty is set and the FE model has a non-empty IsCalculated
        ''' array. A single True entry is enough to return True.
        ''' </summary>
        Public Function HasFEM3Dresults() As Boolean

            If CountryLookup.IsDirty = False Then Return False
            If FeModel Is Nothing Then Return False
            If FeModel.IsCalculated Is Nothing Then Return False

            For i As Integer = 0 To FeModel.IsCalculated.GetUpperBound(0)
                If FeModel.IsCalculated(i) = True Then Return True
            Next

            Return False

        End Function

        ''' <summary>
        ''' Starts from the elevation of surface 0, which is used whatever its active state. Each
        ''' later surface that is active at stage SR and contains (x, y) overrides the value.
        ''' Because the loop runs in list order, the last matching surface wins. With no surfaces
        ''' the result is 0.
        ''' </summary>
        Public Function GetElevationAtPoint(ByRef SR As Integer, ByRef x As Double, ByRef y As Double)

            Dim km As Double = 0

            If Me.TopoSurfaces.Count = 0 Then Return km

            km = TopoSurfaces(0).GetElevationAtXY(x, y, SR)

            If TopoSurfaces.Count <= 1 Then Return km

            For i As Integer = 1 To TopoSurfaces.Count - 1

                ' SR is clamped to the last entry of IsActive. For example, SR = 5 with IsActive
                ' upper bound 3 reads IsActive(3), so a short array stays in the state of its
                ' final stage.
                If TopoSurfaces(i).IsActive(Math.Min(SR, TopoSurfaces(i).IsActive.GetUpperBound(0))) = False Then Continue For
                If TopoSurfaces(i).IsWithinPerimeter(Me, x, y) = True Then

                    km = TopoSurfaces(i).GetElevationAtXY(x, y, SR)

                End If
            Next

            Return km

        End Function

        ''' <summary>
        ''' Uses the same layering rule as GetElevationAtPoint: base surface 0, then later active
        ''' surfaces containing the point, with the last one winning. Only the order of the
        ''' parameters differs.
        ''' </summary>
        Public Function GetSurfaceElevation(ByRef x As Double, ByRef y As Double, ByRef SR As Integer) As Double

            Dim km As Double = 0

            If Me.TopoSurfaces.Count = 0 Then Return km

            km = TopoSurfaces(0).GetElevationAtXY(x, y, SR)

            If TopoSurfaces.Count <= 1 Then Return km

            For i As Integer = 1 To TopoSurfaces.Count - 1

                If TopoSurfaces(i).IsActive(Math.Min(SR, TopoSurfaces(i).IsActive.GetUpperBound(0))) = False Then Continue For
                If TopoSurfaces(i).IsWithinPerimeter(Me, x, y) = True Then

                    km = TopoSurfaces(i).GetElevationAtXY(x, y, SR)

                End If
            Next

            Return km


        End Function

        ''' <summary>
        ''' Decides the water level in three tiers. It starts at -9999. If a design section is
        ''' given, the level comes from its first wall's water Z at stage SR, clamped to the
        ''' section's stage count. If any secondary perimeters exist, they replace that value using
        ''' the same base-then-override rule as the surface lookups.
        ''' </summary>
        Public Function GetWaterElevation(ByRef x As Double, ByRef y As Double, ByRef SR As Integer, Optional ByVal Modelstage As SummaryTableBuilder.DesignSection = Nothing) As Double

            Dim km As Double = CDbl(-9999)

            If Modelstage IsNot Nothing Then
                Dim usr As Integer = Math.Min(SR, Modelstage.GetNumberOfStages)
                km = Modelstage.Walls(0).Stages(usr).WaterData.Z
            End If


            If Me.SecondaryPerimeters.Count = 0 Then Return km

            km = SecondaryPerimeters(0).GetElevationAtXY(x, y, SR)

            If SecondaryPerimeters.Count <= 1 Then Return km

            For i As Integer = 1 To SecondaryPerimeters.Count - 1

                If SecondaryPerimeters(i).IsActive(Math.Min(SR, SecondaryPerimeters(i).IsActive.GetUpperBound(0))) = False Then Continue For
                If SecondaryPerimeters(i).IsWithinPerimeter(Me, x, y) = True Then

                    km = SecondaryPerimeters(i).GetElevationAtXY(x, y, SR)

                End If
            Next

            Return km


        End Function

        ''' <summary>
        ''' Loads coordinate points from Filename into a TopoPointCollection and assigns them to
        ''' surface 0. Surface 0 is created first, with Type 1, when the list is empty. The DxLink
        ''' topo points and surfaces are then pushed in that order. After that, the initial DTMs and
        ''' nodes are rebuilt, the entity database reference is reset to the linked project's global
        ''' database, and the FEM update is run.
        ''' </summary>
        Public Sub ImportSurfaceFile(ByRef Filename As String)

            Dim topos As List(Of ObbeNiaMark2.Entities.sTopoPoint) = ObbeNiaMark2.FileIO.Import.ImportCoordFile(Filename)
            Dim PC As New ObbeNiaMark2.TopoPointCollection
            PC.AddTopoPoints(topos)

            If TopoSurfaces Is Nothing Then

                TopoSurfaces.Add(New SurfaceModel.Surface3D With {.Name = "", .Type = 1})

            ElseIf TopoSurfaces.Count = 0 Then

                TopoSurfaces.Add(New SurfaceModel.Surface3D With {.Name = "", .Type = 1})

            End If

            TopoSurfaces(0).TopoPoints = PC

            DxLink.UpdateTopoPoints(Me)
            DxLink.UpdateSurfaces(Me)


            Me.UpdateInitialSurfaceDTMsAndNodes()
            DeepExEntity.dbRef = DxLink.internalProject.GlobalProjectDB
            Me.update3DFEM(2)

        End Sub

        ''' <summary>
        ''' Returns the wall perimeter's PER_Index only when the surface at that index exists and
        ''' has Type 1. For example, PER_Index 2 with TopoSurfaces(2).Type = 1 gives 2. Any other
        ''' case gives -1.
        ''' </summary>
        Public Function FindMatchingExcavationSurfaceIndexForWallPerimeter(ByRef W As WallModel.WallPerimeter) As Integer

            If TopoSurfaces Is Nothing Then Return -1
            If TopoSurfaces.Count = 0 Then Return -1

            For i As Integer = 0 To TopoSurfaces.Count - 1

                If TopoSurfaces(i).Type = 1 Then
                    If W.PER_Index = i Then
                        Return i
                    End If
                End If

            Next

            Return -1
        End Function

        ''' <summary>
        ''' Each support element in every excavation group re-validates its 3D coordinates against
        ''' this project. When there are no groups, nothing happens.
        ''' </summary>
        Public Sub RecheckCoordinatesSupportElementGroups()

            If Excavations Is Nothing Then Exit Sub

            For Each EG As SupportGroupUtils.SupportGroup In Excavations

                For Each G As SupportElements.SupportElement In EG.Items
                    G.CheckCoordinates3D(Me)
                Next
            Next

        End Sub


        ''' <summary>
        ''' Stops at the first support element whose Type equals TypePile, in any group.
        ''' </summary>
        Public Function HasPilesInSupportElementGroups() As Boolean

            If Excavations Is Nothing Then Return False

            For Each EG As SupportGroupUtils.SupportGroup In Excavations

                For Each G As SupportElements.SupportElement In EG.Items

                    If G.Type = SupportElements.SupportElement.TypePile Then Return True

                Next
            Next
            Return False

        End Function


        ''' <summary>
        ''' Builds a plan reaction drawing scale from the larger peak value found in footings and
        ''' support groups at stage SR. A positive peak gives a resource-stored length divided by
        ''' that peak. A peak of zero or less falls back to a separate resource-stored scale, which
        ''' also avoids a division by zero.
        ''' </summary>
        Public Function ReturnPlanReactionScaleFootingsPiles(ByRef SR As Integer) As Double

            Dim vmax As Double = 0
            vmax = FootingModule.Footing.ReturnPlanReactScaleGetVmax(SR, Footings)
            vmax = Math.Max(vmax, SupportGroupUtils.SupportGroup.ReturnPlanReactScaleGetVmax(SR, Excavations))

            If vmax > 0 Then
                Return BinaryResources.GetDouble(DefaultCptRadius) / vmax
            Else
                Return BinaryResources.GetDouble(UnitScaleMetric)
            End If


        End Function


    End Class

    Public Class Strut
        Public StartX As Double
        Public EndX As Double
        Public Index As Integer
        Public Channel As Integer
        Public StartNode As NodeTools.Node
        Public EndNode As NodeTools.Node

        ''' <summary>
        ''' Creates R when the caller passes Nothing, which is possible because R is ByRef. The
        ''' scalar fields are assigned directly, while both end nodes go through Copy_Node3D into
        ''' R's existing node fields.
        ''' </summary>
        Public Sub CopyTo(ByRef R As Strut)

            If R Is Nothing Then R = New Strut
            R.StartX = Me.StartX
            R.EndX = Me.EndX
            R.Index = Me.Index
            R.Channel = Me.Channel
            GeometryHelpers.Copy_Node3D(Me.StartNode, R.StartNode)
            GeometryHelpers.Copy_Node3D(Me.EndNode, R.EndNode)

        End Sub

        ''' <summary>
        ''' Tests whether the two strut segments intersect. When InPlanAndTOHaveSameCoordinates is
        ''' True, an intersection that matches any of the four end nodes in plan is not counted.
        ''' Struts that only meet at a shared end therefore report no intersection.
        ''' </summary>
        Public Function IntersectsWithOtherStrut(ByRef other As Strut, Optional ByVal InPlanAndTOHaveSameCoordinates As Boolean = False) As Boolean

            Dim pout As NodeTools.Node

            If InPlanAndTOHaveSameCoordinates = False Then
                Return GeometryHelpers.LineSegmentsIntesect(StartNode, EndNode, other.StartNode, other.EndNode, pout)
            Else

                Dim res As Boolean = GeometryHelpers.LineSegmentsIntesect(StartNode, EndNode, other.StartNode, other.EndNode, pout)
                If res = True Then

                    If GeometryHelpers.NodesMatchPlan(pout, Me.StartNode, False) = True Then
                        Return False
                    End If

                    If GeometryHelpers.NodesMatchPlan(pout, Me.EndNode, False) = True Then
                        Return False
                    End If

                    If GeometryHelpers.NodesMatchPlan(pout, other.StartNode, False) = True Then
                        Return False
                    End If

                    If GeometryHelpers.NodesMatchPlan(pout, other.EndNode, False) = True Then
                        Return False
                    End If
                End If

                Return res

            End If
        End Function

        ''' <summary>
        ''' This overload always uses the plain segment test and hands the intersection point back
        ''' to the caller through pout.
        ''' </summary>
        Public Function IntersectsWithOtherStrut(ByRef other As Strut, ByRef pout As NodeTools.Node) As Boolean


            Return GeometryHelpers.LineSegmentsIntesect(StartNode, EndNode, other.StartNode, other.EndNode, pout)

        End Function


        ''' <summary>
        ''' Returns True as soon as any strut in the list intersects this one under the same
        ''' endpoint rule; an empty list gives False.
        ''' </summary>
        Public Function IntersectsWithOtherStruts(ByRef other As List(Of Strut), Optional ByVal InPlanAndTOHaveSameCoordinates As Boolean = False) As Boolean

            If other.Count = 0 Then Return False

            For i As Integer = 0 To other.Count - 1

                If IntersectsWithOtherStrut(other(i), InPlanAndTOHaveSameCoordinates) = True Then

                    Return True

                End If

            Next

            Return False

        End Function


    End Class

    ''' <summary>
    ''' A named line of points along X, where a point's Kind of -1 means nothing is assigned there.
    ''' The insert and lookup methods assume Points is already in ascending X order.
    ''' </summary>
    Public Class ProfileLine

        Public Name As String
        Public Type As Integer
        Public Points As List(Of ProfilePoint)

        Public Sub New(ByVal lineName As String, ByVal i As Integer)

            Points = New List(Of ProfilePoint)
            Me.Name = lineName
            Me.Type = i

        End Sub

        ''' <summary>
        ''' Places item in the first gap it falls strictly inside. When item.X equals an existing
        ''' unassigned point (Kind &lt; 0), that point takes item's Kind and Flag instead, so no
        ''' duplicate X is added. With a limit of zero or more, the gap must be wider than limit.
        ''' For example, with points at X 0, 5, 10, 15 and item X 7, a limit of 4 inserts at index
        ''' 2, while a limit of 6 returns False.
        ''' </summary>
        Public Function InsertAtX(ByRef item As ProfilePoint, Optional limit As Double = -1) As Boolean

            If Points.Count <= 1 Then Return False

            If limit < 0 Then

                For i As Integer = 0 To Me.Points.Count - 3
                    If item.X > Points(i).X And item.X < Points(i + 1).X Then
                        Points.Insert(i + 1, item)
                        Return True
                    End If
                    If item.X = Points(i).X And Points(i).Kind < 0 Then
                        Points(i).Kind = item.Kind
                        Points(i).Flag = item.Flag
                        Return True
                    End If
                    If item.X = Points(i + 1).X And Points(i + 1).Kind < 0 Then
                        Points(i + 1).Kind = item.Kind
                        Points(i + 1).Flag = item.Flag
                        Return True
                    End If
                Next

            Else

                For i As Integer = 0 To Me.Points.Count - 3
                    If item.X > Points(i).X And item.X < Points(i + 1).X Then
                        ' Once the enclosing gap is found, the result is final: a gap that is too
                        ' narrow returns False without checking the equal-X cases.
                        If Points(i + 1).X - Points(i).X > limit Then
                            Points.Insert(i + 1, item)
                            Return True
                        Else
                            Return False
                        End If

                    End If
                    If item.X = Points(i).X And Points(i).Kind < 0 Then
                        Points(i).Kind = item.Kind
                        Points(i).Flag = item.Flag
                        Return True
                    End If
                    If item.X = Points(i + 1).X And Points(i + 1).Kind < 0 Then
                        Points(i + 1).Kind = item.Kind
                        Points(i + 1).Flag = item.Flag
                        Return True
                    End If
                Next

            End If

            Return False

        End Function

        'Determines whether x would insert between two points
        Public Function XcanBeInserted(ByRef x As Double, Optional limit As Double = -1) As Boolean

            If Points.Count <= 1 Then Return False

            If limit < 0 Then

                For i As Integer = 0 To Me.Points.Count - 3
                    If x > Points(i).X And x < Points(i + 1).X Then
                        Return True
                    End If
                Next

            Else

                For i As Integer = 0 To Me.Points.Count - 3
                    If x > Points(i).X And x < Points(i + 1).X Then
                        If Points(i + 1).X - Points(i).X > limit Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Next

            End If

            Return False

        End Function

        ''' <summary>
        ''' A selection-style sort that exchanges the field values of ProfilePoint objects through
        ''' CopyTo rather than swapping list entries. Each list slot keeps its original object
        ''' instance but receives new contents.
        ''' </summary>
        Public Sub SortByX()

            If Points.Count <= 1 Then Exit Sub

            For i As Integer = 0 To Points.Count - 3
                For j As Integer = i + 1 To Points.Count - 1
                    If Points(i).X > Points(j).X Then
                        ' p is a temporary holder so that Points(j)'s values survive while
                        ' Points(i) overwrites them.
                        Dim p As New ProfilePoint
                        Points(j).CopyTo(p)
                        Points(i).CopyTo(Points(j))
                        p.CopyTo(Points(i))
                    End If
                Next
            Next

        End Sub

        ''' <summary>
        ''' The end of the line counts as occupied when its last point has an assigned Kind (zero or
        ''' more); an empty list gives False.
        ''' </summary>
        Public Function EndPosHasStrut() As Boolean

            If Points.Count = 0 Then Return False

            Dim i As Integer = Points.Count - 1

            If Points(i).Kind >= 0 Then
                Return True
            End If

            Return False

        End Function

        ''' <summary>
        ''' Mirror of EndPosHasStrut for the first point.
        ''' </summary>
        Public Function StartPosHasStrut() As Boolean

            If Points.Count = 0 Then Return False

            If Points(0).Kind >= 0 Then
                Return True
            End If

            Return False

        End Function


    End Class

    Public Class ProfilePoint

        Public Kind As Integer
        Public Flag As Boolean
        Public X As Double

        ''' <summary>
        ''' Kind starts at -1 so a new point counts as unassigned to InsertAtX and the Start/End
        ''' checks.
        ''' </summary>
        Public Sub New()

            Kind = -1

        End Sub

        Public Sub CopyTo(ByRef R2 As ProfilePoint)

            R2.Kind = Me.Kind
            R2.Flag = Me.Flag
            R2.X = Me.X
        End Sub

    End Class

    Public Class ProjectSettings

        ''' <summary>
        ''' Persisted under the XML element name "zaxis" by WriteToXML and read back from it by
        ''' ReadXML.
        ''' </summary>
        Public SourceId As Integer

        Public Const SourceModeDirect As Integer = 0
        Public Const SourceModeLinked As Integer = 1

        Public FileLink As DataSource

        Public Sub New()

            ' FileLink is created with an empty path so WriteToXML and FileToOpenExists can use it
            ' without a null check.
            FileLink = New DataSource("")

        End Sub

        ''' <summary>
        ''' Writes one element named GENNAME with an ID attribute. Inside it go the zaxis value and
        ''' a nested SpecificCoordinatesFile element for the file link, which are the names ReadXML
        ''' looks for.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TopoPointSourceOptions")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("zaxis", CStr(SourceId))
            FileLink.WriteToXML(w, "SpecificCoordinatesFile", "")

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Expects the child nodes of the element written by WriteToXML. Unrecognised names are
        ''' ignored, and a non-numeric zaxis text makes CInt throw.
        ''' </summary>
        Public Sub ReadXML(ByRef nl As XmlNodeList)

            For Each nd As XmlNode In nl

                Select Case nd.LocalName

                    Case "zaxis"
                        SourceId = CInt(nd.InnerText)

                    Case "SpecificCoordinatesFile"
                        FileLink.ReadXML(nd.ChildNodes)

                End Select
            Next

        End Sub

        ''' <summary>
        ''' Appends extension to sid when it is missing, so sid "site" with ".csv" becomes
        ''' "site.csv". The name is then resolved through the file link. path receives the resolved
        ''' location even when the file does not exist; it is left unchanged only when resolution
        ''' returns Nothing.
        ''' </summary>
        Public Function FileToOpenExists(ByRef sid As String, ByRef path As String, ByRef extension As String) As Boolean

            Dim s As String = sid
            If s.EndsWith(extension) Then
                'continue
            Else
                s = s & extension
            End If
            Dim op As String = FileLink.GetFilePath(s)
            If op Is Nothing Then Return False
            path = op
            If My.Computer.FileSystem.FileExists(op) Then
                Return True
            Else
                Return False
            End If

        End Function

    End Class

    Partial Public Class DataSource

        ''' <summary>
        ''' Holds one of the Mode constants below; it decides whether ImportToLocalDirectory copies
        ''' anything.
        ''' </summary>
        Public ConnectionType As Integer

        Public Const ModeDirect As Integer = 0
        Public Const ModeCopy As Integer = 1
        Public Const ModeLinked As Integer = 2
        Public Const ModeEmbedded As Integer = 3

        Public FilePath As String

        Public DatabasePath As String

        Public Label As String

#Region "Constructors"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The path is stored as given, so an empty string yields a source with an empty FilePath.
        ''' </summary>
        Public Sub New(ByRef pathInDeepexLink As String)

            FilePath = pathInDeepexLink

        End Sub


#End Region

#Region "Methods"


        ''' <summary>
        ''' Copies LocalPath to the location that GetFilePath resolves for sourcefilePath, but only
        ''' for modes other than Direct and Linked. Both files must already exist; a missing file
        ''' shows a message box and stops. Nothing is thrown to the caller.
        ''' </summary>
        Public Sub ImportToLocalDirectory(ByRef sourcefilePath As String, ByRef LocalPath As String)

            If ConnectionType = DataSource.ModeDirect Then Exit Sub
            If ConnectionType = DataSource.ModeLinked Then Exit Sub

            If My.Computer.FileSystem.FileExists(sourcefilePath) = False Then

                MsgBox("File '" & sourcefilePath & "' doesn't exist", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "")
                Exit Sub

            End If

            If My.Computer.FileSystem.FileExists(LocalPath) = False Then

                MsgBox("File '" & LocalPath & "' doesn't exist", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "")
                Exit Sub

            End If

            Dim cf As String = GetFilePath(sourcefilePath)

            Try

                ' Copying a file onto itself is skipped. CopyFile without an overwrite flag raises
                ' an error if the target exists, and that error is reported through the message
                ' box below.
                If LocalPath = cf Then Exit Sub
                My.Computer.FileSystem.CopyFile(LocalPath, cf)


            Catch ex As Exception

                MsgBox("File Import error : " & ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "")

            End Try

        End Sub

#End Region

    End Class

End Module
