''' <summary>
''' Builds, draws and hit-tests the clickable outlines of the items shown on a foundation
''' cross-section: support shafts, pile caps and their piles, surcharges, line loads, load groups
''' and their trapezoidal segments, borings, groundwater, surface lines and slope-search aids.
''' UpdateDetectionPaths turns each item's model coordinates into pixel outlines, using the graph's
''' scale and the pixel origin it is given, and stores them in PathShape objects. DrawSelectedPaths
''' strokes those whose IsEnabled flag is set. The Detect functions test a mouse pixel against the
''' stored paths, give IsEnabled to the hit item, and raise a ByRef flag when any flag changed.
''' Outlines must be regenerated whenever scale, offsets or the model change, before detecting or
''' drawing, because both read the stored Path rather than recomputing it.
''' </summary>
Module PathDetection

    ''' <summary>
    ''' Strokes the stored outline of every selected item of the design section for one stage,
    ''' covering the same categories UpdateDetectionPaths fills. It only reads the PathShape
    ''' objects, so it shows whatever the last regeneration and the last Detect calls left in Path
    ''' and IsEnabled. Nothing is returned.
    ''' </summary>
    Function DrawSelectedPaths(ByRef gr As Graphics, ByRef Ku As SummaryTableBuilder.DesignSection, ByRef L As Integer, ByRef StageNumber As Integer, ByRef PathColor As Color)
        Dim i As Integer
        ' One pen serves every DrawPath call below; categories drawn through PathShape.Draw build
        ' their own pen from the same colour, so both kinds of outline look the same.
        Dim pn As New Pen(PathColor)
        ' This is the same BinaryResources width PathShape.Draw applies, so shapes stroked here
        ' and shapes stroked through Draw match.
        pn.Width = BinaryResources.GetFloat(2)
        ' Each category sits in its own Try with an empty Catch. An exception, such as a Nothing
        ' collection, a Nothing shape or a stage index out of range, ends only that category's
        ' loop: items after the failing one in the same category are skipped, while later
        ' categories are still drawn.
        Try
            ' LeftSurface is an array, so its last index comes from GetUpperBound on the dimension
            ' the BinaryResources call names, and the loop runs inclusively from the
            ' BinaryResources start index to that bound.
            Dim max As Integer = Ku.Stages(StageNumber).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            For i = BinaryResources.GetInt(1) To max
                ' Only shapes whose IsEnabled flag is set are outlined. The Detect functions
                ' further down are the code here that changes the flag, so drawing right after a
                ' hit test shows the item just found.
                If Ku.Stages(StageNumber).LeftSurface(i).Anchor.IsEnabled Then
                    gr.DrawPath(pn, Ku.Stages(StageNumber).LeftSurface(i).Anchor.Path)
                End If
            Next
        Catch ex As Exception

        End Try
        Try
            ' Surface lines are drawn only in custom line mode, which is the same condition under
            ' which UpdateDetectionPaths builds their Boundary shapes.
            If Ku.UseCustomLineMode Then
                ' List loops here run from the BinaryResources start index to Count minus the
                ' BinaryResources step. The Detect functions use the same bounds, so an index they
                ' return addresses the same item drawn here.
                For i = BinaryResources.GetInt(1) To Ku.SurfaceLines.Count - BinaryResources.GetInt(0)
                    If Ku.SurfaceLines(i).Boundary.IsEnabled Then
                        Ku.SurfaceLines(i).Boundary.Draw(gr, PathColor)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Try
            ' AlternateSurfaceLines may be Nothing. That is tested directly rather than being left
            ' to the Catch, so a missing list is not treated as a failure.
            If Ku.AlternateSurfaceLines IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To Ku.AlternateSurfaceLines.Count - BinaryResources.GetInt(0)
                    If Ku.AlternateSurfaceLines(i).Boundary.IsEnabled Then
                        Ku.AlternateSurfaceLines(i).Boundary.Draw(gr, PathColor)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Try
            ' Surface lines owned by the selected stage are drawn with no mode check, unlike the
            ' section-level lines above.
            For i = BinaryResources.GetInt(1) To Ku.Stages(StageNumber).SurfaceLineList.Count - BinaryResources.GetInt(0)
                If Ku.Stages(StageNumber).SurfaceLineList(i).Boundary.IsEnabled Then
                    Ku.Stages(StageNumber).SurfaceLineList(i).Boundary.Draw(gr, PathColor)
                End If
            Next
        Catch ex As Exception

        End Try

        ' With DeepFNDanalysisMode equal to 0, standalone supports are outlined in three passes:
        ' each support's shaft outline, then each support's load-group leader, then the
        ' trapezoidal load segments held by the single support at the BinaryResources index.
        If Ku.DeepFNDanalysisMode = 0 Then
            Try
                For i = BinaryResources.GetInt(1) To Ku.Anchors3.Count - BinaryResources.GetInt(0)
                    If Ku.Anchors3(i).MyPile.Details.IsEnabled Then
                        gr.DrawPath(pn, Ku.Anchors3(i).MyPile.Details.Path)
                    End If
                Next
            Catch ex As Exception

            End Try
            Try
                For i = BinaryResources.GetInt(1) To Ku.Anchors3.Count - BinaryResources.GetInt(0)
                    If Ku.Anchors3(i).MyLoads.Foundation.IsEnabled Then
                        gr.DrawPath(pn, Ku.Anchors3(i).MyLoads.Foundation.Path)
                    End If
                Next
            Catch ex As Exception

            End Try
            Try
                ' Trapezoidal segments are read only from the support at the BinaryResources
                ' index. Each segment keeps its own FoundationModel, which UpdateDetectionPaths
                ' fills through GenerateFromLoadGroupTrap.
                For i = BinaryResources.GetInt(1) To Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.Segments.Count - BinaryResources.GetInt(0)
                    If Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.StageSegments(i).FoundationModel.IsEnabled Then
                        gr.DrawPath(pn, Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.StageSegments(i).FoundationModel.Path)
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

        ' This block is gated by comparing the mode with a BinaryResources value rather than a
        ' literal. In it, each footing's side-view outline is drawn, followed by the shaft outline
        ' of every pile belonging to that footing.
        If Ku.DeepFNDanalysisMode = BinaryResources.GetInt(0) Then
            Try
                ' Footings and their piles share one Try, so an exception on any footing or pile
                ' ends drawing for all footings that follow it.
                For Each fl As FootingModule.Footing In Ku.Footings
                    If fl.DetectionSideView.IsEnabled Then
                        gr.DrawPath(pn, fl.DetectionSideView.Path)
                    End If

                    For Each pl As FootingModule.FootingPile In fl.Piles
                        If pl.Element.MyPile.Details.IsEnabled Then
                            gr.DrawPath(pn, pl.Element.MyPile.Details.Path)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try
        End If

        Try
            ' Surcharge outlines live in each surcharge's ExtraParameters shape, which
            ' GenerateFromSurcharge fills.
            For i = BinaryResources.GetInt(1) To Ku.Surcharges.Count - BinaryResources.GetInt(0)
                If Ku.Surcharges(i).ExtraParameters.IsEnabled Then
                    gr.DrawPath(pn, Ku.Surcharges(i).ExtraParameters.Path)
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            ' Line-load leaders live in each LineLoad's Model shape, which GenerateFromLineLoad
            ' fills with an arrow and label box.
            For i = BinaryResources.GetInt(1) To Ku.LineLoads.Count - BinaryResources.GetInt(0)
                If Ku.LineLoads(i).Model.IsEnabled Then
                    gr.DrawPath(pn, Ku.LineLoads(i).Model.Path)
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            ' The boring outline is read from CountryLookup.Project3D at the section's
            ' BoringIndex, inside its own Try so that a bad index only skips the boring.
            If CountryLookup.Project3D.Borings(Ku.BoringIndex).Figure.IsEnabled Then
                gr.DrawPath(pn, CountryLookup.Project3D.Borings(Ku.BoringIndex).Figure.Path)
            End If
        Catch ex As Exception

        End Try

        Try
            ' Water follows the stage's UseWaterLine switch. Without a water line, the Upper and
            ' Lower table outlines are drawn; with one, the stage's custom water-surface boundary
            ' is drawn. UpdateDetectionPaths and DetectWaterPixel branch on the same flag.
            If Not Ku.Stages(StageNumber).WaterData.UseWaterLine Then
                If Ku.Water.Upper.IsEnabled Then
                    Ku.Water.Upper.Draw(gr, PathColor)
                End If
                If Ku.Water.Lower.IsEnabled Then
                    Ku.Water.Lower.Draw(gr, PathColor)
                End If
            ElseIf Ku.Stages(StageNumber).WaterData.CustomSurface.Boundary.IsEnabled Then
                Ku.Stages(StageNumber).WaterData.CustomSurface.Boundary.Draw(gr, PathColor)
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Recomputes every detection outline of the design section for one stage. SectionNumber is the
    ''' horizontal pixel origin, PY the vertical one, SC supplies Xmin, Ymax and the scales, and
    ''' CurDrag and d0001 turn load magnitudes into pixel lengths. Most categories follow one
    ''' pattern: generate into the existing PathShape, and if that throws, store a fresh PathShape
    ''' built from D and generate once more. This recovers from a Nothing or broken shape at the
    ''' cost of one retry. Other categories create a missing shape before generating. Order matters
    ''' only in that later passes over the same shapes overwrite earlier ones.
    ''' </summary>
    Sub UpdateDetectionPaths(ByRef Ku As SummaryTableBuilder.DesignSection, ByRef D As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef SectionNumber As Integer, ByRef PY As Integer, ByRef StageNumber As Integer, ByRef gr As Graphics, ByRef CurDrag As Double, ByRef AuxValue1 As Double, ByRef AuxValue2 As Double, ByRef fontR As Font, ByRef fontmtxt As Font, ByRef d0001 As Double, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByRef NewPro As CountryLookup.ProjectModel)

        Dim i As Integer
        Dim x, y As Double

        Try
            ' Each left-surface point of the stage gets a diamond marker outline at its model
            ' coordinates. The soil layer at the BinaryResources index goes in the SeriesStyle
            ' slot of GenerateFromPoint, which sets marker size and caption flags.
            For i = BinaryResources.GetInt(1) To Ku.Stages(StageNumber).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                x = Ku.Stages(StageNumber).LeftSurface(i).X
                y = Ku.Stages(StageNumber).LeftSurface(i).Y
                ' The inner Try gives each point one retry. If generating into the existing Anchor
                ' throws, for instance because it is Nothing, a fresh PathShape is stored and
                ' generation runs again. A second failure escapes to the outer Try and ends the
                ' loop for the remaining points.
                Try
                    ' GenerateFromPoint reads x and y as model coordinates and SectionNumber and
                    ' PY as the pixel origin. The Anchor is also passed as DPath, so the label
                    ' point and reference coordinates land on the same object whose Path is
                    ' rebuilt.
                    Ku.Stages(StageNumber).LeftSurface(i).Anchor.GenerateFromPoint(gr, Ku.SoilLayers(BinaryResources.GetInt(1)), SC, x, y, SectionNumber, PY, Ku.Stages(StageNumber).LeftSurface(i).Anchor)
                Catch ex As Exception

                    ' D becomes the replacement shape's DS_Index, and the other three constructor
                    ' arguments are BinaryResources constants. Any type, item index or stage
                    ' number the old shape carried is therefore not kept.
                    Ku.Stages(StageNumber).LeftSurface(i).Anchor = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                    Ku.Stages(StageNumber).LeftSurface(i).Anchor.GenerateFromPoint(gr, Ku.SoilLayers(BinaryResources.GetInt(1)), SC, x, y, SectionNumber, PY, Ku.Stages(StageNumber).LeftSurface(i).Anchor)

                End Try

            Next
        Catch ex As Exception

        End Try

        Try
            ' Shaft outlines for standalone supports. GenerateFromSupport chooses helical,
            ' non-helical or stone-column geometry from MyPile.GeneralType and writes into
            ' MyPile.Details.
            For i = BinaryResources.GetInt(1) To Ku.Anchors3.Count - BinaryResources.GetInt(0)

                Try
                    Ku.Anchors3(i).MyPile.Details.GenerateFromSupport(Ku.Anchors3(i).MyPile, StageNumber, SC, tr, Ku.Anchors3(i).MyPile.Details, SectionNumber, PY, CurDrag, Ku)

                Catch ex As Exception

                    ' The retry shape is again built from D with BinaryResources constants, then
                    ' generation repeats once with the same arguments.
                    Ku.Anchors3(i).MyPile.Details = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                    Ku.Anchors3(i).MyPile.Details.GenerateFromSupport(Ku.Anchors3(i).MyPile, StageNumber, SC, tr, Ku.Anchors3(i).MyPile.Details, SectionNumber, PY, CurDrag, Ku)

                End Try

            Next
        Catch ex As Exception

        End Try

        ' For footings the Try sits inside the For Each, so a failing footing is skipped and the
        ' next one is still processed. There is no retry here: the failing footing keeps whatever
        ' DetectionSideView it had.
        For Each Fl As FootingModule.Footing In Ku.Footings
            Try
                ' A missing side-view shape is created first, because
                ' GenerateDetectionPathSideView writes into DetectionSideView rather than
                ' replacing it.
                If Fl.DetectionSideView Is Nothing Then
                    Fl.DetectionSideView = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                End If
                ' The footing builds its own side-view outline from D, the section's ViewY, the
                ' graph settings, the stage and the pixel origin, with CurDrag for any load
                ' scaling.
                Fl.GenerateDetectionPathSideView(D, Ku.ViewY, SC, StageNumber, SectionNumber, PY, tr, Ku, CurDrag)
            Catch ex As Exception

            End Try
        Next

        Try

            ' In custom line mode, each section-level surface line gets a Boundary only if it
            ' lacks one, with the line's own index i as itemIndex.
            ' SurfaceLine.GenerateDetectionPaths then fills that Boundary using the section's tie
            ' at the BinaryResources index. The same lines are processed again further down
            ' through GenerateFromSurfaceLine, which passes the first soil layer instead of the
            ' tie, so that later pass decides the final outline.
            If Ku.UseCustomLineMode Then
                For i = BinaryResources.GetInt(1) To Ku.SurfaceLines.Count - BinaryResources.GetInt(0)

                    If Ku.SurfaceLines(i).Boundary Is Nothing Then
                        Ku.SurfaceLines(i).Boundary = New PathShape(D, BinaryResources.GetInt(1), i, BinaryResources.GetInt(1))
                    End If

                    Ku.SurfaceLines(i).GenerateDetectionPaths(SectionNumber, PY, SC, Ku.SurfaceLines(i).Boundary, Ku.Ties(BinaryResources.GetInt(1)), D, gr)
                Next

            End If

        Catch ex As Exception

        End Try
        Try
            ' Alternate surface lines get the same treatment as the section lines, but without the
            ' mode check and without a second pass.
            If Ku.AlternateSurfaceLines IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To Ku.AlternateSurfaceLines.Count - BinaryResources.GetInt(0)

                    If Ku.AlternateSurfaceLines(i).Boundary Is Nothing Then
                        Ku.AlternateSurfaceLines(i).Boundary = New PathShape(D, BinaryResources.GetInt(1), i, BinaryResources.GetInt(1))
                    End If

                    Ku.AlternateSurfaceLines(i).GenerateDetectionPaths(SectionNumber, PY, SC, Ku.AlternateSurfaceLines(i).Boundary, Ku.Ties(BinaryResources.GetInt(1)), D, gr)
                Next

            End If

        Catch ex As Exception

        End Try
        Try
            ' Surcharge outlines. The arguments shift position against GenerateFromSurcharge's own
            ' parameter names: StageNumber goes in as its SectionNumber, which selects the stage
            ' record, and this method's SectionNumber goes in as its PX horizontal pixel origin.
            ' The first wall supplies the ground profile.
            For i = BinaryResources.GetInt(1) To Ku.Surcharges.Count - BinaryResources.GetInt(0)
                Try
                    Ku.Surcharges(i).ExtraParameters.GenerateFromSurcharge(Ku.Surcharges(i), Ku.Walls(BinaryResources.GetInt(1)), StageNumber, SC, tr, CurDrag, SectionNumber, PY, Ku.Surcharges(i).ExtraParameters)
                Catch ex As Exception

                    ' On failure the surcharge gets a fresh shape and one more attempt. A second
                    ' exception leaves the loop through the outer Try, so later surcharges keep
                    ' their previous outlines.
                    Ku.Surcharges(i).ExtraParameters = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                    Ku.Surcharges(i).ExtraParameters.GenerateFromSurcharge(Ku.Surcharges(i), Ku.Walls(BinaryResources.GetInt(1)), StageNumber, SC, tr, CurDrag, SectionNumber, PY, Ku.Surcharges(i).ExtraParameters)
                End Try
            Next

        Catch ex As Exception

        End Try
        Try

            For i = BinaryResources.GetInt(1) To Ku.LineLoads.Count - BinaryResources.GetInt(0)
                Try
                    ' Line loads use d0001, not CurDrag, as the pixel length per load unit.
                    ' StageNumber again fills the stage-selecting SectionNumber slot and
                    ' SectionNumber the horizontal pixel origin.
                    Ku.LineLoads(i).Model.GenerateFromLineLoad(gr, Ku.LineLoads(i), StageNumber, SC, tr, d0001, SectionNumber, PY, Ku.LineLoads(i).Model)
                Catch ex As Exception

                    Ku.LineLoads(i).Model = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                    Ku.LineLoads(i).Model.GenerateFromLineLoad(gr, Ku.LineLoads(i), StageNumber, SC, tr, d0001, SectionNumber, PY, Ku.LineLoads(i).Model)
                End Try

            Next

        Catch ex As Exception

        End Try

        Try
            For i = BinaryResources.GetInt(1) To Ku.Anchors3.Count - BinaryResources.GetInt(0)

                Try
                    ' Each support's load-group leader is built from its own MyLoads. The pile
                    ' passed as Wal, whose angle rotates the leader, is the support at the
                    ' BinaryResources index for every group.
                    Ku.Anchors3(i).MyLoads.Foundation.GenerateFromLoadGroup(gr, Ku.Anchors3(i).MyLoads, StageNumber, SC, tr, d0001, SectionNumber, PY, Ku.Anchors3(i).MyLoads.Foundation, Ku.Anchors3(BinaryResources.GetInt(1)).MyPile)

                Catch ex As Exception

                    Ku.Anchors3(i).MyLoads.Foundation = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))

                    Ku.Anchors3(i).MyLoads.Foundation.GenerateFromLoadGroup(gr, Ku.Anchors3(i).MyLoads, StageNumber, SC, tr, d0001, SectionNumber, PY, Ku.Anchors3(i).MyLoads.Foundation, Ku.Anchors3(BinaryResources.GetInt(1)).MyPile)

                End Try
            Next

        Catch ex As Exception

        End Try
        ' Trapezoidal segments of the support at the BinaryResources index. The two nested Try
        ' blocks mean that a segment whose retry also fails is skipped, and the loop carries on
        ' with the next segment.
        For Q = BinaryResources.GetInt(1) To Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.StageSegments.Count - BinaryResources.GetInt(0)
            Try
                Try
                    ' The segment index Q is passed along so that GenerateFromLoadGroupTrap can
                    ' pick this segment out of myLoadsTrap, while all segments of that loader
                    ' together set the common load scale.
                    Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.StageSegments(Q).FoundationModel.GenerateFromLoadGroupTrap(gr, Q, Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap, StageNumber, SC, tr, d0001, SectionNumber, PY, Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.StageSegments(Q).FoundationModel, Ku.Anchors3(BinaryResources.GetInt(1)).MyPile)

                Catch ex As Exception
                    Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.StageSegments(Q).FoundationModel = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))

                    Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.StageSegments(Q).FoundationModel.GenerateFromLoadGroupTrap(gr, Q, Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap, StageNumber, SC, tr, d0001, SectionNumber, PY, Ku.Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.StageSegments(Q).FoundationModel, Ku.Anchors3(BinaryResources.GetInt(1)).MyPile)

                End Try
            Catch ex As Exception

            End Try
        Next
        Try
            ' Groundwater uses the same UseWaterLine switch as drawing and detection. Without a
            ' water line, only the Upper table outline is regenerated in this method; otherwise
            ' the stage's custom surface boundary is regenerated.
            If Not Ku.Stages(StageNumber).WaterData.UseWaterLine Then

                Try
                    ' The Nothing test reads Ku.Water.Upper, but the fresh shape is stored in the
                    ' GroundWater.Upper of the wall at the BinaryResources index, and generation
                    ' then writes into Ku.Water.Upper.
                    If Ku.Water.Upper Is Nothing Then
                        Ku.Walls(BinaryResources.GetInt(1)).GroundWater.Upper = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                    End If

                    ' FromSurface is passed as a BinaryResources Boolean, and both end x values
                    ' are the x of the first left-surface point of the first stage. When
                    ' FromSurface holds, the band is bounded by these values rather than by the
                    ' full graph width.
                    Ku.Water.Upper.GenerateFromGroundWaterTable(gr, Ku.Stages(StageNumber).WaterData, Ku.Stages(StageNumber), StageNumber, SC, tr, CBool(BinaryResources.GetInt(1)), Ku.Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X, Ku.Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X, SectionNumber, PY, Ku.Water.Upper, Ku)

                Catch ex As Exception
                    Ku.Walls(BinaryResources.GetInt(1)).GroundWater.Upper = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))

                    Ku.Water.Upper.GenerateFromGroundWaterTable(gr, Ku.Stages(StageNumber).WaterData, Ku.Stages(StageNumber), StageNumber, SC, tr, CBool(BinaryResources.GetInt(1)), Ku.Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X, Ku.Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X, SectionNumber, PY, Ku.Water.Upper, Ku)

                End Try
            Else
                If Ku.Stages(StageNumber).WaterData.CustomSurface.Boundary Is Nothing Then
                    ' A custom water surface that lacks a boundary gets one tagged with the
                    ' current StageNumber as its StageNo.
                    Ku.Stages(StageNumber).WaterData.CustomSurface.Boundary = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), StageNumber)
                End If
                ' D is passed in the DsI slot, which GenerateFromGroundWaterSurface uses to index
                ' CountryLookup.Project3D.DesignSections for the bearing layer it hands on.
                Ku.Stages(StageNumber).WaterData.CustomSurface.Boundary.GenerateFromGroundWaterSurface(gr, Ku.Stages(StageNumber).WaterData, StageNumber, SC, tr, SectionNumber, PY, Ku.Stages(StageNumber).WaterData.CustomSurface.Boundary, D)

            End If
        Catch ex As Exception

        End Try
        ' A second pass over the section-level surface lines in custom line mode. It goes through
        ' PathShape.GenerateFromSurfaceLine with the soil layer at the BinaryResources index as
        ' the point style, and it overwrites what the earlier tie-based pass produced.
        If Ku.UseCustomLineMode Then
            Try
                For i = BinaryResources.GetInt(1) To Ku.SurfaceLines.Count - BinaryResources.GetInt(0)

                    If Ku.SurfaceLines(i).Boundary Is Nothing Then
                        Ku.SurfaceLines(i).Boundary = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                    End If
                    Ku.SurfaceLines(i).Boundary.GenerateFromSurfaceLine(gr, Ku.SurfaceLines(i), StageNumber, SC, tr, SectionNumber, PY, Ku.SurfaceLines(i).Boundary, D, Ku.SoilLayers(BinaryResources.GetInt(1)))
                Next

            Catch ex As Exception

            End Try
        End If
        Try
            ' Stage-owned surface lines are regenerated on every call regardless of mode, with a
            ' missing Boundary created first.
            For i = BinaryResources.GetInt(1) To Ku.Stages(StageNumber).SurfaceLineList.Count - BinaryResources.GetInt(0)
                If Ku.Stages(StageNumber).SurfaceLineList(i).Boundary Is Nothing Then
                    Ku.Stages(StageNumber).SurfaceLineList(i).Boundary = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                End If
                Ku.Stages(StageNumber).SurfaceLineList(i).Boundary.GenerateFromSurfaceLine(gr, Ku.Stages(StageNumber).SurfaceLineList(i), StageNumber, SC, tr, SectionNumber, PY, Ku.Stages(StageNumber).SurfaceLineList(i).Boundary, D, Ku.SoilLayers(BinaryResources.GetInt(1)))
            Next

        Catch ex As Exception

        End Try
        ' Tick and NewPX are locals so that the ByRef parameters of GenerateFromBoringSection
        ' cannot alter the caller's SectionNumber or leak a changed Tick back out.
        Dim Tick As Boolean = CBool(BinaryResources.GetInt(1))
        Dim NewPX As Integer = SectionNumber
        Try
            ' The boring figure is rebuilt unless both UnitConversions.ShowMeshNodes and custom
            ' line mode hold. ShowMeshNodes is also what selects the side layer-table layout
            ' inside GenerateFromBoringSection.
            If Not (UnitConversions.ShowMeshNodes And Ku.UseCustomLineMode) Then
                NewPro.Borings(Ku.BoringIndex).Figure.GenerateFromBoringSection(gr, NewPro.Borings(Ku.BoringIndex), SC, StageNumber, Ku, NewPX, PY, NewPro.Borings(Ku.BoringIndex).Figure, fontR, fontmtxt, UnitConversions.ShowMeshNodes, Tick, NewPro.Sleeves)
            End If

        Catch ex As Exception
            ' The retry runs inside the Catch block with no Try of its own, so if the second
            ' attempt throws, the exception leaves UpdateDetectionPaths for the caller to handle.
            If Not (UnitConversions.ShowMeshNodes And Ku.UseCustomLineMode) Then
                NewPro.Borings(Ku.BoringIndex).Figure = New PathShape(D, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                NewPro.Borings(Ku.BoringIndex).Figure.GenerateFromBoringSection(gr, NewPro.Borings(Ku.BoringIndex), SC, StageNumber, Ku, NewPX, PY, NewPro.Borings(Ku.BoringIndex).Figure, fontR, fontmtxt, UnitConversions.ShowMeshNodes, Tick, NewPro.Sleeves)

            End If

        End Try

    End Sub
    ''' <summary>
    ''' Finds which left-surface point marker of a stage contains pixel (PX, PY). Every anchor's
    ''' IsEnabled flag is first reset to the not-hit BinaryResources value, then the markers are
    ''' tested in index order. The first hit gets the value IsDetected reports on a hit, and its
    ''' index is returned; -1 means nothing was hit. Anchor is a PathShape, a class, so flag changes
    ''' reach the caller's shapes even though Stage is passed ByVal.
    ''' </summary>
    Function DetectStagePointLpixel(ByVal Stage As StageListHelpers.StageSettings, ByRef PX As Integer, ByRef PY As Integer, ByRef changed As Boolean) As Integer
        Dim m As Integer = Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        Dim it As Integer

        DetectStagePointLpixel = -1
        ' The previous flags are copied into an array with the same upper bound as LeftSurface, so
        ' they can be compared after the reset.
        Dim wasEnabled(m) As Boolean

        ' This reset loop has no Try, so a Nothing Anchor throws out of the function before any
        ' detection is done.
        For it = BinaryResources.GetInt(1) To m
            wasEnabled(it) = Stage.LeftSurface(it).Anchor.IsEnabled
            Stage.LeftSurface(it).Anchor.IsEnabled = CBool(BinaryResources.GetInt(1))
        Next
        For it = BinaryResources.GetInt(1) To m

            Try
                ' The loop stops at the first hit, so when markers overlap the lower index wins
                ' and the markers after it keep their reset flag.
                If Stage.LeftSurface(it).Anchor.IsDetected(PX, PY) Then
                    DetectStagePointLpixel = it
                    Stage.LeftSurface(it).Anchor.IsEnabled = CBool(BinaryResources.GetInt(0))
                    Exit For

                End If
            Catch ex As Exception

            End Try

        Next
        ' changed is only ever raised, never cleared, so the caller must initialise it. It is
        ' raised when any flag now differs from its earlier value, whether by the reset or by the
        ' hit.
        For it = BinaryResources.GetInt(1) To m
            If wasEnabled(it) <> Stage.LeftSurface(it).Anchor.IsEnabled Then
                changed = CBool(BinaryResources.GetInt(0))
                Exit For

            End If
        Next
    End Function
    ''' <summary>
    ''' Same reset, first-hit and change-report scheme as DetectStagePointLpixel, applied to each
    ''' support's shaft outline, MyPile.Details. Here a single outer Try covers everything: any
    ''' exception, such as a Nothing Details, leaves the function with -1 or the index already
    ''' found, and with flags only partly reset.
    ''' </summary>
    Function DetectHelicalSupportPixel(ByVal Supports As List(Of MOD_PileClass.Pile), ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean) As Integer
        Dim m As Integer
        Dim i As Integer

        DetectHelicalSupportPixel = -1
        Try
            ' m is the last index tested, Count minus the BinaryResources step, and it also sizes
            ' the saved-flag array.
            m = Supports.Count - BinaryResources.GetInt(0)
            Dim wasEnabled(m) As Boolean

            For i = BinaryResources.GetInt(1) To m
                wasEnabled(i) = Supports(i).MyPile.Details.IsEnabled
                Supports(i).MyPile.Details.IsEnabled = CBool(BinaryResources.GetInt(1))
            Next
            For i = BinaryResources.GetInt(1) To m

                Try
                    ' Each test sits in its own Try, so a shape whose Path throws is passed over
                    ' and the search moves on to the next support.
                    If Supports(i).MyPile.Details.IsDetected(PX, PY) Then
                        DetectHelicalSupportPixel = i
                        Supports(i).MyPile.Details.IsEnabled = CBool(BinaryResources.GetInt(0))
                        Exit For
                    End If
                Catch ex As Exception

                End Try

            Next
            For i = BinaryResources.GetInt(1) To m
                If wasEnabled(i) <> Supports(i).MyPile.Details.IsEnabled Then
                    ch = CBool(BinaryResources.GetInt(0))
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Hit-tests the side-view outline of each footing, using the same save, reset, first-hit and
    ''' change-report steps as the other Detect functions. The returned index addresses the list
    ''' order, which matches the For Each order DrawSelectedPaths uses.
    ''' </summary>
    Function DetectPileCapPixel(ByVal fom As List(Of FootingModule.Footing), ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean) As Integer
        Dim m As Integer
        Dim i As Integer

        DetectPileCapPixel = -1
        Try
            m = fom.Count - BinaryResources.GetInt(0)
            Dim wasEnabled(m) As Boolean

            For i = BinaryResources.GetInt(1) To m
                wasEnabled(i) = fom(i).DetectionSideView.IsEnabled
                fom(i).DetectionSideView.IsEnabled = CBool(BinaryResources.GetInt(1))
            Next
            For i = BinaryResources.GetInt(1) To m

                Try
                    If fom(i).DetectionSideView.IsDetected(PX, PY) Then
                        DetectPileCapPixel = i
                        fom(i).DetectionSideView.IsEnabled = CBool(BinaryResources.GetInt(0))
                        Exit For
                    End If
                Catch ex As Exception

                End Try

            Next
            For i = BinaryResources.GetInt(1) To m
                If wasEnabled(i) <> fom(i).DetectionSideView.IsEnabled Then
                    ch = CBool(BinaryResources.GetInt(0))
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Finds the footing whose piles contain the pixel. Footings are tried in order, and each one's
    ''' pile list goes through DetectFootingPilePixel. On the first footing with a hit, its index is
    ''' returned and the pile index is passed out through indexPile. Without a hit the result is -1
    ''' and indexPile stays -1. An empty list returns -1 at once.
    ''' </summary>
    Function DetectPileCapandFootingPilePixel(ByVal fom As List(Of FootingModule.Footing), ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean, ByRef indexPile As Integer) As Integer

        indexPile = -1
        If fom.Count = 0 Then
            DetectPileCapandFootingPilePixel = -1
        Else
            Dim minX As Integer = -1
            ' Each DetectFootingPilePixel call resets only that footing's pile flags, so footings
            ' after the first hit are not visited and their piles keep their earlier flags. The ch
            ' flag is shared across all calls.
            For i = BinaryResources.GetInt(1) To fom.Count - BinaryResources.GetInt(0)
                Dim detectedPile As Integer = -1
                detectedPile = DetectFootingPilePixel(fom(i).Piles, PX, PY, ch)
                ' A pile index counts as a hit when it is at least the BinaryResources start
                ' index, which excludes the -1 that DetectFootingPilePixel returns when nothing is
                ' hit.
                If detectedPile >= BinaryResources.GetInt(1) Then
                    indexPile = detectedPile
                    minX = i
                    Return minX
                End If
            Next

            Return minX

        End If

    End Function
    ''' <summary>
    ''' Hit-tests the shaft outlines of a footing's piles, stored in Element.MyPile.Details, with
    ''' the shared save, reset, first-hit and change-report scheme, inside one outer Try.
    ''' </summary>
    Function DetectFootingPilePixel(ByVal fom As List(Of FootingModule.FootingPile), ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean) As Integer
        Dim lastIndex As Integer
        Dim i As Integer

        DetectFootingPilePixel = -1
        Try

            lastIndex = fom.Count - BinaryResources.GetInt(0)
            Dim wasEnabled(lastIndex) As Boolean

            For i = BinaryResources.GetInt(1) To lastIndex
                wasEnabled(i) = fom(i).Element.MyPile.Details.IsEnabled
                fom(i).Element.MyPile.Details.IsEnabled = CBool(BinaryResources.GetInt(1))
            Next
            For i = BinaryResources.GetInt(1) To lastIndex

                Try
                    If fom(i).Element.MyPile.Details.IsDetected(PX, PY) Then
                        DetectFootingPilePixel = i
                        fom(i).Element.MyPile.Details.IsEnabled = CBool(BinaryResources.GetInt(0))
                        Exit For
                    End If
                Catch ex As Exception

                End Try

            Next
            For i = BinaryResources.GetInt(1) To lastIndex
                If wasEnabled(i) <> fom(i).Element.MyPile.Details.IsEnabled Then
                    ch = CBool(BinaryResources.GetInt(0))
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Same detection scheme over surcharge outlines in ExtraParameters. The list is passed ByRef
    ''' but never replaced, only the flags on its shapes change.
    ''' </summary>
    Function DetectSurchargePixel(ByRef Surcharges As List(Of SurchargeCalculations.Surcharge), ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean) As Integer
        Dim i As Integer
        Dim lastIndex As Integer
        DetectSurchargePixel = -1
        Try

            lastIndex = Surcharges.Count - BinaryResources.GetInt(0)
            Dim wasEnabled(lastIndex) As Boolean

            For i = BinaryResources.GetInt(1) To lastIndex
                wasEnabled(i) = Surcharges(i).ExtraParameters.IsEnabled
                Surcharges(i).ExtraParameters.IsEnabled = CBool(BinaryResources.GetInt(1))
            Next

            For i = BinaryResources.GetInt(1) To lastIndex

                Try
                    If Surcharges(i).ExtraParameters.IsDetected(PX, PY) Then
                        DetectSurchargePixel = i
                        Surcharges(i).ExtraParameters.IsEnabled = CBool(BinaryResources.GetInt(0))
                        Exit For
                    End If

                Catch ex As Exception

                End Try

            Next

            For i = BinaryResources.GetInt(1) To lastIndex
                If wasEnabled(i) <> Surcharges(i).ExtraParameters.IsEnabled Then
                    ch = CBool(BinaryResources.GetInt(0))
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Same detection scheme over line-load leader outlines in each LineLoad's Model.
    ''' </summary>
    Function DetectLineLoadPixel(ByRef LineLoadList As List(Of LineLoads.LineLoad), ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean) As Integer
        Dim i As Integer
        Dim lastIndex As Integer
        DetectLineLoadPixel = -1
        Try

            lastIndex = LineLoadList.Count - BinaryResources.GetInt(0)
            Dim wasEnabled(lastIndex) As Boolean
            For i = BinaryResources.GetInt(1) To lastIndex
                wasEnabled(i) = LineLoadList(i).Model.IsEnabled
                LineLoadList(i).Model.IsEnabled = CBool(BinaryResources.GetInt(1))
            Next
            For i = BinaryResources.GetInt(1) To lastIndex

                Try
                    If LineLoadList(i).Model.IsDetected(PX, PY) Then
                        DetectLineLoadPixel = i
                        LineLoadList(i).Model.IsEnabled = CBool(BinaryResources.GetInt(0))
                        Exit For
                    End If
                Catch ex As Exception

                End Try

            Next
            For i = BinaryResources.GetInt(1) To lastIndex
                If wasEnabled(i) <> LineLoadList(i).Model.IsEnabled Then
                    ch = CBool(BinaryResources.GetInt(0))
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Same detection scheme over load-group leader outlines, which live in MyLoads.Foundation of
    ''' each support.
    ''' </summary>
    Function DetectLoadGroupPixel(ByRef LoadGroups As List(Of MOD_PileClass.Pile), ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean) As Integer
        Dim i As Integer
        Dim lastIndex As Integer

        DetectLoadGroupPixel = -1
        Try
            lastIndex = LoadGroups.Count - BinaryResources.GetInt(0)
            Dim wasEnabled(lastIndex) As Boolean
            For i = BinaryResources.GetInt(1) To lastIndex
                wasEnabled(i) = LoadGroups(i).MyLoads.Foundation.IsEnabled
                LoadGroups(i).MyLoads.Foundation.IsEnabled = CBool(BinaryResources.GetInt(1))
            Next
            For i = BinaryResources.GetInt(1) To lastIndex

                Try
                    If LoadGroups(i).MyLoads.Foundation.IsDetected(PX, PY) Then
                        DetectLoadGroupPixel = i
                        LoadGroups(i).MyLoads.Foundation.IsEnabled = CBool(BinaryResources.GetInt(0))
                        Exit For
                    End If
                Catch ex As Exception

                End Try

            Next
            For i = BinaryResources.GetInt(1) To lastIndex
                If wasEnabled(i) <> LoadGroups(i).MyLoads.Foundation.IsEnabled Then
                    ch = CBool(BinaryResources.GetInt(0))
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Tests one trapezoidal load segment rather than a list. Its FoundationModel flag is saved and
    ''' reset, and on a hit it is given the hit value and the function returns a BinaryResources
    ''' value instead of an index. ch is raised when the flag ends up different from its saved
    ''' value.
    ''' </summary>
    Function DetectLoadGroupTrapPixel(ByRef LoadGroup As Loads.StagedLoad, ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean) As Integer
        Dim i As Integer

        DetectLoadGroupTrapPixel = -1
        Try
            Dim wasEnabled(BinaryResources.GetInt(0) - 1) As Boolean

            wasEnabled(i) = LoadGroup.FoundationModel.IsEnabled
            LoadGroup.FoundationModel.IsEnabled = CBool(BinaryResources.GetInt(1))

            Try

                If LoadGroup.FoundationModel.IsDetected(PX, PY) Then
                    DetectLoadGroupTrapPixel = BinaryResources.GetInt(0)
                    LoadGroup.FoundationModel.IsEnabled = CBool(BinaryResources.GetInt(0))
                End If
            Catch ex As Exception

            End Try

            If wasEnabled(BinaryResources.GetInt(1)) <> LoadGroup.FoundationModel.IsEnabled Then
                ch = CBool(BinaryResources.GetInt(0))

            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Tests a single boring figure. There is no separate reset step: the flag is set straight to
    ''' the hit or the not-hit value depending on the test, and on a hit the caller's CurBoringIndex
    ''' is returned, so the result is -1 or that index.
    ''' </summary>
    Function DetectBoringPixel(ByRef tr As BoringHelpers.Boring, ByRef CurBoringIndex As Integer, ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean) As Integer
        DetectBoringPixel = -1
        Try
            Dim wasEnabled As Boolean = tr.Figure.IsEnabled
            Try

                ' If IsDetected throws, the flag is left unchanged, and the comparison below then
                ' finds no change.
                If tr.Figure.IsDetected(PX, PY) Then
                    DetectBoringPixel = CurBoringIndex
                    tr.Figure.IsEnabled = CBool(BinaryResources.GetInt(0))
                Else
                    tr.Figure.IsEnabled = CBool(BinaryResources.GetInt(1))

                End If
            Catch ex As Exception

            End Try

            If wasEnabled <> tr.Figure.IsEnabled Then
                ch = CBool(BinaryResources.GetInt(0))

            End If
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Hit-tests groundwater for stage nS. Both table outlines are reset first. Without a water
    ''' line, Upper and Lower are each tested, so both can be marked at once and the same
    ''' BinaryResources value is returned for either. With a water line, the stage's custom surface
    ''' boundary is reset and tested instead. changed is raised when the Upper or Lower flag moved.
    ''' </summary>
    Function DetectWaterPixel(ByRef NewPro As SummaryTableBuilder.DesignSection, ByRef PX As Integer, ByRef PY As Integer, ByRef changed As Boolean, ByRef nS As Integer) As Integer
        Dim it As Integer
        DetectWaterPixel = -1

        Dim k As Integer = BinaryResources.GetInt(1)
        Dim wasEnabled(k + BinaryResources.GetInt(0)) As Boolean
        Try

            wasEnabled(BinaryResources.GetInt(1)) = NewPro.Water.Upper.IsEnabled
            NewPro.Water.Upper.IsEnabled = CBool(BinaryResources.GetInt(1))
            wasEnabled(BinaryResources.GetInt(0)) = NewPro.Water.Lower.IsEnabled
            NewPro.Water.Lower.IsEnabled = CBool(BinaryResources.GetInt(1))
            ' This is the same UseWaterLine switch DrawSelectedPaths and UpdateDetectionPaths use,
            ' so detection always tests the shapes that are actually drawn for the stage.
            If Not NewPro.Stages(nS).WaterData.UseWaterLine Then
                Try

                    If NewPro.Water.Upper.IsDetected(PX, PY) Then
                        DetectWaterPixel = BinaryResources.GetInt(1)
                        NewPro.Water.Upper.IsEnabled = CBool(BinaryResources.GetInt(0))
                    End If

                    If NewPro.Water.Lower.IsDetected(PX, PY) Then
                        DetectWaterPixel = BinaryResources.GetInt(1)
                        NewPro.Water.Lower.IsEnabled = CBool(BinaryResources.GetInt(0))
                    End If
                Catch ex As Exception

                End Try
            Else

                Try
                    wasEnabled(BinaryResources.GetInt(1)) = NewPro.Stages(nS).WaterData.CustomSurface.Boundary.IsEnabled
                    NewPro.Stages(nS).WaterData.CustomSurface.Boundary.IsEnabled = CBool(BinaryResources.GetInt(1))
                Catch ex As Exception

                End Try

                ' This test has no inner Try, so an exception from the custom surface boundary
                ' goes to the outer Catch, which replaces the wall's groundwater shapes.
                If NewPro.Stages(nS).WaterData.CustomSurface.Boundary.IsDetected(PX, PY) Then
                    DetectWaterPixel = BinaryResources.GetInt(1)
                    NewPro.Stages(nS).WaterData.CustomSurface.Boundary.IsEnabled = CBool(BinaryResources.GetInt(0))
                End If

            End If
            If wasEnabled(BinaryResources.GetInt(1)) <> NewPro.Water.Upper.IsEnabled Then
                changed = CBool(BinaryResources.GetInt(0))
            ElseIf wasEnabled(BinaryResources.GetInt(0)) <> NewPro.Water.Lower.IsEnabled Then
                changed = CBool(BinaryResources.GetInt(0))
            ElseIf it > BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(0) To k
                    If wasEnabled(i + BinaryResources.GetInt(0)) <> NewPro.Water.Lower.IsEnabled Then
                        changed = CBool(BinaryResources.GetInt(0))
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            ' On any failure, the Upper and Lower groundwater shapes of the wall at the
            ' BinaryResources index are replaced with fresh PathShapes built only from
            ' BinaryResources constants, so the next regeneration has objects to write into.
            NewPro.Walls(BinaryResources.GetInt(1)).GroundWater.Upper = New PathShape(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            NewPro.Walls(BinaryResources.GetInt(1)).GroundWater.Lower = New PathShape(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))

        End Try
    End Function
    ''' <summary>
    ''' Finds every surface line whose Boundary contains the pixel and, for each one, the point
    ''' index returned by the line's own DetectPointPixel. Unlike the other Detect functions it does
    ''' not stop at the first hit, and it returns a Boolean rather than an index. A missing Boundary
    ''' is created before testing.
    ''' </summary>
    Function DetectSurfaceLineAndPointPixel(ByRef SurfaceLines As List(Of SurfaceLineModule.SurfaceLine), ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean, ByRef indexSurfaceLine() As Integer, ByRef indexpoint() As Integer) As Boolean
        Dim m As Integer
        Dim i As Integer
        Dim foundP As Boolean
        foundP = CBool(BinaryResources.GetInt(1))
        Dim wasEnabled() As Boolean
        Dim counter As Integer = -1

        Try

            m = SurfaceLines.Count - BinaryResources.GetInt(0)
            ' Both arrays are first sized for all lines and then trimmed to the number of hits by
            ' ReDim Preserve. With no hit, indexSurfaceLine keeps one default slot per line and
            ' indexpoint is left as the caller passed it, so callers should check the returned
            ' Boolean before reading the arrays.
            ReDim wasEnabled(m)
            ReDim indexSurfaceLine(m)
            For i = BinaryResources.GetInt(1) To m
                If SurfaceLines(i).Boundary Is Nothing Then
                    SurfaceLines(i).Boundary = New PathShape(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                End If
                wasEnabled(i) = SurfaceLines(i).Boundary.IsEnabled
                SurfaceLines(i).Boundary.IsEnabled = CBool(BinaryResources.GetInt(1))
            Next
            For i = BinaryResources.GetInt(1) To m
                ' counter starts at -1 and moves by the BinaryResources step on each hit, and both
                ' output arrays are resized to match before the line index and point index are
                ' stored.
                If SurfaceLines(i).Boundary.IsDetected(PX, PY) Then
                    counter = counter + BinaryResources.GetInt(0)
                    ReDim Preserve indexSurfaceLine(counter)
                    ReDim Preserve indexpoint(counter)
                    indexSurfaceLine(counter) = i
                    indexpoint(counter) = -1
                    foundP = CBool(BinaryResources.GetInt(0))
                    indexpoint(counter) = SurfaceLines(i).DetectPointPixel(PX, PY, ch)
                    SurfaceLines(i).Boundary.IsEnabled = CBool(BinaryResources.GetInt(0))
                End If
            Next
            ' Only the first line's flag is compared with its saved value to decide whether ch is
            ' raised.
            If wasEnabled(BinaryResources.GetInt(1)) <> SurfaceLines(BinaryResources.GetInt(1)).Boundary.IsEnabled Then
                ch = CBool(BinaryResources.GetInt(0))
            End If

        Catch ex As Exception

        End Try
        ' foundP holds the same Boolean value IsDetected reports on a hit as soon as any line is
        ' hit, and otherwise keeps its BinaryResources start value.
        DetectSurfaceLineAndPointPixel = foundP

    End Function
    ''' <summary>
    ''' Array overload with the same behaviour as the List version: the bound comes from
    ''' GetUpperBound on the BinaryResources dimension rather than from Count, and the array is
    ''' passed ByRef, but only the shapes inside it are replaced.
    ''' </summary>
    Function DetectSurfaceLineAndPointPixel(ByRef SurfaceLines() As SurfaceLineModule.SurfaceLine, ByRef PX As Integer, ByRef PY As Integer, ByRef ch As Boolean, ByRef indexSurfaceLine() As Integer, ByRef indexpoint() As Integer) As Boolean
        Dim m As Integer
        Dim i As Integer
        Dim foundP As Boolean
        foundP = CBool(BinaryResources.GetInt(1))
        Dim wasEnabled() As Boolean
        Dim counter As Integer = -1

        Try

            m = SurfaceLines.GetUpperBound(BinaryResources.GetInt(1))
            ReDim wasEnabled(m)
            ReDim indexSurfaceLine(m)
            For i = BinaryResources.GetInt(1) To m
                If SurfaceLines(i).Boundary Is Nothing Then
                    SurfaceLines(i).Boundary = New PathShape(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                End If
                wasEnabled(i) = SurfaceLines(i).Boundary.IsEnabled
                SurfaceLines(i).Boundary.IsEnabled = CBool(BinaryResources.GetInt(1))
            Next
            For i = BinaryResources.GetInt(1) To m
                If SurfaceLines(i).Boundary.IsDetected(PX, PY) Then
                    counter = counter + BinaryResources.GetInt(0)
                    ReDim Preserve indexSurfaceLine(counter)
                    ReDim Preserve indexpoint(counter)
                    indexSurfaceLine(counter) = i
                    indexpoint(counter) = -1
                    foundP = CBool(BinaryResources.GetInt(0))
                    indexpoint(counter) = SurfaceLines(i).DetectPointPixel(PX, PY, ch)
                    SurfaceLines(i).Boundary.IsEnabled = CBool(BinaryResources.GetInt(0))
                End If
            Next
            If wasEnabled(BinaryResources.GetInt(1)) <> SurfaceLines(BinaryResources.GetInt(1)).Boundary.IsEnabled Then
                ch = CBool(BinaryResources.GetInt(0))
            End If

        Catch ex As Exception

        End Try
        DetectSurfaceLineAndPointPixel = foundP

    End Function

    ' Stage.UndrainedAnalysis as the soil routine (SoilAt_XYZ_BASE) reads it: 0 drained, 1 every cohesive
    ' layer undrained, 2 effective analysis where only the layers flagged undrained take their undrained strength
    Private Enum AnalysisModeEnum
        ''' <summary>
        ''' These values are compared in GenerateFromBoringSection with each stage's
        ''' UndrainedAnalysis to choose the strength label and the strength and friction values
        ''' shown for cohesive layers.
        ''' </summary>
        Effective = 0
        Undrained = 1
        EffectiveWithUndrainedParams = 2
    End Enum
    ''' <summary>
    ''' Holds one clickable outline. The generators fill PTS in pixel coordinates and copy it into
    ''' Path, which IsDetected and Draw use. They also write LabelPoint and the model reference
    ''' coordinates into the DPath argument. Every caller shown passes the shape itself as DPath.
    ''' Passing a different object would send the reference data to that object while the outline
    ''' still goes to this one.
    ''' </summary>
    Public Class PathShape
        ''' <summary>
        ''' Pixel anchor the generators record for labelling, such as a support head, a load's
        ''' application point or the top of a boring box.
        ''' </summary>
        Public LabelPoint As Point
        ''' <summary>
        ''' ReferenceX and ReferenceY keep the item's model coordinates, for example a support's X
        ''' and Z or a surcharge's X1 and Z1, so a hit can be related back to a model position.
        ''' </summary>
        Public ReferenceX As Double
        Public ReferenceY As Double
        Public Origin As Point
        Public X() As Integer
        Public Y() As Integer
        ''' <summary>
        ''' DS_Index, Type, Index and StageNo are set only by the four-argument constructor here;
        ''' GenerateFromSlopeSurface also overwrites Index with the slice number.
        ''' </summary>
        Public DS_Index As Integer
        Public [Type] As Integer
        Public Index As Integer
        Public StageNo As Integer
        Public ClipRegion As Region
        ''' <summary>
        ''' The outline that IsDetected tests and Draw and DrawSelectedPaths stroke. Most generators
        ''' rebuild it from PTS with Reset followed by AddLines, so each call replaces the previous
        ''' outline instead of adding to it.
        ''' </summary>
        Public Path As Drawing2D.GraphicsPath
        ''' <summary>
        ''' Scratch point array the generators resize and fill before copying it into Path.
        ''' GenerateFromWaterMark writes into it without resizing, so it relies on the caller having
        ''' sized it first.
        ''' </summary>
        Public PTS() As Point
        ''' <summary>
        ''' Selection flag. DrawSelectedPaths outlines the shape only while it is set, and each
        ''' Detect function resets it and then sets it on the hit item.
        ''' </summary>
        Public IsEnabled As Boolean
        Public IsHighlighted As Boolean

        ''' <summary>
        ''' Creates an empty GraphicsPath, so a new shape can be tested or drawn before any
        ''' generator runs. IsEnabled starts at the same BinaryResources value the Detect functions
        ''' use for the not-hit state.
        ''' </summary>
        Public Sub New(ByVal dsIndex As Integer, ByVal shapeType As Integer, ByVal itemIndex As Integer, ByVal stageNumber As Integer)
            DS_Index = dsIndex
            Me.[Type] = shapeType
            Index = itemIndex
            StageNo = stageNumber

            Path = New Drawing2D.GraphicsPath()
            IsEnabled = CBool(BinaryResources.GetInt(1))
        End Sub

        ''' <summary>
        ''' The parameterless form leaves Path as Nothing. Generators would then throw on
        ''' Path.Reset, and IsDetected would fall back to its not-hit result through its Catch.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Picks the outline builder from the support's GeneralType. Type 1 uses helical geometry
        ''' with the matching CountryLookup.HelicalAnchors entry, type 0 uses the segmented
        ''' non-helical shaft, and type 2 uses the stone-column shaft. Any other type leaves Path as
        ''' it was, so the previous outline remains.
        ''' </summary>
        Sub GenerateFromSupport(ByRef Support As MOD_Helical.Helical_Pile, ByVal sn As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByRef DPath As PathShape, ByRef SecNum As Integer, ByRef PY As Integer, ByVal CurDrag As Double, ByRef Pro As SummaryTableBuilder.DesignSection)
            Select Case Support.GeneralType
                Case 1
                    GenerateFromHelical(Support, CountryLookup.HelicalAnchors(Support.Index), sn, SC, tr, DPath, SecNum, PY)
                Case 0
                    GenerateFromHelicalNH(Support, sn, SC, tr, DPath, SecNum, PY)
                Case 2
                    GenerateFromSoneColumn(Support, sn, SC, tr, DPath, SecNum, PY)
                Case Else

            End Select

        End Sub
        ''' <summary>
        ''' Builds a closed band along an inclined anchor. A narrow part runs from the head to the
        ''' end of the free length, and a wider part continues to the end of the fixed length.
        ''' Points go out along one side of the axis and back along the other.
        ''' </summary>
        Sub GenerateFromTieback(ByRef Support As SoilReinforcement.Support, ByRef MyAnalysis As Calculations.Tieback, ByVal sn As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByRef DPath As PathShape, ByRef SecNum As Integer, ByRef PY As Integer)
            Dim xs As Integer
            Dim YS As Integer
            Dim xE As Integer
            Dim YE As Integer
            Dim xF As Integer
            Dim yF As Integer
            Dim z As New Pen(Color.DimGray)
            Dim xScale, yScale As Double
            xScale = SC.XScale
            yScale = SC.YScale
            ' The reference point is the anchor head in model units: BaseOffset horizontally and
            ' Elevation vertically.
            DPath.ReferenceX = Support.BaseOffset
            DPath.ReferenceY = Support.Elevation

            ' Model to pixel: x grows right from Xmin and y grows down from Ymax. With SecNum 50,
            ' Xmin 0, xScale 10 and BaseOffset 3, xs is 80. With PY 20, Ymax 10, yScale 10 and
            ' Elevation 4, YS is 80. Because the variables are Integer, the Double results are
            ' rounded to the nearest whole pixel, with ties going to even.
            xs = SecNum + (Support.BaseOffset - SC.Xmin) * xScale
            YS = PY + (SC.Ymax - Support.Elevation) * yScale

            ' The axis runs toward smaller x and larger screen y, so the anchor is drawn going
            ' left and down from its head. The angle is scaled by the BinaryResources ratio this
            ' file uses for every trigonometric call on a stored angle.
            xE = xs - Support.Lfree * Math.Cos(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * xScale
            YE = YS + Support.Lfree * Math.Sin(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * yScale

            ' The far end lies at the free plus fixed length along the same direction, so the
            ' fixed part continues straight on from the free part.
            xF = xs - (Support.Lfree + Support.Lfix) * Math.Cos(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * xScale
            yF = YS + (Support.Lfree + Support.Lfix) * Math.Sin(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * yScale

            DPath.LabelPoint.X = BinaryResources.GetInt(1)
            DPath.LabelPoint.Y = BinaryResources.GetInt(1)
            Dim radpixel As Double = BinaryResources.GetDouble(11)
            ' The pen is used only as a scratch width here. When the support is active in stage
            ' sn, the width grows to at least the fixed-zone diameter in pixels, Dfix times Span
            ' times xScale, less a BinaryResources amount, and that width then sets the band
            ' half-width fcvwidth.
            z.Width = BinaryResources.GetFloat(4)
            If Support.IsActive(sn) Then
                z.Width = BinaryResources.GetFloat(5)
                z.Width = Math.Max(z.Width, MyAnalysis.Dfix * tr.Span * xScale)
                z.Width = z.Width - BinaryResources.GetFloat(2)
            End If

            Dim fcvwidth As Double
            fcvwidth = z.Width / BinaryResources.GetFloat(2) + BinaryResources.GetFloat(2)
            z.Width = BinaryResources.GetFloat(2)
            z.Color = Color.DimGray

            Dim freeOffsetX As Integer
            Dim fixedOffsetX As Integer
            ' Offsets perpendicular to the axis: the axis direction on screen is (-cos, sin), so
            ' its normal is (sin, cos). Adding and subtracting these offsets gives the two edges
            ' of the band, parallel to the anchor.
            freeOffsetX = radpixel * Math.Sin(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            fixedOffsetX = fcvwidth * Math.Sin(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim freeOffsetY As Integer
            Dim fixedOffsetY As Integer
            freeOffsetY = radpixel * Math.Cos(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            fixedOffsetY = fcvwidth * Math.Cos(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))


            ' Corner order walks one edge from head to tip, then the other edge back from tip to
            ' head, so the polygon does not cross itself.
            ReDim PTS(BinaryResources.GetInt(19) - 1)
            PTS(BinaryResources.GetInt(1)).X = xs - freeOffsetX
            PTS(BinaryResources.GetInt(0)).X = xE - freeOffsetX
            PTS(BinaryResources.GetInt(3)).X = xE - fixedOffsetX
            PTS(BinaryResources.GetInt(2)).X = xF - fixedOffsetX
            PTS(BinaryResources.GetInt(15)).X = xF + fixedOffsetX
            PTS(BinaryResources.GetInt(16)).X = xE + fixedOffsetX
            PTS(BinaryResources.GetInt(17)).X = xE + freeOffsetX
            PTS(BinaryResources.GetInt(18)).X = xs + freeOffsetX

            PTS(BinaryResources.GetInt(1)).Y = YS - freeOffsetY
            PTS(BinaryResources.GetInt(0)).Y = YE - freeOffsetY
            PTS(BinaryResources.GetInt(3)).Y = YE - fixedOffsetY
            PTS(BinaryResources.GetInt(2)).Y = yF - fixedOffsetY
            PTS(BinaryResources.GetInt(15)).Y = yF + fixedOffsetY
            PTS(BinaryResources.GetInt(16)).Y = YE + fixedOffsetY
            PTS(BinaryResources.GetInt(17)).Y = YE + freeOffsetY
            PTS(BinaryResources.GetInt(18)).Y = YS + freeOffsetY


            ' Reset discards the previous outline, and CloseFigure joins the last point back to
            ' the first, giving a filled area for IsVisible to test.
            Path.Reset()
            Path.AddLines(PTS)
            Path.CloseFigure()
        End Sub
        ''' <summary>
        ''' Builds the band outline of a helical support from the head at X and Z. The free length
        ''' is drawn at a width taken from the helix diameter Dp, and the fixed length at a width
        ''' that grows to the grout diameter when the shaft is grouted. Corner order matches
        ''' GenerateFromTieback.
        ''' </summary>
        Sub GenerateFromHelical(ByRef Support As MOD_Helical.Helical_Pile, ByRef HSupport As MOD_Helical.Helical_Anchor, ByVal sn As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByRef DPath As PathShape, ByRef SecNum As Integer, ByRef PY As Integer)

            Dim xs As Integer
            Dim YS As Integer
            Dim xE As Integer
            Dim YE As Integer
            Dim xF As Integer
            Dim yF As Integer
            Dim z As New Pen(Color.DimGray)
            Dim xScale, yScale As Double

            xScale = SC.XScale
            yScale = SC.YScale


            Dim planAngleCos As Double
            ' planAngleCos shortens horizontal projections by the cosine of the plan angle, so a
            ' support that turns out of the section plane appears shorter in x while its depth is
            ' unchanged.
            planAngleCos = Math.Cos(Support.AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))

            DPath.ReferenceX = Support.X
            DPath.ReferenceY = Support.Z

            ' Head pixel position, with the same x-right, y-down mapping from Xmin and Ymax as the
            ' other generators.
            xs = SecNum + (Support.X - SC.Xmin) * xScale
            YS = PY + (SC.Ymax - Support.Z) * yScale

            xE = xs - Support.Lfree * Math.Cos(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos * xScale
            YE = YS + Support.Lfree * Math.Sin(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * yScale

            xF = xs - (Support.Lfree + Support.Lfix) * Math.Cos(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos * xScale
            yF = YS + (Support.Lfree + Support.Lfix) * Math.Sin(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * yScale

            DPath.LabelPoint.X = BinaryResources.GetInt(1)
            DPath.LabelPoint.Y = BinaryResources.GetInt(1)

            z.Width = BinaryResources.GetFloat(4)

            Dim fcvwidth As Double
            Dim SCvWidth As Double
            ' Band width in pixels from the helix diameter: Dp times tr.Span times xScale, divided
            ' by a BinaryResources factor and increased by a BinaryResources margin so that thin
            ' supports remain easy to hit.
            fcvwidth = HSupport.Dp * tr.Span * xScale / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(11)
            If Support.ShaftIsGrouted Then
                ' For a grouted shaft, the fixed-zone width is the largest of the scratch pen
                ' width, the grout diameter in pixels and the helix width plus margin, all divided
                ' by the same factor. An ungrouted shaft uses one width along its whole length.
                SCvWidth = Math.Max(Math.Max(z.Width, Support.ShaftGroutDiameter * tr.Span * xScale), HSupport.Dp * tr.Span * xScale + BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(11)
            Else
                SCvWidth = fcvwidth
            End If

            Dim freeOffsetX As Integer
            Dim fixedOffsetX As Integer
            freeOffsetX = fcvwidth * Math.Sin(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            fixedOffsetX = SCvWidth * Math.Sin(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Dim freeOffsetY As Integer
            Dim fixedOffsetY As Integer
            ' Only the vertical parts of the edge offsets are multiplied by planAngleCos; the
            ' horizontal parts use the sine of the inclination alone.
            freeOffsetY = fcvwidth * Math.Cos(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
            fixedOffsetY = SCvWidth * Math.Cos(Support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

            ReDim PTS(BinaryResources.GetInt(19) - 1)
            PTS(BinaryResources.GetInt(1)).X = xs - freeOffsetX
            PTS(BinaryResources.GetInt(0)).X = xE - freeOffsetX
            PTS(BinaryResources.GetInt(3)).X = xE - fixedOffsetX
            PTS(BinaryResources.GetInt(2)).X = xF - fixedOffsetX
            PTS(BinaryResources.GetInt(15)).X = xF + fixedOffsetX
            PTS(BinaryResources.GetInt(16)).X = xE + fixedOffsetX
            PTS(BinaryResources.GetInt(17)).X = xE + freeOffsetX
            PTS(BinaryResources.GetInt(18)).X = xs + freeOffsetX

            PTS(BinaryResources.GetInt(1)).Y = YS - freeOffsetY
            PTS(BinaryResources.GetInt(0)).Y = YE - freeOffsetY
            PTS(BinaryResources.GetInt(3)).Y = YE - fixedOffsetY
            PTS(BinaryResources.GetInt(2)).Y = yF - fixedOffsetY
            PTS(BinaryResources.GetInt(15)).Y = yF + fixedOffsetY
            PTS(BinaryResources.GetInt(16)).Y = YE + fixedOffsetY
            PTS(BinaryResources.GetInt(17)).Y = YE + freeOffsetY
            PTS(BinaryResources.GetInt(18)).Y = YS + freeOffsetY

            Path.Reset()
            Path.AddLines(PTS)
            Path.CloseFigure()


        End Sub
        ''' <summary>
        ''' Builds the outline of a segmented non-helical shaft. Each entry of Support.Li gives a
        ''' stretch between LowerBound and UpperBound along the shaft, with its own section
        ''' diameter. Both edges are built as point lists, xTEN1 and xTEN2, on opposite sides of the
        ''' axis. With a belled caisson the last stretch gets extra points for the bell. Side one is
        ''' then joined with side two reversed into one closed polygon.
        ''' </summary>
        Sub GenerateFromHelicalNH(ByRef Support As MOD_Helical.Helical_Pile, ByVal sn As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByRef DPath As PathShape, ByRef SecNum As Integer, ByRef PY As Integer)

            Dim z As New Pen(Color.DimGray)
            Dim i As Integer
            Dim xScale, yScale, planAngleCos As Double
            xScale = SC.XScale
            yScale = SC.YScale
            planAngleCos = Math.Cos(Support.AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))

            Dim angle1 As Double
            ' angle1 is a BinaryResources constant minus Support.Angle. Here the along-shaft term
            ' uses the cosine of angle1 in x and its sine in y, unlike the helical builders, which
            ' use the inclination itself.
            angle1 = BinaryResources.GetDouble(90) - Support.Angle
            DPath.ReferenceX = Support.X
            DPath.ReferenceY = Support.Z
            Dim tc As Single
            ' tc is the last point index on each side: a BinaryResources multiple of the number of
            ' stretches, plus extra slots for the three bell points when UseBelledCaisson is set.
            If Support.UseBelledCaisson Then
                tc = BinaryResources.GetInt(3) * Support.Li.Count + BinaryResources.GetInt(3)
            Else
                tc = BinaryResources.GetInt(3) * Support.Li.Count
            End If
            Dim xTEN1(tc), yTEN1(tc) As Single
            Dim xTEN2(tc), yTEN2(tc) As Single
            Dim xfix, yfix As Single
            Dim Cfix, Tfix As Single
            ' xfix and yfix are the head pixel position. Every edge point is the head plus an
            ' along-shaft distance times the scale, projected by angle1 and planAngleCos, plus a
            ' perpendicular half-width.
            xfix = SecNum + (Support.X - SC.Xmin) * xScale
            yfix = PY + (SC.Ymax - Support.Z) * yScale

            ' i runs from the BinaryResources start up to Li.Count, and the list is read at i
            ' minus that start. Each stretch writes into its own block of point slots at a
            ' BinaryResources multiple of the shifted index.
            For i = BinaryResources.GetInt(0) To Support.Li.Count

                ' Cfix is the half-width at the stretch's upper end, from the section diameter D
                ' in NonHelicalSections times tr.Span divided by a BinaryResources factor.
                Cfix = tr.Span * CountryLookup.NonHelicalSections(Support.Li(i - BinaryResources.GetInt(0)).NonHelicalIndex).D / BinaryResources.GetInt(3)

                ' A tampered stretch takes its lower-end half-width Tfix from the section of
                ' another entry in Li, so the edge tapers between the two diameters; otherwise
                ' both ends share Cfix.
                If Support.Li(i - BinaryResources.GetInt(0)).IsTampered Then
                    Tfix = tr.Span * CountryLookup.NonHelicalSections(Support.Li(i - BinaryResources.GetInt(3)).NonHelicalIndex).D / BinaryResources.GetInt(3)
                Else
                    Tfix = Cfix
                End If

                xTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).LowerBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - (-Tfix * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                yTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).LowerBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + (-Tfix * yScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
                ' On the last stretch of a belled caisson, the end point is replaced by three
                ' points: the shaft edge at BelledHeight above the end, the bell edge at
                ' BelledTbase above the end, and the bell edge at the end itself. The bell
                ' half-width comes from BelledDiam divided by a BinaryResources factor.
                If i = Support.Li.Count And Support.UseBelledCaisson Then
                    xTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = xfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledHeight) * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos + (Cfix * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = yfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledHeight) * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - (Cfix * xScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

                    xTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(2)) = xfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledTbase) * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos + (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(2)) = yfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledTbase) * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

                    xTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(15)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos + (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(15)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
                Else
                    xTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - (-Cfix * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + (-Cfix * yScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
                End If
            Next

            ' The second edge repeats the first with the perpendicular offsets reversed in sign,
            ' which puts it on the other side of the axis.
            For i = BinaryResources.GetInt(0) To Support.Li.Count

                Cfix = tr.Span * CountryLookup.NonHelicalSections(Support.Li(i - BinaryResources.GetInt(0)).NonHelicalIndex).D / BinaryResources.GetInt(3)

                If Support.Li(i - BinaryResources.GetInt(0)).IsTampered Then
                    Tfix = tr.Span * CountryLookup.NonHelicalSections(Support.Li(i - BinaryResources.GetInt(3)).NonHelicalIndex).D / BinaryResources.GetInt(3)
                Else
                    Tfix = Cfix
                End If
                xTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).LowerBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - Tfix * xScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                yTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).LowerBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + Tfix * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
                If i = Support.Li.Count And Support.UseBelledCaisson Then
                    xTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = xfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledHeight) * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - Cfix * xScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = yfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledHeight) * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + Cfix * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

                    xTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(2)) = xfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledTbase) * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(2)) = yfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledTbase) * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

                    xTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(15)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(15)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
                Else
                    xTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - Cfix * xScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + Cfix * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

                End If
            Next
            ' PTS gets room for both edges. Side one is copied in order, then side two from its
            ' last point back to its first, so the polygon walks down one side of the shaft and up
            ' the other.
            ReDim PTS(CInt(BinaryResources.GetFloat(2) * tc - BinaryResources.GetFloat(0)))
            For i = BinaryResources.GetInt(0) To tc
                PTS(i - BinaryResources.GetInt(0)).X = xTEN1(i)
                PTS(i - BinaryResources.GetInt(0)).Y = yTEN1(i)
            Next
            For i = BinaryResources.GetInt(0) To tc
                PTS(CInt(i + tc - BinaryResources.GetFloat(0))).X = xTEN2(CInt(tc - i + BinaryResources.GetFloat(0)))
                PTS(CInt(i + tc - BinaryResources.GetFloat(0))).Y = yTEN2(CInt(tc - i + BinaryResources.GetFloat(0)))
            Next

            Path.Reset()
            Path.AddLines(PTS)
            Path.CloseFigure()

        End Sub
        ''' <summary>
        ''' Stone-column counterpart of GenerateFromHelicalNH, with the same stretch, bell and
        ''' two-edge construction. Half-widths come from the Diameter of
        ''' CountryLookup.Project3D.StoneColumnSections divided by a BinaryResources factor, without
        ''' the tr.Span factor, and several perpendicular offsets use the opposite sign compared
        ''' with the non-helical builder.
        ''' </summary>
        Sub GenerateFromSoneColumn(ByRef Support As MOD_Helical.Helical_Pile, ByVal sn As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByRef DPath As PathShape, ByRef SecNum As Integer, ByRef PY As Integer)

            Dim z As New Pen(Color.DimGray)
            Dim i As Integer
            Dim xScale, yScale, planAngleCos As Double
            xScale = SC.XScale
            yScale = SC.YScale
            planAngleCos = Math.Cos(Support.AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))

            Dim angle1 As Double
            angle1 = BinaryResources.GetDouble(90) - Support.Angle
            DPath.ReferenceX = Support.X
            DPath.ReferenceY = Support.Z
            Dim tc As Single
            If Support.UseBelledCaisson Then
                tc = BinaryResources.GetInt(3) * Support.Li.Count + BinaryResources.GetInt(3)
            Else
                tc = BinaryResources.GetInt(3) * Support.Li.Count
            End If
            Dim xTEN1(tc), yTEN1(tc) As Single
            Dim xTEN2(tc), yTEN2(tc) As Single
            Dim xfix, yfix As Single
            Dim Cfix, Tfix As Single
            xfix = SecNum + (Support.X - SC.Xmin) * xScale
            yfix = PY + (SC.Ymax - Support.Z) * yScale

            For i = BinaryResources.GetInt(0) To Support.Li.Count

                ' Stone-column half-width for the stretch, taken directly from the section
                ' diameter; a tampered stretch again takes its lower-end width from another entry
                ' of Li.
                Cfix = CountryLookup.Project3D.StoneColumnSections(Support.Li(i - BinaryResources.GetInt(0)).NonHelicalIndex).Diameter / BinaryResources.GetDouble(11)

                If Support.Li(i - BinaryResources.GetInt(0)).IsTampered Then
                    Tfix = CountryLookup.Project3D.StoneColumnSections(Support.Li(i - BinaryResources.GetInt(3)).NonHelicalIndex).Diameter / BinaryResources.GetDouble(11)
                Else
                    Tfix = Cfix
                End If

                xTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).LowerBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - Tfix * xScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                yTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).LowerBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + (-Tfix * yScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
                If i = Support.Li.Count And Support.UseBelledCaisson Then
                    xTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = xfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledHeight) * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos + (Cfix * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = yfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledHeight) * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - (Cfix * xScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

                    xTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(2)) = xfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledTbase) * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos + (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(2)) = yfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledTbase) * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

                    xTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(15)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos + (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(15)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
                Else
                    xTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - Cfix * xScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN1(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + (-Cfix * yScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
                End If
            Next

            For i = BinaryResources.GetInt(0) To Support.Li.Count

                Cfix = CountryLookup.Project3D.StoneColumnSections(Support.Li(i - BinaryResources.GetInt(0)).NonHelicalIndex).Diameter / BinaryResources.GetDouble(11)

                If Support.Li(i - BinaryResources.GetInt(0)).IsTampered Then
                    Tfix = CountryLookup.Project3D.StoneColumnSections(Support.Li(i - BinaryResources.GetInt(3)).NonHelicalIndex).Diameter / BinaryResources.GetDouble(11)
                Else
                    Tfix = Cfix
                End If
                xTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).LowerBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos + Tfix * xScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                yTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).LowerBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - Tfix * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
                If i = Support.Li.Count And Support.UseBelledCaisson Then
                    xTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = xfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledHeight) * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - Cfix * xScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = yfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledHeight) * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + Cfix * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

                    xTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(2)) = xfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledTbase) * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(2)) = yfix + (Support.Li(i - BinaryResources.GetInt(0)).UpperBound - Support.BelledTbase) * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

                    xTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(15)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos - (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(15)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + (Support.BelledDiam / BinaryResources.GetDouble(11) * xScale) * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos
                Else
                    xTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = xfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos + Cfix * xScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    yTEN2(BinaryResources.GetInt(3) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = yfix + Support.Li(i - BinaryResources.GetInt(0)).UpperBound * yScale * Math.Sin(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - Cfix * xScale * Math.Cos(angle1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * planAngleCos

                End If
            Next
            ' Both edges are joined into PTS in the same way as in the non-helical builder: side
            ' one forward, side two reversed.
            ReDim PTS(CInt(BinaryResources.GetFloat(2) * tc - BinaryResources.GetFloat(0)))
            For i = BinaryResources.GetInt(0) To tc
                PTS(i - BinaryResources.GetInt(0)).X = xTEN1(i)
                PTS(i - BinaryResources.GetInt(0)).Y = yTEN1(i)
            Next
            For i = BinaryResources.GetInt(0) To tc
                PTS(CInt(i + tc - BinaryResources.GetFloat(0))).X = xTEN2(CInt(tc - i + BinaryResources.GetFloat(0)))
                PTS(CInt(i + tc - BinaryResources.GetFloat(0))).Y = yTEN2(CInt(tc - i + BinaryResources.GetFloat(0)))
            Next

            Path.Reset()
            Path.AddLines(PTS)
            Path.CloseFigure()

        End Sub
        ''' <summary>
        ''' Builds the outline of a load arrow with a text box. (PX1, PY1) is the application pixel,
        ''' angle the direction in the units Math.Cos takes, Cdist the gap between the tip and that
        ''' pixel, LeaderLength the shaft length in pixels and ArrowWidth the head width. The box is
        ''' sized from the measured text and placed according to the leader's slope. Any exception
        ''' is swallowed before Path.Reset, so the previous outline remains.
        ''' </summary>
        Sub GenerateFromLeader(ByRef gr As Graphics, ByVal PX1 As Double, ByVal PY1 As Double, ByVal LeaderLength As Double, ByVal angle As Double, ByVal ArrowWidth As Double, ByVal Cdist As Double, ByVal txt As String, ByRef Dpth As PathShape)
            Dim pA, pEnd, pB, pC, pD, pE As Point
            Dim xr, yr, ymid, scw, lhp As Double
            Dim chfs As Integer
            Dim Xa, YA, x3, y3, x2, Y2, xb, yb, x4, y4, x5, y5, pixeldist As Double
            Dim PtHelp As New PointF
            Dim PtHelp2 As New PointF
            Dim BX As Integer = BinaryResources.GetInt(19)
            Dim LOFOnt As New Font(TextDecoder.Decode("", 62420), BX)

            pixeldist = ArrowWidth / BinaryResources.GetDouble(11)

            Try
                ' The arrow tip lies Cdist back from the application pixel, against the load
                ' direction.
                Xa = PX1 - Cdist * Math.Cos(angle)
                YA = PY1 - Cdist * Math.Sin(angle)

                ' The head corners are pixeldist from the tip along the direction given by a
                ' BinaryResources constant minus the angle, on opposite sides. xb,yb and x5,y5 are
                ' those corners moved a further pixeldist back along the leader.
                x2 = Xa + pixeldist * Math.Cos(BinaryResources.GetDouble(12) - angle)
                Y2 = YA - pixeldist * Math.Sin(BinaryResources.GetDouble(12) - angle)

                x4 = Xa - pixeldist * Math.Cos(BinaryResources.GetDouble(12) - angle)
                y4 = YA + pixeldist * Math.Sin(BinaryResources.GetDouble(12) - angle)

                xb = x2 - pixeldist * Math.Cos(angle)
                yb = Y2 - pixeldist * Math.Sin(angle)

                x5 = x4 - pixeldist * Math.Cos(angle)
                y5 = y4 - pixeldist * Math.Sin(angle)

                ' The leader's far end, where the label is placed, lies LeaderLength back from the
                ' tip.
                x3 = Xa - LeaderLength * Math.Cos(angle)
                y3 = YA - LeaderLength * Math.Sin(angle)

                pA.X = Xa
                pA.Y = YA
                pB.X = x2
                pB.Y = Y2
                pC.X = xb
                pC.Y = yb
                pD.X = x4
                pD.Y = y4
                pE.X = x5
                pE.Y = y5
                pEnd.X = x3
                pEnd.Y = y3

                Dim textHeight, labelWidth, leaderSlope As Double
                Dim sd As SizeF
                ' The box size comes from the measured text in the local font: width scaled by a
                ' BinaryResources factor plus a margin, height used as measured.
                sd = gr.MeasureString(txt, LOFOnt)
                labelWidth = sd.ToPointF.X * BinaryResources.GetDouble(17) + BinaryResources.GetDouble(11)
                textHeight = sd.ToPointF.Y

                ' The slope is computed only when the leader is not vertical, which avoids
                ' dividing by zero. A shallow slope inside the BinaryResources bounds puts the box
                ' left or right of the far end depending on the leader's direction, and sets chfs
                ' on one side. A steep slope puts the box above the far end.
                If Xa <> x3 Then
                    leaderSlope = (YA - y3) / (Xa - x3)
                    If leaderSlope < BinaryResources.GetDouble(9) And leaderSlope > BinaryResources.GetDouble(3) Then
                        If Xa > x3 Then
                            xr = x3 - ArrowWidth / BinaryResources.GetDouble(11) - labelWidth
                            yr = y3 - textHeight / BinaryResources.GetDouble(11)

                            scw = x3 + labelWidth
                            lhp = y3 + textHeight * BinaryResources.GetDouble(11)
                            chfs = BinaryResources.GetInt(0)
                        Else
                            xr = x3 + ArrowWidth / BinaryResources.GetDouble(11)
                            yr = y3 - textHeight / BinaryResources.GetDouble(11)

                            scw = x3 + labelWidth
                            lhp = y3 + textHeight * BinaryResources.GetDouble(11)

                        End If
                    End If
                    If Math.Abs(leaderSlope) >= BinaryResources.GetDouble(9) Then
                        If YA >= y3 Then
                            xr = x3 - labelWidth / BinaryResources.GetDouble(11)
                            yr = y3 - pixeldist - textHeight

                            scw = xr + labelWidth
                            lhp = ymid + textHeight * BinaryResources.GetDouble(11)
                        Else

                            xr = x3 - labelWidth / BinaryResources.GetDouble(11)
                            yr = y3 - pixeldist - textHeight

                            scw = xr + labelWidth
                            lhp = ymid + textHeight * BinaryResources.GetDouble(11)
                        End If
                    End If
                End If
                ' A leader that is vertical after rounding to the BinaryResources number of digits
                ' places the box above or below the end, depending on whether the tip is below or
                ' above it.
                If Math.Round(Xa, BinaryResources.GetInt(3)) = Math.Round(x3, BinaryResources.GetInt(3)) Then

                    If YA >= y3 Then
                        xr = x3 - labelWidth / BinaryResources.GetDouble(11)
                        yr = y3 - pixeldist - textHeight

                        scw = xr + labelWidth
                        lhp = ymid + textHeight * BinaryResources.GetDouble(11)
                    Else

                        xr = x3 - labelWidth / BinaryResources.GetDouble(11)
                        yr = y3 + pixeldist

                        scw = xr + labelWidth
                        lhp = ymid + textHeight * BinaryResources.GetDouble(11)
                    End If
                End If

                PtHelp.X = xr
                PtHelp.Y = yr
                PtHelp2.X = scw
                PtHelp2.Y = lhp
                ' scw is reused here: after its earlier value has gone into PtHelp2, it becomes
                ' the text width plus a margin and serves as the box width in the second layout.
                scw = sd.ToPointF.X + BinaryResources.GetFloat(2)
                ReDim PTS(BinaryResources.GetInt(22) - 1)

                Dim margin As Double
                margin = BinaryResources.GetDouble(11)
                ' The outline starts near the tip, follows one side of the head and the shaft to
                ' the far end, goes round the label box and returns along the other side.
                PTS(BinaryResources.GetInt(1)).X = pA.X + margin * Math.Cos(angle)
                PTS(BinaryResources.GetInt(1)).Y = pA.Y + margin * Math.Sin(angle)
                PTS(BinaryResources.GetInt(0)).X = pE.X - margin * Math.Sin(angle)
                PTS(BinaryResources.GetInt(0)).Y = pE.Y + margin * Math.Cos(angle)
                PTS(BinaryResources.GetInt(3)).X = pE.X + (pixeldist - BinaryResources.GetDouble(11)) * Math.Sin(angle)
                PTS(BinaryResources.GetInt(3)).Y = pE.Y - (pixeldist - BinaryResources.GetDouble(11)) * Math.Cos(angle)
                ' chfs picks the box geometry. The literal 0 and the BinaryResources value name
                ' the two layouts, and chfs keeps its Integer default unless the shallow-slope
                ' branch set it.
                Select Case chfs
                    Case 0
                        PTS(BinaryResources.GetInt(2)).X = pEnd.X - margin * Math.Sin(angle)
                        PTS(BinaryResources.GetInt(2)).Y = pEnd.Y
                        PTS(BinaryResources.GetInt(15)).X = xr - BinaryResources.GetDouble(60)
                        PTS(BinaryResources.GetInt(15)).Y = PTS(BinaryResources.GetInt(2)).Y
                        PTS(BinaryResources.GetInt(16)).X = PTS(BinaryResources.GetInt(15)).X
                        PTS(BinaryResources.GetInt(16)).Y = PTS(BinaryResources.GetInt(15)).Y - textHeight - margin
                        PTS(BinaryResources.GetInt(17)).X = PTS(BinaryResources.GetInt(16)).X + BinaryResources.GetDouble(11) * labelWidth
                        PTS(BinaryResources.GetInt(17)).Y = PTS(BinaryResources.GetInt(16)).Y
                        PTS(BinaryResources.GetInt(18)).X = PTS(BinaryResources.GetInt(17)).X
                        PTS(BinaryResources.GetInt(18)).Y = PTS(BinaryResources.GetInt(2)).Y
                        PTS(BinaryResources.GetInt(19)).X = pEnd.X + margin * Math.Sin(angle)
                        PTS(BinaryResources.GetInt(19)).Y = PTS(BinaryResources.GetInt(2)).Y
                    Case BinaryResources.GetInt(0)
                        PTS(BinaryResources.GetInt(2)).X = pEnd.X
                        PTS(BinaryResources.GetInt(2)).Y = pEnd.Y + margin * Math.Cos(angle)
                        PTS(BinaryResources.GetInt(15)).X = PTS(BinaryResources.GetInt(2)).X
                        PTS(BinaryResources.GetInt(15)).Y = yr + textHeight
                        PTS(BinaryResources.GetInt(16)).X = PTS(BinaryResources.GetInt(15)).X - scw
                        PTS(BinaryResources.GetInt(16)).Y = PTS(BinaryResources.GetInt(15)).Y
                        PTS(BinaryResources.GetInt(17)).X = PTS(BinaryResources.GetInt(16)).X
                        PTS(BinaryResources.GetInt(17)).Y = yr
                        PTS(BinaryResources.GetInt(18)).X = PTS(BinaryResources.GetInt(2)).X
                        PTS(BinaryResources.GetInt(18)).Y = PTS(BinaryResources.GetInt(17)).Y
                        PTS(BinaryResources.GetInt(19)).X = PTS(BinaryResources.GetInt(2)).X
                        PTS(BinaryResources.GetInt(19)).Y = pEnd.Y - margin * Math.Cos(angle)
                End Select
                PTS(BinaryResources.GetInt(21)).X = pC.X + margin * Math.Sin(angle)
                PTS(BinaryResources.GetInt(21)).Y = pC.Y - margin * Math.Cos(angle)
                PTS(BinaryResources.GetInt(20)).X = PTS(BinaryResources.GetInt(21)).X - pixeldist * Math.Sin(angle)
                PTS(BinaryResources.GetInt(20)).Y = PTS(BinaryResources.GetInt(21)).Y + pixeldist * Math.Cos(angle)

                Path.Reset()
                Path.AddLines(PTS)
                Path.CloseFigure()

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Sends surface surcharges, which follow the ground profile, to
        ''' GenerateFromSurfaceSurcharge and all others to GenerateFromSurchargeGeneral. Exceptions
        ''' from either are swallowed, so a failing surcharge keeps its previous outline and the
        ''' retry in UpdateDetectionPaths is not triggered from here.
        ''' </summary>
        Sub GenerateFromSurcharge(ByRef Sn As SurchargeCalculations.Surcharge, ByRef Dr As StageHelpers.WallModel, ByVal SectionNumber As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByVal CurDrag As Double, ByRef PX As Integer, ByRef PY As Integer, ByRef DPath As PathShape)
            Try
                If Sn.IsSurface Then
                    GenerateFromSurfaceSurcharge(Sn, Dr, SectionNumber, SC, tr, CurDrag, PX, PY, DPath)
                Else
                    GenerateFromSurchargeGeneral(Sn, Dr, SectionNumber, SC, tr, CurDrag, PX, PY, DPath)
                End If

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Builds the outline of a surcharge lying on the ground surface. Base points follow the
        ''' stage's left-surface profile from X1 to X2, and each base point is paired with a tip
        ''' offset by the local load vector times CurDrag pixels. The closed polygon runs along the
        ''' bases, then back along the tips. SectionNumber selects the stage record of both the
        ''' surcharge and the wall, and PX and PY are the pixel origin.
        ''' </summary>
        Sub GenerateFromSurfaceSurcharge(ByRef Sn As SurchargeCalculations.Surcharge, ByRef Dr As StageHelpers.WallModel, ByVal SectionNumber As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByVal CurDrag As Double, ByRef PX As Integer, ByRef PY As Integer, ByRef DPath As PathShape)
            Dim dh As Integer
            Dim surfaceUpperBound As Integer
            Dim xScale As Double
            Dim yScale As Double
            xScale = SC.XScale
            yScale = SC.YScale
            Dim lastIndex As Integer
            Dim xSign As Integer
            Dim ySign As Integer
            Dim xOrigin As Double
            Dim yOrigin As Double
            lastIndex = BinaryResources.GetInt(1)
            xSign = BinaryResources.GetInt(0)

            xOrigin = SC.Xmin
            ySign = -1
            yOrigin = SC.Ymax

            Dim startX As Integer = PX + (Sn.X1 - xOrigin) * xSign * xScale
            Dim startY As Integer = PY + (Sn.Stages(BinaryResources.GetInt(1)).Z1 - yOrigin) * ySign * yScale

            Dim x As Double
            Dim z As Double
            Dim qzSlope As Double
            Dim qxSlope As Double
            Dim XF(), ZF(), XS(), zs() As Integer
            Dim xps() As Double
            ReDim Preserve xps(BinaryResources.GetInt(0) - 1)
            Dim zps() As Double
            ReDim Preserve zps(BinaryResources.GetInt(0) - 1)
            Dim qxps() As Double
            ReDim Preserve qxps(BinaryResources.GetInt(0) - 1)
            Dim qzps() As Double
            ReDim Preserve qzps(BinaryResources.GetInt(0) - 1)
            ' The surface test is repeated here, so a direct call for a non-surface surcharge
            ' leaves Path and DPath unchanged.
            If Sn.IsSurface Then
                ' The first profile point is the surcharge start, X1 with the stage's Z1, carrying
                ' the start loads qX1 and qZ1.
                xps(BinaryResources.GetInt(1)) = Sn.X1
                zps(BinaryResources.GetInt(1)) = Sn.Stages(SectionNumber).Z1
                qxps(BinaryResources.GetInt(1)) = Sn.Stages(SectionNumber).qX1
                qzps(BinaryResources.GetInt(1)) = Sn.Stages(SectionNumber).qZ1
                surfaceUpperBound = Dr.Stages(SectionNumber).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                Try
                    ' Loads vary linearly between X1 and X2. For example, with qZ1 10, qZ2 20, X1
                    ' 0 and X2 10, a vertex at x 4 gets qZ 14. The Catch sets the BinaryResources
                    ' fallback slope.
                    qzSlope = (Sn.Stages(SectionNumber).qZ2 - Sn.Stages(SectionNumber).qZ1) / (Sn.X2 - Sn.X1)
                Catch ex As Exception
                    qzSlope = BinaryResources.GetDouble(8)
                End Try
                Try
                    qxSlope = (Sn.Stages(SectionNumber).qX2 - Sn.Stages(SectionNumber).qX1) / (Sn.X2 - Sn.X1)
                Catch ex As Exception
                    qxSlope = BinaryResources.GetDouble(8)
                End Try
                ' Left-surface vertices that pass the range test against X1 and X2 are appended in
                ' order, so the outline follows the ground breaks under the surcharge. Each
                ' appended vertex gets its interpolated loads.
                For dh = BinaryResources.GetInt(1) To surfaceUpperBound - BinaryResources.GetInt(0)
                    x = Dr.Stages(SectionNumber).LeftSurface(dh).X
                    z = Dr.Stages(SectionNumber).LeftSurface(dh).Y
                    If If(x >= Sn.X1, 0, 1) = BinaryResources.GetInt(1) And If(x <= Sn.X2, 0, 1) = BinaryResources.GetInt(1) Then
                        lastIndex = lastIndex + BinaryResources.GetInt(0)
                        ReDim Preserve xps(lastIndex)
                        ReDim Preserve zps(lastIndex)
                        ReDim Preserve qxps(lastIndex)
                        ReDim Preserve qzps(lastIndex)
                        xps(lastIndex) = x
                        zps(lastIndex) = z
                        qzps(lastIndex) = Sn.Stages(SectionNumber).qZ1 + qzSlope * (x - Sn.X1)
                        qxps(lastIndex) = Sn.Stages(SectionNumber).qX1 + qxSlope * (x - Sn.X1)
                    End If
                Next
                ' The profile closes with the surcharge end point, X2 and Z2, carrying the end
                ' loads qX2 and qZ2.
                lastIndex = lastIndex + BinaryResources.GetInt(0)
                ReDim Preserve xps(lastIndex)
                ReDim Preserve zps(lastIndex)
                ReDim Preserve qxps(lastIndex)
                ReDim Preserve qzps(lastIndex)
                xps(lastIndex) = Sn.X2
                zps(lastIndex) = Sn.Stages(SectionNumber).Z2
                qzps(lastIndex) = Sn.Stages(SectionNumber).qZ2
                qxps(lastIndex) = Sn.Stages(SectionNumber).qX2
                ReDim XF(lastIndex)
                ReDim ZF(lastIndex)
                ReDim XS(lastIndex)
                ReDim zs(lastIndex)

                For dh = BinaryResources.GetInt(1) To lastIndex
                    XF(dh) = PX + (xps(dh) - xOrigin) * xScale
                    ZF(dh) = PY + (yOrigin - zps(dh)) * yScale
                    ' Tips lie at the base pixel minus load times CurDrag, so a positive vertical
                    ' load draws its tip above the ground line.
                    XS(dh) = XF(dh) - qxps(dh) * CurDrag
                    zs(dh) = ZF(dh) - qzps(dh) * CurDrag
                    ' When a load is zero in both directions, the tip is moved a BinaryResources
                    ' number of pixels up. This keeps the polygon from collapsing onto the base
                    ' line, where it would have no area and could not be hit.
                    If XS(dh) = XF(dh) And zs(dh) = ZF(dh) Then
                        zs(dh) = ZF(dh) - BinaryResources.GetInt(3)
                    End If
                Next

                ReDim PTS(lastIndex * BinaryResources.GetInt(3) + BinaryResources.GetInt(0))
                For dh = BinaryResources.GetInt(1) To lastIndex
                    PTS(dh).X = XF(dh)
                    PTS(dh).Y = ZF(dh)
                Next

                ' Tips are copied in reverse into the slots after the bases, giving a non-crossing
                ' loop: along the ground, then back along the load profile.
                For dh = lastIndex To BinaryResources.GetInt(1) Step -1
                    PTS(lastIndex + lastIndex + BinaryResources.GetInt(0) - dh).X = XS(dh)
                    PTS(lastIndex + lastIndex + BinaryResources.GetInt(0) - dh).Y = zs(dh)
                Next
                Path.Reset()
                Path.AddLines(PTS)
                Path.CloseFigure()
                ' The label point is the first base pixel, and the reference point is the
                ' surcharge start in model units.
                DPath.LabelPoint.X = XF(BinaryResources.GetInt(1))
                DPath.LabelPoint.Y = ZF(BinaryResources.GetInt(1))
                DPath.ReferenceX = Sn.X1
                DPath.ReferenceY = Sn.Stages(SectionNumber).Z1
            End If
        End Sub
        ''' <summary>
        ''' Builds a two-point surcharge outline: a base at each end, X1/Z1 and X2/Z2, with a tip
        ''' offset by that end's loads times CurDrag. There is no surface following, and the same
        ''' zero-load nudge and reversed tip order are used as in the surface builder.
        ''' </summary>
        Sub GenerateFromSurchargeGeneral(ByRef Sn As SurchargeCalculations.Surcharge, ByRef Dr As StageHelpers.WallModel, ByVal SectionNumber As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByVal CurDrag As Double, ByRef PX As Integer, ByRef PY As Integer, ByRef DPath As PathShape)
            Dim qz As Integer
            Dim lastIndex As Integer
            Dim ySign As Integer
            Dim xMin As Double
            Dim yMax As Double
            Dim xScale, yScale As Double
            xScale = SC.XScale
            yScale = SC.YScale
            Dim xSign As Integer
            lastIndex = BinaryResources.GetInt(1)
            xSign = BinaryResources.GetInt(0)
            xMin = SC.Xmin
            ySign = -1
            yMax = SC.Ymax
            Dim startX As Integer = PX + (Sn.X1 - xMin) * xSign * xScale
            Dim startY As Integer = PY + (Sn.Stages(BinaryResources.GetInt(1)).Z1 - yMax) * ySign * yScale
            Dim isActive As Boolean = Sn.Stages(SectionNumber).IsActive
            Dim pointX(BinaryResources.GetInt(3) - 1) As Double
            Dim pointZ(BinaryResources.GetInt(3) - 1) As Double
            Dim loadX(BinaryResources.GetInt(3) - 1) As Double
            Dim loadZ(BinaryResources.GetInt(3) - 1) As Double

            ' End points and loads are filled only for on-wall surcharges or those that pass the
            ' IsSurface comparison. Otherwise the arrays keep their Double defaults, and the
            ' outline is built from those values.
            If Sn.IsOnWall Or If(Sn.IsSurface, 1, 0) = BinaryResources.GetInt(1) Then
                pointX(BinaryResources.GetInt(1)) = Sn.X1
                pointZ(BinaryResources.GetInt(1)) = Sn.Stages(SectionNumber).Z1
                loadX(BinaryResources.GetInt(1)) = Sn.Stages(SectionNumber).qX1
                loadZ(BinaryResources.GetInt(1)) = Sn.Stages(SectionNumber).qZ1
                Dim bound As Integer = Dr.Stages(SectionNumber).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                pointX(BinaryResources.GetInt(0)) = Sn.X2
                pointZ(BinaryResources.GetInt(0)) = Sn.Stages(SectionNumber).Z2
                loadZ(BinaryResources.GetInt(0)) = Sn.Stages(SectionNumber).qZ2
                loadX(BinaryResources.GetInt(0)) = Sn.Stages(SectionNumber).qX2
            End If

            lastIndex = BinaryResources.GetInt(0)
            Dim baseX As Integer()
            ReDim baseX(lastIndex)
            Dim baseY As Integer()
            ReDim baseY(lastIndex)
            Dim tipX As Integer()
            ReDim tipX(lastIndex)
            Dim tipY As Integer()
            ReDim tipY(lastIndex)

            For qz = BinaryResources.GetInt(1) To lastIndex
                ' The same model-to-pixel mapping as the other generators, with x from Xmin to the
                ' right and y from Ymax downward.
                baseX(qz) = PX + (pointX(qz) - xMin) * xScale
                baseY(qz) = PY + (yMax - pointZ(qz)) * yScale
                tipX(qz) = CInt(baseX(qz) - loadX(qz) * CurDrag)
                tipY(qz) = CInt(baseY(qz) - loadZ(qz) * CurDrag)
                If tipX(qz) = baseX(qz) And tipY(qz) = baseY(qz) Then
                    tipY(qz) = baseY(qz) - BinaryResources.GetInt(3)
                End If
            Next

            ReDim PTS(lastIndex * BinaryResources.GetInt(3) + BinaryResources.GetInt(0))
            For qz = BinaryResources.GetInt(1) To lastIndex
                PTS(qz).X = baseX(qz)
                PTS(qz).Y = baseY(qz)
            Next
            For qz = lastIndex To BinaryResources.GetInt(1) Step -1
                PTS(lastIndex + lastIndex + BinaryResources.GetInt(0) - qz).X = tipX(qz)
                PTS(lastIndex + lastIndex + BinaryResources.GetInt(0) - qz).Y = tipY(qz)
            Next

            Path.Reset()
            Path.AddLines(PTS)
            Path.CloseFigure()

        End Sub
        ''' <summary>
        ''' Builds the arrow-and-box outline of a line load at its position for stage SectionNumber.
        ''' The leader length is the rounded resultant of the two load components times CurDrag, and
        ''' the label text is that same resultant. PX and PY are the pixel origin.
        ''' </summary>
        Sub GenerateFromLineLoad(ByRef g As Graphics, ByVal Sn As LineLoads.LineLoad, ByVal SectionNumber As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByVal CurDrag As Double, ByRef PX As Integer, ByRef PY As Integer, ByRef DPath As PathShape)

            Dim xScale, yScale As Double
            Dim PXX As Double
            Dim Angleinx As Integer = BinaryResources.GetInt(19)
            Dim PScZ1, PScZ2 As Integer
            PXX = CurDrag
            Dim Pn As New Pen(Color.DimGray)
            Dim redBrush As New SolidBrush(Color.Red)

            xScale = SC.XScale
            yScale = SC.YScale
            Pn.Width = BinaryResources.GetFloat(0)
            PScZ1 = PX + (Sn.XPosition - SC.Xmin) * xScale
            PScZ2 = PY + (SC.Ymax - Sn.ZPositions(SectionNumber)) * yScale
            Pn.Color = Color.Red
            Dim loadAngle As Double
            Dim PXsqlZsq As Double
            Try
                ' Direction of the load vector from its components, via
                ' GeometryHelpers.FindAnglefromX. If that throws, loadAngle keeps its Double
                ' default.
                loadAngle = GeometryHelpers.FindAnglefromX(Sn.PxLoads(SectionNumber), Sn.PzLoads(SectionNumber), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            Catch ex As Exception

            End Try
            If Sn.PzLoads(SectionNumber) = BinaryResources.GetDouble(8) Then
                Dim dfssf As Double
                dfssf = Sn.PxLoads(SectionNumber)
                BinaryResources.GetDouble(8)
            End If
            ' Resultant magnitude from the horizontal and vertical components, using the
            ' BinaryResources exponents and rounded to the BinaryResources number of digits, so
            ' the label and the leader length agree.
            PXsqlZsq = Math.Round((Sn.PxLoads(SectionNumber) ^ BinaryResources.GetDouble(11) + Sn.PzLoads(SectionNumber) ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17), BinaryResources.GetInt(2))
            DPath.ReferenceX = Sn.XPosition
            DPath.ReferenceY = Sn.ZPositions(SectionNumber)

            DPath.LabelPoint.X = PScZ1
            DPath.LabelPoint.Y = PScZ2

            ' The gap before the arrow tip is a BinaryResources constant, and the head width is
            ' passed as Angleinx.
            GenerateFromLeader(g, PScZ1, PScZ2, PXsqlZsq * PXX, loadAngle, Angleinx, BinaryResources.GetDouble(8), CStr(PXsqlZsq), DPath)

        End Sub
        ''' <summary>
        ''' Load-group counterpart of GenerateFromLineLoad. It takes the group's X and Z, and its
        ''' HorizontalXPrimary and AxialPrimary components for the stage, and turns the leader to
        ''' follow the drawn inclination of the pile passed as Wal.
        ''' </summary>
        Sub GenerateFromLoadGroup(ByRef g As Graphics, ByVal Sn As Loads.LoadGroup, ByVal SectionNumber As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByVal CurDrag As Double, ByRef PX As Integer, ByRef PY As Integer, ByRef DPath As PathShape, ByRef Wal As MOD_Helical.Helical_Pile)

            Dim xScale, yScale As Double
            Dim PXX As Double
            Dim Angleinx As Integer = BinaryResources.GetInt(19)
            Dim PScZ1, PScZ2 As Integer
            PXX = CurDrag
            Dim Pn As New Pen(Color.DimGray)
            Dim redBrush As New SolidBrush(Color.Red)

            xScale = SC.XScale
            yScale = SC.YScale
            Pn.Width = BinaryResources.GetFloat(0)
            PScZ1 = PX + (Sn.X - SC.Xmin) * xScale
            PScZ2 = PY + (SC.Ymax - Sn.Z) * yScale
            Pn.Color = Color.Red
            Dim loadAngle As Double
            Dim PXsqlZsq As Double
            Try
                loadAngle = GeometryHelpers.FindAnglefromX(Sn.HorizontalXPrimary(SectionNumber), Sn.AxialPrimary(SectionNumber), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                ' The pile correction converts the pile angle to its on-screen angle: taking Atan
                ' of Tan times XScale over YScale accounts for unequal horizontal and vertical
                ' scales. If this throws, loadAngle keeps whatever the first step produced.
                loadAngle += Math.Atan(Math.Tan(BinaryResources.GetDouble(12) - Wal.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * SC.XScale / SC.YScale)
            Catch ex As Exception

            End Try
            PXsqlZsq = Math.Round((Sn.HorizontalXPrimary(SectionNumber) ^ BinaryResources.GetDouble(11) + Sn.AxialPrimary(SectionNumber) ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17), BinaryResources.GetInt(2))

            DPath.ReferenceX = Sn.X
            DPath.ReferenceY = Sn.Z

            DPath.LabelPoint.X = PScZ1
            DPath.LabelPoint.Y = PScZ2

            GenerateFromLeader(g, PScZ1, PScZ2, PXsqlZsq * PXX, loadAngle, Angleinx, BinaryResources.GetDouble(8), CStr(PXsqlZsq), DPath)


        End Sub
        ''' <summary>
        ''' Builds the outline of one trapezoidal load segment drawn beside a pile shaft. Its start
        ''' and finish depths along the shaft, Li and Lf, are each paired with a point pushed out by
        ''' that end's load. All segments of the loader share one load scale, set by the largest
        ''' load. Local coordinates measured from the pile are rotated by the pile axis angle and
        ''' mapped to pixels.
        ''' </summary>
        Sub GenerateFromLoadGroupTrap(ByRef g As Graphics, ByVal SnInd As Integer, ByRef Sn As SummaryTableBuilder.LoadCalculator, ByVal SectionNumber As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByVal CurDrag As Double, ByRef PX As Integer, ByRef PY As Integer, ByRef DPath As PathShape, ByRef Wal As MOD_Helical.Helical_Pile)

            Dim i As Integer
            Dim segment As Loads.StagedLoad = Sn.StageSegments(SnInd)
            Dim Pn As New Pen(Color.DimGray)
            Dim redBrush As New SolidBrush(Color.Red)

            Dim xScale, yScale As Double
            xScale = SC.XScale
            yScale = SC.YScale
            Pn.Width = BinaryResources.GetFloat(0)
            Dim xSign, ySign As Integer
            Dim xOrigin, yOrigin As Single
            Dim axe As Single
            ' axe is a BinaryResources constant minus the pile angle, and it is the rotation
            ' applied to every local point below.
            axe = BinaryResources.GetDouble(198) - Wal.Angle
            ' ReverseXAxis mirrors x about Xmax. DrawCurve switches to the top-down y mapping from
            ' Ymax with a negative sign, which matches the other generators.
            If Not SC.ReverseXAxis Then
                xSign = BinaryResources.GetInt(0)
                xOrigin = SC.Xmin
            Else
                xSign = -1
                xOrigin = SC.Xmax
            End If
            If Not SC.DrawCurve Then
                ySign = BinaryResources.GetInt(0)
                yOrigin = SC.Ymin
            Else
                ySign = -1
                yOrigin = SC.Ymax
            End If

            Dim maxWidth, maxQ As Single
            Dim stageIndex As Integer
            ' maxWidth is the widest part of the pile. For helical piles it covers the helix, the
            ' grout, an external pipe or the RC height. For non-helical shafts it is the largest
            ' section D, and for stone columns the largest diameter times tr.Scale. Each case
            ' starts from a BinaryResources floor. Any other GeneralType leaves maxWidth at zero.
            Select Case Wal.GeneralType

                Case 1
                    maxWidth = BinaryResources.GetFloat(20)
                    maxWidth = Math.Max(maxWidth, CountryLookup.HelicalAnchors(Wal.Index).Dp)
                    If Wal.ShaftIsGrouted Then maxWidth = Math.Max(maxWidth, Wal.ShaftGroutDiameter)
                    If CountryLookup.HelicalAnchors(Wal.Index).HasExternalPipe Then maxWidth = Math.Max(maxWidth, CountryLookup.HelicalAnchors(Wal.Index).ExternalPipe.Dp)
                    If CountryLookup.HelicalAnchors(Wal.Index).HasExternalRC Then maxWidth = Math.Max(maxWidth, CountryLookup.HelicalAnchors(Wal.Index).RC.Height)

                Case 0
                    maxWidth = BinaryResources.GetFloat(20)
                    For i = BinaryResources.GetInt(0) To Wal.Li.Count
                        If CountryLookup.NonHelicalSections(Wal.Li(i - BinaryResources.GetInt(0)).NonHelicalIndex).D > maxWidth Then maxWidth = CountryLookup.NonHelicalSections(Wal.Li(i - BinaryResources.GetInt(0)).NonHelicalIndex).D
                    Next
                Case 2
                    maxWidth = BinaryResources.GetFloat(20)

                    For i = BinaryResources.GetInt(0) To Wal.Li.Count
                        If CountryLookup.Project3D.StoneColumnSections(Wal.Li(i - BinaryResources.GetInt(0)).NonHelicalIndex).Diameter > maxWidth Then maxWidth = CountryLookup.Project3D.StoneColumnSections(Wal.Li(i - BinaryResources.GetInt(0)).NonHelicalIndex).Diameter
                    Next
                    maxWidth *= tr.Scale

            End Select

            ' maxQ is the largest absolute value of the four end loads over every segment, each
            ' read at the shared stage index or at SectionNumber. Scaling by it makes the heaviest
            ' segment reach loadScale, with the others proportionally smaller.
            For i = BinaryResources.GetInt(1) To Sn.StageSegments.Count - BinaryResources.GetInt(0)
                If Sn.StageSegments(i).IsSameAllStages Then
                    stageIndex = BinaryResources.GetInt(1)
                Else
                    stageIndex = SectionNumber
                End If
                maxQ = Math.Max(maxQ, Math.Max(Math.Max(Math.Max(Math.Abs(Sn.StageSegments(i).Qxf(stageIndex)), Math.Abs(Sn.StageSegments(i).Qxs(stageIndex))), Math.Abs(Sn.StageSegments(i).Qzf(stageIndex))), Math.Abs(Sn.StageSegments(i).Qzs(stageIndex))))
            Next
            ' This segment uses the shared stage index when it is the same in all stages, and
            ' otherwise uses the current stage.
            If segment.IsSameAllStages Then
                stageIndex = BinaryResources.GetInt(1)
            Else
                stageIndex = SectionNumber
            End If
            ' PTS is re-created here, so an inactive segment that does not take the branch below
            ' ends with all corners at the default point, and the outline collapses there.
            ReDim PTS(BinaryResources.GetInt(15) - 1)

            If segment.IsActive(stageIndex) Or segment.IsSameAllStages Then
                ' The offset distance used for the largest load is the greater of maxWidth and a
                ' BinaryResources pixel minimum converted back to model units, times tr.Span and
                ' divided by a BinaryResources factor.
                Dim loadScale As Single = Math.Max(maxWidth, BinaryResources.GetDouble(98) / tr.Span / xScale) * tr.Span / BinaryResources.GetDouble(11)
                Pn.Color = Color.Red
                ' Each corner is set in local coordinates: an offset across the shaft by the pile
                ' width, minus the load share. The load share is the load over maxQ, times
                ' loadScale, and the along-shaft distance is the depth minus the pile's Z. The
                ' corners alternate between loaded points and shaft-side points at the start and
                ' finish depths.
                Dim localX As Single = -maxWidth * tr.Span / BinaryResources.GetDouble(11) * xSign - loadScale * segment.Qxs(stageIndex) / maxQ
                Dim localZ As Single = segment.Li(stageIndex) - Wal.Z - loadScale * segment.Qzs(stageIndex) / maxQ

                ' The local point is rotated by axe and added to the pixel origin after the
                ' axis-origin shift. x and z are both scaled before rotating, and CInt rounds to
                ' whole pixels.
                PTS(BinaryResources.GetInt(1)).X = CInt(PX + -xOrigin * xSign * xScale + localX * xScale * Math.Cos(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)) - localZ * xScale * Math.Sin(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)))
                PTS(BinaryResources.GetInt(1)).Y = CInt(PY + -yOrigin * ySign * yScale + localZ * yScale * Math.Cos(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)) + localX * xScale * Math.Sin(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)))

                localX = -maxWidth * tr.Span / BinaryResources.GetDouble(11) * xSign
                localZ = segment.Li(stageIndex) - Wal.Z
                PTS(BinaryResources.GetInt(0)).X = CInt(PX + -xOrigin * xSign * xScale + localX * xScale * Math.Cos(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)) - localZ * xScale * Math.Sin(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)))
                PTS(BinaryResources.GetInt(0)).Y = CInt(PY + -yOrigin * ySign * yScale + localZ * yScale * Math.Cos(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)) + localX * xScale * Math.Sin(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)))

                localX = -maxWidth * tr.Span / BinaryResources.GetDouble(11) * xSign - loadScale * segment.Qxf(stageIndex) / maxQ
                localZ = segment.Lf(stageIndex) - Wal.Z - loadScale * segment.Qzf(stageIndex) / maxQ
                PTS(BinaryResources.GetInt(2)).X = CInt(PX + -xOrigin * xSign * xScale + localX * xScale * Math.Cos(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)) - localZ * xScale * Math.Sin(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)))
                PTS(BinaryResources.GetInt(2)).Y = CInt(PY + -yOrigin * ySign * yScale + localZ * yScale * Math.Cos(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)) + localX * xScale * Math.Sin(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)))

                localX = -maxWidth * tr.Span / BinaryResources.GetDouble(11) * xSign
                localZ = segment.Lf(stageIndex) - Wal.Z
                PTS(BinaryResources.GetInt(3)).X = CInt(PX + -xOrigin * xSign * xScale + localX * xScale * Math.Cos(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)) - localZ * xScale * Math.Sin(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)))
                PTS(BinaryResources.GetInt(3)).Y = CInt(PY + -yOrigin * ySign * yScale + localZ * yScale * Math.Cos(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)) + localX * xScale * Math.Sin(axe / BinaryResources.GetFloat(59) * BinaryResources.GetDouble(10)))
            End If
            Path.Reset()
            Path.AddLines(PTS)
            Path.CloseFigure()
        End Sub
        ''' <summary>
        ''' Builds a diamond outline around a data point, and when Sg is set at the end, an
        ''' extension that covers the label. px and PY are model coordinates; SectionNumber and
        ''' PStart are the horizontal and vertical pixel origins.
        ''' </summary>
        Sub GenerateFromPoint(ByRef gr As Graphics, ByRef pt As GraphDrawing2.SeriesStyle, ByRef SC As GraphDrawing2.GraphSettings, ByRef px As Double, ByRef PY As Double, ByRef SectionNumber As Integer, ByRef PStart As Integer, ByRef DPath As PathShape)
            Dim qrst01 As Integer
            Dim xScale As Double
            Dim yScale As Double
            Dim ysx As Integer
            Dim GenFont As New Font(TextDecoder.Decode("", 57987), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
            xScale = SC.XScale
            yScale = SC.YScale
            Dim logXmin As Double
            ' logXmin is set only when Xmin reaches the BinaryResources threshold, and it stays 0
            ' otherwise. A log x axis then measures from log(Xmin) in the base given by
            ' BinaryResources.
            If SC.Xmin >= BinaryResources.GetDouble(85) Then logXmin = Math.Log(SC.Xmin, BinaryResources.GetDouble(85))
            Dim blackBrush As New SolidBrush(Color.Black)
            Dim pointX As Integer
            Dim pointY As Integer
            Dim labelText As String = Nothing
            Dim Sg As Boolean
            Sg = CBool(BinaryResources.GetInt(1))
            pointX = pt.MarkerSize + BinaryResources.GetInt(16)
            pointY = pointX

            Try
                Dim xSign As Integer
                Dim ySign As Integer
                Dim markerHalfSize As Double
                Dim yOrigin, xOrigin As Double
                If Not SC.ReverseXAxis Then
                    xSign = BinaryResources.GetInt(0)
                    xOrigin = SC.Xmin
                Else
                    xSign = -1
                    xOrigin = SC.Xmax
                End If
                If Not SC.DrawCurve Then
                    ySign = BinaryResources.GetInt(0)
                    yOrigin = SC.Ymin
                Else

                    ySign = -1
                    yOrigin = SC.Ymax
                End If
                ' With DrawCurve set, pointY is PStart plus (Ymax minus PY) times yScale. For
                ' example, PStart 20, Ymax 10, PY 4 and yScale 10 give 80, the same mapping the
                ' support builders use.
                pointX = SectionNumber + (px - xOrigin) * xSign * xScale
                If SC.LogXAxis Then

                    pointX = SectionNumber + (Math.Log(px, BinaryResources.GetDouble(85)) - logXmin) * xSign * xScale
                End If

                pointY = PStart + (PY - yOrigin) * ySign * yScale

                ' The reference point is the data point in model units, and the label point is its
                ' pixel position.
                DPath.ReferenceX = px
                DPath.ReferenceY = PY
                ' Sg starts at one BinaryResources Boolean and switches to the other when the
                ' series shows a caption or data labels.
                If pt.ShowCaption Or pt.ShowDataLabels Then Sg = CBool(BinaryResources.GetInt(0))
                If pt.LineWidth = 0 Then
                    qrst01 = pointX + BinaryResources.GetInt(0)
                    ysx = pointY + BinaryResources.GetInt(0)
                End If
                Select Case pt.LineWidth
                    Case BinaryResources.GetInt(1)
                End Select

                ' The label text depends on which of ShowCaption and ShowDataLabels pass their
                ' tests: both values, only y, or only x, each rounded to the BinaryResources
                ' number of digits. The Sg extension measures this text for its width.
                If pt.ShowCaption And pt.ShowDataLabels Then

                    labelText = TextDecoder.Decode("", 63367) & CStr(Math.Round(px, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 63491) & CStr(Math.Round(PY, BinaryResources.GetInt(3))) & TextDecoder.Decode("", 62243)
                ElseIf If(pt.ShowCaption, 1, 0) = BinaryResources.GetInt(1) And pt.ShowDataLabels Then
                    labelText = CStr(Math.Round(PY, BinaryResources.GetInt(3)))
                ElseIf pt.ShowCaption And If(pt.ShowDataLabels, 1, 0) = BinaryResources.GetInt(1) Then

                    labelText = Math.Round(px, BinaryResources.GetInt(3)).ToString()
                End If

                DPath.LabelPoint.X = pointX
                DPath.LabelPoint.Y = pointY
                ReDim PTS(BinaryResources.GetInt(15) - 1)
                ' The diamond half-size is MarkerSize divided by a BinaryResources factor plus a
                ' margin, but never less than a BinaryResources minimum, so even tiny markers stay
                ' clickable.
                markerHalfSize = Math.Max(pt.MarkerSize / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(9), BinaryResources.GetDouble(11))
                PTS(BinaryResources.GetInt(1)).X = pointX
                PTS(BinaryResources.GetInt(0)).X = pointX + markerHalfSize
                PTS(BinaryResources.GetInt(3)).X = pointX
                PTS(BinaryResources.GetInt(2)).X = pointX - markerHalfSize

                PTS(BinaryResources.GetInt(1)).Y = pointY - markerHalfSize
                PTS(BinaryResources.GetInt(0)).Y = pointY
                PTS(BinaryResources.GetInt(3)).Y = pointY + markerHalfSize
                PTS(BinaryResources.GetInt(2)).Y = pointY

                ' When Sg holds, PTS is enlarged, keeping the diamond, and points are added that
                ' lead left by a BinaryResources distance, up past the label and across by the
                ' measured text width. The outline then covers where the label is drawn.
                If Sg Then
                    ReDim Preserve PTS(BinaryResources.GetInt(20) - 1)
                    PTS(BinaryResources.GetInt(15)).X = PTS(BinaryResources.GetInt(1)).X
                    PTS(BinaryResources.GetInt(15)).Y = PTS(BinaryResources.GetInt(1)).Y
                    PTS(BinaryResources.GetInt(16)).X = pointX - BinaryResources.GetInt(42)
                    PTS(BinaryResources.GetInt(16)).Y = PTS(BinaryResources.GetInt(15)).Y
                    Dim s1 As SizeF = gr.MeasureString(labelText, GenFont)
                    PTS(BinaryResources.GetInt(17)).X = PTS(BinaryResources.GetInt(16)).X
                    PTS(BinaryResources.GetInt(17)).Y = pointY - BinaryResources.GetInt(26)
                    PTS(BinaryResources.GetInt(18)).X = PTS(BinaryResources.GetInt(17)).X + s1.ToPointF.X
                    PTS(BinaryResources.GetInt(18)).Y = PTS(BinaryResources.GetInt(17)).Y
                    PTS(BinaryResources.GetInt(19)).X = PTS(BinaryResources.GetInt(18)).X
                    PTS(BinaryResources.GetInt(19)).Y = PTS(BinaryResources.GetInt(15)).Y


                End If
                ' Path.Reset comes after all geometry, so an exception earlier in the Try leaves
                ' the previous outline in place.
                Path.Reset()
                Path.AddLines(PTS)
                Path.CloseFigure()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Builds a thin band around a segment between two data points. The four corners are placed
        ''' at a BinaryResources pixel height above and below the segment, passed through
        ''' GeometryHelpers.Offset_Path, and copied into Path without CloseFigure.
        ''' </summary>
        Sub GenerateFromLine(ByRef gr As Graphics, ByRef pt As GraphDrawing2.SeriesStyle, ByRef SC As GraphDrawing2.GraphSettings, ByRef px1 As Double, ByRef py1 As Double, ByRef px2 As Double, ByRef py2 As Double, ByRef SectionNumber As Integer, ByRef PStart As Integer, ByRef DPath As PathShape)
            Dim xa, yA, xb, yb As Integer
            Dim pq01 As Integer

            Dim xScale As Double
            Dim yScale As Double

            xScale = SC.XScale
            yScale = SC.YScale
            Dim logXmin As Double
            If SC.Xmin >= BinaryResources.GetDouble(85) Then logXmin = Math.Log(SC.Xmin, BinaryResources.GetDouble(85))
            Try
                Dim xSign As Integer
                Dim ySign As Integer
                Dim xOrigin As Double
                Dim yOrigin As Double
                If Not SC.ReverseXAxis Then
                    xSign = BinaryResources.GetInt(0)
                    xOrigin = SC.Xmin
                Else
                    xSign = -1
                    xOrigin = SC.Xmax
                End If
                If Not SC.DrawCurve Then
                    ySign = BinaryResources.GetInt(0)
                    yOrigin = SC.Ymin
                Else

                    ySign = -1
                    yOrigin = SC.Ymax
                End If
                xa = SectionNumber + (px1 - xOrigin) * xSign * xScale
                If SC.LogXAxis Then

                    xa = SectionNumber + (Math.Log(px1, BinaryResources.GetDouble(85)) - logXmin) * xSign * xScale
                End If
                yA = PStart + (py1 - yOrigin) * ySign * yScale
                ' The second point's x is measured from px1 rather than from the axis origin, and
                ' likewise its y from py1 rather than from the y origin.
                xb = SectionNumber + (px2 - px1) * xSign * xScale
                If SC.LogXAxis Then

                    xb = SectionNumber + (Math.Log(px2, BinaryResources.GetDouble(85)) - Math.Log(px1, BinaryResources.GetDouble(85))) * xSign * xScale
                End If
                yb = PStart + (py2 - py1) * ySign * yScale
                DPath.ReferenceX = px1
                DPath.ReferenceY = py1
                ' When the second point comes out left of or above the first, both are shifted by
                ' the absolute value of the second before the band is built.
                If xb < xa Then
                    xa = xa + Math.Abs(xb)
                    xb = xb + Math.Abs(xb)
                End If
                If yb < yA Then
                    yA = yA + (Math.Abs(yb) + BinaryResources.GetInt(16))
                    yb = yb + (Math.Abs(yb) + BinaryResources.GetInt(16))
                End If
                DPath.LabelPoint.X = xa
                DPath.LabelPoint.Y = yA

                Dim pathX(BinaryResources.GetInt(15) - 1) As Double
                Dim pathY(BinaryResources.GetInt(15) - 1) As Double
                pathX(BinaryResources.GetInt(1)) = xa
                pathX(BinaryResources.GetInt(0)) = xb
                pathX(BinaryResources.GetInt(3)) = xb
                pathX(BinaryResources.GetInt(2)) = xa
                pathY(BinaryResources.GetInt(1)) = yA + BinaryResources.GetInt(0)
                pathY(BinaryResources.GetInt(0)) = yb + BinaryResources.GetInt(0)
                pathY(BinaryResources.GetInt(3)) = yb - BinaryResources.GetInt(0)
                pathY(BinaryResources.GetInt(2)) = yA - BinaryResources.GetInt(0)
                Try
                    Dim f1 As Double = BinaryResources.GetDouble(9)
                    ' Offset_Path receives the same arrays as input and output, together with the
                    ' BinaryResources distance f1. Only the slots up to the BinaryResources end
                    ' index are copied into PTS afterwards.
                    GeometryHelpers.Offset_Path(pathX, pathY, pathX, pathY, f1, CBool(BinaryResources.GetInt(0)))
                    ReDim PTS(BinaryResources.GetInt(15) - 1)
                    For pq01 = BinaryResources.GetInt(1) To BinaryResources.GetInt(2)
                        PTS(pq01).X = pathX(pq01)
                        PTS(pq01).Y = pathY(pq01)
                    Next
                    Path.Reset()
                    Path.AddLines(PTS)
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Builds the clickable area of a boring. In the normal layout it is a narrow column at the
        ''' boring's X, from its top elevation down to the bottom of the graph, with a tab as wide
        ''' as the measured name. In the side layout (showBoringOnSide) it is a layer table placed
        ''' at the section's first surface x, wide enough for the longest measured text line. Tick
        ''' moves that table to the left of the x.
        ''' </summary>
        Sub GenerateFromBoringSection(ByRef g As Graphics, ByVal tr As BoringHelpers.Boring, ByVal SC As GraphDrawing2.GraphSettings, ByVal stageNumber As Integer, ByRef NewPro As SummaryTableBuilder.DesignSection, ByRef SectionNumber As Integer, ByRef PY As Integer, ByRef DPath As PathShape, ByRef GenFont As Font, ByRef GenLayerFont As Font, ByVal showBoringOnSide As Boolean, ByRef Tick As Boolean, ByRef LayersArr As List(Of EarthPressure.SoilLayer2))
            Dim boxLeft As Integer
            Dim boxTop As Integer
            Dim NewY As Integer
            Dim xScale As Double
            Dim yScale As Double
            xScale = SC.XScale
            yScale = SC.YScale

            Dim boxWidth As Integer = BinaryResources.GetInt(21)
            Dim tbw As Double = Math.Max(tr.Z, tr.EL(BinaryResources.GetInt(0)))

            If Not showBoringOnSide Then

                ' The box top is the boring's top elevation, the EL entry at the BinaryResources
                ' index, mapped from Ymax down.
                boxTop = PY + (SC.Ymax - tr.EL(BinaryResources.GetInt(0))) * yScale
                NewY = PY + (SC.Ymax - SC.Ymin) * yScale

                ' The column is centred on the boring's X by subtracting the box width divided by
                ' a BinaryResources factor.
                boxLeft = SectionNumber + (tr.X - SC.Xmin) * xScale - boxWidth / BinaryResources.GetDouble(11)
                Dim nameWidth As Integer = g.MeasureString(tr.Name, GenFont).ToPointF.X
                Dim BXsd As SizeF = g.MeasureString(tr.Name, GenFont)
                Dim labelBaseY As Integer = PY + (SC.Ymax - tr.EL(BinaryResources.GetInt(0))) * yScale

                DPath.ReferenceX = tr.X
                DPath.ReferenceY = tr.EL(BinaryResources.GetInt(0))

                ReDim PTS(BinaryResources.GetInt(19) - 1)
                PTS(BinaryResources.GetInt(1)).X = boxLeft
                PTS(BinaryResources.GetInt(0)).X = PTS(BinaryResources.GetInt(1)).X
                PTS(BinaryResources.GetInt(3)).X = boxLeft + boxWidth
                PTS(BinaryResources.GetInt(2)).X = PTS(BinaryResources.GetInt(3)).X

                ' The name tab spreads the measured name width on both sides of the box, and its
                ' height reaches a BinaryResources offset above the label base.
                PTS(BinaryResources.GetInt(17)).X = PTS(BinaryResources.GetInt(1)).X - nameWidth / BinaryResources.GetDouble(11)
                PTS(BinaryResources.GetInt(15)).X = PTS(BinaryResources.GetInt(1)).X + nameWidth / BinaryResources.GetDouble(11) + boxWidth
                PTS(BinaryResources.GetInt(16)).X = PTS(BinaryResources.GetInt(15)).X
                PTS(BinaryResources.GetInt(18)).X = PTS(BinaryResources.GetInt(17)).X

                PTS(BinaryResources.GetInt(1)).Y = boxTop

                PTS(BinaryResources.GetInt(18)).Y = PTS(BinaryResources.GetInt(1)).Y
                PTS(BinaryResources.GetInt(17)).Y = labelBaseY - BinaryResources.GetInt(26)
                PTS(BinaryResources.GetInt(16)).Y = PTS(BinaryResources.GetInt(17)).Y
                PTS(BinaryResources.GetInt(15)).Y = PTS(BinaryResources.GetInt(1)).Y
                PTS(BinaryResources.GetInt(2)).Y = PTS(BinaryResources.GetInt(1)).Y

                DPath.LabelPoint.X = (boxLeft + boxWidth / BinaryResources.GetDouble(11))
                DPath.LabelPoint.Y = boxTop

                ' The column's bottom is the pixel of Ymin, but never above the top. A boring
                ' whose top lies below the graph bottom therefore collapses to a zero-height
                ' column rather than an inverted one.
                PTS(BinaryResources.GetInt(0)).Y = PY + (SC.Ymax - SC.Ymin) * yScale
                PTS(BinaryResources.GetInt(0)).Y = Math.Max(PTS(BinaryResources.GetInt(0)).Y, PTS(BinaryResources.GetInt(1)).Y)
                PTS(BinaryResources.GetInt(3)).Y = PTS(BinaryResources.GetInt(0)).Y


            Else

                Dim Nlayers As Integer
                Nlayers = tr.Nlayers()
                Dim Counter As Integer
                Dim strength, friction As Double
                Dim strengthLabel As String

                Dim LNS(Nlayers) As String
                Dim LB(Nlayers) As String
                Dim Ldt(Nlayers) As String
                Dim Y1(Nlayers) As Double, Y2(Nlayers) As Double

                boxTop = PY + (SC.Ymax - tr.EL(BinaryResources.GetInt(0))) * yScale
                NewY = Math.Abs(SC.Ymax - SC.Ymin) * yScale + PY

                ' The side table starts at the x of the first left-surface point of the first
                ' stage, not at the boring's X.
                boxLeft = SectionNumber + (NewPro.Stages(BinaryResources.GetInt(1)).LeftSurface(BinaryResources.GetInt(1)).X - SC.Xmin) * xScale

                ' Each layer contributes its name, a unit-weight line, a strength line and a
                ' friction line, and the table width grows to the widest of them as measured with
                ' the two fonts.
                For Counter = BinaryResources.GetInt(0) To Nlayers
                    strength = Math.Round(LayersArr(tr.MyLayerIndex(Counter)).Cohesion, BinaryResources.GetInt(1))
                    friction = Math.Round(LayersArr(tr.MyLayerIndex(Counter)).FrictionAngle, BinaryResources.GetInt(3))
                    strengthLabel = TextDecoder.Decode("", 59192)

                    ' For layers of the BinaryResources soil type, the stage's UndrainedAnalysis
                    ' sets the label and values. Effective keeps cohesion and friction. Undrained
                    ' uses the undrained shear strength and replaces friction with a
                    ' BinaryResources constant. EffectiveWithUndrainedParams uses the undrained
                    ' strength for each such layer and replaces friction only when the layer is
                    ' flagged IsUndrained.
                    If LayersArr(tr.MyLayerIndex(Counter)).SoilType = BinaryResources.GetInt(0) Then

                        Select Case NewPro.Stages(stageNumber).UndrainedAnalysis
                            Case AnalysisModeEnum.Effective
                                strengthLabel = TextDecoder.Decode("", 57874)
                                strength = LayersArr(tr.MyLayerIndex(Counter)).Cohesion
                                friction = LayersArr(tr.MyLayerIndex(Counter)).FrictionAngle
                            Case AnalysisModeEnum.Undrained
                                strengthLabel = TextDecoder.Decode("", 63227)
                                strength = LayersArr(tr.MyLayerIndex(Counter)).UndrainedShearStrength
                                friction = BinaryResources.GetDouble(8)
                            Case AnalysisModeEnum.EffectiveWithUndrainedParams
                                strengthLabel = TextDecoder.Decode("", 59216)
                                strength = LayersArr(tr.MyLayerIndex(Counter)).UndrainedShearStrength
                                If LayersArr(tr.MyLayerIndex(Counter)).IsUndrained Then
                                    friction = BinaryResources.GetDouble(8)
                                End If
                        End Select

                    End If


                    Ldt(Counter) = TextDecoder.Decode("", 59815)
                    Ldt(Counter) = Ldt(Counter) + CStr(Math.Round(LayersArr(tr.MyLayerIndex(Counter)).UnitWeightTotal, BinaryResources.GetInt(2)))
                    Ldt(Counter) = Ldt(Counter) + TextDecoder.Decode("", 62900) & NewPro.ProjectInfo.Coating

                    ' The strength line is built and measured only when strength exceeds the
                    ' BinaryResources constant; the friction line is measured on the same
                    ' condition for friction.
                    If strength > BinaryResources.GetDouble(8) Then
                        LB(Counter) = strengthLabel
                        LB(Counter) = LB(Counter) + CStr(Math.Round(strength, BinaryResources.GetInt(0)))
                        LB(Counter) = LB(Counter) + TextDecoder.Decode("", 62900) & NewPro.ProjectInfo.Thickness
                    End If
                    LNS(Counter) = TextDecoder.Decode("", 62850)
                    LNS(Counter) = LNS(Counter) + CStr(Math.Round(friction, BinaryResources.GetInt(2)))
                    LNS(Counter) = LNS(Counter) + TextDecoder.Decode("", 63032)

                    boxWidth = Math.Max(boxWidth, g.MeasureString(LayersArr(tr.MyLayerIndex(Counter)).Name, GenFont).Width)
                    boxWidth = Math.Max(boxWidth, g.MeasureString(Ldt(Counter), GenLayerFont).Width)


                    Y1(Counter) = strength
                    Y2(Counter) = friction

                    If strength > BinaryResources.GetDouble(8) Then
                        boxWidth = Math.Max(boxWidth, g.MeasureString(LB(Counter), GenLayerFont).Width)
                    End If
                    If friction > BinaryResources.GetDouble(8) Then
                        boxWidth = Math.Max(boxWidth, g.MeasureString(LNS(Counter), GenLayerFont).Width)
                    End If
                Next
                ' A fixed BinaryResources margin is added once after measuring, and Tick then
                ' shifts the box left by the full resulting width.
                boxWidth = boxWidth + BinaryResources.GetInt(42)

                If Tick Then boxLeft = boxLeft - boxWidth
                ReDim PTS(BinaryResources.GetInt(15) - 1)

                PTS(BinaryResources.GetInt(1)).X = boxLeft
                PTS(BinaryResources.GetInt(0)).X = PTS(BinaryResources.GetInt(1)).X
                PTS(BinaryResources.GetInt(3)).X = boxLeft + boxWidth
                PTS(BinaryResources.GetInt(2)).X = PTS(BinaryResources.GetInt(3)).X

                PTS(BinaryResources.GetInt(1)).Y = boxTop
                ' The table's bottom is the lower of its top and the graph bottom, so the box
                ' never turns upside down.
                PTS(BinaryResources.GetInt(0)).Y = Math.Max(PTS(BinaryResources.GetInt(1)).Y, NewY)
                PTS(BinaryResources.GetInt(3)).Y = PTS(BinaryResources.GetInt(0)).Y
                PTS(BinaryResources.GetInt(2)).Y = PTS(BinaryResources.GetInt(1)).Y

            End If

            Path.Reset()
            Path.AddLines(PTS)
            Path.CloseFigure()
        End Sub
        ''' <summary>
        ''' Builds the clickable outline of a groundwater table at elevation GWSimple.Z. A band
        ''' spans the full graph width, or the x range from yer to reg when FromSurface holds, and
        ''' it is combined with the water-level marker centred on the band. A level above tr.Top or
        ''' below tr.Bottom leaves PTS at its defaults.
        ''' </summary>
        Sub GenerateFromGroundWaterTable(ByRef g As Graphics, ByVal GWSimple As FlowBoundaryHelpers.AnalysisOptions, ByVal Stage As StageListHelpers.StageSettings, ByVal SN As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByRef FromSurface As Boolean, ByRef yer As Double, ByRef reg As Double, ByRef SectionNumber As Integer, ByRef PY As Integer, ByRef DPath As PathShape, ByRef designSection As SummaryTableBuilder.DesignSection)
            Dim p1 As New Pen(Color.DimGray)
            Dim p2 As New SolidBrush(Color.LightBlue)
            Dim xScale As Double
            Dim yScale As Double
            xScale = SC.XScale
            yScale = SC.YScale
            Dim xSign As Integer
            Dim x1 As Integer
            Dim z1 As Integer
            Dim xOrigin As Double
            xSign = BinaryResources.GetInt(0)
            xOrigin = SC.Xmin

            p1.Width = BinaryResources.GetFloat(0)
            p1.Color = Color.Blue
            ' PTS must be sized before GenerateFromWaterMark runs, because that routine writes
            ' marker points into it without resizing.
            ReDim PTS(BinaryResources.GetInt(22) - 1)
            x1 = SectionNumber + (SC.Xmin - xOrigin) * xSign * xScale
            Dim xmax As Integer = SectionNumber + (SC.Xmax - SC.Xmin) * xSign * xScale
            DPath.ReferenceX = SC.Xmin
            If FromSurface Then
                x1 = SectionNumber + (yer - xOrigin) * xSign * xScale
                xmax = SectionNumber + (reg - xOrigin) * xSign * xScale
                DPath.ReferenceX = yer
            End If
            ' Band y from the water elevation: with PY 20, Ymax 10, Z 6 and yScale 10, z1 is 60.
            ' z5 equals z1, so the marker is centred on the band's line.
            z1 = PY + (SC.Ymax - GWSimple.Z) * yScale
            Dim z5 As Integer = z1
            DPath.ReferenceY = GWSimple.Z
            If Not (GWSimple.Z > tr.Top Or GWSimple.Z < tr.Bottom) Then
                GenerateFromWaterMark(g, CInt((x1 + xmax) / BinaryResources.GetDouble(11)), CInt((z1 + z5) / BinaryResources.GetDouble(11)))
                ' The band writes four corner slots a BinaryResources step above and below z1. The
                ' marker owns the other slots, so the closed figure passes through both in slot
                ' order.
                PTS(BinaryResources.GetInt(1)).X = x1

                PTS(BinaryResources.GetInt(1)).Y = z1 - BinaryResources.GetInt(0)
                PTS(BinaryResources.GetInt(16)).Y = z1 - BinaryResources.GetInt(0)
                PTS(BinaryResources.GetInt(16)).X = xmax

                PTS(BinaryResources.GetInt(17)).X = xmax
                PTS(BinaryResources.GetInt(17)).Y = z1 + BinaryResources.GetInt(0)
                PTS(BinaryResources.GetInt(21)).X = x1
                PTS(BinaryResources.GetInt(21)).Y = z1 + BinaryResources.GetInt(0)
            End If
            DPath.LabelPoint.X = x1
            DPath.LabelPoint.Y = z1
            Path.Reset()
            Path.AddLines(PTS)
            Path.CloseFigure()

        End Sub
        ''' <summary>
        ''' Writes the points of a water-level marker centred at (xcn, ycn) into PTS: a point below
        ''' the centre, two upper corners VL6 pixels apart and raised by VL5, and further points
        ''' offset by VL5 and by a BinaryResources depth. It neither resizes PTS nor touches Path,
        ''' so GenerateFromGroundWaterTable must call it after sizing PTS and before building Path.
        ''' </summary>
        Sub GenerateFromWaterMark(ByRef gr As Graphics, ByVal xcn As Integer, ByVal ycn As Integer)
            Dim p1 As New Pen(Color.Blue)
            Dim p2 As New SolidBrush(Color.LightBlue)
            Dim VL1 As Integer
            Dim VL2 As Integer
            Dim VL3 As Integer
            Dim VL4 As Integer
            Dim VL5 As Integer
            Dim VL6 As Integer

            VL5 = BinaryResources.GetInt(15)
            VL6 = BinaryResources.GetInt(42)
            VL1 = xcn - VL6 / BinaryResources.GetDouble(11)
            VL2 = xcn + VL6 / BinaryResources.GetDouble(11)
            VL3 = ycn - VL6 / BinaryResources.GetDouble(11) - VL5
            VL4 = ycn - VL5

            PTS(BinaryResources.GetInt(0)).X = xcn - BinaryResources.GetInt(0)
            PTS(BinaryResources.GetInt(3)).X = VL1
            PTS(BinaryResources.GetInt(2)).X = VL2
            PTS(BinaryResources.GetInt(15)).X = xcn + BinaryResources.GetInt(0)

            PTS(BinaryResources.GetInt(0)).Y = ycn - BinaryResources.GetInt(0)
            PTS(BinaryResources.GetInt(3)).Y = VL3
            PTS(BinaryResources.GetInt(2)).Y = VL3
            PTS(BinaryResources.GetInt(15)).Y = ycn - BinaryResources.GetInt(0)

            PTS(BinaryResources.GetInt(18)).X = PTS(BinaryResources.GetInt(2)).X + VL5
            PTS(BinaryResources.GetInt(19)).X = xcn
            PTS(BinaryResources.GetInt(20)).X = PTS(BinaryResources.GetInt(3)).X - VL5


            PTS(BinaryResources.GetInt(18)).Y = ycn + BinaryResources.GetInt(0)
            PTS(BinaryResources.GetInt(19)).Y = ycn + BinaryResources.GetInt(18)
            PTS(BinaryResources.GetInt(20)).Y = ycn + BinaryResources.GetInt(0)

        End Sub
        ''' <summary>
        ''' Delegates to the custom water surface's own GenerateDetectionPaths. DPath is passed on
        ''' to be filled, and the bearing layer at the BinaryResources index of
        ''' CountryLookup.Project3D.DesignSections(DsI) serves as the point style. This shape's own
        ''' Path is not rebuilt here.
        ''' </summary>
        Sub GenerateFromGroundWaterSurface(ByRef g As Graphics, ByVal GWSurface As FlowBoundaryHelpers.AnalysisOptions, ByVal SN As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByRef px As Integer, ByRef PY As Integer, ByRef DPath As PathShape, ByRef DsI As Integer)
            GWSurface.CustomSurface.GenerateDetectionPaths(px, PY, SC, DPath, CountryLookup.Project3D.DesignSections(DsI).BearingLayers(BinaryResources.GetInt(1)), DsI, g)
        End Sub
        ''' <summary>
        ''' Delegates to the surface line's GenerateDetectionPaths, which fills DPath using the
        ''' NewPoint style, the pixel origin px and PY, and DsI.
        ''' </summary>
        Sub GenerateFromSurfaceLine(ByRef g As Graphics, ByVal GWSurface As SurfaceLineModule.SurfaceLine, ByVal SN As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef tr As ProjectInfoHelper.ProjectInfo2, ByRef px As Integer, ByRef PY As Integer, ByRef DPath As PathShape, ByRef DsI As Integer, ByRef NewPoint As GraphDrawing2.SeriesStyle)
            GWSurface.GenerateDetectionPaths(px, PY, SC, DPath, NewPoint, DsI, g)
        End Sub

        ''' <summary>
        ''' Appends to the given path an arc of radius CD around (ax1, py1), running from angle1 to
        ''' angle2, followed by two strokes of an arrowhead at the angle2 end. mh and the step
        ''' Angleinx take the sign of angle2 minus angle1, so the arc runs in either direction. bq
        ''' and fv set a pen, and the arc is added to gp, not to Path.
        ''' </summary>
        Sub GenerateFromLeaderAngle(ByRef gp As Drawing2D.GraphicsPath, ByVal ax1 As Double, ByVal py1 As Double, ByVal angle1 As Double, ByVal angle2 As Double, ByVal bq As Integer, ByVal bh As Double, ByVal CD As Double, ByVal txt As String, ByVal fv As Color)

            Dim om1 As Double
            Dim Angleinx As Double = BinaryResources.GetDouble(3400)
            Dim p1, p2, ptA1, ptB1, ptA2, ptA3, ptA4, ptA5, ptB2, ptB3, ptB4, ptB5 As Point
            Dim cos1 As Double
            Dim sin1 As Double
            Dim cos2 As Double
            Dim sin2 As Double
            Dim mh As Double = bh / BinaryResources.GetDouble(11)
            mh = mh * (angle2 - angle1) / Math.Abs(angle2 - angle1)
            cos1 = Math.Cos(angle1)
            sin1 = Math.Sin(angle1)
            cos2 = Math.Cos(angle2)
            sin2 = Math.Sin(angle2)

            Try
                Dim midAngle As Double = (angle1 + angle2) / BinaryResources.GetDouble(11)
                om1 = angle1
                Dim ra As New Pen(Color.Black)
                ra.Width = bq
                ra.Color = fv
                ra.DashStyle = CType(BinaryResources.GetInt(1), Drawing2D.DashStyle)
                Dim xA1 As Double = ax1 + CD * Math.Cos(angle1)
                Dim yA1 As Double = py1 + CD * Math.Sin(angle1)
                Dim xB1, yB1 As Double
                Dim xA2 As Double = ax1 + (CD - mh) * Math.Cos(angle1)
                Dim yA2 As Double = py1 + (CD - mh) * Math.Sin(angle1)
                Dim xA3 As Double = xA2 - mh * Math.Sin(angle1)
                Dim yA3 As Double = yA2 + mh * Math.Cos(angle1)
                Dim xA4 As Double = ax1 + (CD + mh) * Math.Cos(angle1)
                Dim yA4 As Double = py1 + (CD + mh) * Math.Sin(angle1)
                Dim xA5 As Double = xA4 - mh * Math.Sin(angle1)
                Dim yA5 As Double = yA4 + mh * Math.Cos(angle1)
                xB1 = ax1 + CD * Math.Cos(angle2)
                yB1 = py1 + CD * Math.Sin(angle2)
                Dim xB2 As Double = ax1 + (CD - mh) * Math.Cos(angle2)
                Dim yB2 As Double = py1 + (CD - mh) * Math.Sin(angle2)
                Dim xB3 As Double = xB2 + mh * Math.Sin(angle2)
                Dim yB3 As Double = yB2 - mh * Math.Cos(angle2)
                Dim xB4 As Double = ax1 + (CD + mh) * Math.Cos(angle2)
                Dim yB4 As Double = py1 + (CD + mh) * Math.Sin(angle2)
                Dim xB5 As Double = xB4 + mh * Math.Sin(angle2)
                Dim yB5 As Double = yB4 - mh * Math.Cos(angle2)
                Angleinx = Angleinx * (angle2 - angle1) / Math.Abs(angle2 - angle1)
                ' The arc is approximated by chords of one step each. The final chord is added
                ' separately so that the arc ends exactly at angle2 even when the range is not a
                ' whole number of steps.
                For om1 = angle1 To angle2 - Angleinx Step Angleinx
                    p1.X = ax1 + CD * Math.Cos(om1)
                    p1.Y = py1 + CD * Math.Sin(om1)
                    p2.X = ax1 + CD * Math.Cos(om1 + Angleinx)
                    p2.Y = py1 + CD * Math.Sin(om1 + Angleinx)
                    gp.AddLine(p1, p2)
                Next
                p1.X = ax1 + CD * Math.Cos(angle2 - Angleinx)
                p1.Y = py1 + CD * Math.Sin(angle2 - Angleinx)
                p2.X = ax1 + CD * Math.Cos(angle2)
                p2.Y = py1 + CD * Math.Sin(angle2)
                gp.AddLine(p1, p2)
                ptA1.X = xA1
                ptA1.Y = yA1
                ptA2.X = xA2
                ptA2.Y = yA2
                ptA3.X = xA3
                ptA3.Y = yA3
                ptA4.X = xA4
                ptA4.Y = yA4
                ptA5.X = xA5
                ptA5.Y = yA5
                ptB1.X = xB1
                ptB1.Y = yB1
                ptB2.X = xB2
                ptB2.Y = yB2
                ptB3.X = xB3
                ptB3.Y = yB3
                ptB4.X = xB4
                ptB4.Y = yB4
                ptB5.X = xB5
                ptB5.Y = yB5
                ' The arrowhead strokes run from the arc's end to points mh inside and outside the
                ' radius, each pushed back mh along the tangent.
                gp.AddLine(ptB1, ptB3)
                gp.AddLine(ptB1, ptB5)

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Gives each slip-surface slice its own PathShape: a quadrilateral from the base left to
        ''' the base right, up the right side to the surface, and back to the left at Eta. Index
        ''' holds the slice number, so a hit can be traced back to its slice. If a slice throws, the
        ''' slices before it keep their new shapes and the slices after it are skipped.
        ''' </summary>
        Sub GenerateFromSlopeSurface(ByRef Analysis As SlopeStability2.SlopeAnalysis, ByRef StageNumber As Integer, ByVal PX As Integer, ByVal PY As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef DsI As Integer)
            Try
                Dim i, x1, x2, y1, y2, y3, y4 As Integer
                For i = BinaryResources.GetInt(1) To Analysis.Slices.GetUpperBound(BinaryResources.GetInt(1))
                    Analysis.Slices(i).Material = New PathShape(DsI, BinaryResources.GetInt(70), BinaryResources.GetInt(1), StageNumber)
                    x1 = PX + (Analysis.Slices(i).LeftX - SC.Xmin) * SC.XScale
                    x2 = PX + (Analysis.Slices(i).RightX - SC.Xmin) * SC.XScale
                    y1 = PY + (SC.Ymax - Analysis.Slices(i).BottomLeftY) * SC.YScale
                    y2 = PY + (SC.Ymax - Analysis.Slices(i).BottomLevel) * SC.YScale
                    y3 = PY + (SC.Ymax - Analysis.Slices(i).RightSurfaceY) * SC.YScale
                    y4 = PY + (SC.Ymax - Analysis.Slices(i).Eta) * SC.YScale
                    ' Each slice gets a new GraphicsPath, replacing the one the constructor had
                    ' just made.
                    Analysis.Slices(i).Material.Path = New Drawing2D.GraphicsPath()
                    Analysis.Slices(i).Material.Path.Reset()
                    Analysis.Slices(i).Material.Path.AddLine(x1, y1, x2, y2)
                    Analysis.Slices(i).Material.Path.AddLine(x2, y2, x2, y3)
                    Analysis.Slices(i).Material.Path.AddLine(x2, y3, x1, y4)
                    Analysis.Slices(i).Material.Path.CloseFigure()
                    Analysis.Slices(i).Material.Index = i
                Next
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Builds one band along the whole slip surface. The base lines of the slices run left to
        ''' right, shifted up by a BinaryResources pixel amount, then return right to left shifted
        ''' down by the same amount, and the figure is closed. DPath is ByRef and is replaced by a
        ''' new PathShape, so the caller's variable ends up holding a different object.
        ''' </summary>
        Sub GenerateFromSlopeSurfaceDirect(ByRef Analysis As SlopeStability2.SlopeAnalysis, ByRef StageNumber As Integer, ByVal PX As Integer, ByVal PY As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByRef DsI As Integer, ByRef DPath As PathShape)
            Try
                Dim i As Integer
                Dim last As Integer = Analysis.Slices.GetUpperBound(BinaryResources.GetInt(1))
                DPath = New PathShape(DsI, BinaryResources.GetInt(70), BinaryResources.GetInt(1), StageNumber)
                DPath.Path.Reset()
                Dim x1, x2, y1, y2 As Integer
                For i = BinaryResources.GetInt(1) To last
                    x1 = PX + (Analysis.Slices(i).LeftX - SC.Xmin) * SC.XScale
                    x2 = PX + (Analysis.Slices(i).RightX - SC.Xmin) * SC.XScale
                    y1 = PY + (SC.Ymax - Analysis.Slices(i).BottomLeftY) * SC.YScale - BinaryResources.GetDouble(9)
                    y2 = PY + (SC.Ymax - Analysis.Slices(i).BottomLevel) * SC.YScale - BinaryResources.GetDouble(9)
                    DPath.Path.AddLine(x1, y1, x2, y2)
                Next
                For i = last To BinaryResources.GetInt(1) Step -1
                    x1 = PX + (Analysis.Slices(i).LeftX - SC.Xmin) * SC.XScale
                    x2 = PX + (Analysis.Slices(i).RightX - SC.Xmin) * SC.XScale
                    y1 = PY + (SC.Ymax - Analysis.Slices(i).BottomLeftY) * SC.YScale + BinaryResources.GetDouble(9)
                    y2 = PY + (SC.Ymax - Analysis.Slices(i).BottomLevel) * SC.YScale + BinaryResources.GetDouble(9)
                    DPath.Path.AddLine(x2, y2, x1, y1)
                Next
                DPath.Path.CloseFigure()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Builds the clickable outline of the slip-circle centre search in
        ''' Search.WaterProfile.Path, which is replaced on every call, so WaterProfile must already
        ''' exist. For a grid search, the outline is a rectangle rotated by Search.Rotation about
        ''' its first corner. For a user surface or a single centre, it is a plus-shaped marker
        ''' around the first corner.
        ''' </summary>
        Sub GenerateFromSlopeGrid(ByRef gr As Graphics, ByRef Search As SlopeStability2.SlopeSearchSettings, ByRef SC As GraphDrawing2.GraphSettings, ByVal tr As ProjectInfoHelper.ProjectInfo2, ByVal PX As Integer, ByVal PY As Integer, ByRef Pro As SummaryTableBuilder.DesignSection, ByRef WallIndex As Integer)
            Dim xg(BinaryResources.GetInt(15) - 1) As Double
            Dim yg(BinaryResources.GetInt(15) - 1) As Double
            Dim xp(BinaryResources.GetInt(15) - 1) As Integer
            Dim yp(BinaryResources.GetInt(15) - 1) As Integer
            Dim x1, y1, x2, y2, dy, dx As Double
            Dim xScale As Double = SC.XScale
            Dim yScale As Double = SC.YScale
            Search.WaterProfile.Path = New Drawing2D.GraphicsPath()
            Dim UseSingle As Boolean
            Dim k As Integer
            Dim UseExact As Boolean = SlopeStability2.SlopeReturnUseExactCoord(Search.CenterSearchMethod, CBool(BinaryResources.GetInt(0)))
            UseSingle = SlopeStability2.SlopeReturnUseSingleCenterRad(Search.CenterSearchMethod, CBool(BinaryResources.GetInt(1)))
            Dim dist, ang As Double
            ' Without exact coordinates, the rectangle is placed relative to the wall: LeftX and
            ' RightX from its X, TopY and BottomY from its Top. The diagonal's length and its
            ' angle, adjusted by a BinaryResources constant and the rotation, give the side
            ' lengths dx and dy. With exact coordinates, the rectangle starts at CenterX and
            ' CenterY and spans DeltaX by DeltaZ.
            If Not UseExact Then
                x1 = Pro.Walls(WallIndex).MyWall.X + Search.LeftX
                x2 = Pro.Walls(WallIndex).MyWall.X + Search.RightX
                y1 = Pro.Walls(WallIndex).MyWall.Top + Search.TopY
                y2 = Pro.Walls(WallIndex).MyWall.Top + Search.BottomY
                ang = GeometryHelpers.FindAnglefromX(x2, y2, x1, y1)
                ang = ang - BinaryResources.GetDouble(14) + Search.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                dist = Math.Sqrt((x2 - x1) ^ BinaryResources.GetDouble(11) + (y2 - y1) ^ BinaryResources.GetDouble(11))
                dx = dist * Math.Sin(ang)
                dy = -dist * Math.Cos(ang)
            Else
                x1 = Search.CenterX
                x2 = x1 + Search.DeltaX
                y1 = Search.CenterY
                y2 = y1 + Search.DeltaZ
                dy = y2 - y1
                dx = x2 - x1
            End If
            ' The corners go first corner, then along x, then across, then back, so the lines
            ' added after the rotation trace the rectangle's edges.
            xg(BinaryResources.GetInt(1)) = x1
            yg(BinaryResources.GetInt(1)) = y1
            xg(BinaryResources.GetInt(0)) = x1 + dx
            yg(BinaryResources.GetInt(0)) = yg(BinaryResources.GetInt(1))
            xg(BinaryResources.GetInt(3)) = xg(BinaryResources.GetInt(0))
            yg(BinaryResources.GetInt(3)) = y1 + dy
            xg(BinaryResources.GetInt(2)) = xg(BinaryResources.GetInt(1))
            yg(BinaryResources.GetInt(2)) = y1 + dy
            k = BinaryResources.GetInt(1)
            If Not Search.UseUserSurface AndAlso Not UseSingle Then
                Dim rot As Double = -Search.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                ' The corners are rotated about the first corner by the negative rotation, in
                ' place. Only then are they mapped to pixels and joined by lines, and
                ' CloseAllFigures adds the last edge.
                GeometryHelpers.Rotate_CoordinatesMult(xg, yg, xg(BinaryResources.GetInt(1)), yg(BinaryResources.GetInt(1)), rot)
                xp(k) = PX + (xg(k) - SC.Xmin) * xScale
                yp(k) = PY + (SC.Ymax - yg(k)) * yScale
                For k = BinaryResources.GetInt(0) To BinaryResources.GetInt(2)
                    xp(k) = PX + (xg(k) - SC.Xmin) * xScale
                    yp(k) = PY + (SC.Ymax - yg(k)) * yScale
                    Search.WaterProfile.Path.AddLine(xp(k - BinaryResources.GetInt(0)), yp(k - BinaryResources.GetInt(0)), xp(k), yp(k))
                Next
                Search.WaterProfile.Path.CloseAllFigures()
                Exit Sub
            End If
            Dim xc, yc As Integer
            Dim hs As Integer = BinaryResources.GetInt(16)
            Dim cross(BinaryResources.GetInt(23) - 1) As Point
            ' The plus marker's arms are hs pixels long around the first corner's pixel position,
            ' with a BinaryResources half-thickness, and its corners are listed in order around
            ' the shape.
            xc = PX + (xg(k) - SC.Xmin) * xScale
            yc = PY + (SC.Ymax - yg(k)) * yScale
            cross(BinaryResources.GetInt(1)).X = xc - BinaryResources.GetInt(0)
            cross(BinaryResources.GetInt(1)).Y = yc - BinaryResources.GetInt(0)
            cross(BinaryResources.GetInt(0)).X = xc - BinaryResources.GetInt(0)
            cross(BinaryResources.GetInt(0)).Y = yc - hs
            cross(BinaryResources.GetInt(3)).X = xc + BinaryResources.GetInt(0)
            cross(BinaryResources.GetInt(3)).Y = cross(BinaryResources.GetInt(0)).Y
            cross(BinaryResources.GetInt(2)).X = cross(BinaryResources.GetInt(3)).X
            cross(BinaryResources.GetInt(2)).Y = cross(BinaryResources.GetInt(1)).Y
            cross(BinaryResources.GetInt(15)).X = xc + hs
            cross(BinaryResources.GetInt(15)).Y = cross(BinaryResources.GetInt(2)).Y
            cross(BinaryResources.GetInt(16)).X = cross(BinaryResources.GetInt(15)).X
            cross(BinaryResources.GetInt(16)).Y = yc + BinaryResources.GetInt(0)
            cross(BinaryResources.GetInt(17)).X = cross(BinaryResources.GetInt(3)).X
            cross(BinaryResources.GetInt(17)).Y = cross(BinaryResources.GetInt(16)).Y
            cross(BinaryResources.GetInt(18)).X = cross(BinaryResources.GetInt(3)).X
            cross(BinaryResources.GetInt(18)).Y = yc + hs
            cross(BinaryResources.GetInt(19)).X = cross(BinaryResources.GetInt(1)).X
            cross(BinaryResources.GetInt(19)).Y = cross(BinaryResources.GetInt(18)).Y
            cross(BinaryResources.GetInt(20)).X = cross(BinaryResources.GetInt(1)).X
            cross(BinaryResources.GetInt(20)).Y = yc + BinaryResources.GetInt(0)
            cross(BinaryResources.GetInt(21)).X = xc - hs
            cross(BinaryResources.GetInt(21)).Y = cross(BinaryResources.GetInt(20)).Y
            cross(BinaryResources.GetInt(22)).X = cross(BinaryResources.GetInt(21)).X
            cross(BinaryResources.GetInt(22)).Y = cross(BinaryResources.GetInt(1)).Y
            Search.WaterProfile.Path.AddLines(cross)
            Search.WaterProfile.Path.CloseAllFigures()
        End Sub
        ''' <summary>
        ''' Computes the start and finish points of the radius search range and draws a dimension
        ''' between them into Search.CrackProfile.Path with GraphDrawing2.DrawDimension. The path is
        ''' then widened with a pen so the thin dimension becomes an area that can be hit.
        ''' CrackProfile must already exist, because its path is reset without a Nothing check.
        ''' </summary>
        Sub GenerateFromSlopeRadiusLimits(ByRef gr As Graphics, ByRef Search As SlopeStability2.SlopeSearchSettings, ByRef StageNumber As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByVal tr As ProjectInfoHelper.ProjectInfo2, ByVal PX As Integer, ByVal PY As Integer, ByRef Pro As SummaryTableBuilder.DesignSection, ByRef WallIndex As Integer)
            Dim rStart, rFinish, xs1, ys1, xs2, ys2 As Double
            Dim xc, yc, x0, y0 As Double
            Dim dr As Double
            Dim pn As Pen
            ' The search centre is placed relative to the wall top and X from LeftX and TopY, or
            ' at the exact CenterX and CenterY.
            If Not SlopeStability2.SlopeReturnUseExactCoord(Search.CenterSearchMethod, CBool(BinaryResources.GetInt(0))) Then
                x0 = Pro.Walls(WallIndex).MyWall.X + Search.LeftX
                y0 = Pro.Walls(WallIndex).MyWall.Top + Search.TopY
            Else
                x0 = Search.CenterX
                y0 = Search.CenterY
            End If
            xc = x0
            yc = y0
            ' With radii points, the radii are the distances from the centre to RPstart and
            ' RPfinish, and the dimension runs between those two points.
            If Search.UseRadiiPoints Then
                rStart = Math.Sqrt((Search.RPstart.X - xc) ^ BinaryResources.GetDouble(11) + (Search.RPstart.Y - yc) ^ BinaryResources.GetDouble(11))
                rFinish = Math.Sqrt((Search.RPfinish.X - xc) ^ BinaryResources.GetDouble(11) + (Search.RPfinish.Y - yc) ^ BinaryResources.GetDouble(11))
                dr = (rFinish - rStart) / Search.RadiusCount
                xs1 = Search.RPstart.X
                ys1 = Search.RPstart.Y
                xs2 = Search.RPfinish.X
                ys2 = Search.RPfinish.Y
            ElseIf If(Search.UseSingleRadius, 1, 0) = BinaryResources.GetInt(1) And If(Search.UseExactRadius, 1, 0) = BinaryResources.GetInt(1) Then
                Select Case Search.R_StartType
                    Case 0
                        rStart = Math.Sqrt((xc - Pro.Walls(WallIndex).MyWall.X) ^ BinaryResources.GetDouble(11) + (yc - (Pro.Walls(WallIndex).MyWall.Top - Pro.Walls(WallIndex).MyWall.L - Search.Rs_FromBot)) ^ BinaryResources.GetDouble(11))
                        xs1 = Pro.Walls(WallIndex).MyWall.X
                        ys1 = Pro.Walls(WallIndex).MyWall.Top - Pro.Walls(WallIndex).MyWall.L - Search.Rs_FromBot
                    Case BinaryResources.GetInt(0)
                        rStart = Math.Sqrt((xc - Pro.Walls(WallIndex).MyWall.X) ^ BinaryResources.GetDouble(11) + (yc - (Pro.Walls(WallIndex).Settings.RES.EL(Pro.Walls(WallIndex).Settings.RES.bb(StageNumber)) - Search.Rs_FromSub)) ^ BinaryResources.GetDouble(11))
                        xs1 = Pro.Walls(WallIndex).MyWall.X
                        ys1 = Pro.Walls(WallIndex).Settings.RES.EL(Pro.Walls(WallIndex).Settings.RES.bb(StageNumber)) - Search.Rs_FromSub
                End Select
                ' R_FinType picks the finish: the project bottom, the start radius plus Rf_StrP,
                ' or FinishRadiusEL. xs2 then equals xs1, so the dimension is vertical.
                Select Case Search.R_FinType
                    Case 0
                        rFinish = Math.Sqrt((xc - Pro.Walls(WallIndex).MyWall.X) ^ BinaryResources.GetDouble(11) + (yc - Pro.ProjectInfo.Bottom) ^ BinaryResources.GetDouble(11))
                        ys2 = Pro.ProjectInfo.Bottom
                    Case 1
                        rFinish = rStart + Search.Rf_StrP
                        ys2 = ys1 - Search.Rf_StrP
                    Case 2
                        rFinish = Math.Sqrt((xc - Pro.Walls(WallIndex).MyWall.X) ^ BinaryResources.GetDouble(11) + (yc - Search.FinishRadiusEL) ^ BinaryResources.GetDouble(11))
                        ys2 = Search.FinishRadiusEL
                End Select
                dr = (rFinish - rStart) / Search.RadiusCount
                xs2 = xs1
            ElseIf Search.UseExactRadius Then
                rStart = Search.R_Start
                rFinish = Search.FinishRadius
                xs1 = x0
                ys1 = y0 - rStart
                xs2 = x0
                ys2 = y0 - rFinish
                dr = (rFinish - rStart) / Search.RadiusCount
            Else
                rStart = Search.rSingle
            End If
            Dim pnDark As New Pen(Color.DarkGreen, BinaryResources.GetFloat(0))
            ' All four end coordinates are mapped to pixels in place, with x from Xmin and y down
            ' from Ymax.
            xs1 = PX + (xs1 - SC.Xmin) * SC.XScale
            xs2 = PX + (xs2 - SC.Xmin) * SC.XScale
            ys1 = PY + (SC.Ymax - ys1) * SC.YScale
            ys2 = PY + (SC.Ymax - ys2) * SC.YScale
            Search.CrackProfile.Path.Reset()
            GraphDrawing2.DrawDimension(gr, xs1, ys1, xs2, ys2, BinaryResources.GetInt(21), BinaryResources.GetInt(1), TextDecoder.Decode("", 63070), Color.DarkGreen, UnitConversions.TitleFont, Search.CrackProfile.Path)
            pn = New Pen(Color.LightBlue, BinaryResources.GetFloat(1))
            ' Widen replaces the path with the outline of the area the pen would cover when
            ' stroking it, which gives a thin line a clickable width.
            Search.CrackProfile.Path.Widen(pn)
            Search.CrackProfile.Path.CloseFigure()
        End Sub
        ''' <summary>
        ''' Draws, as a widened dimension in Search.SurchargeProfile, the left automatic search
        ''' range from AUTO_XLmin to AUTO_XLmax. The profile shape is created when missing, then
        ''' reset and redrawn.
        ''' </summary>
        Sub GenerateFromSlopeAutoLimitLeft(ByRef gr As Graphics, ByRef Search As SlopeStability2.SlopeSearchSettings, ByRef StageNumber As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByVal tr As ProjectInfoHelper.ProjectInfo2, ByVal PX As Integer, ByVal PY As Integer, ByRef Pro As SummaryTableBuilder.DesignSection, ByRef DsI As Integer, ByRef NewPro As CountryLookup.ProjectModel)
            Dim x1 As Double = Search.AUTO_XLmin
            Dim y1 As Double
            Dim x2 As Double = Search.AUTO_XLmax
            y1 = SurfaceCalculations.Y_SurfaceGeneral(StageNumber, x1, Pro, NewPro)
            Dim y2 As Double = SurfaceCalculations.Y_SurfaceGeneral(StageNumber, x2, Pro, NewPro)
            ' Both ends take the higher of the two surface elevations, so the dimension is level
            ' and sits above the ground. For example, surfaces at 3 and 5 put both ends at 5.
            y2 = Math.Max(y1, y2)
            y1 = y2
            x1 = PX + (x1 - SC.Xmin) * SC.XScale
            x2 = PX + (x2 - SC.Xmin) * SC.XScale
            y1 = PY + (SC.Ymax - y1) * SC.YScale
            y2 = PY + (SC.Ymax - y2) * SC.YScale
            If Search.SurchargeProfile Is Nothing Then
                Search.SurchargeProfile = New PathShape(DsI, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            End If
            Search.SurchargeProfile.Path.Reset()
            GraphDrawing2.DrawDimension(gr, x1, y1, x2, y2, BinaryResources.GetInt(21), BinaryResources.GetInt(1), TextDecoder.Decode("", 60971), Color.DarkGreen, UnitConversions.TitleFont, Search.SurchargeProfile.Path)
            Dim pn As New Pen(Color.LightBlue, BinaryResources.GetFloat(1))
            Search.SurchargeProfile.Path.Widen(pn)
            Search.SurchargeProfile.Path.CloseFigure()
        End Sub
        ''' <summary>
        ''' Right-hand counterpart for AUTO_XRmin to AUTO_XRmax. It uses the same
        ''' level-at-higher-surface rule and stores its widened dimension in Search.LoadProfile,
        ''' creating the shape when missing.
        ''' </summary>
        Sub GenerateFromSlopeAutoLimitRight(ByRef gr As Graphics, ByRef Search As SlopeStability2.SlopeSearchSettings, ByRef StageNumber As Integer, ByRef SC As GraphDrawing2.GraphSettings, ByVal tr As ProjectInfoHelper.ProjectInfo2, ByVal PX As Integer, ByVal PY As Integer, ByRef Pro As SummaryTableBuilder.DesignSection, ByRef DsI As Integer, ByRef NewPro As CountryLookup.ProjectModel)
            Dim x1 As Double = Search.AUTO_XRmin
            Dim y1 As Double
            Dim x2 As Double = Search.AUTO_XRmax
            y1 = SurfaceCalculations.Y_SurfaceGeneral(StageNumber, x1, Pro, NewPro)
            Dim y2 As Double = SurfaceCalculations.Y_SurfaceGeneral(StageNumber, x2, Pro, NewPro)
            y2 = Math.Max(y1, y2)
            y1 = y2
            x1 = PX + (x1 - SC.Xmin) * SC.XScale
            x2 = PX + (x2 - SC.Xmin) * SC.XScale
            y1 = PY + (SC.Ymax - y1) * SC.YScale
            y2 = PY + (SC.Ymax - y2) * SC.YScale
            If Search.LoadProfile Is Nothing Then
                Search.LoadProfile = New PathShape(DsI, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            End If
            Search.LoadProfile.Path.Reset()
            GraphDrawing2.DrawDimension(gr, x1, y1, x2, y2, BinaryResources.GetInt(21), BinaryResources.GetInt(1), TextDecoder.Decode("", 60773), Color.DarkGreen, UnitConversions.TitleFont, Search.LoadProfile.Path)
            Dim pn As New Pen(Color.LightBlue, BinaryResources.GetFloat(1))
            Search.LoadProfile.Path.Widen(pn)
            Search.LoadProfile.Path.CloseFigure()
        End Sub
        ''' <summary>
        ''' Returns the hit value when the pixel lies inside the filled Path, using the interior
        ''' test of GraphicsPath.IsVisible, and the not-hit value otherwise. The Detect functions
        ''' store these same two BinaryResources Booleans on IsEnabled. A Nothing Path or any
        ''' exception gives the not-hit value.
        ''' </summary>
        Function IsDetected(ByRef PX As Integer, ByRef PY As Integer) As Boolean
            IsDetected = CBool(BinaryResources.GetInt(1))
            Try
                If Path.IsVisible(PX, PY) Then
                    IsDetected = CBool(BinaryResources.GetInt(0))
                End If
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Its body matches IsDetected line for line, so both give the same answer for the same
        ''' pixel.
        ''' </summary>
        Function IsDetectedOnlyGraphicsPath(ByRef PX As Integer, ByRef PY As Integer) As Boolean
            IsDetectedOnlyGraphicsPath = CBool(BinaryResources.GetInt(1))
            Try
                If Path.IsVisible(PX, PY) Then
                    IsDetectedOnlyGraphicsPath = CBool(BinaryResources.GetInt(0))
                End If
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Strokes the stored Path with a pen of the given colour at the same BinaryResources width
        ''' DrawSelectedPaths uses; it does not check IsEnabled itself.
        ''' </summary>
        Sub Draw(ByRef gr As Graphics, ByVal PathColor As Color)
            Dim pn As New Pen(PathColor)
            pn.Width = BinaryResources.GetFloat(2)
            gr.DrawPath(pn, Path)
        End Sub

    End Class

End Module
