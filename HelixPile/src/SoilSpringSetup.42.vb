' Fills the wall solver's per-node soil springs for every stage in PL from a layered soil boring.
' The left-side active springs and the right-side passive springs, each in an A and a B set, get a
' soil index, layer index, drainage flag, unit weights, e50, stiffness, OCR, Ko, shear stiffness
' and interface friction. The three public setup routines differ only in how each side's boring is
' prepared: zone adjustment of the given boring, an equivalent boring built from surface lines, or
' both. Each then passes that boring to the one-stage left and right loaders for every stage.
' Afterwards it sets per-stage IsActive and IsPresent flags by comparing node elevations with the
' stage's surfaces and water elevations, and calls the first anchor's
' DeactivateWallSpringsAboveCurrentWallTop. The right side is always loaded after the left, so
' per-node values that have no stage slot, such as PressureAu and PressureAv, keep what the last
' right-side call wrote.
Partial Module SoilSpringSetup

    ''' <summary>
    ''' Zone variant. For each stage, the caller's boring is copied into a working boring, adjusted
    ''' for SupportGeometry.SoilZones at one x position, and passed to the one-stage left or right
    ''' loader. Because of this, stages can carry different soil wherever zones apply. Stage,
    ''' WallLoadCase and SpringsDeactivateAboveTopOfWall are used only in the flag pass that follows
    ''' the two loading loops.
    ''' </summary>
    Public Sub SetUp_SoilSpringStandardProp_BASE_WithZones(ByRef WaterProps As BoringHelpers.Boring, ByRef theSoilSprings As WallAnalysis.WallSolver, ByRef PL As List(Of StageListHelpers.StageSettings),
                                                           ByRef VerticalSoilSpringGeometry As FlowBoundaryHelpers.FlowSettings,
                                                           ByRef SoilSpringProps As List(Of EarthPressure.SoilLayer2),
                                                           ByRef SupportGeometry As SummaryTableBuilder.DesignSection,
                                                           ByRef SpringsDeactivateAboveTopOfWall As Boolean,
                                                           ByRef Stage As Integer,
                                                           ByRef WallLoadCase As WallAnalysis.RetainingWall)

        ' This is the last stage index, which bounds the flag pass. It counts stages, not boring
        ' layers.
        Dim LayersLBora As Integer = PL.Count - 1

        Dim j As Integer

        Dim zTop As Double
        Dim zBottom As Double

        ' Working boring shared by both side loops. It is refreshed from WaterProps at the start
        ' of every stage pass.
        Dim WaterPropsLocal As New BoringHelpers.Boring(False, False)

        '----
        '1. Setup soil springs for left wall side
        '----

        For i = 0 To PL.Count - 1
            ' Refreshing from the unadjusted WaterProps on every stage keeps stage i's zone
            ' adjustment from building on stage i-1's adjusted layers.
            WaterProps.CopyTo(WaterPropsLocal, False, False)

            ' Zones are applied for stage i at WallLoadCase.X, so the left-side boring reflects
            ' the zone covering that position in that stage.
            Call SoilModel.SoilZone.AdjustBoringForZones(WaterPropsLocal, i, WallLoadCase.X, SoilSpringProps, SupportGeometry.SoilZones)

            ' Writes stage slot i of every ActiveSpringsA and ActiveSpringsB entry. An exception
            ' from a multi-layer boring is not caught inside the loader, so it leaves this routine
            ' as well.
            Call Setup_LeftSoilSpringsStandardOneStage(WaterPropsLocal, theSoilSprings, SoilSpringProps, i, SupportGeometry)

        Next

        '2. Setup soil springs for right wall side

        For i = 0 To PL.Count - 1

            WaterProps.CopyTo(WaterPropsLocal, False, False)

            ' The right side uses the x of the first point of stage 0's right surface for every
            ' stage, so the zone lookup position does not follow later stages' right surfaces.
            Call SoilModel.SoilZone.AdjustBoringForZones(WaterPropsLocal, i, PL(0).RightSurface(0).X, SoilSpringProps, SupportGeometry.SoilZones)

            ' Runs only after all left-side stages are done. Per-node fields without a stage slot
            ' (PressureAu, PressureAv) are overwritten here with right-side values.
            Call Setup_RightSoilSpringsStandardOneStage(WaterPropsLocal, theSoilSprings, SoilSpringProps, i, SupportGeometry)

        Next

        ' 3. Deactivate soil strengths above top of wall. Active springs are present only below top of wall

        For j = 0 To LayersLBora

            ' Index of the last point of this stage's left surface. Its Y is the elevation the
            ' active springs are compared with below.
            Dim nlayersRBOR As Integer = PL(j).LeftSurface.GetUpperBound(0)
            ' Passive springs are compared with the first point (index 0) of the right surface
            ' instead.
            Dim nlayersLBOR5 As Integer = 0

            ' Without a water line, zTop and zBottom are the stage's fixed WaterData.Z and
            ' PrimaryValue. They decide where the active and passive springs are present.
            zTop = PL(j).WaterData.Z
            zBottom = PL(j).WaterData.PrimaryValue
            ' With a custom water line, both elevations are read off that line: at the solver's x
            ' for the active side and at the first right-surface point's x for the passive side.
            If (PL(j).WaterData.UseWaterLine = True) Then
                zTop = PL(j).WaterData.CustomSurface.Y_Surface(theSoilSprings.RES.x)
                zBottom = PL(j).WaterData.CustomSurface.Y_Surface(PL(j).RightSurface(0).X)
            End If

            ' The node loop includes NodeCount itself, so RES.EL and every spring array need an
            ' entry at that index.
            For i = 0 To theSoilSprings.NodeCount

                ' With the flag off, IsActive for stage j keeps whatever value it already had;
                ' only IsPresent below is recomputed.
                If (SpringsDeactivateAboveTopOfWall = True) Then

                    ' Three exclusive cases against the last left-surface point's Y. A node below
                    ' it turns A and B on, a node above turns both off, and an exact match keeps
                    ' only B on. Example with Y = 0: a node at -1 has both on, at 1 both off, and
                    ' at 0 only B on. The equality test is an exact Double comparison, so a node a
                    ' rounding error away falls into one of the other two cases.
                    If (theSoilSprings.RES.EL(i) < PL(j).LeftSurface(nlayersRBOR).Y) Then
                        theSoilSprings.ActiveSpringsA(i).IsActive(j) = True
                        theSoilSprings.ActiveSpringsB(i).IsActive(j) = True
                    End If
                    If (theSoilSprings.RES.EL(i) > PL(j).LeftSurface(nlayersRBOR).Y) Then
                        theSoilSprings.ActiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.ActiveSpringsB(i).IsActive(j) = False
                    End If
                    If (theSoilSprings.RES.EL(i) = PL(j).LeftSurface(nlayersRBOR).Y) Then
                        theSoilSprings.ActiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.ActiveSpringsB(i).IsActive(j) = True
                    End If

                    ' The same three-way split for the passive springs, measured against the first
                    ' right-surface point. At an exact match B again stays on and A goes off.
                    If (theSoilSprings.RES.EL(i) < PL(j).RightSurface(nlayersLBOR5).Y) Then
                        theSoilSprings.PassiveSpringsA(i).IsActive(j) = True
                        theSoilSprings.PassiveSpringsB(i).IsActive(j) = True
                    End If
                    If (theSoilSprings.RES.EL(i) > PL(j).RightSurface(nlayersLBOR5).Y) Then
                        theSoilSprings.PassiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.PassiveSpringsB(i).IsActive(j) = False
                    End If
                    If (theSoilSprings.RES.EL(i) = PL(j).RightSurface(nlayersLBOR5).Y) Then
                        theSoilSprings.PassiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.PassiveSpringsB(i).IsActive(j) = True
                    End If
                End If

                ' Presence is rebuilt on every call: it is cleared, then set only for nodes
                ' strictly below zTop, so a node exactly at zTop stays absent. Example with zTop =
                ' 10: nodes at 12 and 10 are absent and a node at 8 is present.
                theSoilSprings.ActiveSpringsA(i).IsPresent(j) = False
                theSoilSprings.ActiveSpringsB(i).IsPresent(j) = False

                'air phase

                If (theSoilSprings.RES.EL(i) < zTop) Then
                    theSoilSprings.ActiveSpringsA(i).IsPresent(j) = True
                    theSoilSprings.ActiveSpringsB(i).IsPresent(j) = True

                End If

                ' Passive presence uses zBottom in the same strict way. This step runs whatever
                ' the SpringsDeactivateAboveTopOfWall setting is.
                theSoilSprings.PassiveSpringsA(i).IsPresent(j) = False
                theSoilSprings.PassiveSpringsB(i).IsPresent(j) = False

                If (theSoilSprings.RES.EL(i) < zBottom) Then
                    theSoilSprings.PassiveSpringsA(i).IsPresent(j) = True
                    theSoilSprings.PassiveSpringsB(i).IsPresent(j) = True

                End If


            Next

            ' The anchor call comes after the node loop, so anything it changes is applied on top
            ' of the flags just set. It always uses Anchors(0), the fixed Stage and Walls(Stage),
            ' whatever j is. An empty Anchors list, a missing Walls(Stage) or any error raised
            ' inside is swallowed, and the stage keeps the flags set above.
            Try
                If SupportGeometry.Anchors IsNot Nothing Then

                    Call SupportGeometry.Anchors(0).DeactivateWallSpringsAboveCurrentWallTop(j, theSoilSprings, SupportGeometry.Anchors, Stage, WallLoadCase, SupportGeometry.Walls(Stage))


                End If
            Catch ex As Exception

            End Try

        Next

    End Sub

    ''' <summary>
    ''' Custom-layer-line variant. The boring for each side is built once from
    ''' SupportGeometry.SurfaceLines(0) at that side's x and shared by every stage, with no zone
    ''' adjustment. All stages on one side therefore receive the same soil properties, each written
    ''' into its own stage slot. The flag pass is the same as in the zone variant.
    ''' </summary>
    Public Sub SetUp_SoilSpringStandardPropCustomLayerLines(ByVal WaterProps As BoringHelpers.Boring, ByRef theSoilSprings As WallAnalysis.WallSolver, ByRef PL As List(Of StageListHelpers.StageSettings),
                                                            ByRef VerticalSoilSpringGeometry As FlowBoundaryHelpers.FlowSettings,
                                                            ByRef SoilSpringProps As List(Of EarthPressure.SoilLayer2),
                                                            ByRef SupportGeometry As SummaryTableBuilder.DesignSection,
                                                            ByRef SpringsDeactivateAboveTopOfWall As Boolean,
                                                            ByRef Stage As Integer,
                                                            ByRef WallLoadCase As WallAnalysis.RetainingWall,
                                                            ByRef CustomlayServices As CountryLookup.ProjectModel)

        '----
        ' Generate an "equivalent boring" to adjust layer depths upon custom lines specified by user
        '-----

        Dim LayerStratigraphy As New BoringHelpers.Boring(False, False)

        '----
        '1. Setup soil springs for left side of wall
        '----
        WaterProps.CopyTo(LayerStratigraphy, False, False)
        LayerStratigraphy.Nlayers()


        ' This is the last stage index, which bounds the flag pass; it is not a layer count.
        Dim LayersLBora As Integer = PL.Count - 1

        Dim zTop As Double
        Dim zBottom As Double

        ' The left-side equivalent boring is produced into LayerStratigraphy at the solver's x
        ' (RES.x). This is the boring the left loop below reads for every stage.
        Call SupportGeometry.SurfaceLines(0).GenerateEquivalentBoringAtX(0, theSoilSprings.RES.x, SupportGeometry, LayerStratigraphy, SoilSpringProps, CustomlayServices)

        '---1.2 Setup soil spring properties for left side of wall
        For i = 0 To PL.Count - 1
            ' The same boring serves every stage i; only the stage slot being written changes.
            Call Setup_LeftSoilSpringsStandardOneStage(LayerStratigraphy, theSoilSprings, SoilSpringProps, i, SupportGeometry)
        Next

        '----
        '2. Setup soil springs for right wall side
        '----
        Call SupportGeometry.SurfaceLines(0).GenerateEquivalentBoringAtX(0, PL(0).RightSurface(0).X, SupportGeometry, LayerStratigraphy, SoilSpringProps, CustomlayServices)
        LayerStratigraphy.Nlayers()

        '---2.2 Setup soil spring properties for right side of wall

        For i = 0 To PL.Count - 1
            ' LayerStratigraphy has just been regenerated at the x of stage 0's first
            ' right-surface point. The same object served the left side, so that regeneration must
            ' come after the left loop has finished.
            Call Setup_RightSoilSpringsStandardOneStage(LayerStratigraphy, theSoilSprings, SoilSpringProps, i, SupportGeometry)
        Next

        '----
        '3. Deactivate soil strengths above top of wall. Active springs are present only below top of wall
        '----
        For j = 0 To LayersLBora

            ' The last left-surface point gives the active-side comparison elevation; the first
            ' right-surface point (index 0) gives the passive-side one.
            Dim nlayersRBOR As Integer = PL(j).LeftSurface.GetUpperBound(0)
            Dim nlayersLBOR5 As Integer = 0

            ' The water elevations for presence come from fixed WaterData values, or from the
            ' custom water line read at the solver's x and at the first right-surface x.
            zTop = PL(j).WaterData.Z
            zBottom = PL(j).WaterData.PrimaryValue
            If (PL(j).WaterData.UseWaterLine = True) Then
                zTop = PL(j).WaterData.CustomSurface.Y_Surface(theSoilSprings.RES.x)
                zBottom = PL(j).WaterData.CustomSurface.Y_Surface(PL(j).RightSurface(0).X)
            End If

            ' Inclusive of NodeCount, as in the zone variant, so every spring array needs that
            ' index.
            For i = 0 To theSoilSprings.NodeCount

                If (SpringsDeactivateAboveTopOfWall = True) Then

                    ' Below the surface, both springs are active; above it, neither is; exactly on
                    ' it, only B is. The test is an exact Double comparison.
                    If (theSoilSprings.RES.EL(i) < PL(j).LeftSurface(nlayersRBOR).Y) Then
                        theSoilSprings.ActiveSpringsA(i).IsActive(j) = True
                        theSoilSprings.ActiveSpringsB(i).IsActive(j) = True
                    End If
                    If (theSoilSprings.RES.EL(i) > PL(j).LeftSurface(nlayersRBOR).Y) Then
                        theSoilSprings.ActiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.ActiveSpringsB(i).IsActive(j) = False
                    End If
                    If (theSoilSprings.RES.EL(i) = PL(j).LeftSurface(nlayersRBOR).Y) Then
                        theSoilSprings.ActiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.ActiveSpringsB(i).IsActive(j) = True
                    End If

                    ' The passive side uses the same three-way split against the first
                    ' right-surface point.
                    If (theSoilSprings.RES.EL(i) < PL(j).RightSurface(nlayersLBOR5).Y) Then
                        theSoilSprings.PassiveSpringsA(i).IsActive(j) = True
                        theSoilSprings.PassiveSpringsB(i).IsActive(j) = True
                    End If
                    If (theSoilSprings.RES.EL(i) > PL(j).RightSurface(nlayersLBOR5).Y) Then
                        theSoilSprings.PassiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.PassiveSpringsB(i).IsActive(j) = False
                    End If
                    If (theSoilSprings.RES.EL(i) = PL(j).RightSurface(nlayersLBOR5).Y) Then
                        theSoilSprings.PassiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.PassiveSpringsB(i).IsActive(j) = True
                    End If
                End If

                ' Active presence is cleared, then set only for nodes strictly below zTop.
                theSoilSprings.ActiveSpringsA(i).IsPresent(j) = False
                theSoilSprings.ActiveSpringsB(i).IsPresent(j) = False

                'air phase

                If (theSoilSprings.RES.EL(i) < zTop) Then
                    theSoilSprings.ActiveSpringsA(i).IsPresent(j) = True
                    theSoilSprings.ActiveSpringsB(i).IsPresent(j) = True

                End If

                ' Passive presence is cleared, then set only for nodes strictly below zBottom.
                theSoilSprings.PassiveSpringsA(i).IsPresent(j) = False
                theSoilSprings.PassiveSpringsB(i).IsPresent(j) = False

                If (theSoilSprings.RES.EL(i) < zBottom) Then
                    theSoilSprings.PassiveSpringsA(i).IsPresent(j) = True
                    theSoilSprings.PassiveSpringsB(i).IsPresent(j) = True

                End If

            Next

            ' Runs after the node loop, always with Anchors(0), Stage and Walls(Stage). Any
            ' exception, including one from an empty anchor list, is swallowed.
            Try
                If SupportGeometry.Anchors IsNot Nothing Then


                    Call SupportGeometry.Anchors(0).DeactivateWallSpringsAboveCurrentWallTop(j, theSoilSprings, SupportGeometry.Anchors, Stage, WallLoadCase, SupportGeometry.Walls(Stage))

                End If
            Catch ex As Exception

            End Try

        Next

    End Sub

    ''' <summary>
    ''' Combines both preparations. An equivalent boring is built once per side into
    ''' WaterPropsLocal, then copied into LayerStratigraphy and zone-adjusted for every stage before
    ''' loading. Stages share the custom layer lines but can still differ where zones apply.
    ''' </summary>
    Public Sub SetUp_SoilSpringStandardPropCustomLayerLines_WitZones(ByVal WaterProps As BoringHelpers.Boring, ByRef theSoilSprings As WallAnalysis.WallSolver, ByRef PL As List(Of StageListHelpers.StageSettings),
                                                                     ByRef VerticalSoilSpringGeometry As FlowBoundaryHelpers.FlowSettings,
                                                                     ByRef SoilSpringProps As List(Of EarthPressure.SoilLayer2),
                                                                     ByRef SupportGeometry As SummaryTableBuilder.DesignSection,
                                                                     ByRef SpringsDeactivateAboveTopOfWall As Boolean,
                                                                     ByRef Stage As Integer,
                                                                     ByRef WallLoadCase As WallAnalysis.RetainingWall,
                                                                     ByRef CustomLayServices As CountryLookup.ProjectModel)

        '----
        ' Generate an "equivalent boring" to adjust layer depths upon custom lines specified by user
        '-----

        Dim LayerStratigraphy As New BoringHelpers.Boring(False, False)

        '----
        '1. Setup soil springs for left side of the wall
        '----


        WaterProps.CopyTo(LayerStratigraphy, False, False)
        LayerStratigraphy.Nlayers()

        ' This is the last stage index for the flag pass.
        Dim LayersLBora As Integer = PL.Count - 1

        Dim zTop As Double
        Dim zBottom As Double

        ' Holds the equivalent boring for the current side and serves as the per-stage copy
        ' source, so zone edits never touch it.
        Dim WaterPropsLocal As New BoringHelpers.Boring(False, False)


        ' The left-side equivalent boring is built at the solver's x (RES.x) into WaterPropsLocal
        ' rather than into LayerStratigraphy.
        Call SupportGeometry.SurfaceLines(0).GenerateEquivalentBoringAtX(0, theSoilSprings.RES.x, SupportGeometry, WaterPropsLocal, SoilSpringProps, CustomLayServices)

        '---1.2 Setup soil spring properties for left side of wall
        For i = 0 To PL.Count - 1
            ' Refreshing from the equivalent boring on each stage keeps stage i's zone changes
            ' from building on stage i-1's.
            WaterPropsLocal.CopyTo(LayerStratigraphy, False, False)


            ' The zone x here is RES.x, the same x the left equivalent boring was built at.
            Call SoilModel.SoilZone.AdjustBoringForZones(LayerStratigraphy, i, theSoilSprings.RES.x, SoilSpringProps, SupportGeometry.SoilZones)


            ' Writes stage slot i of the active springs from the zone-adjusted copy.
            Call Setup_LeftSoilSpringsStandardOneStage(LayerStratigraphy, theSoilSprings, SoilSpringProps, i, SupportGeometry)


        Next

        '----
        '2. Setup soil springs for right wall side
        '----
        Call SupportGeometry.SurfaceLines(0).GenerateEquivalentBoringAtX(0, PL(0).RightSurface(0).X, SupportGeometry, WaterPropsLocal, SoilSpringProps, CustomLayServices)


        '---2.2 Setup soil spring properties for right side of wall

        For i = 0 To PL.Count - 1

            ' Each stage again starts from the right-side equivalent boring, which was just
            ' rebuilt into WaterPropsLocal at stage 0's first right-surface x.
            WaterPropsLocal.CopyTo(LayerStratigraphy, False, False)

            ' Right-side zones use stage 0's first right-surface x, the same x used for the right
            ' equivalent boring.
            Call SoilModel.SoilZone.AdjustBoringForZones(LayerStratigraphy, i, PL(0).RightSurface(0).X, SoilSpringProps, SupportGeometry.SoilZones)


            ' Runs after all left-side stages, so PressureAu and PressureAv end up holding
            ' right-side values.
            Call Setup_RightSoilSpringsStandardOneStage(LayerStratigraphy, theSoilSprings, SoilSpringProps, i, SupportGeometry)


        Next

        '----
        '3. Deactivate soil strengths above top of wall. Active springs are present only below top of wall
        '----
        For j = 0 To LayersLBora

            ' The active side compares against the last left-surface point and the passive side
            ' (index 0 below) against the first right-surface point.
            Dim nlayersRBOR As Integer = PL(j).LeftSurface.GetUpperBound(0)
            Dim nlayersLBOR7 As Integer = 0

            ' Presence elevations come from fixed WaterData values, or from the custom water line
            ' at the active-side and passive-side x positions.
            zTop = PL(j).WaterData.Z
            zBottom = PL(j).WaterData.PrimaryValue
            If (PL(j).WaterData.UseWaterLine = True) Then
                zTop = PL(j).WaterData.CustomSurface.Y_Surface(theSoilSprings.RES.x)
                zBottom = PL(j).WaterData.CustomSurface.Y_Surface(PL(j).RightSurface(0).X)
            End If

            ' Inclusive of NodeCount, so every spring array needs that index.
            For i = 0 To theSoilSprings.NodeCount

                If (SpringsDeactivateAboveTopOfWall = True) Then

                    ' Below the surface, both springs are active; above it, neither is; exactly on
                    ' it, only B is. The test is an exact Double comparison.
                    If (theSoilSprings.RES.EL(i) < PL(j).LeftSurface(nlayersRBOR).Y) Then
                        theSoilSprings.ActiveSpringsA(i).IsActive(j) = True
                        theSoilSprings.ActiveSpringsB(i).IsActive(j) = True
                    End If
                    If (theSoilSprings.RES.EL(i) > PL(j).LeftSurface(nlayersRBOR).Y) Then
                        theSoilSprings.ActiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.ActiveSpringsB(i).IsActive(j) = False
                    End If
                    If (theSoilSprings.RES.EL(i) = PL(j).LeftSurface(nlayersRBOR).Y) Then
                        theSoilSprings.ActiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.ActiveSpringsB(i).IsActive(j) = True
                    End If

                    ' The same three-way split for the passive springs against the first
                    ' right-surface point.
                    If (theSoilSprings.RES.EL(i) < PL(j).RightSurface(nlayersLBOR7).Y) Then
                        theSoilSprings.PassiveSpringsA(i).IsActive(j) = True
                        theSoilSprings.PassiveSpringsB(i).IsActive(j) = True
                    End If
                    If (theSoilSprings.RES.EL(i) > PL(j).RightSurface(nlayersLBOR7).Y) Then
                        theSoilSprings.PassiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.PassiveSpringsB(i).IsActive(j) = False
                    End If
                    If (theSoilSprings.RES.EL(i) = PL(j).RightSurface(nlayersLBOR7).Y) Then
                        theSoilSprings.PassiveSpringsA(i).IsActive(j) = False
                        theSoilSprings.PassiveSpringsB(i).IsActive(j) = True
                    End If
                End If

                ' Active presence is cleared, then set only strictly below zTop.
                theSoilSprings.ActiveSpringsA(i).IsPresent(j) = False
                theSoilSprings.ActiveSpringsB(i).IsPresent(j) = False

                'air phase
                If (theSoilSprings.RES.EL(i) < zTop) Then
                    theSoilSprings.ActiveSpringsA(i).IsPresent(j) = True
                    theSoilSprings.ActiveSpringsB(i).IsPresent(j) = True

                End If

                ' Passive presence is cleared, then set only strictly below zBottom.
                theSoilSprings.PassiveSpringsA(i).IsPresent(j) = False
                theSoilSprings.PassiveSpringsB(i).IsPresent(j) = False

                If (theSoilSprings.RES.EL(i) < zBottom) Then
                    theSoilSprings.PassiveSpringsA(i).IsPresent(j) = True
                    theSoilSprings.PassiveSpringsB(i).IsPresent(j) = True

                End If

            Next

            ' Runs after the node loop with Anchors(0), Stage and Walls(Stage) for every j. Any
            ' failure is swallowed and the stage keeps the flags above.
            Try
                If SupportGeometry.Anchors IsNot Nothing Then


                    Call SupportGeometry.Anchors(0).DeactivateWallSpringsAboveCurrentWallTop(j, theSoilSprings, SupportGeometry.Anchors, Stage, WallLoadCase, SupportGeometry.Walls(Stage))

                End If
            Catch ex As Exception

            End Try

        Next


    End Sub

    ''' <summary>
    ''' Loads stage slot j of every left-side active spring from a boring whose layers are read
    ''' starting at index 1. spProp is indexed by each layer's SoilTypeIndex. With one layer, every
    ''' node gets the same values and B copies A. With more layers, the nodes are walked once for B
    ''' and once for A using a layer cursor. A boring with zero layers matches neither case and
    ''' leaves the springs unchanged.
    ''' </summary>
    Public Sub Setup_LeftSoilSpringsStandardOneStage(ByRef LayerStratigraphy As BoringHelpers.Boring, ByRef theSoilSprings As WallAnalysis.WallSolver, ByRef spProp As List(Of EarthPressure.SoilLayer2),
                                                     ByRef j As Integer, ByRef VerticalBeachWallProps As SummaryTableBuilder.DesignSection)


        ' The layer count selects the branch below; layers are read from index 1 up to this count.
        Dim LayersRBOR As Integer = LayerStratigraphy.Nlayers()
        Dim Layer As Integer = 1
        Dim DistanceUnit As Double = BinaryResources.GetDouble(86)
        Dim SoilSpringarea As Double = BinaryResources.GetDouble(305)
        ' DistanceUnit comes from the project's length conversion factor. It divides the unit
        ' weights and kReese below.
        DistanceUnit = BinaryResources.GetDouble(9) / VerticalBeachWallProps.ProjectInfo.LengthUnitConversionFactor
        ' SoilSpringarea is the squared length factor raised to a resource exponent. It multiplies
        ' each stiffness after the division by DistanceUnit.
        SoilSpringarea = VerticalBeachWallProps.ProjectInfo.LengthUnitConversionFactorSquared ^ BinaryResources.GetDouble(11)

        Select Case LayersRBOR
            Case 1

                ' Only the single-layer branch is guarded. An error shows the exception text in a
                ' message box and stops the node loop, so later nodes keep their earlier stage-j
                ' values. The multi-layer branch lets exceptions escape to the caller.
                Try

                    For i = 0 To theSoilSprings.NodeCount

                        theSoilSprings.ActiveSpringsA(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex
                        theSoilSprings.ActiveSpringsB(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex
                        theSoilSprings.ActiveSpringsA(i).LayerIndex(j) = 1
                        theSoilSprings.ActiveSpringsB(i).LayerIndex(j) = 1

                        ' Any soil type other than 1 is forced undrained; only type 1 takes its
                        ' IsUndrained setting from the soil table.
                        If (spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).SoilType <> 1) Then
                            theSoilSprings.ActiveSpringsA(i).IsUndrained(j) = True
                            theSoilSprings.ActiveSpringsB(i).IsUndrained(j) = True
                        Else
                            theSoilSprings.ActiveSpringsA(i).IsUndrained(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).IsUndrained
                            theSoilSprings.ActiveSpringsB(i).IsUndrained(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).IsUndrained
                        End If

                        theSoilSprings.ActiveSpringsA(i).UnitWeightTotal(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightTotal / DistanceUnit
                        theSoilSprings.ActiveSpringsA(i).UnitWeightDry(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightDry / DistanceUnit
                        theSoilSprings.ActiveSpringsA(i).e50(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)  'strain
                        ' Stiffness is kReese / DistanceUnit * SoilSpringarea, and e50 above is
                        ' divided by a resource constant; both are stored per stage.
                        theSoilSprings.ActiveSpringsA(i).Stiffness(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).kReese / DistanceUnit * SoilSpringarea


                        ' OCR is stored in slot 0 rather than slot j, so every stage call writes
                        ' the same entry and the last stage processed leaves its value there.
                        theSoilSprings.ActiveSpringsA(i).OCR(0) = LayerStratigraphy.Layers(Layer).OCR
                        theSoilSprings.ActiveSpringsA(i).Ko(j) = LayerStratigraphy.Layers(Layer).Ko

                        ' B takes the values just computed for A, so both springs of a node match
                        ' in the single-layer case.
                        theSoilSprings.ActiveSpringsB(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex ' index for soil parameters
                        theSoilSprings.ActiveSpringsB(i).UnitWeightTotal(j) = theSoilSprings.ActiveSpringsA(i).UnitWeightTotal(j)
                        theSoilSprings.ActiveSpringsB(i).UnitWeightDry(j) = theSoilSprings.ActiveSpringsA(i).UnitWeightDry(j)
                        theSoilSprings.ActiveSpringsB(i).e50(j) = theSoilSprings.ActiveSpringsA(i).e50(j)
                        theSoilSprings.ActiveSpringsB(i).Stiffness(j) = theSoilSprings.ActiveSpringsA(i).Stiffness(j)


                        theSoilSprings.ActiveSpringsB(i).OCR(0) = LayerStratigraphy.Layers(Layer).OCR
                        theSoilSprings.ActiveSpringsB(i).Ko(j) = theSoilSprings.ActiveSpringsA(i).Ko(j)

                        ' PressureAu and PressureAv are per node with no stage slot. The
                        ' right-side loader writes them again afterwards.
                        theSoilSprings.PressureAu(i) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).PoissonRatio

                        theSoilSprings.PressureAv(i) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).PoissonRatio
                        ' InterfaceFriction also has no stage slot, so the last stage loaded
                        ' determines it.
                        theSoilSprings.ActiveSpringsA(i).InterfaceFriction = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).InterfaceFriction
                        theSoilSprings.ActiveSpringsB(i).InterfaceFriction = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).InterfaceFriction

                        theSoilSprings.ActiveSpringsA(i).Kx(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).ShearStiffnessZ
                        theSoilSprings.ActiveSpringsB(i).Kx(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).ShearStiffnessZ

                    Next


                Catch ex As Exception

                    Call MsgBox(ex.ToString, vbOKOnly, ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(904)))
                End Try

            Case Is > 1   'when number of boring layers is > 1

                Layer = 1

                ' The layer cursor only moves down, and may pass several layers per node. Nodes
                ' must therefore run from top to bottom in elevation.
                For i = 0 To theSoilSprings.NodeCount


                    ' The Layer + 1 <= LayersRBOR check keeps Layers(Layer + 1) in range. Once the
                    ' cursor reaches the last layer, no more comparisons are made.
                    If (Layer + 1 <= LayersRBOR) Then
                        If ((theSoilSprings.RES.EL(i) < LayerStratigraphy.Layers(Layer).EL And theSoilSprings.RES.EL(i) > LayerStratigraphy.Layers(Layer + 1).EL) = True) Then
                            Layer = Layer + 0
                        End If
                        ' B springs advance while the node is at or below the next layer's EL, so
                        ' a node exactly on a boundary goes to the lower layer. Example with layer
                        ' ELs 0, -5 and -10: a node at -5 gets layer 2, at -7 layer 2, at -12
                        ' layer 3, and at 2, above the first EL, it stays in layer 1.
                        Do While Layer + 1 <= LayersRBOR AndAlso (theSoilSprings.RES.EL(i) <= LayerStratigraphy.Layers(Layer + 1).EL)
                            Layer = Layer + 1
                        Loop
                    End If

                    'if bottom layer and still below ground surface, fix at last layer segment

                    Layer = Math.Min(Layer, LayersRBOR)



                    ' For B, the undrained flag is written only for soil type 1. Other types leave
                    ' whatever value the flag already had for stage j, whereas the A pass below
                    ' forces them to undrained.
                    If (spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).SoilType = 1) Then
                        theSoilSprings.ActiveSpringsB(i).IsUndrained(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).IsUndrained
                    End If

                    theSoilSprings.ActiveSpringsB(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex
                    theSoilSprings.ActiveSpringsB(i).LayerIndex(j) = Layer
                    theSoilSprings.ActiveSpringsB(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex ' index for soil parameters
                    theSoilSprings.ActiveSpringsB(i).UnitWeightTotal(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightTotal / DistanceUnit
                    theSoilSprings.ActiveSpringsB(i).UnitWeightDry(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightDry / DistanceUnit
                    theSoilSprings.ActiveSpringsB(i).e50(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                    ' These use the same unit conversions as the single-layer branch, now with the
                    ' layer found by the cursor.
                    theSoilSprings.ActiveSpringsB(i).Stiffness(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).kReese / DistanceUnit * SoilSpringarea


                    ' OCR goes into slot 0, so the last stage loaded sets it.
                    theSoilSprings.ActiveSpringsB(i).OCR(0) = LayerStratigraphy.Layers(Layer).OCR
                    theSoilSprings.ActiveSpringsB(i).Ko(j) = LayerStratigraphy.Layers(Layer).Ko
                    theSoilSprings.ActiveSpringsB(i).InterfaceFriction = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).InterfaceFriction
                    theSoilSprings.ActiveSpringsB(i).Kx(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).ShearStiffnessZ

                    ' This branch writes only PressureAv; PressureAu is not set anywhere in the
                    ' multi-layer left path.
                    theSoilSprings.PressureAv(i) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).PoissonRatio

                Next

                ' The cursor restarts at the top layer for the second pass over the nodes.
                Layer = 1

                '------------------------------
                'load parameters for ActiveSpringsA springs
                '------------------------------

                For i = 0 To theSoilSprings.NodeCount


                    ' The range guard works as in the B pass. Because the cursor never moves up,
                    ' the nodes must run from top to bottom.
                    If (Layer + 1 <= LayersRBOR) Then
                        If ((theSoilSprings.RES.EL(i) < LayerStratigraphy.Layers(Layer).EL And theSoilSprings.RES.EL(i) >= LayerStratigraphy.Layers(Layer + 1).EL) = True) Then
                            Layer = Layer + 0
                        End If
                        ' A springs advance only while strictly below the next layer's EL, so a
                        ' boundary node stays in the upper layer. With layer ELs 0, -5 and -10, a
                        ' node at -5 gets layer 1 here but layer 2 for B, so the two springs of
                        ' that node can carry different soils.
                        Do While Layer + 1 <= LayersRBOR AndAlso (theSoilSprings.RES.EL(i) < LayerStratigraphy.Layers(Layer + 1).EL)

                            Layer = Layer + 1


                        Loop

                    End If


                    'if bottom layer and still below ground surface, fix at last layer segment
                    Layer = Math.Min(Layer, LayersRBOR)

                    theSoilSprings.ActiveSpringsA(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex
                    theSoilSprings.ActiveSpringsA(i).LayerIndex(j) = Layer

                    ' Unlike the B pass, the A pass writes the flag every time: any soil type
                    ' other than 1 is forced undrained.
                    If (spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).SoilType <> 1) Then
                        theSoilSprings.ActiveSpringsA(i).IsUndrained(j) = True
                    Else
                        theSoilSprings.ActiveSpringsA(i).IsUndrained(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).IsUndrained
                    End If

                    theSoilSprings.ActiveSpringsA(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex ' index for soil parameters
                    theSoilSprings.ActiveSpringsA(i).UnitWeightTotal(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightTotal / DistanceUnit
                    theSoilSprings.ActiveSpringsA(i).UnitWeightDry(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightDry / DistanceUnit
                    theSoilSprings.ActiveSpringsA(i).e50(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                    theSoilSprings.ActiveSpringsA(i).Stiffness(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).kReese / DistanceUnit * SoilSpringarea

                    ' OCR is written to slot 0, as elsewhere; Ko and the stiffness values go into
                    ' stage slot j.
                    theSoilSprings.ActiveSpringsA(i).OCR(0) = LayerStratigraphy.Layers(Layer).OCR
                    theSoilSprings.ActiveSpringsA(i).Ko(j) = LayerStratigraphy.Layers(Layer).Ko
                    theSoilSprings.ActiveSpringsA(i).InterfaceFriction = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).InterfaceFriction
                    theSoilSprings.ActiveSpringsA(i).Kx(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).ShearStiffnessZ

                Next

        End Select


    End Sub

    ''' <summary>
    ''' Mirrors the left loader for the right-side passive springs, with the same single-layer
    ''' branch and two-pass multi-layer branch. At an exact boundary, B takes the lower layer and A
    ''' the upper layer. It writes both PressureAu and PressureAv whenever the boring has at least
    ''' one layer. Because the callers run it after the left side, those per-node values come from
    ''' here.
    ''' </summary>
    Public Sub Setup_RightSoilSpringsStandardOneStage(ByRef LayerStratigraphy As BoringHelpers.Boring, ByRef theSoilSprings As WallAnalysis.WallSolver, ByRef spProp As List(Of EarthPressure.SoilLayer2),
                                                      ByRef j As Integer, ByRef VerticalBeachWallProps As SummaryTableBuilder.DesignSection)


        Dim LayersRBOR As Integer = LayerStratigraphy.Nlayers()
        Dim DistanceUnit As Double = BinaryResources.GetDouble(86)
        Dim SoilSpringarea As Double = BinaryResources.GetDouble(305)

        ' The same unit conversion as on the left: DistanceUnit divides the unit weights and
        ' kReese.
        DistanceUnit = BinaryResources.GetDouble(9) / VerticalBeachWallProps.ProjectInfo.LengthUnitConversionFactor
        ' This factor multiplies each passive stiffness after the division.
        SoilSpringarea = VerticalBeachWallProps.ProjectInfo.LengthUnitConversionFactorSquared ^ BinaryResources.GetDouble(11)
        Dim Layer As Integer = 1


        Select Case LayersRBOR
            Case 1

                ' An error in the single-layer branch is shown in a message box and stops the node
                ' loop, so remaining nodes keep their earlier values.
                Try

                    For i = 0 To theSoilSprings.NodeCount

                        theSoilSprings.PassiveSpringsA(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex
                        theSoilSprings.PassiveSpringsB(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex
                        theSoilSprings.PassiveSpringsA(i).LayerIndex(j) = 1
                        theSoilSprings.PassiveSpringsB(i).LayerIndex(j) = 1

                        ' Any soil type other than 1 is forced undrained for both passive springs.
                        If (spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).SoilType <> 1) Then
                            theSoilSprings.PassiveSpringsA(i).IsUndrained(j) = True
                            theSoilSprings.PassiveSpringsB(i).IsUndrained(j) = True
                        Else
                            theSoilSprings.PassiveSpringsA(i).IsUndrained(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).IsUndrained
                            theSoilSprings.PassiveSpringsB(i).IsUndrained(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).IsUndrained
                        End If


                        theSoilSprings.PassiveSpringsA(i).UnitWeightTotal(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightTotal / DistanceUnit
                        theSoilSprings.PassiveSpringsA(i).UnitWeightDry(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightDry / DistanceUnit
                        theSoilSprings.PassiveSpringsA(i).e50(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).e50 / BinaryResources.GetDouble(88) 'strain
                        theSoilSprings.PassiveSpringsA(i).Stiffness(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).kReese / DistanceUnit * SoilSpringarea
                        ' OCR is stored in slot 0 regardless of the stage.
                        theSoilSprings.PassiveSpringsA(i).OCR(0) = LayerStratigraphy.Layers(Layer).OCR
                        theSoilSprings.PassiveSpringsA(i).Ko(j) = LayerStratigraphy.Layers(Layer).Ko

                        ' B copies A's converted values so both passive springs of a node match.
                        theSoilSprings.PassiveSpringsB(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex ' index for soil parameters
                        theSoilSprings.PassiveSpringsB(i).UnitWeightTotal(j) = theSoilSprings.PassiveSpringsA(i).UnitWeightTotal(j)
                        theSoilSprings.PassiveSpringsB(i).UnitWeightDry(j) = theSoilSprings.PassiveSpringsA(i).UnitWeightDry(j)
                        theSoilSprings.PassiveSpringsB(i).e50(j) = theSoilSprings.PassiveSpringsA(i).e50(j)
                        theSoilSprings.PassiveSpringsB(i).Stiffness(j) = theSoilSprings.PassiveSpringsA(i).Stiffness(j)


                        theSoilSprings.PassiveSpringsB(i).OCR(0) = LayerStratigraphy.Layers(Layer).OCR
                        theSoilSprings.PassiveSpringsB(i).Ko(j) = theSoilSprings.PassiveSpringsA(i).Ko(j)

                        theSoilSprings.PassiveSpringsA(i).Kx(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).ShearStiffnessZ
                        theSoilSprings.PassiveSpringsB(i).Kx(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).ShearStiffnessZ


                        theSoilSprings.PassiveSpringsA(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex ' index for soil parameters
                        ' These per-node writes come after the left loader's, so they determine
                        ' the final PressureAu and PressureAv.
                        theSoilSprings.PressureAu(i) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).PoissonRatio
                        theSoilSprings.PressureAv(i) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).PoissonRatio
                        theSoilSprings.PassiveSpringsA(i).InterfaceFriction = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).InterfaceFriction
                        theSoilSprings.PassiveSpringsB(i).InterfaceFriction = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).InterfaceFriction
                    Next


                Catch ex As Exception

                    Call MsgBox(ex.ToString, vbOKOnly, ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(904)))
                End Try

            Case Is > 1   'when number of boring layers is > 1

                Layer = 1
                ' Same cursor rule as the left side: nodes run top to bottom and the cursor only
                ' drops.
                For i = 0 To theSoilSprings.NodeCount

                    ' The range guard keeps Layers(Layer + 1) valid. The cursor only moves down as
                    ' the nodes proceed.
                    If (Layer + 1 <= LayersRBOR) Then
                        If ((theSoilSprings.RES.EL(i) < LayerStratigraphy.Layers(Layer).EL And theSoilSprings.RES.EL(i) > LayerStratigraphy.Layers(Layer + 1).EL) = True) Then
                            Layer = Layer + 0
                        End If
                        ' At or below the next EL, the cursor advances, so a boundary node is
                        ' given the lower layer for B.
                        Do While Layer + 1 <= LayersRBOR AndAlso (theSoilSprings.RES.EL(i) <= LayerStratigraphy.Layers(Layer + 1).EL)
                            Layer = Layer + 1
                        Loop
                    End If

                    'if bottom layer and still below ground surface, fix at last layer segment

                    Layer = Math.Min(Layer, LayersRBOR)


                    ' For B, the undrained flag is set only for soil type 1; other types keep the
                    ' flag's previous value.
                    If (spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).SoilType = 1) Then
                        theSoilSprings.PassiveSpringsB(i).IsUndrained(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).IsUndrained
                    End If


                    theSoilSprings.PassiveSpringsB(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex
                    theSoilSprings.PassiveSpringsB(i).LayerIndex(j) = Layer
                    theSoilSprings.PassiveSpringsB(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex ' index for soil parameters

                    theSoilSprings.PassiveSpringsB(i).UnitWeightTotal(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightTotal / DistanceUnit
                    theSoilSprings.PassiveSpringsB(i).UnitWeightDry(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightDry / DistanceUnit
                    theSoilSprings.PassiveSpringsB(i).e50(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                    theSoilSprings.PassiveSpringsB(i).Stiffness(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).kReese / DistanceUnit * SoilSpringarea
                    theSoilSprings.PassiveSpringsB(i).OCR(0) = LayerStratigraphy.Layers(Layer).OCR

                    theSoilSprings.PassiveSpringsB(i).Ko(j) = LayerStratigraphy.Layers(Layer).Ko
                    theSoilSprings.PassiveSpringsB(i).InterfaceFriction = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).InterfaceFriction
                    theSoilSprings.PassiveSpringsB(i).Kx(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).ShearStiffnessZ
                    ' In the multi-layer right path, PressureAv is set in this pass and PressureAu
                    ' in the A pass below.
                    theSoilSprings.PressureAv(i) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).PoissonRatio
                Next

                ' The cursor restarts at the top layer for the A pass.
                Layer = 1

                '------------------------------
                'load parameters for PassiveSpringsA springs
                '------------------------------

                For i = 0 To theSoilSprings.NodeCount


                    If (Layer + 1 <= LayersRBOR) Then
                        If ((theSoilSprings.RES.EL(i) < LayerStratigraphy.Layers(Layer).EL And theSoilSprings.RES.EL(i) >= LayerStratigraphy.Layers(Layer + 1).EL) = True) Then
                            Layer = Layer + 0
                        End If
                        ' Strictly below the next EL is required to advance, so a boundary node
                        ' stays in the upper layer for A.
                        Do While Layer + 1 <= LayersRBOR AndAlso (theSoilSprings.RES.EL(i) < LayerStratigraphy.Layers(Layer + 1).EL)

                            Layer = Layer + 1

                        Loop

                    End If


                    'if bottom layer and still below ground surface, fix at last layer segment
                    Layer = Math.Min(Layer, LayersRBOR)

                    theSoilSprings.PassiveSpringsA(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex
                    theSoilSprings.PassiveSpringsA(i).LayerIndex(j) = Layer

                    ' Any soil type other than 1 is forced undrained for A.
                    If (spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).SoilType <> 1) Then
                        theSoilSprings.PassiveSpringsA(i).IsUndrained(j) = True
                    Else
                        theSoilSprings.PassiveSpringsA(i).IsUndrained(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).IsUndrained
                    End If

                    theSoilSprings.PassiveSpringsA(i).SoilIndex(j) = LayerStratigraphy.Layers(Layer).SoilTypeIndex ' index for soil parameters
                    theSoilSprings.PassiveSpringsA(i).UnitWeightTotal(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightTotal / DistanceUnit
                    theSoilSprings.PassiveSpringsA(i).UnitWeightDry(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).UnitWeightDry / DistanceUnit
                    theSoilSprings.PassiveSpringsA(i).e50(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                    theSoilSprings.PassiveSpringsA(i).Stiffness(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).kReese / DistanceUnit * SoilSpringarea

                    theSoilSprings.PassiveSpringsA(i).OCR(0) = LayerStratigraphy.Layers(Layer).OCR
                    theSoilSprings.PassiveSpringsA(i).Ko(j) = LayerStratigraphy.Layers(Layer).Ko
                    theSoilSprings.PassiveSpringsA(i).InterfaceFriction = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).InterfaceFriction
                    theSoilSprings.PassiveSpringsA(i).Kx(j) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).ShearStiffnessZ
                    ' PressureAu is written per node, so the last node pass and the last stage
                    ' determine its value.
                    theSoilSprings.PressureAu(i) = spProp(LayerStratigraphy.Layers(Layer).SoilTypeIndex).PoissonRatio
                Next

        End Select

    End Sub

    Public Sub AdjustSoilSpringStrengthsForUnsaturatedBehavior(ByRef Stage As Integer, ByRef SupportGeometry As SummaryTableBuilder.DesignSection,
                                                               ByRef PL As List(Of StageListHelpers.StageSettings), ByRef theSoilSprings As WallAnalysis.WallSolver,
                                                               ByRef SoilSpringProps As List(Of EarthPressure.SoilLayer2), ByRef TotalWallExcavationLength As Double,
                                                               ByRef ProjInfo As CountryLookup.ProjectModel)

    End Sub

End Module
