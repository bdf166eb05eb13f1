Imports Newtonsoft.Json

Partial Module SummaryTableBuilder

    Partial Public Class DesignSection
        ''' <summary>
        ''' Builds a nested Dictionary tree describing the project and returns it as indented JSON:
        ''' general info, excavation geometry, supports, reinforcement and, on request, analysis
        ''' results. Wall data comes from this class's Walls and Stages, while type codes and
        ''' section names come from S, which is passed ByRef but only read. With bAllData False the
        ''' results and warnings keys are omitted entirely. With True they are always present,
        ''' either as parsed result objects or as a placeholder text.
        ''' </summary>
        Public Function GenerateDescriptionJSON(ByRef S As CountryLookup.ProjectModel, Optional bAllData As Boolean = False) As String

            ' Root object of the output. Every top-level key is added with Add, so a key that is
            ' already present throws ArgumentException rather than being overwritten.
            Dim P As New Dictionary(Of String, Object)

            ' GetNumberOfWalls is treated as the highest wall index, not a count: loops run 0 To
            ' nw and the reported count is nw + 1. So nw = 0 means one wall, 1 means two, and so
            ' on, and the Select Case below branches on this value.
            Dim nw As Integer = GetNumberOfWalls()
            ' These three lists are parallel and indexed by the wall's position i in Walls, so
            ' later code can read type(i), classIndex(i) and WallTypeDescription(i) for the same
            ' wall.
            Dim type As New List(Of Integer)
            Dim classIndex As New List(Of Integer)
            Dim WallTypeDescription As New List(Of String)

            For i = 0 To nw
                ' Each wall reaches its project record through MyWall.MyWallIndex, so the order of
                ' Walls here can differ from the order of S.Walls.
                type.Add(S.Walls(Walls(i).MyWall.MyWallIndex).WallType)
                classIndex.Add(S.Walls(Walls(i).MyWall.MyWallIndex).WallTypeClassIndex)
                ' The class index read on the line above selects the catalog entry, so classIndex
                ' must be filled before this line. The description text is kept for the excavation
                ' entries written later.
                WallTypeDescription.Add(WallTypeCatalog.WallTypeClasses(classIndex(i)).Describe)
            Next

            ' ns is used directly as a stage index into Walls(i).Stages below, for water data,
            ' surfaces and rock tests. The water level in the two-wall branch reads stage 0
            ' instead.
            Dim ns As Integer = GetNumberOfStages()

            ' General info starts with the start and ground-surface coordinate descriptions, each
            ' generated as text and then parsed back into structured form. It also holds a flag
            ' that is True when Trains has at least one entry.
            P.Add(TurkishText.JSON_GeneralInfo, New Dictionary(Of String, Object) From {
                      {TurkishText.JSON_StartCoordinates, ParseCoordinateDescription(GenerateCoordinateDescriptions(0, TextDecoder.Decode("", 62561)))},
                      {TurkishText.JSON_GroundSurfaceCoordinates, ParseCoordinateDescription(GenerateCoordinateDescriptions(0, TextDecoder.Decode("", 61130)))},
                      {TurkishText.JSON_HasRT, Trains.Count > 0}
                  })

            Dim hasPierHead = False

            ' Scans design section names in upper case for the pier-head marker and stops at the
            ' first hit. String.Contains is case-sensitive, so the marker only matches if it is
            ' itself upper case.
            For Each section In S.DesignSections
                If section.Name.ToUpper.Contains(TurkishText.JSON_PierHead) Then
                    hasPierHead = True
                    Exit For
                End If
            Next

            ' P holds values as Object, so indexing the general-info entry relies on late binding
            ' to reach the inner dictionary. Assigning through the indexer adds the key or
            ' overwrites an existing one, unlike Add.
            P(TurkishText.JSON_GeneralInfo)(TurkishText.JSON_AnalysisDescription) = ReturnAnalysisDescription()


            P(TurkishText.JSON_GeneralInfo)(TurkishText.JSON_HasPiersUsedAsMembers) = hasPierHead
            P(TurkishText.JSON_GeneralInfo)(TurkishText.JSON_HasSeism) = HasSeismic()
            ' The seismic acceleration key is written only when seismic loading is on, so
            ' consumers must treat it as optional.
            If HasSeismic() Then
                P(TurkishText.JSON_GeneralInfo)(TurkishText.JSON_SeismicAcceleration) = ReturnSeismic_AxMax()
            End If
            ' Top-level flag, not inside general info, that is True when at least one distributed
            ' load exists.
            P.Add(TextDecoder.Decode("", 58766), DistributedLoads.Count > 0)
            If Stages(0).SoilCode_Use Then
                ' Any exception while resolving the soil code column or case leaves the keys out
                ' without error. If the name lookup succeeds and the case lookup fails, only the
                ' code name is present.
                Try
                    P.Add(TurkishText.JSON_SoilCode, SoilCodeDefaults.Columns(Stages(0).SoilCode_Index).Name)
                    P.Add(TurkishText.SoilCodeCaseDescription, SoilCodeDefaults.Columns(Stages(0).SoilCode_Index).Cases(Stages(0).SoilCode_Case).Name)
                Catch ex As Exception

                End Try
            End If
            If Stages(0).UseMultipleCodes Then

                Dim mycodeindex = Return_UserCodeIndex()

                ' The user code index is bounds-checked against ColumnList before use, and a
                ' negative or too-large index writes neither key. Only the first case of that code
                ' is reported.
                If mycodeindex >= 0 AndAlso SoilCodeDefaults.ColumnList.Count - 1 >= mycodeindex Then
                    P.Add(TurkishText.MyCodeRef, SoilCodeDefaults.ColumnList(mycodeindex).Name)
                    P.Add(TurkishText.MyCodeCaseRef, SoilCodeDefaults.ColumnList(mycodeindex).Cases(0).Name)
                End If


            End If
            ' Geometry object whose shape depends on the wall count. One wall gives flat fields
            ' and a single excavation dictionary, two walls pick one of four layouts, and other
            ' counts give arrays. Keys are added with Add, so each may be written once per branch.
            Dim objWallDescription As New Dictionary(Of String, Object)
            Select Case nw
                Case 0


                    Dim ExcavationMaxDepth = GetExcavationMax(0)
                    Dim WallLMax = GetMaxWallL(0)

                    Dim shapeDescription = ReturnExcavationShapeDecribe(True)
                    ' A wall that is never active is reported as free excavation, and the shape
                    ' fallback differs too. For example, an empty shape description gives the
                    ' rectangle label for an active wall but the free-excavation label otherwise.
                    If WallIsActiveAtAnyStage(0) Then
                        objWallDescription.Add(TurkishText.JSON_ShapeType, If(shapeDescription <> "", shapeDescription, TurkishText.JSON_Rectangle))
                        objWallDescription.Add(TurkishText.JSON_WallDepth, Math.Round(ExcavationMaxDepth, 2))
                        objWallDescription.Add(TurkishText.JSON_WallLength, Math.Round(WallLMax, 2))
                        objWallDescription.Add(TurkishText.JSON_WallTopCoordZ, Walls(0).MyWall.Top)
                        objWallDescription.Add(TextDecoder.Decode("", 63609), Math.Round(Walls(0).MyWall.X, 2))
                    Else
                        objWallDescription.Add(TurkishText.JSON_ShapeType, If(shapeDescription <> "", shapeDescription, TurkishText.JSON_ExcavationFree))
                    End If
                    ' Reports the lower of the water Z and the primary water value at stage ns for
                    ' wall 0; e.g. Z = -3.0 and PrimaryValue = -2.5 give -3.0.
                    objWallDescription.Add(TextDecoder.Decode("", 61618), Math.Min(Walls(0).Stages(ns).WaterData.Z, Walls(0).Stages(ns).WaterData.PrimaryValue))
                    ' The extra entry requires shape type 0 and wall type 1 or 19. It is added
                    ' only when the primary water value at stage ns lies above the Y of the first
                    ' point of wall 0's right surface.
                    If ShapeType = 0 Then
                        If type(0) = 1 OrElse type(0) = 19 Then
                            If Walls(0).Stages(ns).WaterData.PrimaryValue > Walls(0).Stages(ns).RightSurface(0).Y Then
                                objWallDescription.Add(TextDecoder.Decode("", 60338), TextDecoder.Decode("", 61547))
                            End If
                        End If
                    End If

                    ' In the single-wall case the excavations key holds one dictionary, whereas
                    ' the other cases hold a list of dictionaries, so readers of this JSON must
                    ' handle both forms.
                    Dim ExcavationDetail As New Dictionary(Of String, Object)
                    ExcavationDetail.Add(TurkishText.JSON_WallType, GetWallString(0, S))
                    ' The input description and class code are written only for walls that do not
                    ' use the RT wall mode.
                    If UseRT_Wall(0) = False Then
                        ExcavationDetail.Add(TurkishText.JSON_WallTypeDescriptionInput, WallTypeDescription(0))
                        ExcavationDetail.Add(TurkishText.JSON_WallTypeCodeInput, classIndex(0))
                    End If
                    objWallDescription.Add(TurkishText.JSON_Excavations, ExcavationDetail)
                    objWallDescription.Add(TurkishText.JSON_Supports, GetSupportsDetailedJSON(S))
                Case 1
                    ' The order of the checks matters: tiered is tested first, then dead man, then
                    ' bin type. Only a layout matching none of them falls to the plain two-wall
                    ' description.
                    If IsTieredExcavation() Then

                        objWallDescription.Add(TurkishText.JSON_ShapeType, TurkishText.JSON_TieredExcavation)

                        objWallDescription.Add(TurkishText.JSON_Count, nw + 1)

                        ' Tiered depth is the sum of both walls' maximum excavations; e.g. 4.2 and
                        ' 3.1 give 7.3 after rounding to two places.
                        Dim maxexcavation = GetExcavationMax(1) + GetExcavationMax(0)

                        ' Each tier object stores that wall's maximum length under the
                        ' tiered-excavation key together with the wall's X coordinate, wall 0
                        ' first and wall 1 second.
                        objWallDescription.Add(TextDecoder.Decode("", 58274), Math.Round(maxexcavation, 2))
                        objWallDescription.Add(TextDecoder.Decode("", 62951), New Dictionary(Of String, Object) From {
                                                {
                                                    TurkishText.JSON_TieredExcavation,
                                                    Math.Round(GetMaxWallL(0), 2)
                                                        },
                                                {TurkishText.JSON_WallTopCoordX, Math.Round(Walls(0).MyWall.X, 2)}
                                               })
                        objWallDescription.Add(TextDecoder.Decode("", 58509), New Dictionary(Of String, Object) From {
                                                {
                                                    TurkishText.JSON_TieredExcavation,
                                                    Math.Round(GetMaxWallL(1), 2)
                                                        },
                                                {TurkishText.JSON_WallTopCoordX, Math.Round(Walls(1).MyWall.X, 2)}
                                               })
                    ElseIf IsDeadManWall() Then
                        objWallDescription.Add(TurkishText.JSON_ShapeType, TurkishText.JSON_DeadMan)

                        ' Dead-man depth comes from wall 1 only. Wall 1 is listed as the first
                        ' excavation wall and wall 0 second, the reverse of the tiered order.
                        objWallDescription.Add(TurkishText.JSON_ExcavationDepth, Math.Round(GetExcavationMax(1), 2))
                        objWallDescription.Add(TurkishText.JSON_ExcavationWall, New Dictionary(Of String, Object) From {
                                                {
                                                    TurkishText.JSON_TieredExcavation,
                                                    Math.Round(GetMaxWallL(1), 2)
                                                        },
                                                {TurkishText.JSON_WallTopCoordX, Math.Round(Walls(1).MyWall.X, 2)}
                                               })
                        objWallDescription.Add(TurkishText.JSON_ExcavationWall2, New Dictionary(Of String, Object) From {
                                                {
                                                    TurkishText.JSON_TieredExcavation,
                                                    Math.Round(GetMaxWallL(0), 2)
                                                        },
                                                {TurkishText.JSON_WallTopCoordX, Math.Round(Walls(0).MyWall.X, 2)}
                                               })
                    ElseIf IsBinType() Then
                        objWallDescription.Add(TurkishText.JSON_ShapeType, TurkishText.JSON_BinType)
                        ' Bin-type objects carry the maximum lengths of walls 0 and 1, and only
                        ' the second also carries the excavation depth of wall 1.
                        objWallDescription.Add(TextDecoder.Decode("", 61401), New Dictionary(Of String, Object) From {
                                                {
                                                    TurkishText.JSON_WallDepth,
                                                    Math.Round(GetMaxWallL(0), 2)
                                                        },
                                                {TextDecoder.Decode("", 60937), Walls(0).MyWall.Top}
                                               })
                        objWallDescription.Add(TextDecoder.Decode("", 62465), New Dictionary(Of String, Object) From {
                                                {TurkishText.JSON_ExcavationDepth, Math.Round(GetExcavationMax(1), 2)},
                                                {
                                                    TurkishText.JSON_WallDepth,
                                                    Math.Round(GetMaxWallL(1), 2)
                                                        },
                                                {TextDecoder.Decode("", 60937), Walls(0).MyWall.Top}
                                               })
                    Else

                        ' Plain two-wall excavation: supports, depth and length come from wall 0,
                        ' and both walls' X positions are recorded.
                        objWallDescription.Add(TurkishText.JSON_Supports, GetSupportsDetailedJSON(S))
                        objWallDescription.Add(TurkishText.JSON_ExcavationDepth, Math.Round(GetExcavationMax(0), 2))
                        objWallDescription.Add(TurkishText.JSON_WallLength, Math.Round(GetMaxWallL(0), 2))
                        objWallDescription.Add(TurkishText.JSON_WallTopCoordZ, Walls(0).MyWall.Top)
                        objWallDescription.Add(TurkishText.JSON_LeftWallLocationX, Math.Round(Walls(0).MyWall.X, 2))
                        objWallDescription.Add(TurkishText.JSON_RightWallLocationX, Math.Round(Walls(1).MyWall.X, 2))
                        ' Distance is wall 1's X minus the X of the first point of wall 0's right
                        ' surface at stage ns; e.g. 12.5 - 2.0 gives 10.5.
                        objWallDescription.Add(TurkishText.JSON_WallDistance2WallsX, Math.Round(Walls(1).MyWall.X - Walls(0).Stages(ns).RightSurface(0).X, 2))
                    End If
                    ' Everything from here to the end of the case runs for all four two-wall
                    ' layouts.
                    objWallDescription.Add(TurkishText.JSON_ExcavationCount, nw + 1)

                    objWallDescription.Add(TurkishText.JSON_WaterLevel, Walls(0).Stages(0).WaterData.Z)
                    Dim WallMainArray As New List(Of Dictionary(Of String, Object))
                    ' Wall objects use one-based indices, so wall 0 is written as Index 1.
                    For i = 0 To nw
                        WallMainArray.Add(New Dictionary(Of String, Object) From {
                                          {TurkishText.JSON_Index, i + 1},
                                          {TurkishText.JSON_WallTopCoordZ, Walls(i).MyWall.Top}
                                          })
                    Next

                    objWallDescription.Add(TurkishText.JSON_Objects, WallMainArray)
                    ' Unlike the single-wall case, this minimum of water Z and primary value is
                    ' read from wall 1 at stage ns.
                    objWallDescription.Add(TurkishText.JSON_ExcavationZ, Math.Min(Walls(1).Stages(ns).WaterData.Z, Walls(1).Stages(ns).WaterData.PrimaryValue))

                    Dim ExcavationArray As New List(Of Dictionary(Of String, Object))
                    ' Walls never active at any stage are skipped, so the excavation list can be
                    ' shorter than the wall count and its one-based indices can have gaps. For
                    ' example, if wall 0 is inactive the list holds only Index 2.
                    For i = 0 To nw
                        If WallIsActiveAtAnyStage(i) Then
                            Dim ExcavationDetail As New Dictionary(Of String, Object)
                            ExcavationDetail.Add(TurkishText.JSON_Index, i + 1)
                            ExcavationDetail.Add(TurkishText.JSON_WallType, GetWallString(i, S))

                            If UseRT_Wall(i) = False Then
                                ExcavationDetail.Add(TurkishText.JSON_WallTypeDescriptionInput, WallTypeDescription(i))
                                ExcavationDetail.Add(TurkishText.JSON_WallTypeCodeInput, classIndex(i))
                                ' Beyond the input description and code, this branch also adds the
                                ' catalog's type description for the class index.
                                ExcavationDetail.Add(TurkishText.WallTypeDescription, WallTypeCatalog.WallTypeClass.GetTypeDescription(classIndex(i)))
                            End If

                            ExcavationArray.Add(ExcavationDetail)
                        End If
                    Next

                    objWallDescription.Add(TurkishText.JSON_Excavations, ExcavationArray)

                Case Else
                    ' In this branch only a tiered layout gets a shape type and count; other
                    ' layouts have no shape key.
                    If IsTieredExcavation() Then
                        objWallDescription.Add(TurkishText.JSON_ShapeType, TurkishText.JSON_TieredExcavation)

                        objWallDescription.Add(TurkishText.JSON_Count, nw + 1)
                    End If
                    objWallDescription.Add(TurkishText.JSON_Supports, GetSupportsDetailedJSON(S))
                    Dim ExcavationArray As New List(Of Dictionary(Of String, Object))

                    Dim WallMainArray As New List(Of Dictionary(Of String, Object))
                    ' Each wall entry carries its one-based index, top level, rounded maximum
                    ' length and X position, for every wall whether active or not.
                    For i = 0 To nw
                        WallMainArray.Add(New Dictionary(Of String, Object) From {
                                          {TurkishText.JSON_Index, i + 1},
                                          {TurkishText.JSON_WallTopCoordZ, Walls(i).MyWall.Top},
                                          {TextDecoder.Decode("", 61172), Math.Round(GetMaxWallL(i), 2)},
                                          {TurkishText.JSON_WallTopCoordX, Math.Round(Walls(i).MyWall.X, 2)}
                                          })
                    Next

                    objWallDescription.Add(TextDecoder.Decode("", 57529), WallMainArray)

                    For i = 0 To nw
                        If WallIsActiveAtAnyStage(i) Then

                            Dim ExcavationDetail As New Dictionary(Of String, Object)
                            ExcavationDetail.Add(TurkishText.JSON_Index, i + 1)

                            ExcavationDetail.Add(TurkishText.JSON_WallType, GetWallString(i, S))

                            If UseRT_Wall(i) = False Then
                                ExcavationDetail.Add(TurkishText.JSON_WallTypeDescriptionInput, WallTypeDescription(i))
                                ExcavationDetail.Add(TurkishText.JSON_WallTypeCodeInput, classIndex(i))
                                ExcavationDetail.Add(TurkishText.WallTypeDescription, WallTypeCatalog.WallTypeClass.GetTypeDescription(classIndex(i)))
                            End If

                            ExcavationArray.Add(ExcavationDetail)
                        End If
                    Next

                    objWallDescription.Add(TurkishText.JSON_Excavations, ExcavationArray)

            End Select

            P.Add(TurkishText.JSON_ExcavationGeometry, objWallDescription)

            ' The supports list is added only when Supports2 has entries; with none, the key is
            ' absent rather than an empty list. If every support is inactive, the list is empty.
            If Supports2.Count > 0 Then
                Dim TrainArray As New List(Of Dictionary(Of String, Object))
                Dim train = 0

                For Each i As SoilReinforcement.Support In Supports2
                    ' The counter advances before the inactive check, so skipped supports still
                    ' use a number. For example, if the second of three supports is never active,
                    ' the written numbers are 1 and 3.
                    train += 1

                    Dim startstage = i.ReturnFirstActiveStage
                    ' A negative first active stage means the support is never active, and it is
                    ' left out of the output.
                    If startstage < 0 Then
                        Continue For
                    End If
                    Dim descr = i.ReturnDeactivatedAfterInteger(startstage)
                    Dim [single] As New Dictionary(Of String, Object)

                    [single].Add(TurkishText.TrainIndex, train)
                    [single].Add(TextDecoder.Decode("", 62393), train)

                    [single].Add(TurkishText.JSON_ShapeType, i.Type)
                    [single].Add(TurkishText.JSON_StartStage, startstage)
                    [single].Add(TurkishText.JSON_DeactivatedAfter, descr)


                    ' The location label depends on the support type, and types outside 0 to 10
                    ' get no location key. Types 0 (when not spanning walls), 2 and 7 also record
                    ' the angle rounded to two places and the net-load normal-force label.
                    Select Case i.Type
                        Case 0
                            ' A type 0 support counts as spanning the excavation only when both
                            ' wall indices are non-negative and differ; otherwise it is treated as
                            ' a single-wall support.
                            If i.WallIndex >= 0 And i.WallIndexEnd >= 0 And i.WallIndexEnd <> i.WallIndex Then
                                [single].Add(TurkishText.TrainLocation, TurkishText.Excavation)


                            Else
                                [single].Add(TurkishText.TrainLocation, TurkishText.Perpendicular)
                                [single].Add(TurkishText.NegativeAngle, Math.Round(i.Angle, 2))
                                [single].Add(TurkishText.SectionNormalForce, TurkishText.NetLoad)
                            End If
                        Case 1
                            [single].Add(TurkishText.TrainLocation, TurkishText.TrainDeadLoadAtCorner)
                        Case 2
                            [single].Add(TurkishText.TrainLocation, TurkishText.NonPerpendicular)
                            [single].Add(TurkishText.NegativeAngle, Math.Round(i.Angle, 2))
                            [single].Add(TurkishText.SectionNormalForce, TurkishText.NetLoad)
                        Case 3
                            [single].Add(TurkishText.TrainLocation, TurkishText.FromLineLoadPile)
                            ' Type 3 also reports whether the support is treated as a plug.
                            [single].Add(TurkishText.AnalysisSoilInput, i.TreatedAsPlug)

                        Case 4
                            [single].Add(TurkishText.TrainLocation, TurkishText.Intersecting)
                        Case 5
                            [single].Add(TurkishText.TrainLocation, TurkishText.TrainAxialAtPier)
                        Case 6
                            [single].Add(TurkishText.TrainLocation, TurkishText.TrainShearAtPier)
                        Case 7
                            [single].Add(TurkishText.TrainLocation, TurkishText.MomentAtPier)
                            [single].Add(TurkishText.NegativeAngle, Math.Round(i.Angle, 2))
                            [single].Add(TurkishText.SectionNormalForce, TurkishText.NetLoad)
                        Case 8
                            [single].Add(TurkishText.TrainLocation, TextDecoder.Decode("", 60702))
                        Case 9
                            [single].Add(TurkishText.TrainLocation, TextDecoder.Decode("", 60423))
                        Case 10
                            [single].Add(TurkishText.TrainLocation, TextDecoder.Decode("", 58152))

                    End Select
                    If i.Type = 0 Or i.Type = 2 Then
                        [single].Add(TurkishText.TrainLocatedAtHeelBlock, i.IsConnectedToHeelBlock)
                    End If


                    [single].Add(TurkishText.BottomElevation, Math.Round(i.Elevation, 2))

                    [single].Add(TurkishText.WallIndex, i.WallIndex)


                    ' Wall 0 is labelled left and wall 1 right. Any other index is written as its
                    ' one-based number followed by the order suffix, e.g. index 2 gives "3" plus
                    ' the suffix and -1 gives "0".
                    Select Case i.WallIndex
                        Case 0
                            [single].Add(TurkishText.JSON_WallLocation, TurkishText.JSON_LeftWall)
                        Case 1
                            [single].Add(TurkishText.JSON_WallLocation, TurkishText.RightWall)
                        Case Else
                            [single].Add(TurkishText.JSON_WallLocation, CStr(i.WallIndex + 1) + TurkishText.WallOrder)

                    End Select

                    ' End-wall data is added for types 0, 1 and 2 only when the end index is
                    ' non-negative and differs from the start index. Unlike the type 0 check
                    ' above, the start index is not tested here.
                    If (i.Type = 0 Or i.Type = 2 Or i.Type = 1) AndAlso (i.WallIndexEnd >= 0 And i.WallIndexEnd <> i.WallIndex) Then
                        [single].Add(TurkishText.JSON_WallLocEnd, i.WallIndexEnd)
                        [single].Add(TurkishText.JSON_WallLocationToEnd, CStr(i.WallIndexEnd + 1) + TurkishText.WallOrder)

                    End If

                    If i.Type = 0 Or i.Type = 2 Then
                        [single].Add(TurkishText.JSON_RelevantForSlave, i.IsSlave)
                        ' The RT-usage flag is written only for slave supports, so its absence
                        ' means not slave rather than an explicit False.
                        If i.IsSlave Then
                            [single].Add(TurkishText.JSON_UsedAs_RT, True)
                        End If

                    End If



                    ' Spacing rounded to two places is written under the load-magnitude key, and
                    ' the same project-wide value from S.GeneralInfo is repeated for every
                    ' support.
                    [single].Add(TurkishText.JSON_LoadMagnitude, Math.Round(i.Spacing, 2))
                    [single].Add(TurkishText.JSON_LoadType, S.GeneralInfo.pan)

                    ' i.Index points into a different project collection depending on type: Slots
                    ' or ExtraSettings for type 0, Corners, Hangers or Stiffeners for types 1 and
                    ' 2, and Slabs for type 3. For types 1 and 2 the strut section type picks the
                    ' collection. An index valid for one collection may be out of range in
                    ' another.
                    Select Case i.Type
                        Case 0
                            [single].Add(TurkishText.JSON_HelicalLoad, i.IsHelicalAnchor)
                            ' Non-helical type 0 supports get a description built from the slot
                            ' record, while helical ones report only the name of the matching
                            ' ExtraSettings entry.
                            If Not i.IsHelicalAnchor Then
                                Dim detaildescription As New Dictionary(Of String, Object)
                                detaildescription.Add(TurkishText.JSON_Description, Calculations.ReturnTiebackDescription(S.Slots(i.Index), S))
                                [single].Add(TurkishText.JSON_LoadDescription, detaildescription)
                            Else
                                [single].Add(TextDecoder.Decode("", 60070), S.ExtraSettings(i.Index).Name)
                            End If
                        Case 1, 2
                            [single].Add(TurkishText.JSON_SectionInputType, i.StrutSectionType)
                            Select Case i.StrutSectionType
                                Case 0
                                    [single].Add(TurkishText.JSON_SectionType, TurkishText.RectangularType)
                                    [single].Add(TurkishText.JSON_SectionName, S.Corners(i.Index).name)
                                Case 1
                                    [single].Add(TurkishText.JSON_SectionType, TurkishText.SteelGeneralInfo)
                                    [single].Add(TextDecoder.Decode("", 61170), S.Hangers(i.Index).Name)
                                Case 2
                                    [single].Add(TurkishText.JSON_SectionType, TurkishText.ConcreteGeneralInfo)
                                    [single].Add(TextDecoder.Decode("", 58904), S.Stiffeners(i.Index).Name)
                            End Select

                        Case 3
                            Dim detaildescription As New Dictionary(Of String, Object)
                            ' Slab height is rounded to the number of decimal places given by
                            ' S.GeneralInfo.ah. The panel width is taken from project settings
                            ' rather than from the slab.
                            detaildescription.Add(TurkishText.JSON_Depth, Math.Round(S.Slabs(i.Index).Height, S.GeneralInfo.ah))
                            detaildescription.Add(TurkishText.JSON_PanelWidth, S.GeneralInfo.d)

                            [single].Add(TextDecoder.Decode("", 60119), detaildescription)

                    End Select

                    [single].Add(TextDecoder.Decode("", 62637), i.GetDetailedDescription(S, True))

                    TrainArray.Add([single])


                Next

                P.Add(TurkishText.JSON_ExcavationTrains, TrainArray)
            End If

            ' Each reinforcement category is always present, with the has-tieback key used as a
            ' generic presence flag. A present category adds a description and, for nails and
            ' bolts, a count and up to 16 geometries; an absent one holds only the False flag.
            Dim ReinforcedDetails As New Dictionary(Of String, Object)
            If HasTiedowns() Then
                Dim detaildescriptinoarray As New Dictionary(Of String, Object)

                detaildescriptinoarray.Add(TurkishText.JSON_HasTieback, True)
                detaildescriptinoarray.Add(TurkishText.JSON_Description, TurkishText.JSON_Tieback)
                ' Anchor presence is stored under the wall type code key.
                ReinforcedDetails.Add(TurkishText.JSON_WallTypeCodeInput, detaildescriptinoarray)
            Else
                ReinforcedDetails.Add(TurkishText.JSON_WallTypeCodeInput, New Dictionary(Of String, Object) From {{TurkishText.JSON_HasTieback, False}})

            End If
            If HasPilesOnSlabSupport() Then
                Dim detaildescriptinoarray As New Dictionary(Of String, Object)

                detaildescriptinoarray.Add(TurkishText.JSON_HasTieback, True)
                detaildescriptinoarray.Add(TurkishText.JSON_Description, TurkishText.JSON_PileBasedStructures)
                ReinforcedDetails.Add(TurkishText.FoundationPlate, detaildescriptinoarray)
            Else
                ReinforcedDetails.Add(TurkishText.FoundationPlate, New Dictionary(Of String, Object) From {{TurkishText.JSON_HasTieback, False}})

            End If
            If HasPileElementsInSoil() Then
                Dim detaildescriptinoarray As New Dictionary(Of String, Object)

                detaildescriptinoarray.Add(TurkishText.JSON_HasTieback, True)
                detaildescriptinoarray.Add(TurkishText.JSON_Description, TextDecoder.Decode("", 58699))
                ReinforcedDetails.Add(TurkishText.PileAtSoil, detaildescriptinoarray)
            Else
                ReinforcedDetails.Add(TurkishText.PileAtSoil, New Dictionary(Of String, Object) From {{TurkishText.JSON_HasTieback, False}})

            End If

            If HasSoilNails() Then
                Dim detaildescriptinoarray As New Dictionary(Of String, Object)

                detaildescriptinoarray.Add(TurkishText.JSON_HasTieback, True)
                ' The count comes from NumberOfSoilNails and can differ from the number of
                ' geometries listed below, which is filtered and capped.
                detaildescriptinoarray.Add(TurkishText.JSON_Number, NumberOfSoilNails())
                detaildescriptinoarray.Add(TurkishText.JSON_Description, TurkishText.JSON_SoilNail)
                If SoilNails.Count > 0 Then
                    Dim listNails As New List(Of Dictionary(Of String, Object))
                    Dim count = 0
                    ' Nails whose end point lies in rock at stage ns are left out here and
                    ' reported among the rock bolts instead. The list stops after 16 entries, so
                    ' e.g. 20 eligible nails give 16. Start coordinates use the anchor point.
                    For Each nail As SlopeStability2.SoilNail In SoilNails
                        If PointIsInRock(ns, nail.EndX, nail.EndZ, CountryLookup.Project3D) Then Continue For

                        Dim individualNail As New Dictionary(Of String, Object)
                        individualNail.Add(TurkishText.StartPoint + "_X", nail.AnchorX)
                        individualNail.Add(TurkishText.StartPoint + "_Z", nail.AnchorZ)
                        individualNail.Add(TurkishText.EndPoint + "_X", nail.EndX)
                        individualNail.Add(TurkishText.EndPoint + "_Z", nail.EndZ)
                        listNails.Add(individualNail)
                        count += 1
                        If count >= 16 Then
                            Exit For
                        End If
                    Next
                    ' The geometry list is omitted when every nail was filtered out.
                    If listNails.Count > 0 Then
                        detaildescriptinoarray.Add(TurkishText.Project3D_Element, listNails)
                    End If
                End If

                ReinforcedDetails.Add(TurkishText.SoilNail, detaildescriptinoarray)
            Else
                ReinforcedDetails.Add(TurkishText.SoilNail, New Dictionary(Of String, Object) From {{TurkishText.JSON_HasTieback, False}})

            End If

            If HasRockBolts() Then
                Dim detaildescriptinoarray As New Dictionary(Of String, Object)

                detaildescriptinoarray.Add(TurkishText.JSON_HasTieback, True)
                detaildescriptinoarray.Add(TurkishText.JSON_Number, NumberOfRockBolts())
                detaildescriptinoarray.Add(TurkishText.JSON_Description, TurkishText.JSON_GeneralItem_RockBolts)
                ' Rock bolts are drawn from the same SoilNails collection, keeping only those
                ' whose end lies in rock at stage ns, again capped at 16. Start coordinates here
                ' come from StartX and StartZ rather than the anchor point.
                If SoilNails.Count > 0 Then
                    Dim listNails As New List(Of Dictionary(Of String, Object))
                    Dim count = 0
                    For Each nail As SlopeStability2.SoilNail In SoilNails
                        If PointIsInRock(ns, nail.EndX, nail.EndZ, CountryLookup.Project3D) = False Then Continue For
                        Dim individualNail As New Dictionary(Of String, Object)
                        individualNail.Add(TurkishText.StartPoint + "_X", nail.StartX)
                        individualNail.Add(TurkishText.StartPoint + "_Z", nail.StartZ)
                        individualNail.Add(TurkishText.EndPoint + "_X", nail.EndX)
                        individualNail.Add(TurkishText.EndPoint + "_Z", nail.EndZ)
                        listNails.Add(individualNail)
                        count += 1
                        If count >= 16 Then
                            Exit For
                        End If
                    Next
                    If listNails.Count > 0 Then
                        detaildescriptinoarray.Add(TurkishText.Project3D_Element, listNails)
                    End If
                End If
                ReinforcedDetails.Add(TurkishText.Rock_Bolt, detaildescriptinoarray)
            Else
                ReinforcedDetails.Add(TurkishText.Rock_Bolt, New Dictionary(Of String, Object) From {{TurkishText.JSON_HasTieback, False}})

            End If
            ' Soil improvement is the only check in this group that takes the project model as
            ' input.
            If HasSoilImprovement(S) Then
                Dim detaildescriptinoarray As New Dictionary(Of String, Object)

                detaildescriptinoarray.Add(TurkishText.JSON_HasTieback, True)
                detaildescriptinoarray.Add(TurkishText.JSON_Description, TurkishText.PossibleImprovement)
                ReinforcedDetails.Add(TurkishText.JSON_Improvement, detaildescriptinoarray)
            Else
                ReinforcedDetails.Add(TurkishText.JSON_Improvement, New Dictionary(Of String, Object) From {{TurkishText.JSON_HasTieback, False}})
            End If

            P.Add(TurkishText.JSON_ReinforcedDetails, ReinforcedDetails)
            If bAllData Then
                ' Results and warnings keys are always written when bAllData is True: real data
                ' after calculation, otherwise the no-results text under both keys.
                If IsCalculated Then
                    Dim res = New List(Of Object)
                    For i = 0 To GetNumberOfWalls()

                        ' Each wall's result JSON is parsed back into an object, so it nests as
                        ' JSON in the final output instead of appearing as an escaped string.
                        ' There is one entry per wall, from 0 to the highest wall index.
                        Dim result = Newtonsoft.Json.JsonConvert.DeserializeObject(AnalysisResultsToJSON(i, S))

                        res.Add(result)

                    Next
                    P.Add(TurkishText.JSON_WallResults, res)

                    Dim getWarnings = AddAnalysisWarningsToJSON()

                    P.Add(TurkishText.JSON_AnalysisWarnings, getWarnings)

                Else
                    P.Add(TurkishText.JSON_WallResults, TurkishText.JSON_NoResultsAvailable)
                    P.Add(TurkishText.JSON_AnalysisWarnings, TurkishText.JSON_NoResultsAvailable)

                End If

            End If

            ' Serialized with indentation; the nested dictionaries, lists and parsed result
            ' objects all become JSON objects and arrays.
            Return JsonConvert.SerializeObject(P, Formatting.Indented)
        End Function
    End Class

End Module
