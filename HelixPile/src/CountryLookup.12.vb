Imports Microsoft.VisualBasic.CompilerServices
Imports ObbeNiaMark2

Partial Module CountryLookup

    Partial Public Class ProjectModel

#Region "Modify Units"
        ''' <summary>
        ''' Converts the whole project from unit system oldUnit to newUnit with one converter, sc,
        ''' built from SoilUnitList. Most groups (tiebacks, soils, borings, piles, section loads,
        ''' records and tables) sit in their own Try, so a failure in one still lets the others
        ''' convert. The per-section stage conversion and the material conversions are outside any
        ''' Try and can end the sub. Per section, stages and loads are converted first, calculated
        ''' flags are then reset, and unit systems, axes and project info come last. After the loop
        ''' come materials, GeneralInfo, test records, an optional ground-water reset and the rebar
        ''' tables.
        ''' </summary>
        Public Sub ModifyUnitsNew(ByVal oldUnit As Integer,
                             ByVal newUnit As Integer, ByRef SoilUnitList() As UnitConversions.UnitConversion, ByVal IsKG As Boolean, Optional ByVal updatefields As Boolean = True)

            Dim sc As UnitConversions.UnitConversion
            ' oldUnit and newUnit index SoilUnitList and must be in range. sc is the only
            ' converter, unless the late-bound section calls below replace it.
            sc = UnitConversions.DetermineUnitConvertor(SoilUnitList(oldUnit), SoilUnitList(newUnit))

            Dim converText As Boolean

            Try 'Tiebacks
                ' Loop starts, bounds and steps are all taken from BinaryResources, so every loop
                ' in this sub depends on the same resource values.
                For i As Int32 = BinaryResources.GetInt(1) To Me.Slots.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    UnitConversions.ModifyUnits_Tieback(Me.Slots(i), sc, IsKG)
                Next

            Catch

            End Try

            Try 'SoilProperties
                For i As Int32 = BinaryResources.GetInt(1) To Me.Sleeves.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    EarthPressure.ModifyUnits_Soil(Me.Sleeves(i), sc, IsKG)
                Next

            Catch

            End Try
            Try 'borings
                For i As Int32 = BinaryResources.GetInt(1) To Borings.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Try
                        ' The inner Try skips only the failing boring and continues with the next.
                        UnitConversions.ModifyUnits_Layers(Borings(i), sc, IsKG)

                    Catch
                        Continue For
                    End Try
                Next

            Catch

            End Try
            Try
                For i As Int32 = BinaryResources.GetInt(1) To Me.ExtraSettings.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    Me.ExtraSettings(i).ModifyUnits(sc, IsKG)
                Next

            Catch

            End Try
            Try
                For Each config As PileFinModule.PileFinConfiguration In PileFinConfigs
                    ' Pile fin configurations receive only the D and i parts of the converter, not
                    ' sc itself.
                    config.ModifyUnits(sc.D, IsKG, sc.i)
                Next

            Catch
            End Try

            'Materials
            Try
                ' Non-helical sections are converted through a late-bound call whose method name
                ' comes from TextDecoder. The args array carries sc and IsKG, and the result flags
                ' let the binder copy changed arguments back. When it does, sc and IsKG are
                ' replaced, and every later conversion in this sub uses the changed values.
                For i As Int32 = BinaryResources.GetInt(0) To NonHelicalSections.Count Step BinaryResources.GetInt(0)

                    ' The index is offset by the same resource value used as the loop start,
                    ' because this loop runs up to Count itself.
                    Dim sectionName As Object = NonHelicalSections(i - BinaryResources.GetInt(0))
                    Dim args As Object() = New Object(BinaryResources.GetInt(3) - 1) {}
                    args(BinaryResources.GetInt(1)) = sc
                    args(BinaryResources.GetInt(0)) = IsKG
                    Dim result As Boolean() = New Boolean(BinaryResources.GetInt(3) - 1) {}
                    result(BinaryResources.GetInt(1)) = BinaryResources.GetInt(0) <> 0
                    result(BinaryResources.GetInt(0)) = BinaryResources.GetInt(0) <> 0

                    NewLateBinding.LateCall(sectionName, Nothing, TextDecoder.Decode("", 62380), args, Nothing, Nothing, result, BinaryResources.GetInt(0) <> 0)

                    If result(BinaryResources.GetInt(1)) Then
                        sc = CType(args(BinaryResources.GetInt(1)), UnitConversions.UnitConversion)
                    End If

                    If result(BinaryResources.GetInt(0)) Then
                        IsKG = CBool(args(BinaryResources.GetInt(0)))
                    End If

                Next
            Catch
            End Try

            Try 'Piles

                For i As Int32 = BinaryResources.GetInt(1) To Me.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Me.Piles(i).ModifyUnits(sc, IsKG)
                Next
            Catch
            End Try

            ' The section loop has no Try of its own, so an exception from Stages() or
            ' ModifyUnits_Stage ends the whole sub with the later groups unconverted.
            For i As Int32 = BinaryResources.GetInt(1) To DesignSections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                Dim pn As List(Of StageListHelpers.StageSettings) = DesignSections(i).Stages()
                StageArrayUtils.ModifyUnits_Stage(pn, sc, IsKG)

                Try
                    For Each f As FootingModule.Footing In DesignSections(i).Footings
                        ' Footings, like the anchors below, are passed their owning section
                        ' together with sc and IsKG.
                        f.modifyunits(sc, IsKG, DesignSections(i))
                    Next
                Catch

                End Try
                Try
                    For Each renderer As MOD_PileClass.Pile In DesignSections(i).Anchors3
                        renderer.ModifyUnits(sc, IsKG, DesignSections(i))
                    Next
                Catch
                End Try

                Try
                    For Each st As MOD_PileClass.Pile In DesignSections(i).Anchors3
                        ' After conversion, each anchor's plate positions are regenerated with
                        ' Project3D.ExtraSettings, the shared project, not Me.
                        ' UpdateAllPlatePositions then runs once per anchor.
                        st.MyPile.GeneratePlatePositions(BinaryResources.GetInt(0) <> 0, Project3D.ExtraSettings)
                        DesignSections(i).UpdateAllPlatePositions(BinaryResources.GetInt(0) <> 0)
                    Next
                Catch
                End Try


                Try
                    Dim count As Integer = DesignSections(i).Surcharges.Count - BinaryResources.GetInt(0)
                    For j As Int32 = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)
                        DesignSections(i).Surcharges(j).ModifyUnits(sc, IsKG)
                    Next

                Catch

                End Try
                Try 'LineLoads

                    Dim count As Integer = DesignSections(i).LineLoads.Count - BinaryResources.GetInt(0)
                    For j As Int32 = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)
                        Dim nn = DesignSections(i).LineLoads
                        ' Line loads go through the module routine with the section passed in,
                        ' unlike surcharges, which convert themselves.
                        UnitConversions.ModifyUnits_LineLoads(nn(j), sc, IsKG, DesignSections(i))
                    Next
                Catch
                End Try


                Try
                    FlowBoundaryHelpers.ModifyUnits_GroundWater(DesignSections(i).Water(), sc, IsKG, DesignSections(i))
                Catch

                End Try
                Try
                    If DesignSections(i).AlternateSurfaceLines IsNot Nothing Then
                        Dim count As Integer = DesignSections(i).AlternateSurfaceLines.Count - BinaryResources.GetInt(0)
                        For j As Int32 = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)
                            DesignSections(i).AlternateSurfaceLines(j).ModifyUnits(sc, IsKG)
                        Next
                    End If
                Catch
                End Try
                For j As Int32 = BinaryResources.GetInt(1) To DesignSections(i).Stages().Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' Flow-net factors are converted only for stages that are both ck and
                    ' IsCalculated, and And evaluates both sides. This must run before the flags
                    ' below are reset, because the reset changes which stages qualify.
                    If DesignSections(i).Stages(j).ck And DesignSections(i).Stages(j).IsCalculated Then

                        Try
                            UnitConversions.ModifyUnits_FlowNet(DesignSections(i).Stages(j).ReferenceFactors, sc, IsKG)

                        Catch

                        End Try
                    End If

                Next
                ' The section and stage IsCalculated flags are all set from the same resource
                ' expression after conversion.
                DesignSections(i).IsCalculated = BinaryResources.GetInt(1) <> 0
                For j As Int32 = BinaryResources.GetInt(1) To DesignSections(i).Stages().Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    DesignSections(i).Stages(j).IsCalculated = BinaryResources.GetInt(1) <> 0
                Next

                ' UnitSystem is set before the check that picks the ground-profile offset, spacing
                ' and limits, so that branch follows the new unit system.
                DesignSections(i).Geometry.UnitSystem = newUnit + BinaryResources.GetInt(0)
                DesignSections(i).ProjectInfo.UnitSystem = newUnit + BinaryResources.GetInt(0)
                If DesignSections(i).Geometry.UnitSystem >= BinaryResources.GetInt(3) Then
                    DesignSections(i).GroundProfile.Offset = BinaryResources.GetDouble(11)
                    DesignSections(i).GroundProfile.Spacing = BinaryResources.GetDouble(9)

                    DesignSections(i).GroundProfile.MinValue = BinaryResources.GetDouble(11)
                    DesignSections(i).GroundProfile.MaxValue = BinaryResources.GetDouble(9)
                Else
                    DesignSections(i).GroundProfile.Offset = BinaryResources.GetDouble(UnitScaleMetric)
                    DesignSections(i).GroundProfile.Spacing = BinaryResources.GetDouble(DtmPadding)

                    DesignSections(i).GroundProfile.MinValue = BinaryResources.GetDouble(UnitScaleMetric)
                    DesignSections(i).GroundProfile.MaxValue = BinaryResources.GetDouble(DtmPadding)

                End If
                DesignSections(i).Geometry.UnitSystem = newUnit + BinaryResources.GetInt(0)
                'ProjectInfo
                UnitConversions.ModifyUnits_ProjectInfo(DesignSections(i).Geometry, sc, IsKG)
                UnitConversions.ModifyUnits_ProjectInfo(DesignSections(i).ProjectInfo, sc, IsKG)

                ProjectInfoHelper.ResetProjectInfo(DesignSections(i).Geometry, DesignSections(i).Geometry.UnitSystem)
                ProjectInfoHelper.ResetProjectInfo(DesignSections(i).ProjectInfo, DesignSections(i).Geometry.UnitSystem)
                DesignSections(i).Geometry = DesignSections(i).ProjectInfo

                ' The ground-profile extents are copied from the reset ProjectInfo edges.
                DesignSections(i).GroundProfile.Xmin = DesignSections(i).ProjectInfo.Left
                DesignSections(i).GroundProfile.Xmax = DesignSections(i).ProjectInfo.Right

                DesignSections(i).GroundProfile.Ymax = DesignSections(i).ProjectInfo.Top
                DesignSections(i).GroundProfile.Ymin = DesignSections(i).ProjectInfo.Bottom

                ' The axis labels join decoded text with the section's Panel value.
                DesignSections(i).GroundProfile.XLabel = TextDecoder.Decode("", 59965) & DesignSections(i).Geometry.Panel & TextDecoder.Decode("", 59999)
                DesignSections(i).GroundProfile.YLabel = TextDecoder.Decode("", 61782) & DesignSections(i).Geometry.Panel & TextDecoder.Decode("", 59999)

                ' Stages are fetched again and rechecked against the updated ProjectInfo.
                pn = DesignSections(i).Stages()
                UnitConversions.Recheck_StagesDeepFND(pn, DesignSections(i).ProjectInfo, DesignSections(i), Me)
                ' Global defaults use the Geometry of the section at a fixed resource index, not
                ' section i.
                UnitConversions.SetDefaultGlobal(DesignSections(i).GroundProfile, DesignSections(BinaryResources.GetInt(1)).Geometry)

                Try
                    If DesignSections(i).SurfaceLines IsNot Nothing Then
                        Dim count As Integer = DesignSections(i).SurfaceLines.Count - BinaryResources.GetInt(0)
                        For j As Int32 = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)
                            DesignSections(i).SurfaceLines(j).ModifyUnits(sc, IsKG)
                        Next
                    End If
                Catch

                End Try

            Next

            ' Material arrays are converted once for the project, outside the section loop and
            ' without a Try.
            MaterialRoutines.ModifyUnits_Materials(Concrete, sc, IsKG)
            MaterialRoutines.ModifyUnits_Materials(Steel, sc, IsKG)
            MaterialRoutines.ModifyUnits_Materials(RebarSteel, sc, IsKG)

            MaterialRoutines.ModifyUnits_Materials(Me.SupplementaryMaterials, sc, IsKG)
            MaterialRoutines.ModifyUnits_Materials(Me.StructuralMaterials, sc, IsKG)

            ' GeneralInfo is taken from a section's ProjectInfo at a resource index and then reset
            ' to the new unit system.
            GeneralInfo = DesignSections(BinaryResources.GetInt(1)).ProjectInfo
            ProjectInfoHelper.ResetProjectInfo(GeneralInfo, newUnit + BinaryResources.GetInt(0))


            Try
                ' The shared SPT analysis settings receive only sc.
                SptAnalysis.Analysis.ModifyUnits(sc)

            Catch

            End Try

            Try

                If Me.SptRecords IsNot Nothing Then
                    ' SPT records are converted through ConvertUnits, not ModifyUnits.
                    For j As Int32 = BinaryResources.GetInt(1) To Me.SptRecords.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Me.SptRecords(j).ConvertUnits(sc, IsKG)
                    Next

                End If

            Catch

            End Try
            Try

                ' LoadTestRecords and SecondaryLoadTests are arrays, so their bounds come from
                ' GetUpperBound.
                If LoadTestRecords IsNot Nothing Then

                    For j As Int32 = BinaryResources.GetInt(1) To LoadTestRecords.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                        LoadTestRecords(j).ModifyUnits(sc, IsKG)
                    Next

                End If

            Catch

            End Try

            Try
                If Me.SecondaryLoadTests IsNot Nothing Then
                    For j As Int32 = BinaryResources.GetInt(1) To Me.SecondaryLoadTests.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        Me.SecondaryLoadTests(j).ModifyUnits(sc, IsKG)
                    Next

                End If

            Catch

            End Try
            Try

                ' TorqueFactorProfiles lives in CodeTables as shared module state and is converted
                ' on every call of this sub, not once per project.
                If CodeTables.TorqueFactorProfiles IsNot Nothing Then
                    For j As Int32 = BinaryResources.GetInt(1) To CodeTables.TorqueFactorProfiles.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        CodeTables.TorqueFactorProfiles(j).ModifyUnits(sc, IsKG)
                    Next

                End If
            Catch

            End Try

            ' converText starts from a resource expression. The prompts below change it only when
            ' updatefields is True.
            converText = BinaryResources.GetInt(1) <> 0

            ' For newUnit 0, the user may be asked about resetting ground water. When converText
            ' ends up True, the walls the loops reach in each section get the fixed resource
            ' height.
            If newUnit = 0 Then
                Dim msg1 As String = TextDecoder.Decode("", 62061)
                If updatefields Then

                    ' The answer is compared with ConfirmReplaceOption: a match picks one resource
                    ' value for converText, and any other answer picks the other.
                    If MsgBox(msg1, CType(BinaryResources.GetInt(15), MsgBoxStyle), TextDecoder.Decode("", 62939)) = BinaryResources.GetInt(ConfirmReplaceOption) Then
                        converText = BinaryResources.GetInt(0) <> 0
                    Else
                        converText = BinaryResources.GetInt(1) <> 0
                    End If

                End If

                If converText Then
                    For j As Int32 = BinaryResources.GetInt(1) To Me.DesignSections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        Dim count As Integer = Me.DesignSections(j).GetNumberOfWalls()
                        For i As Int32 = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)
                            Me.DesignSections(j).Walls(i).GroundWater.Height = BinaryResources.GetDouble(1737)
                        Next

                    Next
                End If

            ElseIf oldUnit = BinaryResources.GetInt(1) And If(newUnit < BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Then
                Dim msg1 As String = TextDecoder.Decode("", 58791)
                If updatefields Then

                    If MsgBox(msg1, CType(BinaryResources.GetInt(15), MsgBoxStyle), TextDecoder.Decode("", 62939)) = BinaryResources.GetInt(ConfirmReplaceOption) Then
                        converText = BinaryResources.GetInt(0) <> 0
                    Else
                        converText = BinaryResources.GetInt(1) <> 0
                    End If

                End If


                If converText Then
                    For j As Int32 = BinaryResources.GetInt(1) To Me.DesignSections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        Dim count As Integer = Me.DesignSections(j).GetNumberOfWalls()
                        For i As Int32 = BinaryResources.GetInt(1) To count Step BinaryResources.GetInt(0)
                            ' The height is the resource value scaled by the ratio of
                            ' MaterialTable gravities at a fixed index and at newUnit; for
                            ' example, gravities of 10 and 5 double the value. newUnit must be a
                            ' valid MaterialTable index.
                            Me.DesignSections(j).Walls(i).GroundWater.Height = BinaryResources.GetDouble(UnitScaleMetric) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / UnitConversions.MaterialTable(newUnit).Gravity
                        Next

                    Next
                End If

            End If
            ' GeoTextiles and StoneColumnSections are converted without a Try or a Nothing check.
            For Each ee As ReinforcementLists.GeoTextile In GeoTextiles
                ee.ModifyUnits_Geotextile(sc, IsKG)
            Next
            For Each cc As StoneColumnCalculator.StoneColumn In StoneColumnSections
                cc.ModifyUnits(sc, IsKG)
            Next

            ' Both rebar tables are set up with the already reset GeneralInfo.UnitSystem.
            SlabDesign.SetUpUSrebars(Rebars, GeneralInfo.UnitSystem)
            SlabDesign.SetUpMETRICrebars(Rebars, GeneralInfo.UnitSystem)
        End Sub
        ''' <summary>
        ''' This sub is to adjust the elevations of the perimeter points of the cross section after they are enforced in the project surface
        ''' </summary>
        Public Shared Sub AdjustPerimeterElevationsForTopo(ByRef SectionIn As Perimeters2.Perimeter, ByRef ProjectFND As ProjectModel)

            ' Snaps each perimeter point to the first topo surface's DTM. For each point, IsVAR
            ' decides whether its index refers to Nodes or Connectors. The point's plan position
            ' is then located in a DTM triangle, and when one is found its elevation is
            ' interpolated from that triangle. Points outside the DTM keep their elevation. The
            ' sub is Shared, so the project is passed in.
            If ProjectFND.TopoSurfaces IsNot Nothing Then
                If ProjectFND.TopoSurfaces(BinaryResources.GetInt(1)).TopoPoints IsNot Nothing Then
                    If ProjectFND.TopoSurfaces(BinaryResources.GetInt(1)).TopoPoints.Points IsNot Nothing Then

                        Dim surfaceDtm As New Dtm.sDtm

                        ' The DTM is fetched once and reused for every point.
                        surfaceDtm = ProjectFND.TopoSurfaces(BinaryResources.GetInt(1)).GetDtm()

                        'loop through all cross section entries
                        For i As Integer = BinaryResources.GetInt(1) To SectionIn.Points.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                            ' PID indexes Nodes or Connectors depending on IsVAR, so it must be
                            ' valid for whichever table that branch reads.
                            Dim PID As Integer = SectionIn.NodeIndexAt(i)

                            If SectionIn.IsVAR(i) = False Then
                                Dim point As New Dtm.sDtmVertexL

                                point.x = ProjectFND.Nodes(PID).X
                                point.y = ProjectFND.Nodes(PID).Y
                                Dim pointref As Dtm.sDtmVertexL = point
                                Dim ListTriangle As List(Of Dtm.sDtmTriangleL) = surfaceDtm.FindTriangleContainingPointInRange(pointref, BinaryResources.GetInt(0) <> 0, surfaceDtm.VertexSearchRange)
                                ' Interpolation uses only the triangle at a resource index, so the
                                ' count must exceed that index.
                                If ListTriangle IsNot Nothing AndAlso ListTriangle.Count > BinaryResources.GetInt(1) Then

                                    ProjectFND.Nodes(PID).Z = surfaceDtm.InterpolatePointElevationInTriangle(pointref.x, pointref.y, ListTriangle(BinaryResources.GetInt(1)).id)

                                End If

                            Else

                                Dim point As New Dtm.sDtmVertexL

                                point.x = ProjectFND.Connectors(PID).X
                                point.y = ProjectFND.Connectors(PID).Y
                                Dim pointref As Dtm.sDtmVertexL = point

                                Dim ListTriangle As List(Of Dtm.sDtmTriangleL) = surfaceDtm.FindTriangleContainingPointInRange(pointref, BinaryResources.GetInt(0) <> 0, surfaceDtm.VertexSearchRange)
                                If ListTriangle IsNot Nothing AndAlso ListTriangle.Count > BinaryResources.GetInt(1) Then

                                    ' Connectors store Z per index, and only the element at the
                                    ' resource index is updated.
                                    ProjectFND.Connectors(PID).Z(BinaryResources.GetInt(1)) = surfaceDtm.InterpolatePointElevationInTriangle(pointref.x, pointref.y, ListTriangle(BinaryResources.GetInt(1)).id)

                                End If

                            End If

                        Next

                    End If

                End If

            End If

        End Sub
        ''' <summary>
        ''' This sub is to adjust the elevations of the wall perimeter points of the cross section after they are enforced in the project surface
        ''' Note the sub also updates the wall segments in the model unless bUpdateModelAlso is set
        ''' </summary>
        Public Shared Sub AdjustWallPerimeterElevationsForTopo(ByRef WallperimeterIn As WallModel.WallPerimeter, ByRef ProjectFND As ProjectModel, Optional bUpdateModelAlso As Boolean = False, Optional bCheckIfIn As Boolean = False, Optional dcheckelevation As Double = 0)

            ' For each segment of the wall perimeter, the sub sets start and end elevations from
            ' the DTM and re-bases each wall item's elevation on the DTM. It then writes the items
            ' back to the segment, and either updates the model per segment or, for single-section
            ' walls, takes elevations from the topo surface. With bCheckIfIn True, items and
            ' segment ends below dcheckelevation are left alone. The elevation variable is filled
            ' by FindElevationAtNTDM and read only when that call returns True.
            Dim elevation As Double

            If ProjectFND.TopoSurfaces IsNot Nothing Then
                If ProjectFND.TopoSurfaces(BinaryResources.GetInt(1)).TopoPoints IsNot Nothing Then
                    If ProjectFND.TopoSurfaces(BinaryResources.GetInt(1)).TopoPoints.Points IsNot Nothing Then

                        Dim surfaceDtm As New Dtm.sDtm

                        surfaceDtm = ProjectFND.TopoSurfaces(BinaryResources.GetInt(1)).GetDtm()

                        For Each segment As WallModel.WallSegment In WallperimeterIn.SEGS

                            ' Each segment is switched to individual elements before its Dx view
                            ' is built.
                            segment.UseIndividualElements = BinaryResources.GetInt(0) <> 0
                            Dim WP As DeepExLink.WallSegmentDx = segment.GetSegmentDx(ProjectFND)


                            ' Segments without a Dx view are skipped entirely, including the model
                            ' update.
                            If WP IsNot Nothing Then

                                Dim VertexDxLStart As NodeTools.Node = segment.GetStartVertexDX(ProjectFND.Nodes, ProjectFND.Connectors)

                                If FindElevationAtNTDM(elevation, VertexDxLStart.X, VertexDxLStart.Y, surfaceDtm) Then

                                    ' The start elevation also moves the segment's transform,
                                    ' which the item loop below uses as its base.
                                    WP.Transform.Position.z = elevation
                                    segment.UseCustomElevationStart = BinaryResources.GetInt(0) <> 0
                                    segment.StartElevation = elevation

                                End If

                                Dim VertexdxLEnd As NodeTools.Node = segment.GetEndVertexDX(ProjectFND.Nodes, ProjectFND.Connectors)
                                If FindElevationAtNTDM(elevation, VertexdxLEnd.X, VertexdxLEnd.Y, surfaceDtm) Then

                                    segment.EndElevation = elevation

                                End If
                                For Each v As DeepExLink.WallItemDx In WP.ItemList

                                    ' elempos is read after the transform has moved, so item
                                    ' offsets are relative to the new start elevation.
                                    Dim elempos As Double = WP.Transform.Position.z
                                    ' Only the item's local x and y are passed; the world z comes
                                    ' from the segment transform.
                                    Dim v2onlempos As DeepExLink.Vertex = WP.TransformLocalCoordsToWorld(New DeepExLink.Vertex With {.x = v.Transform.Position.x, .y = v.Transform.Position.y})

                                    ' Without bCheckIfIn, every item is processed. With it, items
                                    ' whose world z is below dcheckelevation keep their current
                                    ' position.
                                    If Not bCheckIfIn OrElse Not (v2onlempos.z < dcheckelevation) Then
                                        Dim point As New Dtm.sDtmVertexL

                                        point.x = v2onlempos.x
                                        point.y = v2onlempos.y
                                        Dim pointref As Dtm.sDtmVertexL = point
                                        Dim ListTriangle As List(Of Dtm.sDtmTriangleL) = surfaceDtm.FindTriangleContainingPointInRange(pointref, BinaryResources.GetInt(0) <> 0, surfaceDtm.VertexSearchRange)
                                        If ListTriangle IsNot Nothing AndAlso ListTriangle.Count > BinaryResources.GetInt(1) Then

                                            v.useAbsoluteElevation = BinaryResources.GetInt(1) <> 0
                                            ' The stored z is the DTM elevation minus the segment
                                            ' base; for example, DTM 105.237 with base 100 gives
                                            ' 5.237. The next line rounds this to the number of
                                            ' digits from the resource.
                                            v.Transform.Position.z = surfaceDtm.InterpolatePointElevationInTriangle(pointref.x, pointref.y, ListTriangle(BinaryResources.GetInt(1)).id) - elempos
                                            v.Transform.Position.z = Math.Round(v.Transform.Position.z, BinaryResources.GetInt(2))
                                        End If

                                    End If

                                Next

                                ' The items were edited on WP. A serialization clone is written to
                                ' the segment so the two do not share item objects.
                                segment.Items.ItemList = DeepExLink.Utilities.XML.CloneThroughSerialization(Of List(Of DeepExLink.WallItemDx))(WP.ItemList)

                                ' For single-section walls, the start and end elevations are read
                                ' from the topo surface. The end first copies the start, so if the
                                ' end vertex is Nothing the segment ends up level.
                                If bUpdateModelAlso AndAlso surfaceDtm IsNot Nothing AndAlso WP.useSingleSection Then
                                    If Not bCheckIfIn OrElse (Not (VertexDxLStart.Z < dcheckelevation) AndAlso Not (VertexdxLEnd.Z < dcheckelevation)) Then

                                        If VertexDxLStart IsNot Nothing Then

                                            segment.UseCustomElevationStart = BinaryResources.GetInt(0) <> 0
                                            segment.StartElevation = ProjectFND.TopoSurfaces(BinaryResources.GetInt(1)).GetElevationAtXY(VertexDxLStart.X, VertexDxLStart.Y, BinaryResources.GetInt(1))
                                            segment.EndElevation = segment.StartElevation

                                        End If
                                        If VertexdxLEnd IsNot Nothing Then

                                            segment.EndElevation = ProjectFND.TopoSurfaces(BinaryResources.GetInt(1)).GetElevationAtXY(VertexdxLEnd.X, VertexdxLEnd.Y, BinaryResources.GetInt(1))

                                        End If

                                    End If
                                End If

                                ' to refresh all item positions the wall segments in the model are updated
                                If bUpdateModelAlso = False Then
                                    Dim listsegments As New List(Of WallModel.WallSegment)
                                    listsegments.Add(segment)
                                    ' Pushes this one segment back into the model so its item
                                    ' positions refresh.
                                    ProjectFND.UpdateWallSegmentsInModel(listsegments, WallperimeterIn, ProjectFND)
                                End If

                            End If

                        Next
                    End If

                End If

            End If

        End Sub

#End Region

    End Class

End Module
