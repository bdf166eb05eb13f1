Partial Friend Module CountryLookup

    ''' <summary>
    ''' The set of data used to describe a project
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class ProjectModel

#Region "Constants"
#End Region

#Region "Functions"

        ''' <summary>
        ''' Returns True at the first foundation element or extruded structure whose
        ''' DamageAnalysisMode reaches the threshold from BinaryResources.GetInt(2). It also returns
        ''' True at the first damage profile that has a non-empty tag and a non-zero
        ''' ExamineDisplacements. The collections are scanned in that order, and False comes back
        ''' only after all three are exhausted. FoundationElements, ExtrudedStructures and
        ''' DamageProfiles must not be Nothing, since For Each over Nothing throws.
        ''' </summary>
        Public Function HasStructureForDamageAssesmentFEM3D() As Boolean

            For Each struct In Me.FoundationElements
                ' The test is ">=", so any mode at or above the resource threshold counts, not
                ' only an exact match. Both structure loops use the same threshold.
                If struct.DamageAnalysisMode >= BinaryResources.GetInt(2) Then
                    Return True
                End If
            Next
            For Each struct In Me.ExtrudedStructures
                If struct.DamageAnalysisMode >= BinaryResources.GetInt(2) Then
                    Return True
                End If
            Next
            For Each proccess In Me.DamageProfiles
                ' A profile with an empty tag is ignored even when it examines displacements.
                If proccess.DamageProfileTag <> "" AndAlso proccess.ExamineDisplacements <> 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Call SetNextTagBuildingDamageCostProfile to get the next unique TAG(name) string for a new building damage cost profile
        ''' </summary>
        Public Function SetNextTagBuildingDamageCostProfile() As String

            ' Tag generation is delegated to the shared CostProfile routine, so the result depends
            ' on the project's NextProfileTagIndex, which is passed in as the counter.
            Return (BuildingDamageCosts.CostProfile.SetNextTagBuildingDamageCostProfile(Me.NextProfileTagIndex))

        End Function
        ''' <summary>
        ''' Linear scan comparing TAG with string equality. When tags repeat, the first match wins.
        ''' Nothing is returned when no tag matches, so callers must check for Nothing before use.
        ''' </summary>
        Public Function GetBuildingDamageCostProfileByTag(ByRef V_TAG As String) As BuildingDamageCosts.CostProfile

            For Each BuildDamCost In Me.BuildingDamageProfiles
                If BuildDamCost.TAG = V_TAG Then
                    Return BuildDamCost
                End If
            Next

            Return Nothing
        End Function


        ''' <summary>
        ''' Flags the extruded structures lying near any wall perimeter or item-line group and
        ''' returns how many were flagged. A structure qualifies if its AveLocation is in range or,
        ''' failing that, if the foot centre of one of its walls is. Each qualifying structure gets
        ''' DamageAnalysisMode = V_AnalysisMode and adds one to the count. Example: with three
        ''' structures where only the second has a wall foot in range, the modes end as 0,
        ''' V_AnalysisMode, 0 and the return is 1.
        ''' </summary>
        Public Function SetExtrudedStructuresWithinSearchDistance(ByRef V_maxConsiderSearchDistance As Double, V_AnalysisMode As Integer) As Integer

            For Each structure_ In Me.ExtrudedStructures
                ' Reset pass. Without it, structures flagged by an earlier call with a larger
                ' distance would keep their old mode while not being counted now.
                structure_.DamageAnalysisMode = 0
            Next

            Dim number As Integer = 0
            For Each structure_ In Me.ExtrudedStructures

                ' The centre test runs first, so the per-wall loop is needed only for structures
                ' whose centre is out of range.
                If PointIsWithinDistanceFromWallTunnels(structure_.AveLocation, V_maxConsiderSearchDistance) Then
                    structure_.DamageAnalysisMode = V_AnalysisMode

                    number += 1
                Else
                    For Each Wall In structure_.Walls
                        ' Only X and Y are set, so the wall check, like the centre check, is a
                        ' plan-distance test.
                        Dim X = New NodeTools.Node(False) With {.X = Wall.Foot.CenterX, .Y = Wall.Foot.CenterY}

                        If PointIsWithinDistanceFromWallTunnels(X, V_maxConsiderSearchDistance) Then
                            structure_.DamageAnalysisMode = V_AnalysisMode
                            number += 1
                            ' Stops at the first matching wall, so one structure adds at most one
                            ' to the count.
                            Exit For
                        End If
                    Next
                End If

            Next structure_
            Return number
        End Function


        ''' <summary>
        ''' Returns True when the observation point is near any wall-perimeter segment or any
        ''' consecutive pair of item-line points. Each segment is tested three ways, stopping at the
        ''' first success: plan distance to its start, plan distance to its end, then the
        ''' GeometryHelpers projection measure compared with the resource value GetDouble(8). Wall
        ''' perimeters are checked before item-line groups. False means no segment of either kind
        ''' passed.
        ''' </summary>
        Public Function PointIsWithinDistanceFromWallTunnels(ByRef V_ObservationPoint As NodeTools.Node, ByRef V_maxConsiderSearchDistance As Double) As Boolean

            For Each wall In Me.WallPerimeters
                For Each segment In wall.SEGS
                    ' Segment ends are resolved through the project's Nodes and Connectors tables,
                    ' so those tables must match the indices stored in the segments.
                    Dim N0 = segment.GetStartVertexDX(Me.Nodes, Me.Connectors)
                    Dim N1 = segment.GetEndVertexDX(Me.Nodes, Me.Connectors)
                    If GeometryHelpers.Node_DistancePlan(N0, V_ObservationPoint) <= V_maxConsiderSearchDistance Then
                        Return True
                    ElseIf GeometryHelpers.Node_DistancePlan(N1, V_ObservationPoint) <= V_maxConsiderSearchDistance Then
                        Return True
                    ElseIf GeometryHelpers.PointIntersectionWithinLineDistanceProjection(N0, N1, V_ObservationPoint) >= BinaryResources.GetDouble(8) Then
                        Return True
                    End If
                Next
            Next wall

            For Each WALL_tunnel In Me.ItemLineGroups
                For Each WALL_segment As ItemLineModel.ItemLineSegment In WALL_tunnel.Items
                    ' Groups with one item or fewer cannot form a pair and are skipped. Otherwise
                    ' each item's N1 point is joined to the next item's N1 point.
                    If WALL_segment.Items.Count > 1 Then
                        ' The body reads Items(k + 1), so the resource value subtracted from Count
                        ' must keep k + 1 inside the list.
                        For k = 0 To WALL_segment.Items.Count - BinaryResources.GetInt(3) Step 1
                            ' Only the plan coordinates of N1 are copied into fresh nodes, giving
                            ' the geometry helpers the same Node type used for wall segments.
                            Dim Np1 As New NodeTools.Node(False) With {.X = WALL_segment.Items(k).N1.X, .Y = WALL_segment.Items(k).N1.Y}
                            Dim Np2 As New NodeTools.Node(False) With {.X = WALL_segment.Items(k + 1).N1.X, .Y = WALL_segment.Items(k + 1).N1.Y}
                            If GeometryHelpers.Node_DistancePlan(Np1, V_ObservationPoint) <= V_maxConsiderSearchDistance Then
                                Return True
                            ElseIf GeometryHelpers.Node_DistancePlan(Np2, V_ObservationPoint) <= V_maxConsiderSearchDistance Then
                                Return True
                            ElseIf GeometryHelpers.PointIntersectionWithinLineDistanceProjection(Np1, Np2, V_ObservationPoint) >= BinaryResources.GetDouble(8) Then
                                Return True
                            End If

                        Next k
                    End If

                Next WALL_segment
            Next WALL_tunnel

            Return False

        End Function
        ''' <summary>
        ''' Returns the indices of extruded structures that may appear in the current graph view,
        ''' and also stores that list in Codes. The view centre is the midpoint of the X and Y
        ''' limits. A structure is kept when the distance from its AveLocation to that centre is
        ''' less than Max_DiagView plus the structure's Radius, which treats both the view and the
        ''' structure as circles.
        ''' </summary>
        Public Function GenerateListOfExtrudedStructuresWithinViewLimits(ByRef tun As GraphDrawing2.GraphSettings) As List(Of Integer)
            Dim Res As New List(Of Integer)
            Dim Ul As Double = tun.Xmin
            Dim Ur As Double = tun.Xmax
            Dim Vu As Double = tun.Ymax
            Dim Vl As Double = tun.Ymin
            ' The power and the divisor both come from BinaryResources.GetDouble(11). The same
            ' value also divides the limit sums for the centre below, so these uses must stay in
            ' step.
            Dim Max_DiagView As Double = Math.Sqrt((Ur - Ul) ^ BinaryResources.GetDouble(11) + (Vu - Vl) ^ BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(11)
            Dim ZoomCenterView As GraphDrawing2.DataPoint
            ZoomCenterView = New GraphDrawing2.DataPoint
            ZoomCenterView.X = (Ul + Ur) / BinaryResources.GetDouble(11)
            ZoomCenterView.Y = (Vl + Vu) / BinaryResources.GetDouble(11)
            For j As Integer = 0 To Me.ExtrudedStructures.Count - 1 Step 1
                Dim S = Me.ExtrudedStructures(j)
                Dim DM As Double = Math.Sqrt((S.AveLocation.X - ZoomCenterView.X) ^ BinaryResources.GetDouble(11) + (S.AveLocation.Y - ZoomCenterView.Y) ^ BinaryResources.GetDouble(11))
                ' The test is a strict "<", so a structure whose circle only touches the view
                ' circle is left out.
                If DM < Max_DiagView + S.Radius Then
                    Res.Add(j)
                End If
            Next j
            ' Codes and the return value are the same list object, so a caller that edits the
            ' returned list also changes Codes.
            Me.Codes = Res
            Return Res
        End Function
        ''' <summary>
        ''' Same view test as GenerateListOfExtrudedStructuresWithinViewLimits, but returns the
        ''' Building objects themselves and leaves Codes untouched.
        ''' </summary>
        Public Function GenerateListOfExtrudedStructuresWithinViewLimitsOBJ(ByRef tun As GraphDrawing2.GraphSettings) As List(Of BuildingDamageAnalysis.Building)
            Dim Res As New List(Of BuildingDamageAnalysis.Building)
            Dim Ul As Double = tun.Xmin
            Dim Ur As Double = tun.Xmax
            Dim Vu As Double = tun.Ymax
            Dim Vl As Double = tun.Ymin
            Dim Max_DiagView As Double = Math.Sqrt((Ur - Ul) ^ BinaryResources.GetDouble(11) + (Vu - Vl) ^ BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(11)
            Dim ZoomCenterView As GraphDrawing2.DataPoint
            ZoomCenterView = New GraphDrawing2.DataPoint
            ZoomCenterView.X = (Ul + Ur) / BinaryResources.GetDouble(11)
            ZoomCenterView.Y = (Vl + Vu) / BinaryResources.GetDouble(11)
            For j As Integer = 0 To Me.ExtrudedStructures.Count - 1 Step 1
                Dim S = Me.ExtrudedStructures(j)
                Dim DM As Double = Math.Sqrt((S.AveLocation.X - ZoomCenterView.X) ^ BinaryResources.GetDouble(11) + (S.AveLocation.Y - ZoomCenterView.Y) ^ BinaryResources.GetDouble(11))
                If DM < Max_DiagView + S.Radius Then
                    Res.Add(S)
                End If
            Next j

            Return Res
        End Function
        '''<summary>Returns a list of string containing the names of section when one project have multiple design sections</summary>
        Public Function ReturnListOfDesignSectionNames() As List(Of String)
            ' One name per design section, in array order. Duplicate or empty names are kept, and
            ' a new list is built on every call.
            Dim Res As New List(Of String)
            For Each sect In Me.DesignSections
                Res.Add(sect.Name)
            Next

            Return Res
        End Function


        ''' <summary>
        ''' True only when CPT records exist, some design section points at a valid record index,
        ''' and one of that section's stages has a positive CPT_fsSideMethod. Sections whose
        ''' CPTindex is out of range are skipped rather than failing, so a stale index never makes
        ''' the project report a CPT analysis.
        ''' </summary>
        Public Function HasCPTanalysis() As Boolean
            If Me.CptRecords Is Nothing Then Return False
            If Me.CptRecords.Count = 0 Then Return False

            ' Highest valid index: with 4 records, a section index must be 0 to 3.
            Dim ncpt = Me.CptRecords.Count - 1

            For Each sect In Me.DesignSections
                If sect.CPTindex < 0 OrElse sect.CPTindex > ncpt Then Continue For

                For Each Stage In sect.Stages()
                    If Stage.GeneralInfo.CPT_fsSideMethod > 0 Then
                        Return True
                    End If
                Next
            Next
            Return False

        End Function
        ''' <summary>
        ''' Mirrors HasCPTanalysis for SPT: the project needs SPT records, a section with an
        ''' SPTindex in range, and a stage with a positive SoilFrictionFromSPT. The counter keeps
        ''' the name ncpt but holds the SPT upper bound.
        ''' </summary>
        Public Function HasSPTanalysis() As Boolean
            If Me.SptRecords Is Nothing Then Return False
            If Me.SptRecords.Count = 0 Then Return False

            Dim ncpt = Me.SptRecords.Count - 1

            For Each sect In Me.DesignSections
                If sect.SPTindex < 0 OrElse sect.SPTindex > ncpt Then Continue For

                For Each Stage In sect.Stages()
                    If Stage.GeneralInfo.SoilFrictionFromSPT > 0 Then
                        Return True
                    End If
                Next
            Next
            Return False

        End Function
        ''' <summary>
        ''' Processes the project's CPT soundings and imports them into soils and borings
        ''' </summary>
        Public Sub ImportCPTautomaticIntoProject(ByRef V_NdefSection As Integer)

            ' Does nothing unless CPT records exist. Each sounding's properties are processed
            ' first. A project with exactly one sounding then goes through ExportSingleCPTlog with
            ' no prompts, and a project with several goes through
            ' ExportAllCPTlistToBoringsAndSoils for section V_NdefSection. V_NdefSection is used
            ' only on the multi-sounding path.
            If CptRecords IsNot Nothing AndAlso CptRecords.Count <> 0 Then
                ' The water height always comes from DesignSections(0), whichever section is
                ' targeted, so the array must have at least one element.
                Dim Water_Depth As Double = DesignSections(0).Water().Height
                Try
                    For Each soundImport In Me.CptRecords
                        ' The inner Try lets one sounding fail without stopping the others. The
                        ' outer Try covers failures of the loop itself.
                        Try
                            Call soundImport.ProcessProperties(GeneralInfo, Water_Depth)
                        Catch ex As Exception

                        End Try

                    Next

                Catch ex As Exception

                End Try

                If Me.CptRecords.Count = 1 Then

                    ' ASKIM is False, so no message boxes appear. SoilIsBinary is True, so the
                    ' refine depth GetDouble(8) becomes VALUECPT. V_HasToAppend is False, so the
                    ' result is copied back into the existing boring instead of being appended.
                    Call ExportSingleCPTlog(Me.CptRecords(0),
                                        BinaryResources.GetDouble(DefaultCptRadius),
                                        BinaryResources.GetDouble(8),
                                        False,
                                        True,
                                        False,
                                        True,
                                        True,
                                        True,
                                        BinaryResources.GetDouble(8),
                                        False)
                Else

                    ' SoilIsBinary is passed as True here, so the call takes the
                    ' SetSoilsAndBoringsMultCPTS branch rather than building one boring per
                    ' sounding.
                    Call ExportAllCPTlistToBoringsAndSoils(V_NdefSection, Me.CptRecords, BinaryResources.GetDouble(DefaultCptRadius), BinaryResources.GetDouble(9), True, False, True)

                End If


            End If

        End Sub
        ''' <summary>
        ''' Imports directly all results of a list of CPT soundings into borings
        ''' </summary>
        Public Sub ExportAllCPTlistToBoringsAndSoils(ByRef V_NdefSection As Integer, ByRef V_Csp_Sounds As List(Of CptAnalysis.CptSounding), Optional ByRef v_ViewportStartD As Double = 50, Optional ByVal S_size As Double = 1, Optional ByVal SoilIsBinary As Boolean = False, Optional ByVal Export_NEW_SOIL_For_EveryLayer As Boolean = False, Optional V_Save_As_Mean_Values As Boolean = True)

            ' Builds borings and soils from a list of CPT soundings in one of two ways. With
            ' SoilIsBinary False, each sounding gets a copy of the current boring, which is filled
            ' from that sounding and appended. The new boring then becomes the template for the
            ' next sounding, so later soundings start from the previous sounding's result rather
            ' than the section's original boring. With SoilIsBinary True,
            ' SetSoilsAndBoringsMultCPTS handles the whole list in one call, using resource values
            ' for layer height, maximum depth and radius.
            Dim No_Depth_Limit As Boolean
            Try

            Catch ex As Exception

            End Try


            ' No_Depth_Limit simply follows Export_NEW_SOIL_For_EveryLayer and is forwarded to
            ' SetSoilTypesAndBoring.
            If Export_NEW_SOIL_For_EveryLayer Then
                No_Depth_Limit = True
            Else
                No_Depth_Limit = False
            End If
            ' The template boring comes from the chosen section, while the water height still
            ' comes from section 0. V_NdefSection must be a valid DesignSections index.
            Dim BoringIndex As Integer = DesignSections(V_NdefSection).BoringIndex
            Dim Water_Depth = DesignSections(0).Water().Height
            If SoilIsBinary = False Then
                For Each sound In V_Csp_Sounds

                    Dim ActiveCPT_Circle As New SoilProfiling.SoilProfile
                    ActiveCPT_Circle.SplitFactorA = v_ViewportStartD
                    Dim BorNew As New BoringHelpers.Boring(False, False)
                    Call Me.Borings(BoringIndex).CopyTo(BorNew, False, True)
                    ' Here the sounding's CoordinateZ fills the first argument, the slot where
                    ' ExportSingleCPTlog passes VALUECPT.
                    Call ActiveCPT_Circle.SetSoilTypesAndBoring(sound.CoordinateZ, Me.Sleeves, sound, BorNew, Water_Depth, Me.GeneralInfo, False, No_Depth_Limit)
                    Me.Borings.Add(BorNew)
                    ' Re-pointing BoringIndex at the boring just added is what chains the
                    ' soundings together.
                    BoringIndex = Me.Borings.Count - 1
                    ' Names are numbered by the list size after adding: with 4 borings already
                    ' present, the first new one is named "NewBoing_fr_CPT_5".
                    Me.Borings(BoringIndex).Name = "NewBoing_fr_CPT_" & Me.Borings.Count
                Next
            Else

                Dim AnalPars As New SoilProfiling.SoilProfile

                Dim H As Double = BinaryResources.GetDouble(9)
                Dim maxD As Double = BinaryResources.GetDouble(DefaultBoringDepth)
                Dim twobyr As Double = BinaryResources.GetDouble(16)
                ' Project3D is passed alongside this instance's collections, so the call works
                ' with both.
                Call AnalPars.SetSoilsAndBoringsMultCPTS(V_Csp_Sounds, Me.Sleeves, Me.Borings, twobyr, H, maxD, Me.DesignSections, Project3D)
            End If

        End Sub
        ''' <summary>
        ''' Imports directly results of ONE CPT log into material and its Boring
        ''' </summary>
        Public Sub ExportSingleCPTlog(ByRef V_CPT_Sounding As CptAnalysis.CptSounding, Optional ByRef DMaxViewportInit As Double = 50, Optional ByVal ScaleCircleRadius As Double = 1, Optional ByVal ASKIM As Boolean = True, Optional ByVal AppendCPT_resultsToExisting_Soil_and_Boring As Boolean = False, Optional ByVal Export_NEW_SOIL_For_EveryLayer As Boolean = False, Optional ByVal V_Save_As_Mean_Values As Boolean = True, Optional ByVal AverageOverCPTDepthDomain As Boolean = False, Optional ByVal SoilIsBinary As Boolean = False, Optional ByVal V_CPT_Refine_After_This_depth As Double = 0, Optional ByVal V_HasToAppend As Boolean = True)

            ' Imports one CPT sounding into the boring of the design section picked by
            ' UnitConversions.SelectedLoadCase. With ASKIM True, the user is asked first whether
            ' to proceed and then whether to append or overwrite. With ASKIM False, both steps
            ' take their defaults: proceed, and V_HasToAppend. The sounding is applied to a copy
            ' of the boring, which is then appended as a new boring or copied back over the
            ' original. Any exception ends the sub silently, and a fallback boring appended before
            ' the failure stays in the list.
            Dim No_Depth_Limit As Boolean
            Try


                Dim VALUECPT As Double
                ' No_Depth_Limit is only ever set True here; otherwise it keeps its default of
                ' False.
                If Export_NEW_SOIL_For_EveryLayer Then
                    No_Depth_Limit = True
                End If
                Dim AnalPars As New CptAnalysis.CptImporter
                Dim MSG As String = "Do you want to replace all values on this soil with CPT data?"

                Dim Water_Depth = DesignSections(0).Water().Height
                Dim AddNewBoreValues As Boolean = False
                If ASKIM Then
                    ' Only an answer equal to the resource value ConfirmReplaceOption lets the
                    ' import continue. Any other answer leaves through Exit Sub below, before
                    ' anything is changed.
                    Dim answer = MsgBox(MSG, CType(BinaryResources.GetInt(15), MsgBoxStyle), "IMPORT CPT DATA TO MATERIAL")

                    If answer = BinaryResources.GetInt(ConfirmReplaceOption) Then
                        AddNewBoreValues = True
                    End If
                Else
                    AddNewBoreValues = True
                End If
                If AddNewBoreValues = False Then Exit Sub
                ' The refine depth is used only for binary soils; otherwise the fixed resource
                ' value GetDouble(8) is passed.
                If SoilIsBinary Then
                    VALUECPT = V_CPT_Refine_After_This_depth
                Else
                    VALUECPT = BinaryResources.GetDouble(8)
                End If
                ' The section comes from the global SelectedLoadCase, not from a parameter, so
                ' that value must be a valid DesignSections index.
                Dim BoringIndex As Integer = DesignSections(UnitConversions.SelectedLoadCase).BoringIndex

                Dim AnalysisInput As New SoilProfiling.SoilProfile
                AnalysisInput.SplitFactorA = DMaxViewportInit

                MSG = "Please insert a name for the layer that will be appended to the existing material:"

                Dim BorNew As New BoringHelpers.Boring(False, False)
                ' If the section points past the end of Borings, one default boring is appended so
                ' the copy below has a source. Setting OCR and Ko requires a freshly built Boring
                ' to have Layers(1).
                If BoringIndex > Me.Borings.Count - 1 Then
                    Dim DefaultBoring As New BoringHelpers.Boring(False, False)
                    DefaultBoring.Name = TextDecoder.Decode("", 61056)
                    DefaultBoring.Layers(1).OCR = BinaryResources.GetDouble(9)
                    DefaultBoring.Layers(1).Ko = BinaryResources.GetDouble(ConfirmReplaceOption)
                    Me.Borings.Add(DefaultBoring)
                End If
                ' The working copy keeps the sounding's changes apart from the original until the
                ' append-or-overwrite decision is made.
                Call Me.Borings(BoringIndex).CopyTo(BorNew, False, True)
                Call AnalysisInput.SetSoilTypesAndBoring(VALUECPT, Me.Sleeves, V_CPT_Sounding, BorNew, Water_Depth, Me.GeneralInfo, AverageOverCPTDepthDomain, No_Depth_Limit)

                Dim AddNewLayer As Boolean = V_HasToAppend
                If ASKIM Then
                    Dim RES = MsgBox(MSG, CType(BinaryResources.GetInt(15), MsgBoxStyle), UnitConversions.AppTitle & ": CPT import to existing material")
                    ' Answering with ConfirmReplaceOption here switches from appending to
                    ' overwriting the existing boring.
                    If RES = BinaryResources.GetInt(ConfirmReplaceOption) Then
                        AddNewLayer = False
                    End If
                End If

                ' Appending leaves the original boring untouched and gives the new one a numbered
                ' name, as in ExportAllCPTlistToBoringsAndSoils. The Else branch copies the
                ' working boring back over the original.
                If AddNewLayer = True Then
                    Me.Borings.Add(BorNew)
                    BoringIndex = Me.Borings.Count - 1
                    Me.Borings(BoringIndex).Name = "NewBoing_fr_CPT_" & Me.Borings.Count
                Else
                    Call BorNew.CopyTo(Me.Borings(BoringIndex), True, False)
                End If

                ' The confirmation appears only in interactive mode.
                If ASKIM Then
                    Call MsgBox("CPT import done, check material soil values please", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ": CPT import to Soil")
                End If

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Sets Options.StartValue and Options.EndValue from the first topo surface and snaps them
        ''' to multiples of Options.DefaultValue. Both values are seeded from the Z of the first
        ''' topo point and passed to SetMaxTopoPointEL and SetMinTopoPointEL. They are then rounded:
        ''' EndValue down, and StartValue up past the next multiple. When the surface has no points,
        ''' whatever values Options already held are passed and rounded. DefaultValue must be
        ''' non-zero.
        ''' </summary>
        Public Sub GenerateInitialSurfaceDTM()
            If Me.TopoSurfaces.Count >= 1 Then

                If Not Me.TopoSurfaces(0).TopoPoints Is Nothing AndAlso Not Me.TopoSurfaces(0).TopoPoints.Points Is Nothing AndAlso Me.TopoSurfaces(0).TopoPoints.Points.Count > 0 Then

                    Me.Options.StartValue = CType(Me.TopoSurfaces(0).TopoPoints.Points(0), ObbeNiaMark2.sVector3).Z
                    Me.Options.EndValue = Me.Options.StartValue

                End If
                Call Me.TopoSurfaces(0).SetMaxTopoPointEL(Me.Options.StartValue)
                Call Me.TopoSurfaces(0).SetMinTopoPointEL(Me.Options.EndValue)
                ' Int rounds toward negative infinity. With DefaultValue 5, EndValue 12.3 becomes
                ' 10 and -12.3 becomes -15.
                Me.Options.EndValue = Int(Me.Options.EndValue / Me.Options.DefaultValue) * Me.Options.DefaultValue
                ' Adding DefaultValue before flooring moves StartValue to the next multiple above.
                ' For example, 17.2 becomes Int(22.2 / 5) * 5 = 20, and an exact 20 becomes 25.
                Me.Options.StartValue = Int((Me.Options.StartValue + Me.Options.DefaultValue) / Me.Options.DefaultValue) * Me.Options.DefaultValue

                ' Prevents an empty range by padding StartValue with the resource value
                ' DtmPadding.
                If Me.Options.StartValue = Me.Options.EndValue Then Me.Options.StartValue = Me.Options.EndValue + BinaryResources.GetDouble(DtmPadding)

            End If


        End Sub
        ''' <summary>
        ''' Same range setup as GenerateInitialSurfaceDTM, preceded by triangulating the first
        ''' surface's points into DtmLite with V_NumDivs divisions. Nothing happens when
        ''' TopoSurfaces is Nothing or empty, or when the first surface has no TopoPoints.
        ''' </summary>
        Public Sub GenerateInitialSurfaceDTMGrid(ByRef V_NumDivs As Integer)

            If Me.TopoSurfaces IsNot Nothing AndAlso Me.TopoSurfaces.Count >= 1 Then
                If Me.TopoSurfaces(0).TopoPoints IsNot Nothing Then

                    Me.TopoSurfaces(0).DtmLite = ObbeNiaMark2.Dtm.sExternalTriangulators.TriangulatePointGrid(Me.TopoSurfaces(0).TopoPoints.Points, V_NumDivs)

                    If Not Me.TopoSurfaces(0).TopoPoints Is Nothing AndAlso Not Me.TopoSurfaces(0).TopoPoints.Points Is Nothing AndAlso Me.TopoSurfaces(0).TopoPoints.Points.Count > 0 Then

                        Me.Options.StartValue = CType(Me.TopoSurfaces(0).TopoPoints.Points(0), ObbeNiaMark2.sVector3).Z
                        Me.Options.EndValue = Me.Options.StartValue

                    End If
                    Call Me.TopoSurfaces(0).SetMaxTopoPointEL(Me.Options.StartValue)
                    Call Me.TopoSurfaces(0).SetMinTopoPointEL(Me.Options.EndValue)
                    Me.Options.EndValue = Int(Me.Options.EndValue / Me.Options.DefaultValue) * Me.Options.DefaultValue
                    Me.Options.StartValue = Int((Me.Options.StartValue + Me.Options.DefaultValue) / Me.Options.DefaultValue) * Me.Options.DefaultValue

                    If Me.Options.StartValue = Me.Options.EndValue Then Me.Options.StartValue = Me.Options.EndValue + BinaryResources.GetDouble(DtmPadding)

                End If

            End If

        End Sub

        ''' <summary>
        ''' Builds a new ProjectModel and copies into it the general info, soils, borings,
        ''' SPT/CPT/DCP records, design sections, pile fin configurations, helical settings,
        ''' non-helical sections and material lists. Collections not named here, such as
        ''' ExtrudedStructures, TopoSurfaces, Nodes or Connectors, are left as the constructor makes
        ''' them.
        ''' </summary>
        Public Function Clone() As ProjectModel

            Dim NewSource As New ProjectModel

            Call ProjectInfoHelper.CopyProjectInfoLocationData(Me.GeneralInfo, NewSource.GeneralInfo)

            Call EarthPressure.SoilLayer2.CopyArray(Me.Sleeves, NewSource.Sleeves, False, False)
            Call BoringHelpers.Boring.CopyList(Me.Borings, NewSource.Borings, False)

            ' SPT and CPT records are skipped when the source list is Nothing. The target lists
            ' must already exist on the new project for Add to work.
            If Not Me.SptRecords Is Nothing Then
                For Each ITEM In Me.SptRecords
                    Dim newitemm As New SptAnalysis.BoringRecord
                    Call ITEM.CopyTo(newitemm)

                    NewSource.SptRecords.Add(newitemm)
                Next
            End If

            If Not Me.CptRecords Is Nothing Then
                For Each cpt In Me.CptRecords
                    ' Each new sounding is built with the source project's unit system before its
                    ' data is copied in.
                    Dim cpt_New = New CptAnalysis.CptSounding(Me.GeneralInfo.UnitSystem)
                    Call cpt.Copy(cpt, cpt_New)

                    NewSource.CptRecords.Add(cpt_New)

                Next cpt
            End If

            ' Unlike SPT and CPT, DCP_Records is not checked for Nothing, so it must exist on the
            ' source.
            For Each Record In Me.DCP_Records
                Dim newRec As New MOD_DCP.DCP_Record
                Call Record.CopyTo(newRec)

                NewSource.DCP_Records.Add(newRec)


            Next

            ' The new array gets the same upper bound. Each element is a fresh DesignSection
            ' filled by Copy_DesignSection with all ten copy flags True. An empty source array
            ' gives an empty copy.
            Dim NS = Me.DesignSections.GetUpperBound(0)
            NewSource.DesignSections = New SummaryTableBuilder.DesignSection(NS) {}
            For I = 0 To NS
                NewSource.DesignSections(I) = New SummaryTableBuilder.DesignSection()
                Call SummaryTableBuilder.Copy_DesignSection(Me.DesignSections(I), NewSource.DesignSections(I), True, True, True, True, True, True, True, True, True, True)
            Next

            For Each PileFin In Me.PileFinConfigs
                ' Each configuration is added as its own clone rather than as the source object.
                NewSource.PileFinConfigs.Add(PileFin.Clone(True))
            Next


            Call MOD_Helical.Helical_Anchor.Copy(Me.ExtraSettings, NewSource.ExtraSettings)

            For Each NLSection As Object In Me.NonHelicalSections
                ' Each section is added as the value of a late-bound property Get whose name comes
                ' from TextDecoder, so every element must expose that member at run time.
                NewSource.NonHelicalSections.Add(CallByName(NLSection, TextDecoder.Decode("", 59943), CallType.Get))
            Next

            ' Each material array is replaced by the array CopyMaterialArray returns.
            NewSource.Concrete = MaterialRoutines.CopyMaterialArray(Me.Concrete)

            NewSource.Steel = MaterialRoutines.CopyMaterialArray(Me.Steel)

            NewSource.StructuralMaterials = MaterialRoutines.CopyMaterialArray(Me.StructuralMaterials)

            NewSource.SupplementaryMaterials = MaterialRoutines.CopyMaterialArray(Me.SupplementaryMaterials)

            ' GFRP laminates go through Laminate.CopyList into the new project's list.
            Call MaterialLibrary.Laminate.CopyList(Me.GFRP_Materials, NewSource.GFRP_Materials)

            Return NewSource
        End Function
#End Region

    End Class

End Module
