Partial Module LateralPileDrawing
    ''' <summary>
    ''' A bare container with one public array of graph settings and no methods, so the array is
    ''' Nothing until some caller assigns it.
    ''' </summary>
    Public Class GraphSettingsBundle
        Public GraphSettings() As GraphDrawing2.GraphSettings 'store graph settings/xaxes for each foundation type
    End Class
    Partial Public Class DrawingSettings
        ''' <summary>
        ''' Set once from the BinaryResources integer table when DrawingSettings is first touched;
        ''' being Shared and writable, a change by any caller is seen by all callers.
        ''' </summary>
        Public Shared BaseUnitIndex As Integer = BinaryResources.GetInt(1)  'Index mypileLOAD pane
        ''' <summary>
        ''' Defaults to False. When True, the XX and YY branches of ReturnMaxMinMoment and
        ''' ReturnMaxMinShear and the moment arrays of Draw_Pile_Moments switch to the *_global
        ''' result fields, Draw_Pile_Shears switches its field pairs, and DrawLateralAnalysisResults
        ''' may add the red cap-moment overlay.
        ''' </summary>
        Public Shared UseGlobalEnvelope As Boolean
        ''' <summary>
        ''' The values 0, 1 and 2 line up with the literal Case 0/1/2 branches taken on rescat,
        ''' megaloadcase, gridid or OptAxisType throughout this module: XX fields, YY fields, then
        ''' the combined value.
        ''' </summary>
        Public Const DirectionXX As Integer = 0, DirectionYY As Integer = 1, DirectionComb As Integer = 2 'Index for mylateralAnalysis pane
        ''' <summary>
        ''' These codes match the literal cases of SetGraphSettingXscaleForAllFootings: 0 Hreact
        ''' (with wave and flow folded in), 1 moment, 2 shear, 3 DX, 4 axial load.
        ''' </summary>
        Public Const KindHreact As Integer = 0, KindMoment As Integer = 1, KindShear As Integer = 2, KindDisplacementX As Integer = 3, KindAxial As Integer = 4        'result type
        ''' <summary>
        ''' Initialised from the same BinaryResources entry as BaseUnitIndex, once, at type
        ''' initialisation.
        ''' </summary>
        Public Shared DisplayUnitIndex As Integer = BinaryResources.GetInt(1) ' Index for MyFoundationAnalysis_LoadingCasePane2
        Public Const ResultDX As Integer = 0, ResultDY As Integer = 1, ResultComb As Integer = 2, ResultHreact As Integer = 3, ResultMoment As Integer = 4, ResultShear As Integer = 5, ResultAxial As Integer = 6 'result type for MyFoundationAnalysis_LoadingCasePane2 MOMENTS
        ''' <summary>
        ''' Read by DrawShearsOnPlan and DrawSpringReactionsOnPlan. When True, each of them also
        ''' draws a dashed dark-cyan leader of fixed length from the pile point along the plan
        ''' angle.
        ''' </summary>
        Public Shared ShowLeaderLines As Boolean                                                                                      ' Draw plan dimension lines
        Public Shared ShowStressRatios As Boolean
        Public Shared ShowEnvelope As Boolean
        Public Shared NoSelection As Integer = -1 'Start Value
        ''' <summary>
        ''' True when BinaryResources integer 1 is nonzero. The comparison runs once at type
        ''' initialisation, so later table changes are not reflected.
        ''' </summary>
        Public Shared UseMetricUnits As Boolean = BinaryResources.GetInt(1) <> 0

        ''' <summary>
        ''' Builds two parallel lists for the section: one GraphSettings per enabled diagram option
        ''' and, at the same position, its axis-type code. AdjustXaxisLimsForGraphSetting relies on
        ''' that pairing and indexes both lists with one counter. Both ByRef lists are replaced by
        ''' new instances, so any list the caller passed in is left untouched and dropped. Despite
        ''' its name, leftadj is used downstream as the stress-point index, and
        ''' DrawLateralAnalysisResultsPileCaps passes the load case there.
        ''' </summary>
        Public Shared Sub SetGraphSettingsAndAxTypesForALlFootings(ByRef leftadj As Integer, ByRef ofoots As List(Of FootingModule.Footing), ByRef nodedrawingoptions() As Boolean, ByRef gs As List(Of GraphDrawing2.GraphSettings), ByRef xtype As List(Of Integer), ByRef rescat As Integer)
            gs = New List(Of GraphDrawing2.GraphSettings)
            gs.Clear()
            xtype = New List(Of Integer)
            xtype.Clear()
            ' Visits the option flags from the BinaryResources start index up to the array's upper
            ' bound. A flag adds an entry only when it is set and its index matches a Case label,
            ' so the lists may end up empty; AdjustXaxisLimsForGraphSetting then returns without
            ' widening anything.
            For i As Integer = BinaryResources.GetInt(1) To nodedrawingoptions.GetUpperBound(BinaryResources.GetInt(1))
                If nodedrawingoptions(i) Then
                    Select Case i
                        ' Index 0 and the two consecutive indices from BinaryResources entry 263
                        ' all build the same reaction-family scan, so each one that is enabled
                        ' adds its own identical entry.
                        Case 0, BinaryResources.GetInt(263) To BinaryResources.GetInt(263) + 1 'x-scaled results
                            Dim gsHreact As New GraphDrawing2.GraphSettings
                            ' The choice code from BinaryResources selects which family
                            ' SetGraphSettingXscaleForAllFootings scans, and the resetmaxmin flag
                            ' also comes from the table. The Case branches differ only in that
                            ' choice code.
                            SetGraphSettingXscaleForAllFootings(leftadj, ofoots, BinaryResources.GetInt(1), gsHreact, nodedrawingoptions, BinaryResources.GetInt(1) <> 0, rescat)
                            ' Every branch records the same type code, the one
                            ' DrawLateralAnalysisResults passes when widening the soil-reaction
                            ' and wave/flow ranges. Calls made with other codes match these
                            ' entries only if the table gives equal values.
                            xtype.Add(BinaryResources.GetInt(1))
                            gs.Add(gsHreact)
                        Case BinaryResources.GetInt(19)
                            Dim gsMoment As New GraphDrawing2.GraphSettings
                            SetGraphSettingXscaleForAllFootings(leftadj, ofoots, BinaryResources.GetInt(0), gsMoment, nodedrawingoptions, BinaryResources.GetInt(1) <> 0, rescat)
                            xtype.Add(BinaryResources.GetInt(1))
                            gs.Add(gsMoment)
                        Case BinaryResources.GetInt(20)
                            Dim gsShear As New GraphDrawing2.GraphSettings
                            SetGraphSettingXscaleForAllFootings(leftadj, ofoots, BinaryResources.GetInt(3), gsShear, nodedrawingoptions, BinaryResources.GetInt(1) <> 0, rescat)
                            xtype.Add(BinaryResources.GetInt(1))
                            gs.Add(gsShear)
                        Case BinaryResources.GetInt(21)
                            Dim gsDisplacement As New GraphDrawing2.GraphSettings
                            SetGraphSettingXscaleForAllFootings(leftadj, ofoots, BinaryResources.GetInt(15), gsDisplacement, nodedrawingoptions, BinaryResources.GetInt(1) <> 0, rescat)
                            xtype.Add(BinaryResources.GetInt(1))
                            gs.Add(gsDisplacement)
                        Case BinaryResources.GetInt(172)
                            Dim gsAxial As New GraphDrawing2.GraphSettings
                            SetGraphSettingXscaleForAllFootings(leftadj, ofoots, BinaryResources.GetInt(2), gsAxial, nodedrawingoptions, BinaryResources.GetInt(1) <> 0, rescat)
                            xtype.Add(BinaryResources.GetInt(1))
                            gs.Add(gsAxial)
                    End Select
                End If
            Next
        End Sub

        ''' <summary>
        ''' Folds the extreme values of one result family, over each pile of each footing in ofoots,
        ''' into gs.Xmax and gs.Xmin by calling the matching ReturnMaxMin* helper on the pile's
        ''' stress point number leftadj. choice follows the Kind* numbering; for 0 the wave and flow
        ''' ranges join in when their option flags are set. A choice outside 0 to 4 leaves gs as it
        ''' was, apart from the optional reset. rescat is the direction code handed on to the
        ''' helpers that take one.
        ''' </summary>
        Public Shared Sub SetGraphSettingXscaleForAllFootings(ByRef leftadj As Integer, ByRef ofoots As List(Of FootingModule.Footing), ByRef choice As Integer, ByRef gs As GraphDrawing2.GraphSettings, ByRef nodedrawingoptions() As Boolean, resetmaxmin As Boolean, ByRef rescat As Integer)
            ' Without the reset, the scan accumulates onto the limits gs already holds. Xmax is
            ' only ever raised with Math.Max, so repeated calls on one gs can widen it but never
            ' narrow it.
            If resetmaxmin Then
                gs.Xmax = BinaryResources.GetDouble(8)
                gs.Xmin = BinaryResources.GetDouble(8)
            End If
            Select Case choice
                Case 0 'Hreact
                    For Each fnd As FootingModule.Footing In ofoots
                        For Each fpile As FootingModule.FootingPile In fnd.Piles
                            Dim XminT As Double, XmaxT As Double
                            ' XminT and XmaxT are the single pile's range for this load case. Each
                            ' Hreact helper assigns both before they are folded in, provided
                            ' rescat is 0, 1 or 2.
                            ReturnMaxMinHreact(leftadj, XminT, XmaxT, fpile.Element.MyRes.StressPoints(leftadj), rescat)
                            gs.Xmax = Math.Max(gs.Xmax, XmaxT)
                            gs.Xmin = Math.Max(gs.Xmin, XminT)
                        Next
                    Next
                    ' Wave pressures share the reaction graph, so when the wave flag at
                    ' BinaryResources index 263 is set, their per-pile range is folded into the
                    ' same limits.
                    If nodedrawingoptions(BinaryResources.GetInt(263)) Then
                        For Each fnd As FootingModule.Footing In ofoots
                            For Each fpile As FootingModule.FootingPile In fnd.Piles
                                Dim XminT As Double, XmaxT As Double
                                ReturnMaxMinUwave(leftadj, XminT, XmaxT, fpile.Element.MyRes.StressPoints(leftadj), rescat)
                                gs.Xmax = Math.Max(gs.Xmax, XmaxT)
                                gs.Xmin = Math.Max(gs.Xmin, XminT)
                            Next
                        Next
                    End If
                    ' Likewise for flow pressures when the flag at BinaryResources index 306 is
                    ' set. Both flags can be on together, and then all three ranges merge.
                    If nodedrawingoptions(BinaryResources.GetInt(306)) Then
                        For Each fnd As FootingModule.Footing In ofoots
                            For Each fpile As FootingModule.FootingPile In fnd.Piles
                                Dim XminT As Double, XmaxT As Double
                                ReturnMaxMinUflow(leftadj, XminT, XmaxT, fpile.Element.MyRes.StressPoints(leftadj), rescat)
                                gs.Xmax = Math.Max(gs.Xmax, XmaxT)
                                gs.Xmin = Math.Max(gs.Xmin, XminT)
                            Next
                        Next
                    End If
                Case 1 'Moment
                    For Each fnd As FootingModule.Footing In ofoots
                        For Each fpile As FootingModule.FootingPile In fnd.Piles
                            Dim XminT As Double, XmaxT As Double
                            ' UnitConversions.ForceRecalc becomes the moment helpers' ipile flag,
                            ' so when it is True the cap moments McapXX/McapYY widen this range
                            ' too. With UseGlobalEnvelope set, the XX and YY scans read the
                            ' *_global moments.
                            ReturnMaxMinMoment(leftadj, XminT, XmaxT, fpile.Element.MyRes.StressPoints(leftadj), UnitConversions.ForceRecalc, rescat)
                            gs.Xmax = Math.Max(gs.Xmax, XmaxT)
                            gs.Xmin = Math.Max(gs.Xmin, XminT)
                        Next
                    Next
                Case 2 'Shear
                    For Each fnd As FootingModule.Footing In ofoots
                        For Each fpile As FootingModule.FootingPile In fnd.Piles
                            Dim XminT As Double, XmaxT As Double
                            ' Shear range for the given direction. As with moments,
                            ' UseGlobalEnvelope switches the XX and YY scans to the *_global
                            ' fields.
                            ReturnMaxMinShear(leftadj, XminT, XmaxT, fpile.Element.MyRes.StressPoints(leftadj), rescat)
                            gs.Xmax = Math.Max(gs.Xmax, XmaxT)
                            gs.Xmin = Math.Max(gs.Xmin, XminT)
                        Next
                    Next
                Case 3
                    For Each fnd As FootingModule.Footing In ofoots
                        For Each fpile As FootingModule.FootingPile In fnd.Piles
                            Dim XminT As Double, XmaxT As Double
                            ' This branch has no direction switch: it always scans DX and takes no
                            ' rescat.
                            ReturnMaxMinDX(leftadj, XminT, XmaxT, fpile.Element.MyRes.StressPoints(leftadj))
                            gs.Xmax = Math.Max(gs.Xmax, XmaxT)
                            gs.Xmin = Math.Max(gs.Xmin, XminT)
                        Next
                    Next
                Case 4
                    For Each fnd As FootingModule.Footing In ofoots
                        For Each fpile As FootingModule.FootingPile In fnd.Piles
                            Dim XminT As Double, XmaxT As Double
                            ' The option flag at BinaryResources index 82 decides whether Pcap
                            ' joins the range. DrawLateralAnalysisResults hands the same flag to
                            ' ReturnMaxMinP and Draw_Pile_AxialLoadDistribution, so the shared
                            ' range and the drawn diagram see the same values.
                            ReturnMaxMinP(leftadj, XminT, XmaxT, fpile.Element.MyRes.StressPoints(leftadj), nodedrawingoptions(BinaryResources.GetInt(82)))
                            gs.Xmax = Math.Max(gs.Xmax, XmaxT)
                            gs.Xmin = Math.Max(gs.Xmin, XminT)
                        Next
                    Next

            End Select
        End Sub

        ''' <summary>
        ''' Widens one pile's minx/maxx to take in the precomputed all-footing ranges whose type
        ''' code equals rescat, so diagrams sharing a code are drawn at one scale across piles.
        ''' Returns the index of the last matching entry, or -1 when the list is Nothing or empty or
        ''' nothing matches; minx and maxx then keep the values passed in. Example: a pile range of
        ''' -2 to 6 and one matching entry of -5 to 4 leave -5 to 6.
        ''' </summary>
        Public Shared Function AdjustXaxisLimsForGraphSetting(ByRef minx As Double, ByRef maxx As Double, ByRef GraphSettingsAll As List(Of GraphDrawing2.GraphSettings), ByRef GraphSetting_Xtype As List(Of Integer), ByRef rescat As Integer) As Integer
            Dim selectedRange As Integer = -1
            ' Only GraphSettingsAll is checked. GraphSetting_Xtype is read with the same index, so
            ' it must be at least as long, as the paired lists from
            ' SetGraphSettingsAndAxTypesForALlFootings are.
            If GraphSettingsAll Is Nothing OrElse GraphSettingsAll.Count = 0 Then Return -1

            ' The loop bounds come from BinaryResources and the count of GraphSetting_Xtype, not
            ' from GraphSettingsAll.
            For i As Integer = BinaryResources.GetInt(1) To GraphSetting_Xtype.Count - BinaryResources.GetInt(0)
                If GraphSetting_Xtype(i) = rescat Then
                    selectedRange = i ' there is an xscaled max min
                    ' The band only grows: a matching entry narrower than the pile's own range
                    ' changes nothing.
                    maxx = Math.Max(maxx, GraphSettingsAll(i).Xmax)
                    minx = Math.Min(minx, GraphSettingsAll(i).Xmin)
                End If
            Next
            ' Callers in DrawLateralAnalysisResults discard this value and use only the widened
            ' limits.
            Return selectedRange
        End Function
        ''' <summary>
        ''' Entry point for a whole design section. It builds the all-footing ranges for this load
        ''' case and then draws with them, so the piles' diagrams share scales. The ranges are
        ''' rebuilt on each call, and when aps.IsCalculated is False nothing is built or drawn.
        ''' </summary>
        Public Shared Sub DrawLateralAnalysisResultsPileCaps(ByRef g As Graphics, ByRef loadcase As Integer, ByRef nodedrawingoptions() As Boolean, ByRef gs As GraphDrawing2.GraphSettings, ByRef leftadj As Integer, ByRef topadj As Integer, ByRef tmpheight As Double, ByRef tmpwidth As Double, ByRef aps As SummaryTableBuilder.DesignSection, ByRef diax As Double, ByRef diaz As Double, ByRef rescat As Integer)
            If aps.IsCalculated Then
                Dim gsf As New List(Of GraphDrawing2.GraphSettings)
                Dim xtypef As New List(Of Integer)
                ' loadcase fills the leftadj slot, which the range builder uses as the
                ' stress-point index; the pixel offset leftadj is not needed for range finding.
                SetGraphSettingsAndAxTypesForALlFootings(loadcase, aps.Footings, nodedrawingoptions, gsf, xtypef, rescat)
                ' Passing gsf and xtypef selects the longer overload below, which does the
                ' drawing.
                DrawLateralAnalysisResultsPileCaps(g, loadcase, nodedrawingoptions, gs, leftadj, topadj, tmpheight, tmpwidth, aps, diax, diaz, gsf, xtypef, rescat)
            End If
        End Sub

        ''' <summary>
        ''' Draws one load case for a section. For each active footing it draws the side walls (when
        ''' UseSideWalls) and the stacked diagrams of its piles in the cut. Afterwards, if the
        ''' axial-loading option and bloaddraw allow, it draws an axial arrow per pile at one common
        ''' scale. It returns early when the section or this stage is not calculated or there are no
        ''' footings. gsf and xtypef are expected to come from
        ''' SetGraphSettingsAndAxTypesForALlFootings for the same load case.
        ''' </summary>
        Public Shared Sub DrawLateralAnalysisResultsPileCaps(ByRef g As Graphics, ByRef loadcase As Integer, ByRef nodedrawingoptions() As Boolean, ByRef gs As GraphDrawing2.GraphSettings, ByRef leftadj As Integer, ByRef topadj As Integer, ByRef tmpheight As Double, ByRef tmpwidth As Double, ByRef aps As SummaryTableBuilder.DesignSection, ByRef diax As Double, ByRef diaz As Double, ByRef gsf As List(Of GraphDrawing2.GraphSettings), ByRef xtypef As List(Of Integer), ByRef rescat As Integer)
            Dim bloaddraw As Boolean
            'Check if design calculations are updated
            If (aps.IsCalculated) AndAlso aps.Stages(loadcase).IsCalculated Then
            Else
                Exit Sub
            End If

            ' The Integer count converts to Boolean, so any nonzero count continues and zero
            ' footings exits.
            If aps.Footings.Count Then
            Else
                Exit Sub
            End If


            ' Footings are visited by index from the BinaryResources start value, and footings
            ' inactive for this load case are skipped entirely.
            For j As Integer = BinaryResources.GetInt(1) To aps.Footings.Count - BinaryResources.GetInt(0)
                Dim fnd As FootingModule.Footing = aps.Footings(j)
                If fnd.IsActive(loadcase) Then
                    ' bloaddraw is set to the same table-derived value for each active footing. If
                    ' none is active it keeps its Boolean default False, which suppresses the
                    ' axial arrows below.
                    bloaddraw = BinaryResources.GetInt(0) <> 0
                    'Determine side wall coord
                    If fnd.UseSideWalls Then
                        ' Side walls are drawn first, so the pile diagrams drawn next paint over
                        ' them where they overlap. The selection -1 matches NoSelection's start
                        ' value.
                        DiagramsModule.ResultDiagrams.Draw_MyResults(loadcase, g, leftadj, topadj, tmpheight, aps, BinaryResources.GetInt(1) <> 0, UnitConversions.LabelFont, UnitConversions.TitleFont, nodedrawingoptions, BinaryResources.GetInt(45), diax, diaz, fnd, gs, -1)
                    End If
                    'Draw Footing Base
                    DrawLateralAnalysisResultsPileCapBase(g, loadcase, nodedrawingoptions, gs, leftadj, topadj, tmpheight, tmpwidth, fnd, gsf, xtypef, diax, diaz, rescat)

                End If
            Next
            ' And (not AndAlso) evaluates both operands. Arrows need both the loading flag at
            ' BinaryResources index 72 and bloaddraw.
            If nodedrawingoptions(BinaryResources.GetInt(72)) And bloaddraw Then 'Axial Loading Step
                ' One scale taken from all active footings keeps arrow lengths comparable between
                ' piles and between footings.
                Dim load_scale As Double = DetermineLoadDrawingScale(aps, loadcase, gs)
                For Each fnd As FootingModule.Footing In aps.Footings 'draw forces using same scale
                    If fnd.IsActive(loadcase) Then
                        ' Uses the same activity test as the diagram loop above, so arrows appear
                        ' only on footings whose diagrams were drawn.
                        DrawAxialLoadReaction(g, loadcase, gs, leftadj, topadj, fnd, load_scale, diax, diaz)
                    End If
                Next

            End If

        End Sub
        ''' <summary>
        ''' Picks the piles of one footing whose plan Y passes the cut test against diax and diaz
        ''' (the same test DrawAxialLoadReaction uses) and draws each one's diagrams. Piles outside
        ''' the cut draw nothing.
        ''' </summary>
        Public Shared Sub DrawLateralAnalysisResultsPileCapBase(ByRef g As Graphics, ByRef loadcase As Integer, ByRef nodedrawingoptions() As Boolean, ByRef gs As GraphDrawing2.GraphSettings, ByRef leftadj As Integer, ByRef topadj As Integer, ByRef tmpheight As Double, ByRef tmpwidth As Double, ByRef fnd As FootingModule.Footing, ByRef gsf As List(Of GraphDrawing2.GraphSettings), ByRef xtypef As List(Of Integer), ByRef diax As Double, ByRef diaz As Double, ByRef rescat As Integer)

            For i As Integer = BinaryResources.GetInt(1) To fnd.Piles.Count - BinaryResources.GetInt(0)

                ' Each If turns a comparison into 1 or 0 and compares it with BinaryResources
                ' integer 1; the non-short-circuit And evaluates both.
                If If(Not (fnd.Piles(i).Element.MyPile.Y >= diax), 1, 0) = BinaryResources.GetInt(1) And If(Not (fnd.Piles(i).Element.MyPile.Y <= diaz), 1, 0) = BinaryResources.GetInt(1) Then
                    ' Each pile passes its own MyPile and MyRes, while gsf/xtypef are shared; the
                    ' shared lists are what tie its scales to the other piles.
                    DrawLateralAnalysisResults(g, loadcase, nodedrawingoptions, gs, leftadj, topadj, tmpheight, tmpwidth, fnd.Piles(i).Element.MyPile, fnd.Piles(i).Element.MyRes, gsf, xtypef, rescat)
                End If

            Next
        End Sub

        ''' <summary>
        ''' Draws the enabled diagrams of one pile side by side. Each block finds its value range,
        ''' widens it through AdjustXaxisLimsForGraphSetting and turns tmpheight over the span into
        ''' a multiplier. It then calls its Draw_Pile_* routine at offset yadd and advances yadd by
        ''' the width used plus the gap fxaddl. yadd is kept in model units (pixel widths are
        ''' divided by gs.XScale), matching the L offset in Draw_Along_Points. Each block starts
        ''' where the previous one ended, so block order fixes left-to-right placement; moving or
        ''' removing one shifts the rest.
        ''' </summary>
        Public Shared Sub DrawLateralAnalysisResults(ByRef g As Graphics, ByRef loadcase As Integer, ByRef nodedrawingoptions() As Boolean, ByRef gs As GraphDrawing2.GraphSettings, ByRef leftadj As Integer, ByRef topadj As Integer, ByRef tmpheight As Double, ByRef tmpwidth As Double, ByRef fpile As MOD_Helical.Helical_Pile, ByRef apileres As MOD_HelicalPileResults.HelicalPileResults, ByRef gsf As List(Of GraphDrawing2.GraphSettings), ByRef xtypef As List(Of Integer), ByRef rescat As Integer)
            Dim momentMult As Double, shearMult As Double, dispMult As Double, fxMult As Double, yadd As Double
            ' Gap before the first diagram. After any drawn block it is replaced by a fixed pixel
            ' gap converted to model units.
            Dim fxaddl As Double = BinaryResources.GetDouble(8)
            Dim fx As Double, fxmin As Double
            ' md_def changes once a diagram has been drawn. Later blocks weight their pre-offset
            ' by the difference between BinaryResources integer 1 and md_def, so the first drawn
            ' diagram and later ones start differently.
            Dim md_def As Integer = BinaryResources.GetInt(1)

            ' Or evaluates both flags; either one shades the pile by its bending stress ratio,
            ' StressCheck.
            If UnitConversions.ShowCentroids Or UnitConversions.ShowAnnotations Then 'Draw Stress Ratio from Strength Design
                Draw_StressRatioOnPile(g, loadcase, fpile, apileres, gs, leftadj, topadj, UnitConversions.TitleFont)
            End If
            ' Shear stress-ratio shading (StressCheckV) follows a different flag, so both shadings
            ' can be drawn over the same pile.
            If UnitConversions.ShowDimensionLines Then 'Draw Stress Ratio from Strength Design
                Draw_StressRatioOnPileShear(g, loadcase, fpile, apileres, gs, leftadj, topadj, UnitConversions.TitleFont)
            End If
            'Soil Stress at Pile Cap
            If nodedrawingoptions(BinaryResources.GetInt(71)) Then
                ' The last stress point, found by the upper bound of Z, anchors the geotechnical
                ' notes, so Z must hold at least one entry.
                Dim tempint2 As Integer = apileres.StressPoints(loadcase).Z.GetUpperBound(BinaryResources.GetInt(1))
                ' Model to pixel: X is measured from gs.Xmin to the right times XScale, and Z is
                ' measured down from gs.Ymax times YScale. The Double result is rounded to Integer
                ' on assignment.
                Dim xtemp As Integer = leftadj + (apileres.StressPoints(loadcase).X(tempint2) - gs.Xmin) * gs.XScale
                ' BinaryResources double 60 shifts the note vertically away from the point.
                Dim ytemp As Integer = topadj + (gs.Ymax - apileres.StressPoints(loadcase).Z(tempint2)) * gs.YScale + BinaryResources.GetDouble(60)
                Draw_StressRatioGEONotes(g, apileres, loadcase, fpile, xtemp, ytemp, UnitConversions.TitleFont, Brushes.Black)
            End If
            If nodedrawingoptions(BinaryResources.GetInt(1)) Then 'HCap
                ' The argument order puts the minimum into fxmin and the maximum into fx.
                ReturnMaxMinHreact(loadcase, fxmin, fx, apileres.StressPoints(loadcase), rescat)
                ' This type code is the one every entry from
                ' SetGraphSettingsAndAxTypesForALlFootings is stored under, so each entry the loop
                ' visits widens the reaction range.
                AdjustXaxisLimsForGraphSetting(fxmin, fx, gsf, xtypef, BinaryResources.GetInt(1))
                If fx - fxmin <> BinaryResources.GetDouble(8) Then
                    ' The negative sign flips the plot to the other side of the pile axis.
                    ' Example: tmpheight 200 over a widened range of -10 to 30 gives -200/40 = -5
                    ' pixels per unit.
                    fxMult = -tmpheight / (fx - fxmin)
                Else
                    ' A span equal to the table comparison value takes a fixed multiplier from
                    ' BinaryResources instead of the division.
                    fxMult = BinaryResources.GetDouble(3)
                End If
                Draw_Pile_LateralSoilReactions(g, loadcase, apileres.StressPoints(loadcase), gs, fxMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(1)).FillBrush, yadd, rescat)
                ' Moves past the diagram's reach on the minimum side, in model units, plus the
                ' pending gap. Example: fxmin -10, fxMult -5 and XScale 2 add 25 plus fxaddl.
                yadd += -Math.Abs(fxmin) * fxMult / gs.XScale + fxaddl
                ' From here on the gap is a fixed pixel distance from BinaryResources divided by
                ' XScale.
                fxaddl = BinaryResources.GetDouble(97) / gs.XScale
                md_def = BinaryResources.GetInt(0)
            End If
            If nodedrawingoptions(BinaryResources.GetInt(263)) Then 'Hwave
                ' When the soil reaction is also drawn, the wave plot reuses that multiplier
                ' scaled by a table factor and keeps the reaction's fxmin for its offset, so both
                ' read on one scale.
                If nodedrawingoptions(BinaryResources.GetInt(1)) Then
                    fxMult *= BinaryResources.GetDouble(3)
                Else
                    Dim waveMin As Double, waveMax As Double
                    ' Both flags are passed, so the range spans wave and flow pressures, whichever
                    ' are enabled.
                    SetMaxMinWaveAndFlowPressures(nodedrawingoptions(BinaryResources.GetInt(263)), nodedrawingoptions(BinaryResources.GetInt(306)), loadcase, waveMin, waveMax, apileres, rescat)
                    If waveMax - waveMin <> BinaryResources.GetDouble(8) Then
                        ' Unlike the reaction, moment and shear blocks, this multiplier is
                        ' positive.
                        fxMult = tmpheight / (waveMax - waveMin)
                    Else
                        fxMult = BinaryResources.GetDouble(9)
                    End If
                    ' fxmin takes the unwidened minimum, which the yadd step below uses.
                    fxmin = waveMin
                    AdjustXaxisLimsForGraphSetting(waveMin, waveMax, gsf, xtypef, BinaryResources.GetInt(1))
                End If
                ' Wave loads are drawn with the ground-layer brush at BinaryResources index 263.
                Draw_Pile_LateralWaveLoads(g, loadcase, apileres.StressPoints(loadcase), gs, fxMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(263)).FillBrush, yadd, rescat)
                yadd += -Math.Abs(fxmin) * fxMult / gs.XScale + fxaddl
                fxaddl = BinaryResources.GetDouble(97) / gs.XScale
                md_def = BinaryResources.GetInt(0)
            End If
            ' Flow mirrors the wave block: the same combined range, the same reuse of the reaction
            ' multiplier, and the same brush index as the wave plot.
            If nodedrawingoptions(BinaryResources.GetInt(306)) Then 'Hflow
                If nodedrawingoptions(BinaryResources.GetInt(1)) Then
                    fxMult *= BinaryResources.GetDouble(3)
                Else
                    Dim flowMin As Double, flowMax As Double
                    SetMaxMinWaveAndFlowPressures(nodedrawingoptions(BinaryResources.GetInt(263)), nodedrawingoptions(BinaryResources.GetInt(306)), loadcase, flowMin, flowMax, apileres, rescat)
                    If flowMax - flowMin <> BinaryResources.GetDouble(8) Then
                        fxMult = tmpheight / (flowMax - flowMin)
                    Else
                        fxMult = BinaryResources.GetDouble(9)
                    End If
                    fxmin = flowMin
                    AdjustXaxisLimsForGraphSetting(flowMin, flowMax, gsf, xtypef, BinaryResources.GetInt(1))
                End If
                Draw_Pile_LateralFlowLoads(g, loadcase, apileres.StressPoints(loadcase), gs, fxMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(263)).FillBrush, yadd, rescat)
                yadd += -Math.Abs(fxmin) * fxMult / gs.XScale + fxaddl
                fxaddl = BinaryResources.GetDouble(97) / gs.XScale
                md_def = BinaryResources.GetInt(0)
            End If
            'Moment
            If nodedrawingoptions(BinaryResources.GetInt(19)) Then 'Moment
                Dim momMin As Double, momMax As Double
                ' ForceRecalc lets cap moments widen the range, and the direction code rescat
                ' picks XX, YY or combined.
                ReturnMaxMinMoment(loadcase, momMin, momMax, apileres.StressPoints(loadcase), UnitConversions.ForceRecalc, rescat)
                ' This range is widened only by entries stored under the code from BinaryResources
                ' index 0.
                AdjustXaxisLimsForGraphSetting(momMin, momMax, gsf, xtypef, BinaryResources.GetInt(0))
                If momMax - momMin <> BinaryResources.GetDouble(8) Then
                    momentMult = -tmpheight / (momMax - momMin)
                Else
                    momentMult = BinaryResources.GetDouble(3)
                End If
                ' When the soil reaction was drawn, the moment plot is first pushed clear by its
                ' reach on the maximum side. Example: momMax 50, momentMult -2 and XScale 2 add
                ' 50.
                If nodedrawingoptions(BinaryResources.GetInt(1)) Then
                    yadd += Math.Abs(momMax * momentMult / gs.XScale)
                End If
                Draw_Pile_Moments(g, loadcase, apileres.StressPoints(loadcase), gs, momentMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(19)).FillBrush, yadd, rescat)
                ' Both operands are evaluated; UseGlobalEnvelope becomes 1 or 0 and is compared
                ' with BinaryResources integer 1. When the test passes, the red cap-moment outline
                ' is drawn over the moment plot at the same offset and scale.
                If UnitConversions.ForceRecalc And If(UseGlobalEnvelope, 1, 0) = BinaryResources.GetInt(1) Then
                    Draw_PileCap_Moment(g, loadcase, apileres.StressPoints(loadcase), gs, momentMult, leftadj, topadj, Brushes.Red, yadd, rescat)
                End If
                ' With a negative minimum and a negative multiplier this adds a positive step.
                ' Example: momMin -20, momentMult -2 and XScale 2 add 20.
                yadd += momMin * momentMult / gs.XScale
                fxaddl = BinaryResources.GetDouble(97) / gs.XScale
                md_def = BinaryResources.GetInt(0)
            End If
            'Shear
            'top and bottom reverse
            If nodedrawingoptions(BinaryResources.GetInt(20)) Then 'VCapTOP
                Dim shearMin As Double, shearMax As Double
                ReturnMaxMinShear(loadcase, shearMin, shearMax, apileres.StressPoints(loadcase), rescat)
                ' In live-update mode, the cap shear VcapTOP of the stress point at
                ' BinaryResources index 1 widens the range symmetrically, to at least plus and
                ' minus that value.
                If UnitConversions.UseLiveUpdate Then
                    shearMax = Math.Max(apileres.StressPoints(loadcase).PYpileRES(BinaryResources.GetInt(1)).VcapTOP, shearMax)
                    shearMin = Math.Min(-apileres.StressPoints(loadcase).PYpileRES(BinaryResources.GetInt(1)).VcapTOP, shearMin)
                End If
                ' This range is widened only by entries stored under the code from BinaryResources
                ' index 3.
                AdjustXaxisLimsForGraphSetting(shearMin, shearMax, gsf, xtypef, BinaryResources.GetInt(3))
                If shearMax - shearMin <> BinaryResources.GetDouble(8) Then
                    shearMult = -tmpheight / (shearMax - shearMin)
                Else
                    shearMult = BinaryResources.GetDouble(3)
                End If
                ' Pre-offset by the maximum reach, weighted by the md_def difference, plus the
                ' gap. The diagram is then drawn and yadd moves past its minimum side.
                yadd += (BinaryResources.GetInt(1) - md_def) * Math.Abs(shearMax) * shearMult / gs.XScale + fxaddl
                Draw_Pile_Shears(g, loadcase, apileres.StressPoints(loadcase), gs, shearMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(20)).FillBrush, yadd, rescat)
                yadd += shearMin * shearMult / gs.XScale
                fxaddl = BinaryResources.GetDouble(97) / gs.XScale
            End If
            If nodedrawingoptions(BinaryResources.GetInt(21)) Then 'Yplane Lateral  (DY)
                Dim dispMin As Double, dispMax As Double
                ' The direction code picks DX, DY or the DxMax combination. Any other rescat calls
                ' no helper and leaves dispMin and dispMax at their Double defaults.
                Select Case rescat
                    Case 0
                        ReturnMaxMinDX(loadcase, dispMin, dispMax, apileres.StressPoints(loadcase))
                    Case 1
                        ReturnMaxMinDY(loadcase, dispMin, dispMax, apileres.StressPoints(loadcase))
                    Case 2
                        ReturnMaxMinComb(loadcase, dispMin, dispMax, apileres.StressPoints(loadcase))
                End Select
                ' DZ and the rotations below are widened with the same code, from BinaryResources
                ' index 15.
                AdjustXaxisLimsForGraphSetting(dispMin, dispMax, gsf, xtypef, BinaryResources.GetInt(15))
                If dispMax - dispMin <> BinaryResources.GetDouble(8) Then
                    dispMult = -tmpheight / (dispMax - dispMin)
                Else
                    dispMult = BinaryResources.GetDouble(9)
                End If
                yadd += (BinaryResources.GetInt(1) - md_def) * Math.Abs(dispMax) * dispMult / gs.XScale + fxaddl
                ' Displacements use the perpendicular drawer, which offsets values horizontally in
                ' pixels without the angle factor.
                Draw_Pile_LateralDisplacements(g, loadcase, apileres.StressPoints(loadcase), gs, dispMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(21)).FillBrush, yadd, rescat)
                yadd += dispMin * dispMult / gs.XScale
                fxaddl = BinaryResources.GetDouble(97) / gs.XScale
                md_def = BinaryResources.GetInt(0)
            End If
            '(Z displacement)
            If nodedrawingoptions(BinaryResources.GetInt(262)) Then 'DZ
                Dim dzMin As Double, dzMax As Double
                ' Vertical displacement has no direction switch: DZ is scanned and drawn for every
                ' rescat.
                ReturnMaxMinDZ(loadcase, dzMin, dzMax, apileres.StressPoints(loadcase))
                AdjustXaxisLimsForGraphSetting(dzMin, dzMax, gsf, xtypef, BinaryResources.GetInt(15))
                If dzMax - dzMin <> BinaryResources.GetDouble(8) Then
                    dispMult = -tmpheight / (dzMax - dzMin)
                Else
                    dispMult = BinaryResources.GetDouble(9)
                End If
                yadd += (BinaryResources.GetInt(1) - md_def) * Math.Abs(dzMax) * dispMult / gs.XScale + fxaddl
                Draw_Pile_VerticalDisplacement(g, loadcase, apileres.StressPoints(loadcase), gs, dispMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(262)).FillBrush, yadd, rescat)
                yadd += dzMin * dispMult / gs.XScale
                fxaddl = BinaryResources.GetDouble(97) / gs.XScale
                md_def = BinaryResources.GetInt(0)
            End If
            If nodedrawingoptions(BinaryResources.GetInt(54)) Then 'Rotation displacement
                Dim rotMin As Double, rotMax As Double
                ' RX for 0, RY for 1, and the magnitude formula of ReturnMaxMinCombR for 2.
                Select Case rescat
                    Case 0
                        ReturnMaxMinRX(loadcase, rotMin, rotMax, apileres.StressPoints(loadcase))
                    Case 1
                        ReturnMaxMinRY(loadcase, rotMin, rotMax, apileres.StressPoints(loadcase))
                    Case 2
                        ReturnMaxMinCombR(loadcase, rotMin, rotMax, apileres.StressPoints(loadcase))
                End Select
                AdjustXaxisLimsForGraphSetting(rotMin, rotMax, gsf, xtypef, BinaryResources.GetInt(15))
                If rotMax - rotMin <> BinaryResources.GetDouble(8) Then
                    dispMult = -tmpheight / (rotMax - rotMin)
                Else
                    dispMult = BinaryResources.GetDouble(9)
                End If
                yadd += (BinaryResources.GetInt(1) - md_def) * Math.Abs(rotMax) * dispMult / gs.XScale + fxaddl
                Draw_Pile_RotationDisplacements(g, loadcase, apileres.StressPoints(loadcase), gs, dispMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(54)).FillBrush, yadd, rescat)
                yadd += rotMin * dispMult / gs.XScale
                fxaddl = BinaryResources.GetDouble(97) / gs.XScale
                md_def = BinaryResources.GetInt(0)
            End If

            If nodedrawingoptions(BinaryResources.GetInt(172)) Then 'Paxial
                Dim axMin As Double, axMax As Double, axialMult As Double
                ' The option flag at BinaryResources index 82 is passed both here and to the
                ' drawer, so the range includes Pcap exactly when the cap curve is drawn.
                ReturnMaxMinP(loadcase, axMin, axMax, apileres.StressPoints(loadcase), nodedrawingoptions(BinaryResources.GetInt(82)))
                AdjustXaxisLimsForGraphSetting(axMin, axMax, gsf, xtypef, BinaryResources.GetInt(2))
                If axMax - axMin <> BinaryResources.GetDouble(8) Then
                    axialMult = -tmpheight / (axMax - axMin)
                Else
                    axialMult = BinaryResources.GetDouble(9)
                End If
                ' Unlike the other blocks, this one does not advance yadd past its minimum side
                ' after drawing; only the gap is reset.
                yadd += (BinaryResources.GetInt(1) - md_def) * Math.Abs(axMax) * axialMult / gs.XScale + fxaddl
                Draw_Pile_AxialLoadDistribution(g, loadcase, apileres.StressPoints(loadcase), gs, axialMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(172)).FillBrush, yadd, nodedrawingoptions(BinaryResources.GetInt(82)))
                fxaddl = BinaryResources.GetDouble(97) / gs.XScale
                md_def = BinaryResources.GetInt(0)
            End If
            ' Or evaluates both flags. The block runs when side shear, Su or c, or both are
            ' enabled, and both curves share one multiplier.
            If nodedrawingoptions(BinaryResources.GetInt(259)) Or nodedrawingoptions(BinaryResources.GetInt(174)) Then 'Side Shear and SuOrc
                Dim ssMin As Double, ssMax As Double, xMult As Double
                If nodedrawingoptions(BinaryResources.GetInt(259)) Then
                    ReturnMaxMinSideShear(loadcase, ssMin, ssMax, apileres.StressPoints(loadcase))
                End If
                If nodedrawingoptions(BinaryResources.GetInt(174)) Then
                    ' Keeps the side-shear range before the Su/c scan overwrites ssMin/ssMax. With
                    ' side shear off they are still the Double defaults, so zero lies inside the
                    ' merged range.
                    Dim lastmin As Double = ssMin
                    Dim lastmax As Double = ssMax
                    ReturnMaxMinSuOrC(loadcase, ssMin, ssMax, apileres.StressPoints(loadcase))
                    'keep for tendancy to limit the Scale of load values in the range of qult values
                    ssMin = Math.Min(ssMin, lastmin)
                    ssMax = Math.Max(ssMax, lastmax)
                End If
                ' Only the maximum is stretched by a table factor, which enlarges the span and so
                ' shrinks the multiplier.
                ssMax *= BinaryResources.GetDouble(50)
                If ssMax - ssMin <> BinaryResources.GetDouble(8) Then
                    ' Positive multiplier, as in the wave and flow blocks.
                    xMult = tmpheight / (ssMax - ssMin)
                Else
                    xMult = BinaryResources.GetDouble(9)
                End If
                ' Here the gap is added before drawing, and both curves draw at the same offset:
                ' Su or c first, then side shear over it.
                yadd += fxaddl
                If nodedrawingoptions(BinaryResources.GetInt(174)) Then Draw_Pile_SuOrC(g, loadcase, apileres.StressPoints(loadcase), gs, xMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(174)).FillBrush, yadd)
                If nodedrawingoptions(BinaryResources.GetInt(259)) Then Draw_Pile_SideShear(g, loadcase, apileres.StressPoints(loadcase), gs, xMult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(259)).FillBrush, yadd)
                ' Advances by the full span in model units rather than by separate maximum and
                ' minimum reaches.
                yadd += Math.Abs(ssMax - ssMin) * xMult / gs.XScale
                fxaddl = BinaryResources.GetDouble(97) / gs.XScale
            End If


        End Sub
        ''' <summary>
        ''' Draws one pile with a single result diagram picked by resultToShow: 0 DX, 1 moment, 2
        ''' shear, 3 soil reaction; any other value draws the pile alone. gridid serves as the
        ''' direction code for the helpers and drawers, and md_def as the diagram's offset. With
        ''' UnitConversions.IsCalibrated set, dimension lines follow.
        ''' </summary>
        Public Shared Sub DrawPileAndLateralResult(ByRef ga As Graphics, ByVal fpile As MOD_PileClass.Pile, ByRef gs As GraphDrawing2.GraphSettings, ByVal LoadScale As ProjectInfoHelper.ProjectInfo2, ByVal leftadj As Integer, ByVal topadj As Integer, ByVal tmpheight As Double, ByRef stage As Integer, ByRef showTransparent As Boolean, ByRef transparentLevelMax As Integer, ByRef showStressCheck As Boolean, ByRef ac As Integer, ByRef afont As Font, ByRef PS As SummaryTableBuilder.DesignSection, ByRef buseloadoverride As Boolean, ByRef userloadoverride As Boolean, ByRef resultToShow As Integer, ByRef graphWidth As Integer, ByRef apileres As MOD_HelicalPileResults.HelicalPileResults, ByRef gridid As Integer)

            Dim md_def As Integer = BinaryResources.GetInt(1)
            ' The pile drawing width is the larger of PressureUnitScale and transparentLevelMax,
            ' unless the text-box mode below overrides it.
            Dim tmpwidth As Double = Math.Max(UnitConversions.PressureUnitScale, transparentLevelMax)

            ' Pile activity is checked only in text-box mode: there an inactive pile draws
            ' nothing, while outside this mode the pile draws regardless of stage.
            If UnitConversions.ShowTextBoxes Then 'Draw single pile gridid=Chosen Stress
                tmpwidth = BinaryResources.GetDouble(91)
                If Not fpile.IsActive(stage) Then Exit Sub
            End If
            'Calculate Base line location of pile
            If fpile.IsHelical() Then
                ' Helical piles draw through the pile itself, using the anchor data at
                ' MyPile.Index; other piles draw through MyPile.drawNH with the non-helical
                ' sections.
                fpile.Draw(ga, CountryLookup.HelicalAnchors(fpile.MyPile.Index), stage, leftadj, topadj, gs, LoadScale, showTransparent, tmpwidth, showStressCheck, ac, afont, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            Else
                fpile.MyPile.drawNH(ga, CountryLookup.NonHelicalSections(), stage, leftadj, topadj, gs, LoadScale, showTransparent, tmpwidth, showStressCheck, ac, afont, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
            End If

            Select Case resultToShow
                Case 0
                    Dim resMin As Double, resMax As Double
                    ' The DX range is scanned whatever gridid is, while the drawer follows gridid.
                    ReturnMaxMinDX(stage, resMin, resMax, apileres.StressPoints(stage))
                    Dim drawingmult As Double
                    If resMax - resMin <> BinaryResources.GetDouble(8) Then
                        ' The multiplier maps the value span onto a width derived from graphWidth
                        ' and BinaryResources integer 1. A span equal to the table comparison
                        ' value takes a fixed multiplier instead.
                        drawingmult = (BinaryResources.GetInt(1) - graphWidth) / (resMax - resMin)
                    Else
                        drawingmult = BinaryResources.GetDouble(9)
                    End If
                    ' md_def is passed as the Offset, so the diagram starts a table-defined
                    ' distance from the pile axis.
                    Draw_Pile_LateralDisplacements(ga, stage, apileres.StressPoints(stage), gs, drawingmult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(21)).FillBrush, md_def, gridid)
                Case 1
                    Dim resMin As Double, resMax As Double
                    ReturnMaxMinMoment(stage, resMin, resMax, apileres.StressPoints(stage), UnitConversions.ForceRecalc, gridid)
                    Dim drawingmult As Double
                    If resMax - resMin <> BinaryResources.GetDouble(8) Then
                        drawingmult = (BinaryResources.GetInt(1) - graphWidth) / (resMax - resMin)
                    Else
                        drawingmult = BinaryResources.GetDouble(3)
                    End If
                    Draw_Pile_Moments(ga, stage, apileres.StressPoints(stage), gs, drawingmult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(19)).FillBrush, md_def, gridid)
                Case 2
                    Dim resMin As Double, resMax As Double
                    ReturnMaxMinShear(stage, resMin, resMax, apileres.StressPoints(stage), gridid)
                    Dim drawingmult As Double
                    If resMax - resMin <> BinaryResources.GetDouble(8) Then
                        drawingmult = (BinaryResources.GetInt(1) - graphWidth) / (resMax - resMin)
                    Else
                        drawingmult = BinaryResources.GetDouble(3)
                    End If
                    Draw_Pile_Shears(ga, stage, apileres.StressPoints(stage), gs, drawingmult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(20)).FillBrush, md_def, gridid)
                Case 3
                    Dim resMin As Double, resMax As Double
                    ReturnMaxMinHreact(stage, resMin, resMax, apileres.StressPoints(stage), gridid)
                    Dim drawingmult As Double
                    If resMax - resMin <> BinaryResources.GetDouble(8) Then
                        drawingmult = (BinaryResources.GetInt(1) - graphWidth) / (resMax - resMin)
                    Else
                        drawingmult = BinaryResources.GetDouble(3)
                    End If
                    Draw_Pile_LateralSoilReactions(ga, stage, apileres.StressPoints(stage), gs, drawingmult, leftadj, topadj, UnitConversions.GroundLayers(BinaryResources.GetInt(1)).FillBrush, md_def, gridid)

            End Select
            ' Helical piles get DrawDimensions and others get drawdimensionsNH; after that,
            ' MyPile.DrawDimensions runs for every calibrated pile.
            If UnitConversions.IsCalibrated Then 'draw dimensions
                If fpile.IsHelical() Then
                    fpile.MyPile.DrawDimensions(ga, CountryLookup.HelicalAnchors(fpile.MyPile.Index), stage, leftadj, topadj, gs, LoadScale, showTransparent, tmpwidth, showStressCheck, ac, afont)
                Else
                    fpile.MyPile.drawdimensionsNH(ga, CountryLookup.NonHelicalSections(), stage, leftadj, topadj, gs, LoadScale, showTransparent, tmpwidth, showStressCheck, ac, afont)
                End If
                fpile.MyPile.DrawDimensions(ga, CountryLookup.HelicalAnchors(fpile.MyPile.Index), stage, leftadj, topadj, gs, LoadScale, showTransparent, tmpwidth, showStressCheck, ac, afont)
            End If


        End Sub

        ''' <summary>
        ''' Returns pixels per unit of Fx for the arrows of DrawAxialLoadReaction. A target length,
        ''' the larger of a table factor times the thickest active footing times YScale and a table
        ''' minimum, is divided by the largest |Fx| among active footings. HeightMax accumulates
        ''' that |Fx|, MaxLoad the longest pile length and MaxDiatoTake the thickest footing. When
        ''' the largest |Fx| equals the table comparison value, the table default Fxmax is returned.
        ''' </summary>
        Public Shared Function DetermineLoadDrawingScale(ByRef apf As SummaryTableBuilder.DesignSection, ByRef ch As Integer, ByRef gs As GraphDrawing2.GraphSettings) As Double
            Dim Fxmax As Double = BinaryResources.GetDouble(16)
            Dim HeightMax As Double, MaxLoad As Double, MaxDiatoTake As Double
            For i As Integer = BinaryResources.GetInt(1) To apf.Footings.Count - BinaryResources.GetInt(0)
                If apf.Footings(i).IsActive(ch) Then
                    ' Only footings with more piles than BinaryResources integer 1 feed the force
                    ' and length maxima, while every active footing feeds the thickness.
                    If apf.Footings(i).Piles.Count > BinaryResources.GetInt(1) Then 'For Generation Purposes
                        For j As Integer = BinaryResources.GetInt(1) To apf.Footings(i).Piles.Count - BinaryResources.GetInt(0)
                            ' Fx is read at load case ch by magnitude, so tension and compression
                            ' count alike.
                            HeightMax = Math.Max(HeightMax, Math.Abs(apf.Footings(i).Piles(j).Element.MyRes.Fx(ch)))
                            MaxLoad = Math.Max(MaxLoad, apf.Footings(i).Piles(j).Element.MyPile.GetLength())
                        Next
                    End If
                    MaxDiatoTake = Math.Max(MaxDiatoTake, apf.Footings(i).Thickness)
                End If
            Next
            ' MaxLoad falls back to a table value when no pile length was found.
            If MaxLoad = BinaryResources.GetDouble(8) Then MaxLoad = BinaryResources.GetDouble(85)
            If HeightMax <> BinaryResources.GetDouble(8) Then
                ' Example: if the target length works out to 120 pixels and the largest |Fx| is
                ' 60, each unit of force draws 2 pixels, so that largest force draws 120 pixels.
                Fxmax = Math.Max(BinaryResources.GetDouble(11) * MaxDiatoTake * gs.YScale, BinaryResources.GetDouble(195)) / HeightMax
            End If
            Return Fxmax
        End Function
        ''' <summary>
        ''' Merges the wave and flow pressure ranges into one band: fx receives the lower of the two
        ''' minima and fxaddl the higher of the two maxima. A family whose flag is off keeps its
        ''' locals at the Double default zero, so with one flag off the band reaches zero. Example:
        ''' wave -3 to 5 with flow off gives fx -3 and fxaddl 5. megaloadcase picks the direction as
        ''' in the other helpers.
        ''' </summary>
        Public Shared Sub SetMaxMinWaveAndFlowPressures(ByRef drawhweave As Boolean, ByRef drawhflow As Boolean, ByRef ch As Integer, ByRef fx As Double, ByRef fxaddl As Double, ByRef Apileres As MOD_HelicalPileResults.HelicalPileResults, ByRef megaloadcase As Integer)
            Dim fxWave As Double, fxWaveA As Double
            If drawhweave Then
                ReturnMaxMinUwave(ch, fxWave, fxWaveA, Apileres.StressPoints(ch), megaloadcase)
            End If
            Dim fxLU As Double, fxLUA As Double
            If drawhflow Then
                ReturnMaxMinUflow(ch, fxLU, fxLUA, Apileres.StressPoints(ch), megaloadcase)
            End If
            fx = Math.Min(fxLU, fxWave)
            fxaddl = Math.Max(fxLUA, fxWaveA)
        End Sub
        ''' <summary>
        ''' Places panels measured from the right edge. The project's right edge minus the X of the
        ''' first anchor, in pixels, less table margins gives myLeft, floored at a table minimum.
        ''' For a calculated section with the option flag at BinaryResources index 257 and a helical
        ''' pile whose torque results exist, myLeft and myleft2 become table fractions of that
        ''' distance less a margin, each floored. Otherwise myleft2 keeps the caller's value.
        ''' </summary>
        Public Shared Sub SetGraphPositionsFromRight(ByRef PS As SummaryTableBuilder.DesignSection, ByRef gs As GraphDrawing2.GraphSettings, ByRef myLeft As Integer, ByRef myleft2 As Integer, ByRef nodedrawingoptions() As Boolean, ByRef fpile As MOD_Helical.Helical_Pile, ByRef APileresdraw As MOD_HelicalPileResults.HelicalPileResults)
            ' The Double product is rounded to Integer on assignment.
            Dim rightLeft As Integer = (PS.ProjectInfo.Right - PS.Anchors3(BinaryResources.GetInt(1)).X()) * gs.XScale
            rightLeft -= BinaryResources.GetInt(38)
            myLeft = rightLeft - BinaryResources.GetInt(37)
            myLeft = Math.Max(myLeft, BinaryResources.GetInt(295))
            ' And evaluates both operands, and fpile.IsHelical and TorqueIsCalculated are read
            ' only when both hold.
            If nodedrawingoptions(BinaryResources.GetInt(257)) And PS.IsCalculated Then
                If fpile.IsHelical Then
                    If APileresdraw.TorqueIsCalculated Then
                        myLeft = BinaryResources.GetDouble(17) * rightLeft - BinaryResources.GetDouble(288)
                        myleft2 = BinaryResources.GetDouble(5) * rightLeft - BinaryResources.GetDouble(288)
                        myLeft = Math.Max(myLeft, BinaryResources.GetInt(295))
                        myleft2 = Math.Max(myleft2, BinaryResources.GetInt(54))
                    End If
                End If
            End If

        End Sub
        ''' <summary>
        ''' Returns the largest value at y index BinaryResources 0 of the stage's p-y curves,
        ''' starting from a table floor. With no PYcriteria the floor itself is returned.
        ''' </summary>
        Public Shared Function SettlementPY_ReturnYmax(ByRef stage As Integer, ByRef PS As SummaryTableBuilder.DesignSection, ByRef apileres As MOD_HelicalPileResults.HelicalPileResults) As Double
            Dim hmax As Double = BinaryResources.GetDouble(15)
            If apileres.PYcriteria IsNot Nothing Then
                ' The loop bound reads PY's upper bound, so PY for that stage must exist whenever
                ' PYcriteria does.
                For i As Integer = BinaryResources.GetInt(1) To apileres.PYcriteria(stage).PY.GetUpperBound(BinaryResources.GetInt(1))
                    If apileres.PYcriteria(stage).PY IsNot Nothing Then hmax = Math.Max(hmax, apileres.PYcriteria(stage).PY(i).y(BinaryResources.GetInt(0)))
                Next
            End If

            Return hmax
        End Function
        ''' <summary>
        ''' Fills a 2-D string table td(column, row). Heading cells come first at rows ri and ri
        ''' plus a table step: a title and a unit label built from CountryLookup.GeneralInfo(). Then
        ''' there is one row per depth with the depth and the FdepthCOMP, FdepthCOMP_ULT, FdepthTEN
        ''' and FdepthTEN_ULT values, rounded. Helical piles get one extra column with the value
        ''' looked up from TtorqueCalc at that depth. td ends as Nothing when Zdepth is Nothing.
        ''' </summary>
        Public Shared Sub GenerateDepthCapacityTable(ByRef td As String(,), ByRef pile As MOD_Helical.Helical_Pile, ByRef apileres As MOD_HelicalPileResults.HelicalPileResults)
            ' Cleared first, so a caller never keeps a stale table when Zdepth is Nothing.
            td = Nothing
            Dim phiValue As Double
            If apileres.Zdepth IsNot Nothing Then
                Dim tdcap As Integer = apileres.Zdepth.GetUpperBound(BinaryResources.GetInt(1))
                ' Extra rows from BinaryResources integer 3 make room for the headings above the
                ' data rows.
                tdcap += BinaryResources.GetInt(3)
                If pile.IsHelical() Then
                    ' Helical piles get a column count from BinaryResources 17, others from 16.
                    ' The helical layout has to hold column index BinaryResources 16, which is
                    ' written only for helical piles.
                    ReDim td(BinaryResources.GetInt(17) - 1, tdcap)
                Else
                    ReDim td(BinaryResources.GetInt(16) - 1, tdcap)
                End If
                Dim ri As Integer = BinaryResources.GetInt(1)
                'Find FS Points From PSU

                td(BinaryResources.GetInt(1), ri) = TextDecoder.Decode("", 60677)
                ' Each unit label wraps a GeneralInfo unit string between two fixed TextDecoder
                ' texts: depth uses Panel, forces use Material, and the torque column uses
                ' Packaging.
                td(BinaryResources.GetInt(1), ri + BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63372) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 62067)
                td(BinaryResources.GetInt(0), ri) = TextDecoder.Decode("", 59915)
                td(BinaryResources.GetInt(0), ri + BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63372) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 62067)
                td(BinaryResources.GetInt(3), ri) = TextDecoder.Decode("", 61625)
                td(BinaryResources.GetInt(3), ri + BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63372) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 62067)

                td(BinaryResources.GetInt(2), ri) = TextDecoder.Decode("", 57496)
                td(BinaryResources.GetInt(2), ri + BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63372) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 62067)
                td(BinaryResources.GetInt(15), ri) = TextDecoder.Decode("", 60354)
                td(BinaryResources.GetInt(15), ri + BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63372) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 62067)
                If pile.IsHelical() Then
                    td(BinaryResources.GetInt(16), ri) = TextDecoder.Decode("", 63031)
                    td(BinaryResources.GetInt(16), ri + BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63372) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 62067)

                    For i As Integer = BinaryResources.GetInt(1) To apileres.Zdepth.GetUpperBound(BinaryResources.GetInt(1))
                        ' Data rows are shifted by BinaryResources integer 3, the same extra count
                        ' added to tdcap, so the headings are not overwritten.
                        ri = i + BinaryResources.GetInt(3)
                        ' Depth uses fixed table digits, while the capacity columns follow the
                        ' project's RoundingDigits. The numbers are stored as strings by implicit
                        ' conversion.
                        td(BinaryResources.GetInt(1), ri) = Math.Round(apileres.Zdepth(i), BinaryResources.GetInt(2))
                        td(BinaryResources.GetInt(0), ri) = Math.Round(apileres.FdepthCOMP(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        td(BinaryResources.GetInt(3), ri) = Math.Round(apileres.FdepthCOMP_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        td(BinaryResources.GetInt(2), ri) = Math.Round(apileres.FdepthTEN(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        td(BinaryResources.GetInt(15), ri) = Math.Round(apileres.FdepthTEN_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        ' Find_VALatX fills phiValue from Ztorque/TtorqueCalc at this depth. When
                        ' it returns False the cell gets fixed TextDecoder text instead of a
                        ' number. phiValue is declared once for the method, so a failed lookup
                        ' does not reset it.
                        If GeometryHelpers.Find_VALatX(apileres.Ztorque, apileres.TtorqueCalc, apileres.Zdepth(i), phiValue, BinaryResources.GetInt(1)) Then
                            td(BinaryResources.GetInt(16), ri) = Math.Round(phiValue, CountryLookup.Project3D.GeneralInfo.aj)
                        Else
                            td(BinaryResources.GetInt(16), ri) = TextDecoder.Decode("", 59880)
                        End If
                    Next
                Else
                    ' Non-helical piles fill the same five columns without the torque lookup.
                    For i As Integer = BinaryResources.GetInt(1) To apileres.Zdepth.GetUpperBound(BinaryResources.GetInt(1))
                        ri = i + BinaryResources.GetInt(3)
                        td(BinaryResources.GetInt(1), ri) = Math.Round(apileres.Zdepth(i), BinaryResources.GetInt(2))
                        td(BinaryResources.GetInt(0), ri) = Math.Round(apileres.FdepthCOMP(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        td(BinaryResources.GetInt(3), ri) = Math.Round(apileres.FdepthCOMP_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        td(BinaryResources.GetInt(2), ri) = Math.Round(apileres.FdepthTEN(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        td(BinaryResources.GetInt(15), ri) = Math.Round(apileres.FdepthTEN_ULT(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    Next

                End If
            End If
        End Sub

        ''' <summary>
        ''' Dispatches on direction: 0 XX, 1 YY, 2 combined. Any other megaloadcase runs no helper,
        ''' so xmin and xmax keep what the caller passed in.
        ''' </summary>
        Public Shared Sub ReturnMaxMinHreact(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint, ByRef megaloadcase As Integer)
            Select Case megaloadcase
                Case 0
                    ReturnMaxMinHreactXX(p, xmin, xmax, a)
                Case 1
                    ReturnMaxMinHreactYY(p, xmin, xmax, a)
                Case 2
                    ReturnMaxMinHreactComb(p, xmin, xmax, a)
            End Select
        End Sub
        'Soil reaction X (max and min)
        Public Shared Sub ReturnMaxMinHreactXX(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            ' Both limits start at the same table base value, so the result always contains it;
            ' reactions that all lie above it still return that base as xmin.
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            ' Runs from the table start index to the upper bound of PYpileRES's first dimension; a
            ' PYpileRES that is Nothing raises at GetUpperBound.
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).HReaction_XX)
                xmin = Math.Min(xmin, a.PYpileRES(i).HReaction_XX)
            Next

        End Sub
        'Soil reaction Y (max and min)
        Public Shared Sub ReturnMaxMinHreactYY(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).HReaction_YY)
                xmin = Math.Min(xmin, a.PYpileRES(i).HReaction_YY)
            Next

        End Sub
        'Soil reaction Combination (max and min)
        Public Shared Sub ReturnMaxMinHreactComb(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                ' Only xmax is updated, from the combined magnitude of the XX and YY reactions, so
                ' xmin stays at the base value.
                xmax = Math.Max(xmax, Math.Sqrt(Math.Pow(a.PYpileRES(i).HReaction_XX, BinaryResources.GetDouble(11)) + Math.Pow(a.PYpileRES(i).HReaction_YY, BinaryResources.GetDouble(11))))
            Next

        End Sub
        ''' <summary>
        ''' The envelope switch applies to XX and YY only; the combined case always reads the COMB
        ''' fields. When ip is True, cap moments also enter the range.
        ''' </summary>
        Public Shared Sub ReturnMaxMinMoment(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint, ByVal ip As Boolean, ByRef megaloadcase As Integer)
            Select Case megaloadcase
                Case 0 'x
                    If UseGlobalEnvelope Then
                        ReturnMaxMinMomentXX_global(p, xmin, xmax, a, ip)
                    Else
                        ReturnMaxMinMomentXX(p, xmin, xmax, a, ip)
                    End If
                Case 1 'y
                    If UseGlobalEnvelope Then
                        ReturnMaxMinMomentYY_global(p, xmin, xmax, a, ip)
                    Else
                        ReturnMaxMinMomentYY(p, xmin, xmax, a, ip)
                    End If
                Case 2
                    ReturnMaxMinMomentComb(p, xmin, xmax, a, ip)
            End Select
        End Sub
        'Moments X (max and min) global
        Public Shared Sub ReturnMaxMinMomentXX_global(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef item As MOD_HelicalPileResults.StressPoint, ByVal ipile As Boolean)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To item.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                ' The top and bottom moments of each point both count, since a segment can jump
                ' between them.
                xmax = Math.Max(xmax, item.PYpileRES(i).MBOT_XX_global)
                xmax = Math.Max(xmax, item.PYpileRES(i).MTOP_XX_global)
                xmin = Math.Min(xmin, item.PYpileRES(i).MBOT_XX_global)
                xmin = Math.Min(xmin, item.PYpileRES(i).MTOP_XX_global)
            Next
            ' Cap moments count as plus and minus McapXX, which makes the cap contribution
            ' symmetric about zero.
            If ipile Then
                For i As Integer = BinaryResources.GetInt(1) To item.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                    xmax = Math.Max(xmax, item.PYpileRES(i).McapXX)
                    xmin = Math.Min(xmin, -item.PYpileRES(i).McapXX)
                Next
            End If
        End Sub
        'Moments X (max and min)
        Public Shared Sub ReturnMaxMinMomentXX(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef item As MOD_HelicalPileResults.StressPoint, ByVal ipile As Boolean)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To item.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, item.PYpileRES(i).MBOT_XX)
                xmax = Math.Max(xmax, item.PYpileRES(i).MTOP_XX)
                xmin = Math.Min(xmin, item.PYpileRES(i).MBOT_XX)
                xmin = Math.Min(xmin, item.PYpileRES(i).MTOP_XX)
            Next
            If ipile Then
                For i As Integer = BinaryResources.GetInt(1) To item.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                    xmax = Math.Max(xmax, item.PYpileRES(i).McapXX)
                    xmin = Math.Min(xmin, -item.PYpileRES(i).McapXX)
                Next
            End If
        End Sub
        'Moments Y (max and min)
        Public Shared Sub ReturnMaxMinMomentYY(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint, ByVal ipile As Boolean)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).MBOT_YY)
                xmax = Math.Max(xmax, a.PYpileRES(i).MTOP_YY)
                xmin = Math.Min(xmin, a.PYpileRES(i).MBOT_YY)
                xmin = Math.Min(xmin, a.PYpileRES(i).MTOP_YY)
            Next
            If ipile Then
                For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                    xmax = Math.Max(xmax, a.PYpileRES(i).McapYY)
                    xmin = Math.Min(xmin, -a.PYpileRES(i).McapYY)
                Next
            End If
        End Sub

        'Moments Y (max and min) global
        Public Shared Sub ReturnMaxMinMomentYY_global(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint, ByVal ipile As Boolean)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).MBOT_YY_global)
                xmax = Math.Max(xmax, a.PYpileRES(i).MTOP_YY_global)
                xmin = Math.Min(xmin, a.PYpileRES(i).MBOT_YY_global)
                xmin = Math.Min(xmin, a.PYpileRES(i).MTOP_YY_global)
            Next
            If ipile Then
                For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                    ' Cap moments here come from McapYY, the same field the non-global YY scan
                    ' uses.
                    xmax = Math.Max(xmax, a.PYpileRES(i).McapYY)
                    xmin = Math.Min(xmin, -a.PYpileRES(i).McapYY)
                Next
            End If
        End Sub
        'Moments Combination (max and min)
        Public Shared Sub ReturnMaxMinMomentComb(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint, ByVal ipile As Boolean)
            ' Combined range: xmax comes from MBOT_COMB/MTOP_COMB, and the main loop leaves xmin
            ' untouched; only the cap loop changes xmin.
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).MBOT_COMB)
                xmax = Math.Max(xmax, a.PYpileRES(i).MTOP_COMB)
            Next
            If ipile Then
                For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                    ' The cap contribution is the combined magnitude of McapYY and McapXX.
                    xmax = Math.Max(xmax, Math.Sqrt(Math.Pow(a.PYpileRES(i).McapYY, BinaryResources.GetDouble(11)) + Math.Pow(a.PYpileRES(i).McapXX, BinaryResources.GetDouble(11))))
                    xmin = Math.Min(xmin, xmax)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Same dispatch as the moment helper; combined shear reads the COMB fields regardless of
        ''' UseGlobalEnvelope.
        ''' </summary>
        Public Shared Sub ReturnMaxMinShear(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint, ByRef megaloadcase As Integer)
            Select Case megaloadcase
                Case 0
                    If UseGlobalEnvelope Then
                        ReturnMaxMinShearXX_global(p, xmin, xmax, a)
                    Else
                        ReturnMaxMinShearXX(p, xmin, xmax, a)
                    End If
                Case 1
                    If UseGlobalEnvelope Then
                        ReturnMaxMinShearYY_global(p, xmin, xmax, a)
                    Else
                        ReturnMaxMinShearYY(p, xmin, xmax, a)
                    End If
                Case 2
                    ReturnMaxMinShearComb(p, xmin, xmax, a)
            End Select
        End Sub

        ''' <summary>
        ''' Only xmax moves, from VBOT_COMB and VTOP_COMB, and xmin remains the base value.
        ''' </summary>
        Public Shared Sub ReturnMaxMinShearComb(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)

            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).VBOT_COMB)
                xmax = Math.Max(xmax, a.PYpileRES(i).VTOP_COMB)
            Next
        End Sub


        'Shear X (max and min)
        Public Shared Sub ReturnMaxMinShearXX(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                ' The top and bottom shears of each point both count.
                xmax = Math.Max(xmax, a.PYpileRES(i).VBOT_XX)
                xmax = Math.Max(xmax, a.PYpileRES(i).VTOP_XX)
                xmin = Math.Min(xmin, a.PYpileRES(i).VBOT_XX)
                xmin = Math.Min(xmin, a.PYpileRES(i).VTOP_XX)
            Next
        End Sub
        'Shear Y (max and min)
        Public Shared Sub ReturnMaxMinShearYY(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).VBOT_YY)
                xmax = Math.Max(xmax, a.PYpileRES(i).VTOP_YY)
                xmin = Math.Min(xmin, a.PYpileRES(i).VBOT_YY)
                xmin = Math.Min(xmin, a.PYpileRES(i).VTOP_YY)
            Next
        End Sub
        'Shear X (max and min) global
        Public Shared Sub ReturnMaxMinShearXX_global(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).VBOT_XX_global)
                xmax = Math.Max(xmax, a.PYpileRES(i).VTOP_XX_global)
                xmin = Math.Min(xmin, a.PYpileRES(i).VBOT_XX_global)
                xmin = Math.Min(xmin, a.PYpileRES(i).VTOP_XX_global)
            Next
        End Sub
        'Shear Y (max and min) global
        Public Shared Sub ReturnMaxMinShearYY_global(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).VBOT_YY_global)
                xmax = Math.Max(xmax, a.PYpileRES(i).VTOP_YY_global)
                xmin = Math.Min(xmin, a.PYpileRES(i).VBOT_YY_global)
                xmin = Math.Min(xmin, a.PYpileRES(i).VTOP_YY_global)
            Next
        End Sub
        ''' <summary>
        ''' Plain range of DX over the points. DZ, RX, RY and DY below follow the same pattern on
        ''' their own fields.
        ''' </summary>
        Public Shared Sub ReturnMaxMinDX(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).DX)
                xmin = Math.Min(xmin, a.PYpileRES(i).DX)
            Next
        End Sub
        Public Shared Sub ReturnMaxMinDZ(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).DZ)
                xmin = Math.Min(xmin, a.PYpileRES(i).DZ)
            Next
        End Sub
        Public Shared Sub ReturnMaxMinRX(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).RX)
                xmin = Math.Min(xmin, a.PYpileRES(i).RX)
            Next
        End Sub
        Public Shared Sub ReturnMaxMinRY(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).RY)
                xmin = Math.Min(xmin, a.PYpileRES(i).RY)
            Next
        End Sub
        Public Shared Sub ReturnMaxMinCombR(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                ' Both limits use the combined rotation magnitude, so xmin here is the smallest
                ' magnitude or the base value, whichever is lower.
                xmax = Math.Max(xmax, Math.Sqrt(Math.Pow(a.PYpileRES(i).RX, BinaryResources.GetDouble(11)) + Math.Pow(a.PYpileRES(i).RY, BinaryResources.GetDouble(11))))
                xmin = Math.Min(xmin, Math.Sqrt(Math.Pow(a.PYpileRES(i).RX, BinaryResources.GetDouble(11)) + Math.Pow(a.PYpileRES(i).RY, BinaryResources.GetDouble(11))))
            Next
        End Sub
        Public Shared Sub ReturnMaxMinDY(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.PYpileRES(i).DY)
                xmin = Math.Min(xmin, a.PYpileRES(i).DY)
            Next
        End Sub
        Public Shared Sub ReturnMaxMinComb(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                ' The combined displacement reads the stored DxMax field rather than combining DX
                ' and DY here.
                xmax = Math.Max(xmax, a.PYpileRES(i).DxMax)
                xmin = Math.Min(xmin, a.PYpileRES(i).DxMax)
            Next
        End Sub

        ''' <summary>
        ''' xmax follows Paxial and xmin follows PaxialBot, the two ends of each segment. With
        ''' pTtypebool, the cap value Pcap also counts: on the max side for points whose Paxial
        ''' passes the table comparison, and mirrored as -Pcap on the min side otherwise. Example:
        ''' Pcap 15 raises xmax to at least 15 in the first case, or drops xmin to at most -15 in
        ''' the second.
        ''' </summary>
        Public Shared Sub ReturnMaxMinP(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint, ByVal pTtypebool As Boolean)
            xmin = BinaryResources.GetDouble(8) : xmax = BinaryResources.GetDouble(8)
            If pTtypebool Then
                For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                    xmax = Math.Max(xmax, a.PYpileRES(i).Paxial)
                    xmin = Math.Min(xmin, a.PYpileRES(i).PaxialBot)

                    If a.PYpileRES(i).Paxial >= BinaryResources.GetDouble(8) Then
                        xmax = Math.Max(xmax, a.PYpileRES(i).Pcap)
                    Else
                        xmin = Math.Min(xmin, -a.PYpileRES(i).Pcap)
                    End If
                Next
            Else
                For i As Integer = BinaryResources.GetInt(1) To a.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
                    xmax = Math.Max(xmax, a.PYpileRES(i).Paxial)
                    xmin = Math.Min(xmin, a.PYpileRES(i).PaxialBot)

                Next

            End If
        End Sub
        ''' <summary>
        ''' No base value is folded in here; the range is whatever Array_FindMin and Array_FindMax
        ''' return for tf_shaft.
        ''' </summary>
        Public Shared Sub ReturnMaxMinSideShear(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = GeometryHelpers.Array_FindMin(a.tf_shaft)
            xmax = GeometryHelpers.Array_FindMax(a.tf_shaft)
        End Sub
        ''' <summary>
        ''' Same for the Su or c array, a.c.
        ''' </summary>
        Public Shared Sub ReturnMaxMinSuOrC(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = GeometryHelpers.Array_FindMin(a.c)
            xmax = GeometryHelpers.Array_FindMax(a.c)
        End Sub
        ''' <summary>
        ''' Same three-way direction dispatch as ReturnMaxMinHreact. Other codes leave xmin and xmax
        ''' as passed.
        ''' </summary>
        Public Shared Sub ReturnMaxMinUwave(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint, ByRef megaloadcase As Integer)
            Select Case megaloadcase
                Case 0
                    ReturnMaxMinUwaveXX(p, xmin, xmax, a)
                Case 1
                    ReturnMaxMinUwaveYY(p, xmin, xmax, a)
                Case 2
                    ReturnMaxMinUwaveComb(p, xmin, xmax, a)
            End Select
        End Sub


        'Wave X (max and min)
        Public Shared Sub ReturnMaxMinUwaveXX(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.uWaveX.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.uWaveX(i))
                xmin = Math.Min(xmin, a.uWaveX(i))
            Next

        End Sub
        'Wave Y (max and min)
        Public Shared Sub ReturnMaxMinUwaveYY(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            ' The bound comes from uWaveX while uWaveY is read, so uWaveY must be at least as
            ' long.
            For i As Integer = BinaryResources.GetInt(1) To a.uWaveX.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.uWaveY(i))
                xmin = Math.Min(xmin, a.uWaveY(i))
            Next

        End Sub
        'Wave Combination (max and min)
        Public Shared Sub ReturnMaxMinUwaveComb(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.uWaveX.GetUpperBound(BinaryResources.GetInt(1))
                ' Only xmax moves, from the combined wave magnitude.
                xmax = Math.Max(xmax, Math.Sqrt(Math.Pow(a.uWaveX(i), BinaryResources.GetDouble(11)) + Math.Pow(a.uWaveY(i), BinaryResources.GetDouble(11))))
            Next

        End Sub
        Public Shared Sub ReturnMaxMinUflow(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint, ByRef megaloadcase As Integer)
            Select Case megaloadcase
                Case 0
                    ReturnMaxMinUflowXX(p, xmin, xmax, a)
                Case 1
                    ReturnMaxMinUflowYY(p, xmin, xmax, a)
                Case 2
                    ReturnMaxMinUflowComb(p, xmin, xmax, a)
            End Select
        End Sub

        'Flow X (max and min)
        Public Shared Sub ReturnMaxMinUflowXX(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.uFlowX.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.uFlowX(i))
                xmin = Math.Min(xmin, a.uFlowX(i))
            Next

        End Sub
        'Flow Y (max and min)
        Public Shared Sub ReturnMaxMinUflowYY(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            ' The bound comes from uFlowX while uFlowY is read, so uFlowY must be at least as
            ' long.
            For i As Integer = BinaryResources.GetInt(1) To a.uFlowX.GetUpperBound(BinaryResources.GetInt(1))
                xmax = Math.Max(xmax, a.uFlowY(i))
                xmin = Math.Min(xmin, a.uFlowY(i))
            Next

        End Sub
        'Flow Combination (max and min)
        Public Shared Sub ReturnMaxMinUflowComb(ByRef p As Integer, ByRef xmin As Double, ByRef xmax As Double, ByRef a As MOD_HelicalPileResults.StressPoint)
            xmin = BinaryResources.GetDouble(8)
            xmax = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To a.uFlowX.GetUpperBound(BinaryResources.GetInt(1))
                ' Only xmax moves, from the combined flow magnitude; xmin keeps the base value.
                xmax = Math.Max(xmax, Math.Sqrt(Math.Pow(a.uFlowX(i), BinaryResources.GetDouble(11)) + Math.Pow(a.uFlowY(i), BinaryResources.GetDouble(11))))
            Next

        End Sub

        ''' <summary>
        ''' Builds one closed outline beside the pile axis. It starts at the axis point of the first
        ''' stress point, passes each point's left value and then its right value, pushed out along
        ''' the direction angle by value times valueMultiplier, and returns to the axis at the last
        ''' point. The outline is filled with a tinted brush and outlined with MyPen. Two arrays let
        ''' a point carry two values, such as a segment's top and bottom, drawn as a step. An
        ''' exception before the fill leaves nothing drawn.
        ''' </summary>
        Public Shared Sub Draw_Along_Points(ByRef g As Graphics, ByRef a As MOD_HelicalPileResults.StressPoint, ByVal gs As GraphDrawing2.GraphSettings, ByVal valueMultiplier As Double, ByVal leftadj As Double, ByVal topadj As Double, ByRef SolidBrushParam As SolidBrush, ByVal MyPen As Pen, ByRef L As Double, ByRef leftX() As Double, ByRef rightX() As Double, ByVal cd As Integer, ByVal Lstr As String, ByRef negative_orientation As Boolean, ByRef drawvalues As Boolean)
            'LOCAL MAXIMA AND MINIMA
            Dim i As Integer, stepi As Integer, c2x As Integer, c2y As Integer
            Dim p1 As Integer, p2 As Integer, p3 As Integer, p4 As Integer, br As New SolidBrush(Color.Black)

            ' The names are crossed: yMult holds XScale and multiplies X, while xmult holds YScale
            ' and multiplies Z.
            Dim yMult As Double = gs.XScale, xmult As Double = gs.YScale
            Dim v1 As New Drawing2D.GraphicsPath
            Try
                ' The point count comes from leftX. rightX, a.X and a.Z must be at least as long,
                ' or the Catch ends the drawing.
                stepi = leftX.GetUpperBound(BinaryResources.GetInt(1))
                ' Direction of the pile line from its last point to its first, turned by a table
                ' angle; values are pushed along the cosine and sine of the result.
                Dim pAngle As Double = GeometryHelpers.FindAnglefromX(a.X(stepi), a.Z(stepi), a.X(BinaryResources.GetInt(1)), a.Z(BinaryResources.GetInt(1)))
                pAngle += BinaryResources.GetDouble(12)

                i = BinaryResources.GetInt(1)
                ' L is a model-unit offset scaled by the graph scales, while the value offsets
                ' below are already pixels through valueMultiplier and get no graph scale. That is
                ' why callers keep yadd in model units.
                p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - L * Math.Cos(pAngle) * yMult
                For i = BinaryResources.GetInt(1) To stepi
                    ' p2/p4 is this point at its left value, while p1/p3 still hold the previous
                    ' right value. Each step therefore draws previous-right to this-left, then
                    ' this-left to this-right.
                    p4 = topadj + (gs.Ymax - a.Z(i)) * xmult + leftX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p2 = leftadj + (a.X(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    v1.AddLine(p1, p3, p2, p4)
                    c2y = topadj + (gs.Ymax - a.Z(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    c2x = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    v1.AddLine(p2, p4, c2x, c2y)
                    ' This point's right value becomes the start of the next segment.
                    p1 = c2x : p3 = c2y
                Next
                i = stepi
                ' Closing leg back to the axis at the last point, so the fill area is bounded by
                ' the axis.
                p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - L * Math.Cos(pAngle) * yMult
                v1.AddLine(p2, p4, p1, p3)
                v1.CloseFigure()
                ' Alpha is the larger of UnitConversions.CutoffDepth and a table minimum,
                ' converted to Integer.
                Dim usealpha As Integer = Math.Max(UnitConversions.CutoffDepth, BinaryResources.GetDouble(288))
                ' GraphDrawing2.ReturnColor derives the fill from the caller's brush colour, the
                ' alpha and the ShowGridNumbers flag; only the local brush br is recoloured, not
                ' the caller's.
                br.Color = GraphDrawing2.ReturnColor(UnitConversions.ShowGridNumbers, usealpha, SolidBrushParam.Color)

                g.FillPath(br, v1)
                g.DrawPath(MyPen, v1)
            Catch ex As Exception

            End Try
            ' Labels run outside the Try, so they are written even when the outline failed.
            If drawvalues Then
                PlotValuesLocalMaximaMin(g, a, gs, valueMultiplier, leftadj, topadj, SolidBrushParam, MyPen, L, leftX, rightX, cd, Lstr, negative_orientation)
            End If
        End Sub

        ''' <summary>
        ''' Variant for displacement-type diagrams. Each point keeps its axis height and moves only
        ''' sideways, by its value times valueMultiplier with no angle factor, so the outline
        ''' follows the pile depth with horizontal offsets. The L offset and the closing legs match
        ''' Draw_Along_Points.
        ''' </summary>
        Public Shared Sub Draw_Along_Points_Perp(ByRef g As Graphics, ByRef a As MOD_HelicalPileResults.StressPoint, ByVal gs As GraphDrawing2.GraphSettings, ByVal valueMultiplier As Double, ByVal leftadj As Double, ByVal topadj As Double, ByRef SolidBrushParam As SolidBrush, ByVal MyPen As Pen, ByRef L As Double, ByRef leftX() As Double, ByRef rightX() As Double, ByVal cd As Integer, ByVal Lstr As String, ByRef negative_orientation As Boolean, ByRef drawvalues As Boolean)
            'LOCAL MAXIMA AND MINIMA
            Dim i As Integer, stepi As Integer, c2x As Integer, c2y As Integer
            Dim p1 As Integer, p2 As Integer, p3 As Integer, p4 As Integer, br As New SolidBrush(Color.Black)

            Dim yMult As Double = gs.XScale, xmult As Double = gs.YScale
            Dim v1 As New Drawing2D.GraphicsPath
            Try
                stepi = leftX.GetUpperBound(BinaryResources.GetInt(1))
                Dim pAngle As Double = GeometryHelpers.FindAnglefromX(a.X(stepi), a.Z(stepi), a.X(BinaryResources.GetInt(1)), a.Z(BinaryResources.GetInt(1)))
                pAngle += BinaryResources.GetDouble(12)
                i = BinaryResources.GetInt(1)
                p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - L * Math.Cos(pAngle) * yMult
                For i = BinaryResources.GetInt(1) To stepi
                    ' The vertical coordinate has no value term; only the horizontal one carries
                    ' the value.
                    p4 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                    p2 = leftadj + (a.X(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier - L * yMult * Math.Cos(pAngle)
                    v1.AddLine(p1, p3, p2, p4)
                    c2y = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                    c2x = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier - L * yMult * Math.Cos(pAngle)
                    v1.AddLine(p2, p4, c2x, c2y)
                    p1 = c2x : p3 = c2y
                Next
                i = stepi
                p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - L * Math.Cos(pAngle) * yMult
                v1.AddLine(p2, p4, p1, p3)
                v1.CloseFigure()
                Dim usealpha As Integer = Math.Max(UnitConversions.CutoffDepth, BinaryResources.GetDouble(288))
                br.Color = GraphDrawing2.ReturnColor(UnitConversions.ShowGridNumbers, usealpha, SolidBrushParam.Color)
                g.FillPath(br, v1)
                g.DrawPath(MyPen, v1)
            Catch ex As Exception

            End Try
            If drawvalues Then
                PlotValuesLocalMaximaMin_Perp(g, a, gs, valueMultiplier, leftadj, topadj, SolidBrushParam, MyPen, L, leftX, rightX, cd, Lstr, negative_orientation)
            End If
        End Sub
        ''' <summary>
        ''' Overload with filledIn. When True it behaves like the shorter overload. When False, the
        ''' path starts at the stress point with BinaryResources index 0 at its left value, never
        ''' returns to the axis, stays open and is only outlined, giving a bare curve;
        ''' Draw_PileCap_Moment uses this for its mirrored outline.
        ''' </summary>
        Public Shared Sub Draw_Along_Points(ByRef g As Graphics, ByRef a As MOD_HelicalPileResults.StressPoint, ByVal gs As GraphDrawing2.GraphSettings, ByVal valueMultiplier As Double, ByVal leftadj As Double, ByVal topadj As Double, ByRef SolidBrushParam As SolidBrush, ByVal MyPen As Pen, ByRef L As Double, ByRef leftX() As Double, ByRef rightX() As Double, ByVal cd As Integer, ByVal Lstr As String, ByRef negative_orientation As Boolean, ByRef drawvalues As Boolean, ByVal filledIn As Boolean)
            'LOCAL MAXIMA AND MINIMA
            Dim i As Integer, stepi As Integer, c2x As Integer, c2y As Integer
            Dim p1 As Integer, p2 As Integer, p3 As Integer, p4 As Integer, br As New SolidBrush(Color.Black)

            Dim yMult As Double = gs.XScale, xmult As Double = gs.YScale
            Dim v1 As New Drawing2D.GraphicsPath



            Try
                'graph line before the maxxima and minima ...first input call the prev one is along line to be considered
                stepi = leftX.GetUpperBound(BinaryResources.GetInt(1))
                Dim pAngle As Double = GeometryHelpers.FindAnglefromX(a.X(stepi), a.Z(stepi), a.X(BinaryResources.GetInt(1)), a.Z(BinaryResources.GetInt(1)))
                pAngle += BinaryResources.GetDouble(12)
                If filledIn Then
                    i = BinaryResources.GetInt(1)
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - L * Math.Cos(pAngle) * yMult
                Else
                    i = BinaryResources.GetInt(0)
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + leftX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                End If
                For i = BinaryResources.GetInt(1) To stepi
                    p4 = topadj + (gs.Ymax - a.Z(i)) * xmult + leftX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p2 = leftadj + (a.X(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    v1.AddLine(p1, p3, p2, p4)
                    c2y = topadj + (gs.Ymax - a.Z(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    c2x = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    v1.AddLine(p2, p4, c2x, c2y)
                    p1 = c2x : p3 = c2y
                Next
                If filledIn Then
                    i = stepi
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - L * Math.Cos(pAngle) * yMult
                    v1.AddLine(p2, p4, p1, p3)
                End If
                ' CloseFigure and the fill apply only to the filled form; the outline below is
                ' drawn either way.
                If filledIn Then v1.CloseFigure()
                If filledIn Then
                    Dim usealpha As Integer = Math.Max(UnitConversions.CutoffDepth, BinaryResources.GetDouble(288))
                    br.Color = GraphDrawing2.ReturnColor(UnitConversions.ShowGridNumbers, usealpha, SolidBrushParam.Color)
                    g.FillPath(br, v1)
                End If
                g.DrawPath(MyPen, v1)

            Catch ex As Exception

            End Try

            If drawvalues Then
                PlotValuesLocalMaximaMin(g, a, gs, valueMultiplier, leftadj, topadj, SolidBrushParam, MyPen, L, leftX, rightX, cd, Lstr, negative_orientation)
            End If
        End Sub
        ''' <summary>
        ''' Writes value labels along a diagram at the same positions the outline uses. Without
        ''' negative_orientation it labels the local peaks of |leftX| against neighbouring entries,
        ''' the first right value under its condition, and the last right value when it differs from
        ''' the table base value. With negative_orientation it labels the first right value, both
        ''' values wherever a point's left and right differ, and the last left value. Text is
        ''' rounded to cd digits with Lstr appended, in TitleFont.
        ''' </summary>
        Public Shared Sub PlotValuesLocalMaximaMin(ByRef g As Graphics, ByRef a As MOD_HelicalPileResults.StressPoint, ByVal gs As GraphDrawing2.GraphSettings, ByVal valueMultiplier As Double, ByVal leftadj As Double, ByVal topadj As Double, ByRef SolidBrushParam As SolidBrush, ByVal MyPen As Pen, ByRef L As Double, ByRef leftX() As Double, ByRef rightX() As Double, ByVal cd As Integer, ByRef Lstr As String, ByRef negative_orientation As Boolean)
            'LOCAL MAXIMA AND MINIMA
            Dim i As Integer, stepi As Integer
            Dim p1 As Integer, p3 As Integer

            Dim yMult As Double = gs.XScale, xmult As Double = gs.YScale

            Dim midstr As String
            Try
                ' Here the count comes from a.Z, not from leftX, so both value arrays must be as
                ' long as a.Z.
                stepi = a.Z.GetUpperBound(BinaryResources.GetInt(1))
                Dim pAngle As Double = GeometryHelpers.FindAnglefromX(a.X(stepi), a.Z(stepi), a.X(BinaryResources.GetInt(1)), a.Z(BinaryResources.GetInt(1)))
                pAngle += BinaryResources.GetDouble(12)
                If Not negative_orientation Then
                    'store peak positive values
                    For i = BinaryResources.GetInt(0) To stepi - BinaryResources.GetInt(0)
                        ' And evaluates every comparison within each group, so the neighbouring
                        ' indices must exist; an out-of-range index jumps to the Catch and ends
                        ' the remaining labels.
                        If (Math.Abs(leftX(i)) > Math.Abs(leftX(i - BinaryResources.GetInt(0))) And Math.Abs(leftX(i)) > Math.Abs(leftX(i + BinaryResources.GetInt(0)))) AndAlso (If(i = BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Or Math.Abs(leftX(i)) > Math.Abs(rightX(i - BinaryResources.GetInt(0)))) Then
                            p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + leftX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                            p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                            midstr = Math.Round(leftX(i), cd) & Lstr
                            ' The label's top-left corner sits on the outline point.
                            g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                        End If
                    Next
                    i = BinaryResources.GetInt(1)
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    If If(rightX(i) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(Not (Math.Abs(rightX(BinaryResources.GetInt(1))) >= Math.Abs(leftX(BinaryResources.GetInt(0)))), 1, 0) = BinaryResources.GetInt(1) Then
                        midstr = Math.Round(rightX(i), cd) & Lstr
                        g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                    End If
                    i = stepi
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    ' The last right value is labelled only when it differs from the table base
                    ' value.
                    If rightX(i) <> BinaryResources.GetDouble(8) Then
                        midstr = Math.Round(rightX(i), cd) & Lstr
                        g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                    End If
                Else
                    'store negative values
                    i = BinaryResources.GetInt(1)
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    midstr = Math.Round(rightX(i), cd) & Lstr
                    g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                    For i = BinaryResources.GetInt(0) To stepi - BinaryResources.GetInt(0)
                        ' In this mode, points without a jump get no label.
                        If leftX(i) <> rightX(i) Then
                            p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + leftX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                            p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                            midstr = Math.Round(leftX(i), cd) & Lstr
                            g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                            p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                            p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                            midstr = Math.Round(rightX(i), cd) & Lstr
                            g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                        End If
                    Next
                    i = stepi
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + leftX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    midstr = Math.Round(leftX(i), cd) & Lstr
                    g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)


                End If
            Catch ex As Exception

            End Try

        End Sub



        ''' <summary>
        ''' Labels for the perpendicular drawer. The selection rules are those of
        ''' PlotValuesLocalMaximaMin, but each label sits at its point's axis height, shifted
        ''' sideways by value times valueMultiplier.
        ''' </summary>
        Public Shared Sub PlotValuesLocalMaximaMin_Perp(ByRef g As Graphics, ByRef a As MOD_HelicalPileResults.StressPoint, ByVal gs As GraphDrawing2.GraphSettings, ByVal valueMultiplier As Double, ByVal leftadj As Double, ByVal topadj As Double, ByRef SolidBrushParam As SolidBrush, ByVal MyPen As Pen, ByRef L As Double, ByRef leftX() As Double, ByRef rightX() As Double, ByVal cd As Integer, ByRef Lstr As String, ByRef negative_orientation As Boolean)
            'LOCAL MAXIMA AND MINIMA
            Dim i As Integer, stepi As Integer
            Dim p1 As Integer, p3 As Integer

            Dim yMult As Double = gs.XScale, xmult As Double = gs.YScale

            Dim midstr As String
            Try
                stepi = a.Z.GetUpperBound(BinaryResources.GetInt(1))
                Dim pAngle As Double = GeometryHelpers.FindAnglefromX(a.X(stepi), a.Z(stepi), a.X(BinaryResources.GetInt(1)), a.Z(BinaryResources.GetInt(1)))
                pAngle += BinaryResources.GetDouble(12)
                If Not negative_orientation Then
                    'store peak positive values
                    For i = BinaryResources.GetInt(0) To stepi - BinaryResources.GetInt(0)
                        If (Math.Abs(leftX(i)) > Math.Abs(leftX(i - BinaryResources.GetInt(0))) And Math.Abs(leftX(i)) > Math.Abs(leftX(i + BinaryResources.GetInt(0)))) AndAlso (If(i = BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Or Math.Abs(leftX(i)) > Math.Abs(rightX(i - BinaryResources.GetInt(0)))) Then
                            p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                            p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier - L * yMult * Math.Cos(pAngle)
                            midstr = Math.Round(leftX(i), cd) & Lstr
                            g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                        End If
                    Next
                    i = BinaryResources.GetInt(1)
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier - L * yMult * Math.Cos(pAngle)
                    If If(rightX(i) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(Not (Math.Abs(rightX(BinaryResources.GetInt(1))) >= Math.Abs(leftX(BinaryResources.GetInt(0)))), 1, 0) = BinaryResources.GetInt(1) Then
                        midstr = Math.Round(rightX(i), cd) & Lstr
                        g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                    End If
                    i = stepi
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier - L * yMult * Math.Cos(pAngle)
                    If rightX(i) <> BinaryResources.GetDouble(8) Then
                        midstr = Math.Round(rightX(i), cd) & Lstr
                        g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                    End If
                Else
                    'store negative values
                    i = BinaryResources.GetInt(1)
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier - L * yMult * Math.Cos(pAngle)
                    midstr = Math.Round(rightX(i), cd) & Lstr
                    g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                    For i = BinaryResources.GetInt(0) To stepi - BinaryResources.GetInt(0)
                        If leftX(i) <> rightX(i) Then
                            p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                            p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier - L * yMult * Math.Cos(pAngle)
                            midstr = Math.Round(leftX(i), cd) & Lstr
                            g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                            p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                            p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier - L * yMult * Math.Cos(pAngle)
                            midstr = Math.Round(rightX(i), cd) & Lstr
                            g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                        End If
                    Next
                    i = stepi
                    p3 = topadj + (gs.Ymax - a.Z(i)) * xmult + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.X(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier - L * yMult * Math.Cos(pAngle)
                    midstr = Math.Round(leftX(i), cd) & Lstr
                    g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)


                End If
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Overwrites a stress point's XX moments, XX shears and DX with synthetic shapes. Moments
        ''' follow a sine over the point index, scaled by table constants; shears fall by one per
        ''' point from a table fraction of the count; and DX falls linearly. Top and bottom values
        ''' are set equal, so no steps appear in the drawings.
        ''' </summary>
        Public Shared Sub PassSampleDataToMomentShearDX(ByRef ap As MOD_HelicalPileResults.StressPoint)
            Dim i As Integer, step1 As Integer = ap.PYpileRES.GetUpperBound(BinaryResources.GetInt(1))
            For i = BinaryResources.GetInt(1) To step1
                ap.PYpileRES(i).MTOP_XX = BinaryResources.GetDouble(359) * Math.Sin(CDbl(i) / CDbl(step1) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
                ap.PYpileRES(i).MBOT_XX = ap.PYpileRES(i).MTOP_XX
                ' Example: with upper bound 10 and a table divisor d, VTOP_XX at point i is 10/d
                ' minus i, one unit lower per point.
                ap.PYpileRES(i).VTOP_XX = step1 / BinaryResources.GetDouble(11) - i
                ap.PYpileRES(i).VBOT_XX = ap.PYpileRES(i).VTOP_XX
                ' Integer divided by Integer with the / operator yields a Double in Visual Basic,
                ' so this ramp is not truncated.
                ap.PYpileRES(i).DX = BinaryResources.GetDouble(11) - (BinaryResources.GetInt(3) * i) / step1
            Next
        End Sub
        ''' <summary>
        ''' Draws one arrow per pile in the cut, at the pile head, of length Fx times Fymax pixels,
        ''' along the pile's direction as seen in this section, labelled with the rounded force and
        ''' the Material unit. When FxTension is below -Fx, the tension value is shown instead: its
        ''' magnitude sets the length and the arrow is turned by a table angle.
        ''' </summary>
        Public Shared Sub DrawAxialLoadReaction(ByRef g As Graphics, ByRef loadcase As Integer, ByRef gs As GraphDrawing2.GraphSettings, ByRef leftadj As Integer, ByRef topadj As Integer, ByRef fnd As FootingModule.Footing, ByRef Fymax As Double, ByRef diax As Double, ByRef diaz As Double)
            ' A footing without piles draws nothing and allocates no pen.
            If fnd.Piles.Count = 0 Then Exit Sub
            Dim xadj As Double, yadj As Double
            'Draw pilecap Paxial
            Dim papercap As New Pen(Color.DarkGreen, BinaryResources.GetFloat(2))
            For i As Integer = BinaryResources.GetInt(1) To fnd.Piles.Count - BinaryResources.GetInt(0)
                If If(Not (fnd.Piles(i).Element.MyPile.Y >= diax), 1, 0) = BinaryResources.GetInt(1) And If(Not (fnd.Piles(i).Element.MyPile.Y <= diaz), 1, 0) = BinaryResources.GetInt(1) Then
                    ' Pile head in pixels, using the same model-to-pixel mapping as the diagrams.
                    xadj = leftadj + (fnd.Piles(i).Element.MyPile.X - gs.Xmin) * gs.XScale
                    yadj = topadj + (gs.Ymax - fnd.Piles(i).Element.MyPile.Z) * gs.YScale
                    Dim tmpload As Double = fnd.Piles(i).Element.MyRes.Fx(loadcase) * Fymax
                    Dim VECTORAngle As Double = GeometryHelpers.ToRadians(fnd.Piles(i).Element.MyPile.Angle)
                    ' Projects the inclination into the section as acos(cos(Angle) ×
                    ' cos(AnglePlan)). Example: Angle 30° with AnglePlan 0 stays 30°; with
                    ' AnglePlan 60 it becomes acos(0.866 × 0.5), about 64.3°.
                    VECTORAngle = Math.Acos(Math.Cos(VECTORAngle) * Math.Cos(GeometryHelpers.ToRadians(fnd.Piles(i).Element.MyPile.AnglePlan)))
                    ' The sine before the scale correction is kept for the quadrant test after
                    ' Atan.
                    Dim sinvect As Double = Math.Sin(VECTORAngle)
                    ' Corrects for unequal pixel scales by multiplying the tangent by
                    ' YScale/XScale. Atan only returns angles between -90° and 90°, so the next
                    ' test adds a table angle when the result's sine is below the base value while
                    ' the unscaled sine was above it.
                    VECTORAngle = Math.Atan(Math.Tan(VECTORAngle) * gs.YScale / gs.XScale)
                    If Math.Sin(VECTORAngle) < BinaryResources.GetDouble(8) And sinvect > BinaryResources.GetDouble(8) Then VECTORAngle += BinaryResources.GetDouble(10)
                    Dim rstrtext As String
                    ' FxTension is compared with the negated compression value Fx at this load
                    ' case.
                    If fnd.Piles(i).Element.MyRes.FxTension(loadcase) < -fnd.Piles(i).Element.MyRes.Fx(loadcase) Then
                        tmpload = Math.Abs(fnd.Piles(i).Element.MyRes.FxTension(loadcase) * Fymax)
                        VECTORAngle += BinaryResources.GetDouble(10)
                        rstrtext = Math.Round(Math.Abs(fnd.Piles(i).Element.MyRes.FxTension(loadcase)), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material
                    Else
                        rstrtext = Math.Round(fnd.Piles(i).Element.MyRes.Fx(loadcase), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material
                    End If
                    ' The pile head, scaled length, angle, label and dark-green pen go to
                    ' GraphDrawing2.DrawLeaderTo, together with fixed table style values.
                    GraphDrawing2.DrawLeaderTo(g, xadj, yadj, tmpload, VECTORAngle, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, papercap, UnitConversions.TitleFont, BinaryResources.GetDouble(8))
                End If
            Next
        End Sub

        ''' <summary>
        ''' When gs.DrawCurve, shades each pile segment between consecutive stress points as a
        ''' quadrilateral of width D_Shaft times GeneralInfo().Span, centred on the point's X. Each
        ''' quad is rotated about the point by the pile's inclination as seen in this section, and
        ''' coloured from the rounded StressCheck through interpolatedColor, or red if that fails.
        ''' With ShowMeshLines it also writes the largest StressCheck beside the pile at that depth.
        ''' </summary>
        Public Shared Sub Draw_StressRatioOnPile(ByRef g As Graphics, stage As Integer, ByRef fpile As MOD_Helical.Helical_Pile, ByRef Apileres As MOD_HelicalPileResults.HelicalPileResults, ByVal gs As GraphDrawing2.GraphSettings, ByVal leftadj As Double, ByVal topadj As Double, ByRef afont As Font)
            Dim br As New SolidBrush(Color.Black)
            Dim yMult As Double = gs.XScale, xmult As Double = gs.YScale
            Dim sb As New SolidBrush(Color.Blue)

            If gs.DrawCurve Then
                'Draw Pile
                Dim PileYRotate() As Double = New Double(BinaryResources.GetInt(15) - 1) {}, PileXRotate() As Double = New Double(BinaryResources.GetInt(15) - 1) {}
                Dim stressratio As Double
                ' The inclination less a table angle; it is then projected by the plan angle as
                ' asin(sin × cos(AnglePlan)).
                Dim PAngle As Double = fpile.Angle - BinaryResources.GetDouble(198)
                Dim ShearAngle As Double = GeometryHelpers.ToRadians(PAngle)
                ShearAngle = Math.Asin(Math.Sin(ShearAngle) * Math.Cos(GeometryHelpers.ToRadians(fpile.AnglePlan)))
                'Draw Chunk
                Dim dkt As Double = CountryLookup.GeneralInfo().Span
                ' Stops one table step short of the last point, because each quad also reads point
                ' dkx plus that step.
                For dkx As Integer = BinaryResources.GetInt(1) To Apileres.StressPoints(stage).Z.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
                    ' The four corners lie on both sides of the shaft: at this point's depth using
                    ' D_Shaft(dkx), and at the next point's depth using the next diameter, each
                    ' offset by diameter times Span over a table divisor. All four use this
                    ' point's X.
                    PileYRotate(BinaryResources.GetInt(1)) = Apileres.StressPoints(stage).X(dkx) - Apileres.StressPoints(stage).D_Shaft(dkx) * dkt / BinaryResources.GetDouble(11)
                    PileYRotate(BinaryResources.GetInt(0)) = Apileres.StressPoints(stage).X(dkx) + Apileres.StressPoints(stage).D_Shaft(dkx) * dkt / BinaryResources.GetDouble(11)
                    PileYRotate(BinaryResources.GetInt(3)) = Apileres.StressPoints(stage).X(dkx) + Apileres.StressPoints(stage).D_Shaft(dkx + BinaryResources.GetInt(0)) * dkt / BinaryResources.GetDouble(11)
                    PileYRotate(BinaryResources.GetInt(2)) = Apileres.StressPoints(stage).X(dkx) - Apileres.StressPoints(stage).D_Shaft(dkx + BinaryResources.GetInt(0)) * dkt / BinaryResources.GetDouble(11)
                    PileXRotate(BinaryResources.GetInt(1)) = Apileres.StressPoints(stage).Z(dkx)
                    PileXRotate(BinaryResources.GetInt(0)) = PileXRotate(BinaryResources.GetInt(1))
                    PileXRotate(BinaryResources.GetInt(3)) = Apileres.StressPoints(stage).Z(dkx + BinaryResources.GetInt(0))
                    PileXRotate(BinaryResources.GetInt(2)) = PileXRotate(BinaryResources.GetInt(3))
                    ' The rotation is skipped when the angle equals the table base value.
                    If ShearAngle <> BinaryResources.GetDouble(8) Then
                        GeometryHelpers.Rotate_CoordinatesMult(PileYRotate, PileXRotate, Apileres.StressPoints(stage).X(dkx), Apileres.StressPoints(stage).Z(dkx), ShearAngle)
                    End If
                    ' Any error while reading StressCheck or mapping its colour falls back to red,
                    ' so the segment is still drawn.
                    Try
                        stressratio = Math.Round(Apileres.StressPoints(stage).PYpileRES(dkx).StressCheck, BinaryResources.GetInt(0))
                        sb.Color = UnitConversions.interpolatedColor(stressratio)
                    Catch ex As Exception
                        sb.Color = Color.Red
                    End Try
                    GraphDrawing2.DrawFillPath(g, PileYRotate, PileXRotate, gs, leftadj, topadj, sb, Nothing)

                Next
                'Plot Maximum
                If UnitConversions.ShowMeshLines Then 'Actual location
                    Dim Maxz As Double = Apileres.StressPoints(stage).Z(BinaryResources.GetInt(1))
                    ' If no point exceeds the starting value, the label goes at the first point's
                    ' depth and Maxxtw stays at the Double default zero.
                    Dim Maxcheck As Double = BinaryResources.GetDouble(8)
                    Dim Maxxtw As Double
                    For dkx As Integer = BinaryResources.GetInt(1) To Apileres.StressPoints(stage).Z.GetUpperBound(BinaryResources.GetInt(1))
                        If Apileres.StressPoints(stage).PYpileRES(dkx).StressCheck > Maxcheck Then
                            Maxz = Apileres.StressPoints(stage).Z(dkx)
                            Maxxtw = Apileres.StressPoints(stage).X(dkx) + Apileres.StressPoints(stage).D_Shaft(dkx) * dkt / BinaryResources.GetDouble(11)
                            Maxcheck = Apileres.StressPoints(stage).PYpileRES(dkx).StressCheck
                        End If
                    Next
                    ' The label is offset from the point by BinaryResources double 60, subtracted
                    ' vertically and added horizontally.
                    Dim topadj2 As Integer = topadj + (gs.Ymax - Maxz) * xmult - BinaryResources.GetDouble(60)

                    Dim leftadj2 As Integer = leftadj + (Maxxtw - gs.Xmin) * yMult + BinaryResources.GetDouble(60)
                    ' The value is rounded to table digits and converted to a string implicitly
                    ' for DrawString.
                    g.DrawString(Math.Round(Maxcheck, BinaryResources.GetInt(2)), afont, br, leftadj2, topadj2)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Same shading and maximum label as Draw_StressRatioOnPile, but taken from the shear ratio
        ''' StressCheckV.
        ''' </summary>
        Public Shared Sub Draw_StressRatioOnPileShear(ByRef g As Graphics, stage As Integer, ByRef fpile As MOD_Helical.Helical_Pile, ByRef Apileres As MOD_HelicalPileResults.HelicalPileResults, ByVal gs As GraphDrawing2.GraphSettings, ByVal leftadj As Double, ByVal topadj As Double, ByRef afont As Font)
            Dim br As New SolidBrush(Color.Black)
            Dim yMult As Double = gs.XScale, xmult As Double = gs.YScale
            Dim sb As New SolidBrush(Color.Blue)

            If gs.DrawCurve Then
                'Draw Pile
                Dim PileYRotate() As Double = New Double(BinaryResources.GetInt(15) - 1) {}, PileXRotate() As Double = New Double(BinaryResources.GetInt(15) - 1) {}
                Dim stressratio As Double
                Dim PAngle As Double = fpile.Angle - BinaryResources.GetDouble(198)
                ' Unlike Draw_StressRatioOnPile, the plan angle is not folded in here; the
                ' rotation uses the inclination alone.
                Dim ShearAngle As Double = GeometryHelpers.ToRadians(PAngle)
                'Draw Chunk
                Dim dkt As Double = CountryLookup.GeneralInfo().Span
                For dkx As Integer = BinaryResources.GetInt(1) To Apileres.StressPoints(stage).Z.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
                    PileYRotate(BinaryResources.GetInt(1)) = Apileres.StressPoints(stage).X(dkx) - Apileres.StressPoints(stage).D_Shaft(dkx) * dkt / BinaryResources.GetDouble(11)
                    PileYRotate(BinaryResources.GetInt(0)) = Apileres.StressPoints(stage).X(dkx) + Apileres.StressPoints(stage).D_Shaft(dkx) * dkt / BinaryResources.GetDouble(11)
                    PileYRotate(BinaryResources.GetInt(3)) = Apileres.StressPoints(stage).X(dkx) + Apileres.StressPoints(stage).D_Shaft(dkx + BinaryResources.GetInt(0)) * dkt / BinaryResources.GetDouble(11)
                    PileYRotate(BinaryResources.GetInt(2)) = Apileres.StressPoints(stage).X(dkx) - Apileres.StressPoints(stage).D_Shaft(dkx + BinaryResources.GetInt(0)) * dkt / BinaryResources.GetDouble(11)
                    PileXRotate(BinaryResources.GetInt(1)) = Apileres.StressPoints(stage).Z(dkx)
                    PileXRotate(BinaryResources.GetInt(0)) = PileXRotate(BinaryResources.GetInt(1))
                    PileXRotate(BinaryResources.GetInt(3)) = Apileres.StressPoints(stage).Z(dkx + BinaryResources.GetInt(0))
                    PileXRotate(BinaryResources.GetInt(2)) = PileXRotate(BinaryResources.GetInt(3))
                    If ShearAngle <> BinaryResources.GetDouble(8) Then
                        GeometryHelpers.Rotate_CoordinatesMult(PileYRotate, PileXRotate, Apileres.StressPoints(stage).X(dkx), Apileres.StressPoints(stage).Z(dkx), ShearAngle)
                    End If
                    Try
                        stressratio = Math.Round(Apileres.StressPoints(stage).PYpileRES(dkx).StressCheckV, BinaryResources.GetInt(0))
                        sb.Color = UnitConversions.interpolatedColor(stressratio)
                    Catch ex As Exception
                        sb.Color = Color.Red
                    End Try
                    GraphDrawing2.DrawFillPath(g, PileYRotate, PileXRotate, gs, leftadj, topadj, sb, Nothing)

                Next

                'Plot Maximum
                If UnitConversions.ShowMeshLines Then 'Actual location
                    Dim Maxz As Double = Apileres.StressPoints(stage).Z(BinaryResources.GetInt(1))
                    Dim Maxcheck As Double = BinaryResources.GetDouble(8)
                    Dim Maxxtw As Double
                    For dkx As Integer = BinaryResources.GetInt(1) To Apileres.StressPoints(stage).Z.GetUpperBound(BinaryResources.GetInt(1))
                        If Apileres.StressPoints(stage).PYpileRES(dkx).StressCheckV > Maxcheck Then
                            Maxz = Apileres.StressPoints(stage).Z(dkx)
                            Maxxtw = Apileres.StressPoints(stage).X(dkx) + Apileres.StressPoints(stage).D_Shaft(dkx) * dkt / BinaryResources.GetDouble(11)
                            Maxcheck = Apileres.StressPoints(stage).PYpileRES(dkx).StressCheckV
                        End If
                    Next
                    Dim topadj2 As Integer = topadj + (gs.Ymax - Maxz) * xmult - BinaryResources.GetDouble(60)

                    Dim leftadj2 As Integer = leftadj + (Maxxtw - gs.Xmin) * yMult + BinaryResources.GetDouble(60)
                    g.DrawString(Math.Round(Maxcheck, BinaryResources.GetInt(2)), afont, br, leftadj2, topadj2)
                End If
            End If

        End Sub
        ''' <summary>
        ''' Builds one note from TextDecoder prefixes and rounded values joined by one TextDecoder
        ''' separator. It holds the side and end stress ratios, the allowable and ultimate
        ''' geotechnical capacities in compression and tension, and the structural allowable and
        ''' ultimate capacities, all for this load case, with the Material unit. The note is drawn
        ''' at topadj, shifted left from leftadj by a table fraction of its measured width.
        ''' </summary>
        Public Shared Sub Draw_StressRatioGEONotes(ByRef g As Graphics, ByRef apileres As MOD_HelicalPileResults.HelicalPileResults, ByRef loadcase As Integer, ByRef fpile As MOD_Helical.Helical_Pile, ByRef leftadj As Integer, ByRef topadj As Integer, ByRef afont As Font, ByRef purebrush As Brush)
            Dim GeomtricSTRESSRATIOSIDE As String = Math.Round(apileres.StressCheckGEO(loadcase), BinaryResources.GetInt(2))
            ' Overrides stack: IsSolving replaces IsMetric's envelope value, which replaces the
            ' per-load-case value, so the global maximum wins when both flags are set.
            If UnitConversions.IsMetric Then GeomtricSTRESSRATIOSIDE = Math.Round(apileres.StressCheckMaxGEO, BinaryResources.GetInt(2))
            If UnitConversions.IsSolving Then GeomtricSTRESSRATIOSIDE = Math.Round(apileres.StressCheckMaxGEOGlobal, BinaryResources.GetInt(2))
            'Massage values for text
            GeomtricSTRESSRATIOSIDE = TextDecoder.Decode("", 60562) & GeomtricSTRESSRATIOSIDE
            Dim GeomtricSTRESSRATIOEND As String = Math.Round(apileres.StressCheckSTR(loadcase), BinaryResources.GetInt(2))
            If UnitConversions.IsMetric Then GeomtricSTRESSRATIOEND = Math.Round(apileres.StressCheckMaxSTR, BinaryResources.GetInt(2))
            If UnitConversions.IsSolving Then GeomtricSTRESSRATIOEND = Math.Round(apileres.StressCheckMaxSTRGlobal, BinaryResources.GetInt(2))
            GeomtricSTRESSRATIOEND = TextDecoder.Decode("", 63202) & GeomtricSTRESSRATIOEND
            'PEAK UPDRAG AND TIP RESISTANCE

            Dim pgeot As String = TextDecoder.Decode("", 59309) & Math.Round(apileres.PallGEO(loadcase), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material
            Dim PultC As String = TextDecoder.Decode("", 63268) & Math.Round(apileres.PallGEOtension(loadcase), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material
            Dim cap As String = GeomtricSTRESSRATIOSIDE & TextDecoder.Decode("", 58494) & GeomtricSTRESSRATIOEND & TextDecoder.Decode("", 58494) & pgeot & TextDecoder.Decode("", 58494) & PultC & TextDecoder.Decode("", 58494)
            Dim pstr As String = TextDecoder.Decode("", 63025) & Math.Round(apileres.PultGEO(loadcase), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material
            Dim PultT As String = TextDecoder.Decode("", 63640) & Math.Round(apileres.PultGEOtension(loadcase), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material
            cap = cap & pstr & TextDecoder.Decode("", 58494) & PultT

            pstr = TextDecoder.Decode("", 59870) & Math.Round(apileres.PallSTR(loadcase), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material
            PultT = TextDecoder.Decode("", 62866) & Math.Round(apileres.PultSTR(loadcase), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material
            cap = cap & TextDecoder.Decode("", 58494) & pstr & TextDecoder.Decode("", 58494) & PultT

            ' MeasureString uses a table layout width, and ToSize truncates the measured size
            ' before it is scaled.
            Dim xcoord As Integer = leftadj - g.MeasureString(cap, afont, BinaryResources.GetInt(41)).ToSize.Width * BinaryResources.GetDouble(17)
            Dim ycoord As Integer = topadj
            g.DrawString(cap, afont, purebrush, xcoord, ycoord)


        End Sub

        ''' <summary>
        ''' Draws the plan-view loads at a pile's plan position from its stress point at
        ''' BinaryResources index 1, chosen by HI. The cases are: 2 separate X and Y arrows, 1 one
        ''' resultant arrow, 3 X only, 4 Y only, 5 cap shears without soil reactions (Y in violet),
        ''' 6 the axial value as text. Arrows are |component| times Lload pixels long, flipped by a
        ''' table angle depending on the component's sign, and skipped when the length does not
        ''' exceed the table base value. Any other HI draws only the optional leader.
        ''' </summary>
        Public Shared Sub DrawShearsOnPlan(ByRef g As Graphics, stage As Integer, ByRef a As MOD_HelicalPileResults.StressPoint, ByRef gs As GraphDrawing2.GraphSettings, ByVal leftadj As Double, ByVal topadj As Double, ByRef fpile As FootingModule.FootingPile, ByRef HI As Integer, ByRef p1 As Pen, ByRef Lload As Double, ByRef LoadScale As ProjectInfoHelper.ProjectInfo2, ByRef AxialLoadOff As Boolean)

            'Use connection member input values instead
            Dim fx As Double = fpile.Element.MyPile.X
            Dim fy As Double = fpile.Element.MyPile.Y
            Dim Lx As Double, Ly As Double, LCAP As Double 'LCAP = is axial
            Dim Langle As Double = GeometryHelpers.ToRadians(fpile.Element.MyPile.AnglePlan)
            Dim pAngle As Double = Langle - BinaryResources.GetDouble(12)
            ' Lx resolves the XX shear-plus-reaction along the plan angle and the YY
            ' shear-minus-reaction along the turned angle, each scaled by the sine of the
            ' inclination. Ly takes the same two terms along the sines, negated.
            Lx = (a.PYpileRES(BinaryResources.GetInt(1)).VBOT_XX + a.PYpileRES(BinaryResources.GetInt(1)).FReaction_XX) * Math.Sin(GeometryHelpers.ToRadians(fpile.Element.MyPile.Angle)) * Math.Cos(Langle) + (a.PYpileRES(BinaryResources.GetInt(1)).VBOT_YY - a.PYpileRES(BinaryResources.GetInt(1)).FReaction_YY) * Math.Sin(GeometryHelpers.ToRadians(fpile.Element.MyPile.Angle)) * Math.Cos(pAngle)
            Ly = -(a.PYpileRES(BinaryResources.GetInt(1)).VBOT_YY - a.PYpileRES(BinaryResources.GetInt(1)).FReaction_YY) * Math.Sin(GeometryHelpers.ToRadians(fpile.Element.MyPile.Angle)) * Math.Sin(pAngle) - (a.PYpileRES(BinaryResources.GetInt(1)).VBOT_XX + a.PYpileRES(BinaryResources.GetInt(1)).FReaction_XX) * Math.Sin(GeometryHelpers.ToRadians(fpile.Element.MyPile.Angle)) * Math.Sin(Langle)

            ' Unless AxialLoadOff, Paxial times the sine of Angle becomes LCAP and Paxial times
            ' its cosine is added to Lx/Ly along the plan direction. With the flag set, LCAP is
            ' the raw Paxial.
            If AxialLoadOff = False Then
                LCAP = a.PYpileRES(BinaryResources.GetInt(1)).Paxial * Math.Sin(GeometryHelpers.ToRadians(fpile.Element.MyPile.Angle))
                Dim absdev As Double = a.PYpileRES(BinaryResources.GetInt(1)).Paxial * Math.Cos(GeometryHelpers.ToRadians(fpile.Element.MyPile.Angle))
                If absdev <> BinaryResources.GetDouble(8) Then
                    Lx += absdev * Math.Cos(Langle)
                    Ly += -absdev * Math.Sin(Langle)
                End If
            Else
                LCAP = a.PYpileRES(BinaryResources.GetInt(1)).Paxial
            End If
            ' Plan point in pixels: X from Xmin times XScale, and plan Y measured down from Ymax
            ' times YScale.
            Dim sxf As Integer = leftadj + (fx - gs.Xmin) * gs.XScale, syf As Integer = topadj + (gs.Ymax - fy) * gs.YScale
            Dim drawloadmult As Double, paddloadmult As Double

            Select Case HI
                Case 2 'Lx
                    drawloadmult = BinaryResources.GetDouble(8)

                    If Lx < BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(10)
                    paddloadmult = Math.Abs(Lx) * Lload
                    ' The label shows the unscaled magnitude, rounded to LoadScale.Style digits,
                    ' with LoadScale.Material appended.
                    Dim rstrtext As String = Math.Round(Math.Abs(Lx), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, p1, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                    'Ly
                    drawloadmult = BinaryResources.GetDouble(12)
                    If Ly > BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(10)
                    paddloadmult = Math.Abs(Ly) * Lload
                    rstrtext = Math.Round(Math.Abs(Ly), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, p1, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                Case 1 'xy
                    Dim dY As Double = -Ly, dX As Double = BinaryResources.GetDouble(8), dZ As Double = BinaryResources.GetDouble(8)
                    ' Direction of the resultant, from Lx and the negated Ly through
                    ' FindAnglefromX; the other two arguments come from the table.
                    drawloadmult = GeometryHelpers.FindAnglefromX(Lx, dY, dX, dZ)
                    paddloadmult = Math.Sqrt((Lx ^ BinaryResources.GetDouble(11)) + (Ly ^ BinaryResources.GetDouble(11)))
                    Dim rstrtext As String = Math.Round(Math.Abs(paddloadmult), LoadScale.Style) & LoadScale.Material
                    ' The length is scaled after the label text is built, so the text keeps force
                    ' units.
                    paddloadmult *= Lload
                    If paddloadmult > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, p1, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                Case 3 'X
                    drawloadmult = BinaryResources.GetDouble(8)
                    If Lx < BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(10)
                    paddloadmult = Math.Abs(Lx) * Lload
                    Dim rstrtext As String = Math.Round(Math.Abs(Lx), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then
                        GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, p1, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                    End If
                Case 4 'Y
                    drawloadmult = BinaryResources.GetDouble(12)
                    If Ly > BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(10)
                    paddloadmult = Math.Abs(Ly) * Lload
                    Dim rstrtext As String = Math.Round(Math.Abs(Ly), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then
                        GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, p1, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                    End If
                Case 5 'Cap
                    'Use side values and not discretized values
                    Lx = a.PYpileRES(BinaryResources.GetInt(1)).VBOT_XX * Math.Sin(GeometryHelpers.ToRadians(fpile.Element.MyPile.Angle))
                    Ly = a.PYpileRES(BinaryResources.GetInt(1)).VBOT_YY * Math.Sin(GeometryHelpers.ToRadians(fpile.Element.MyPile.Angle))
                    drawloadmult = Langle
                    If Lx < BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(10)
                    paddloadmult = Math.Abs(Lx) * Lload
                    Dim rstrtext As String = Math.Round(Math.Abs(Lx), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then
                        GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, p1, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                    End If
                    drawloadmult = Langle + BinaryResources.GetDouble(12)
                    ' For positive Ly, the table double 398 is added to the angle instead of the
                    ' flip used in the other cases.
                    If Ly > BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(398) 'InPlaneReverse..add minimum
                    paddloadmult = Math.Abs(Ly) * Lload
                    rstrtext = Math.Round(Math.Abs(Ly), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then
                        GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, Pens.Violet, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                    End If
                Case 6
                    ' The text shows LCAP, so its value depends on AxialLoadOff.
                    Dim DrawTextLoad As String = TextDecoder.Decode("", 62900) & Math.Round(LCAP, LoadScale.Style) & LoadScale.Material
                    Dim MaxLoadBasePoint As New PointF
                    ' The text is placed offset from the pile point by table integers 42 and 19.
                    MaxLoadBasePoint.X = sxf - BinaryResources.GetInt(42)
                    MaxLoadBasePoint.Y = syf + BinaryResources.GetInt(19)
                    g.DrawString(DrawTextLoad, UnitConversions.LabelFont, Brushes.Black, MaxLoadBasePoint)
            End Select
            If ShowLeaderLines Then 'dimension line along plan
                Dim DimensionLineAlongPlanOrientation As New Pen(Color.DarkCyan)
                DimensionLineAlongPlanOrientation.DashStyle = Drawing2D.DashStyle.Dash
                ' Leader of table length along the plan angle, labelled with AnglePlan rounded to
                ' a whole number.
                GraphDrawing2.DrawLeaderFrom(g, sxf, syf, BinaryResources.GetDouble(195), Langle, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), Math.Round(fpile.Element.MyPile.AnglePlan) & TextDecoder.Decode("", 59087), DimensionLineAlongPlanOrientation, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
            End If
        End Sub

        ''' <summary>
        ''' Same arrow layout as DrawShearsOnPlan, but for spring reaction components supplied by
        ''' the caller at plan point (px, py). LCAP is a fixed table value that serves as the base
        ''' angle in case 5 and for the leader; case 6 writes |LzSpring|.
        ''' </summary>
        Public Shared Sub DrawSpringReactionsOnPlan(ByRef g As Graphics, stage As Integer, ByRef px As Double, ByRef py As Double, ByRef LxSpring As Double, ByRef LySpring As Double, ByRef LzSpring As Double, ByRef gs As GraphDrawing2.GraphSettings, ByVal leftadj As Double, ByVal topadj As Double, ByRef HI As Integer, ByRef CapPen As Pen, ByRef Lload As Double, ByRef LoadScale As ProjectInfoHelper.ProjectInfo2)
            Dim fx As Double, fy As Double, fz As Double
            Dim LCAP As Double = BinaryResources.GetDouble(8) 'LCAP = is axial' not needed
            ' fx, fy and fz copy the ByRef inputs, so the caller's values are never changed here.
            fx = LxSpring : fy = LySpring : fz = LzSpring
            Dim sxf As Integer = leftadj + (px - gs.Xmin) * gs.XScale, syf As Integer = topadj + (gs.Ymax - py) * gs.YScale
            Select Case HI
                Case 2 'Lx
                    Dim drawloadmult As Double = BinaryResources.GetDouble(8), paddloadmult As Double
                    If fx < BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(10)
                    paddloadmult = Math.Abs(fx) * Lload
                    Dim rstrtext As String = Math.Round(Math.Abs(fx), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, CapPen, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                    drawloadmult = BinaryResources.GetDouble(12)
                    If fy > BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(10)
                    paddloadmult = Math.Abs(fy) * Lload
                    rstrtext = Math.Round(Math.Abs(fy), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, CapPen, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                Case 1 'xy
                    Dim dY As Double = -fy, dX As Double = BinaryResources.GetDouble(8), dZ As Double = BinaryResources.GetDouble(8)
                    Dim drawloadmult As Double = GeometryHelpers.FindAnglefromX(fx, dY, dX, dZ)
                    Dim paddloadmult As Double = Math.Sqrt((fx ^ BinaryResources.GetDouble(11)) + (fy ^ BinaryResources.GetDouble(11)))
                    Dim rstrtext As String = Math.Round(Math.Abs(paddloadmult), LoadScale.Style) & LoadScale.Material
                    paddloadmult *= Lload
                    If paddloadmult > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, CapPen, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                Case 3 'X
                    Dim drawloadmult As Double = BinaryResources.GetDouble(8), paddloadmult As Double
                    If fx < BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(10)
                    paddloadmult = Math.Abs(fx) * Lload
                    Dim rstrtext As String = Math.Round(Math.Abs(fx), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, CapPen, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                Case 4 'Y
                    Dim drawloadmult As Double, paddloadmult As Double
                    drawloadmult = BinaryResources.GetDouble(12)
                    If fy > BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(10)
                    paddloadmult = Math.Abs(fy) * Lload
                    Dim rstrtext As String = Math.Round(Math.Abs(fy), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, CapPen, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                Case 5 'Cap
                    'Use side values and not discretized values
                    fx = LxSpring : fy = LySpring
                    Dim drawloadmult As Double = LCAP, paddloadmult As Double
                    If fx < BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(10)
                    paddloadmult = Math.Abs(fx) * Lload
                    Dim rstrtext As String = Math.Round(Math.Abs(fx), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, CapPen, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                    drawloadmult = LCAP + BinaryResources.GetDouble(12)
                    If fy > BinaryResources.GetDouble(8) Then drawloadmult += BinaryResources.GetDouble(398) 'InPlaneReverse..add minimum..need to become global pile diameter
                    paddloadmult = Math.Abs(fy) * Lload
                    rstrtext = Math.Round(Math.Abs(fy), LoadScale.Style) & LoadScale.Material
                    If paddloadmult > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawLeaderFrom(g, sxf, syf, paddloadmult, drawloadmult, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), rstrtext, Pens.Violet, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
                Case 6
                    Dim DrawTextLoad As String = TextDecoder.Decode("", 58583) & Math.Round(Math.Abs(fz), LoadScale.Style) & LoadScale.Material
                    Dim MaxLoadBasePoint As New PointF
                    MaxLoadBasePoint.X = sxf - BinaryResources.GetInt(42)
                    MaxLoadBasePoint.Y = syf + BinaryResources.GetInt(19)
                    g.DrawString(DrawTextLoad, UnitConversions.LabelFont, Brushes.Black, MaxLoadBasePoint)
            End Select
            If ShowLeaderLines Then 'dimension line along plan
                Dim DimensionLineAlongPlanOrientation As New Pen(Color.DarkCyan)
                DimensionLineAlongPlanOrientation.DashStyle = Drawing2D.DashStyle.Dash
                ' The leader label starts with Math.Round(Decimal.Zero), which is 0, followed by a
                ' TextDecoder suffix.
                GraphDrawing2.DrawLeaderFrom(g, sxf, syf, BinaryResources.GetDouble(195), LCAP, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), Math.Round(Decimal.Zero) & TextDecoder.Decode("", 58211), DimensionLineAlongPlanOrientation, UnitConversions.LabelFont, BinaryResources.GetDouble(8))
            End If
        End Sub


        ''' <summary>
        ''' StripResults overload of the outline drawer. It runs the same steps with
        ''' XCoordinates/YCoordinates in place of X/Z and labels through the StripResults
        ''' PlotValuesLocalMaximaMin.
        ''' </summary>
        Public Shared Sub Draw_Along_Points(ByRef g As Graphics, ByRef a As StripModel.StripResults, ByVal gs As GraphDrawing2.GraphSettings, ByVal valueMultiplier As Double, ByVal leftadj As Double, ByVal topadj As Double, ByRef SolidBrushParam As SolidBrush, ByVal MyPen As Pen, ByRef L As Double, ByRef leftX() As Double, ByRef rightX() As Double, ByVal cd As Integer, ByVal Lstr As String, ByRef negative_orientation As Boolean, ByRef drawvalues As Boolean)
            'LOCAL MAXIMA AND MINIMA
            Dim i As Integer, stepi As Integer, c2x As Integer, c2y As Integer
            Dim p1 As Integer, p2 As Integer, p3 As Integer, p4 As Integer, br As New SolidBrush(Color.Black)

            Dim yMult As Double = gs.XScale, xmult As Double = gs.YScale
            Dim v1 As New Drawing2D.GraphicsPath

            Try
                stepi = leftX.GetUpperBound(BinaryResources.GetInt(1))
                Dim pAngle As Double = GeometryHelpers.FindAnglefromX(a.XCoordinates(stepi), a.YCoordinates(stepi), a.XCoordinates(BinaryResources.GetInt(1)), a.YCoordinates(BinaryResources.GetInt(1)))
                pAngle += BinaryResources.GetDouble(12)

                i = BinaryResources.GetInt(1)
                p3 = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + L * Math.Sin(pAngle) * xmult
                p1 = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - L * Math.Cos(pAngle) * yMult
                For i = BinaryResources.GetInt(1) To stepi
                    p4 = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + leftX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p2 = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    v1.AddLine(p1, p3, p2, p4)
                    c2y = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    c2x = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    v1.AddLine(p2, p4, c2x, c2y)
                    p1 = c2x : p3 = c2y
                Next
                i = stepi
                p3 = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + L * Math.Sin(pAngle) * xmult
                p1 = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - L * Math.Cos(pAngle) * yMult
                v1.AddLine(p2, p4, p1, p3)
                v1.CloseFigure()

                Dim usealpha As Integer = Math.Max(UnitConversions.CutoffDepth, BinaryResources.GetDouble(288))
                br.Color = GraphDrawing2.ReturnColor(UnitConversions.ShowGridNumbers, usealpha, SolidBrushParam.Color)
                g.FillPath(br, v1)
                g.DrawPath(MyPen, v1)
            Catch ex As Exception

            End Try
            If drawvalues Then
                PlotValuesLocalMaximaMin(g, a, gs, valueMultiplier, leftadj, topadj, SolidBrushParam, MyPen, L, leftX, rightX, cd, Lstr, negative_orientation)
            End If
        End Sub

        ' Draws the bending moments of a slab strip result along the strip, as the pile cap
        ' diagrams do with Draw_Along_Points.
        Public Shared Sub Draw_SlabStripResultsMoment(ByRef g As Graphics, ByRef a As StripModel.StripResults, ByVal gs As GraphDrawing2.GraphSettings, ByVal valueMultiplier As Double, ByVal leftadj As Double, ByVal topadj As Double, ByRef SolidBrushParam As SolidBrush, ByVal MyPen As Pen, ByRef L As Double, ByVal cd As Integer, ByVal Lstr As String, ByVal negative_orientation As Boolean, ByVal drawvalues As Boolean)
            ' Moments are passed as both the left and the right values (the same array instance),
            ' so no steps are drawn.
            Draw_Along_Points(g, a, gs, valueMultiplier, leftadj, topadj, SolidBrushParam, MyPen, L, a.Moments, a.Moments, cd, Lstr, negative_orientation, drawvalues)
        End Sub

        ' Draws the shear forces of a slab strip result along the strip.
        Public Shared Sub Draw_SlabStripResultsShear(ByRef g As Graphics, ByRef a As StripModel.StripResults, ByVal gs As GraphDrawing2.GraphSettings, ByVal valueMultiplier As Double, ByVal leftadj As Double, ByVal topadj As Double, ByRef SolidBrushParam As SolidBrush, ByVal MyPen As Pen, ByRef L As Double, ByVal cd As Integer, ByVal Lstr As String, ByVal negative_orientation As Boolean, ByVal drawvalues As Boolean)
            ' Shears likewise go in as both arrays, giving a step-free outline.
            Draw_Along_Points(g, a, gs, valueMultiplier, leftadj, topadj, SolidBrushParam, MyPen, L, a.Shears, a.Shears, cd, Lstr, negative_orientation, drawvalues)
        End Sub
        ''' <summary>
        ''' StripResults overload of the labeller. The count comes from YCoordinates, so Moments or
        ''' Shears must be at least that long.
        ''' </summary>
        Public Shared Sub PlotValuesLocalMaximaMin(ByRef g As Graphics, ByRef a As StripModel.StripResults, ByVal gs As GraphDrawing2.GraphSettings, ByVal valueMultiplier As Double, ByVal leftadj As Double, ByVal topadj As Double, ByRef SolidBrushParam As SolidBrush, ByVal MyPen As Pen, ByRef L As Double, ByRef leftX() As Double, ByRef rightX() As Double, ByVal cd As Integer, ByRef Lstr As String, ByRef negative_orientation As Boolean)
            'LOCAL MAXIMA AND MINIMA
            Dim i As Integer, stepi As Integer
            Dim p1 As Integer, p3 As Integer

            Dim yMult As Double = gs.XScale, xmult As Double = gs.YScale

            Dim midstr As String
            Try
                stepi = a.YCoordinates.GetUpperBound(BinaryResources.GetInt(1))
                Dim pAngle As Double = GeometryHelpers.FindAnglefromX(a.XCoordinates(stepi), a.YCoordinates(stepi), a.XCoordinates(BinaryResources.GetInt(1)), a.YCoordinates(BinaryResources.GetInt(1)))
                pAngle += BinaryResources.GetDouble(12)
                If Not negative_orientation Then
                    'store peak positive values
                    For i = BinaryResources.GetInt(0) To stepi - BinaryResources.GetInt(0)
                        If (Math.Abs(leftX(i)) > Math.Abs(leftX(i - BinaryResources.GetInt(0))) And Math.Abs(leftX(i)) > Math.Abs(leftX(i + BinaryResources.GetInt(0)))) AndAlso (If(i = BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Or Math.Abs(leftX(i)) > Math.Abs(rightX(i - BinaryResources.GetInt(0)))) Then
                            p3 = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + leftX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                            p1 = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                            midstr = Math.Round(leftX(i), cd) & Lstr
                            g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                        End If
                    Next
                    i = BinaryResources.GetInt(1)
                    p3 = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    If If(rightX(i) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(Not (Math.Abs(rightX(BinaryResources.GetInt(1))) >= Math.Abs(leftX(BinaryResources.GetInt(0)))), 1, 0) = BinaryResources.GetInt(1) Then
                        midstr = Math.Round(rightX(i), cd) & Lstr
                        g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                    End If
                    i = stepi
                    p3 = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    If rightX(i) <> BinaryResources.GetDouble(8) Then
                        midstr = Math.Round(rightX(i), cd) & Lstr
                        g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                    End If
                Else
                    'store negative values
                    i = BinaryResources.GetInt(1)
                    p3 = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    midstr = Math.Round(rightX(i), cd) & Lstr
                    g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                    For i = BinaryResources.GetInt(0) To stepi - BinaryResources.GetInt(0)
                        If leftX(i) <> rightX(i) Then
                            p3 = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + leftX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                            p1 = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                            midstr = Math.Round(leftX(i), cd) & Lstr
                            g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                            p3 = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + rightX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                            p1 = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - rightX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                            midstr = Math.Round(rightX(i), cd) & Lstr
                            g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)
                        End If
                    Next
                    i = stepi
                    p3 = topadj + (gs.Ymax - a.YCoordinates(i)) * xmult + leftX(i) * valueMultiplier * Math.Sin(pAngle) + L * Math.Sin(pAngle) * xmult
                    p1 = leftadj + (a.XCoordinates(i) - gs.Xmin) * yMult - leftX(i) * valueMultiplier * Math.Cos(pAngle) - L * Math.Cos(pAngle) * yMult
                    midstr = Math.Round(leftX(i), cd) & Lstr
                    g.DrawString(midstr, UnitConversions.TitleFont, System.Drawing.Brushes.Black, p1, p3)


                End If
            Catch ex As Exception

            End Try

        End Sub
    End Class

    Partial Public Class DrawingSettings
        ' The pile result diagrams DrawLateralAnalysisResults and DrawPileAndLateralResult draw, as the
        ' twin pile class draws them (MOD_PileClass), over this program's StressPoint fields.

        Public Shared Sub Draw_Pile_LateralSoilReactions(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the lateral soil reactions along the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            ' Visual Basic array bounds are inclusive, so VAL1 and VAL2 get Max+1 slots, one per
            ' PYpileRES entry, filled from index 0.
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            ' OptAxisType 0, 1 or 2 picks XX, YY or their magnitude. Any other value leaves both
            ' arrays at zero, so the outline lies flat on the axis.
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).HReaction_XX
                        VAL2(j) = W.PYpileRES(j).HReaction_XX
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).HReaction_YY
                        VAL2(j) = W.PYpileRES(j).HReaction_YY
                    Next
                Case 2
                    For j = 0 To Max
                        VAL1(j) = Math.Sqrt((W.PYpileRES(j).HReaction_XX ^ 2 + W.PYpileRES(j).HReaction_YY ^ 2))
                        VAL2(j) = VAL1(j)
                    Next
            End Select

            ' The same values go in as left and right, so there are no steps, and the outline is
            ' labelled with force digits and unit. Offset receives the caller's yadd.
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, CountryLookup.GeneralInfo().RoundF, CountryLookup.GeneralInfo().UnitF, False, True)
' On Error jumps here, so a missing array ends the routine silently with nothing drawn.
Err_:
        End Sub

        Public Shared Sub Draw_Pile_LateralWaveLoads(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the lateral wave loads on the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.uWaveX.GetUpperBound(0)
            ' The arrays are sized from uWaveX for all three cases.
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.uWaveX(j)
                        VAL2(j) = W.uWaveX(j)
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.uWaveY(j)
                        VAL2(j) = W.uWaveY(j)
                    Next
                Case 2
                    For j = 0 To Max
                        VAL1(j) = Math.Sqrt((W.uWaveX(j) ^ 2 + W.uWaveY(j) ^ 2))
                        VAL2(j) = VAL1(j)
                    Next
            End Select
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, CountryLookup.GeneralInfo().RoundF, CountryLookup.GeneralInfo().UnitF, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        Public Shared Sub Draw_Pile_LateralFlowLoads(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the lateral flow loads on the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.uWaveX.GetUpperBound(0)
            ' Sized from uWaveX although the flow arrays are read, so uFlowX and uFlowY must be at
            ' least that long; a shorter one raises and jumps to Err_.
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.uFlowX(j)
                        VAL2(j) = W.uFlowX(j)
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.uFlowY(j)
                        VAL2(j) = W.uFlowY(j)
                    Next
                Case 2
                    For j = 0 To Max
                        VAL1(j) = Math.Sqrt((W.uFlowX(j) ^ 2 + W.uFlowY(j) ^ 2))
                        VAL2(j) = VAL1(j)
                    Next
            End Select
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, CountryLookup.GeneralInfo().RoundF, CountryLookup.GeneralInfo().UnitF, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' Copies top moments into Pline and bottom moments into PlineBot, which become the left
        ''' and right values, so a jump between a segment's top and bottom shows as a step.
        ''' OptAxisType 0 and 1 read the _global fields when UseGlobalEnvelope is True; 2 always
        ''' reads the COMB fields; other values leave zeros. Labels use the moment digits and unit.
        ''' </summary>
        Public Shared Sub Draw_Pile_Moments(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As System.Drawing.SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            ' Any runtime error, including an unset PYpileRES, jumps to L0 and ends the routine.
            On Error GoTo L0

            Dim i As Integer, Pline() As Double, PlineBot() As Double


            ReDim Pline(W.PYpileRES.GetUpperBound(0))
            ReDim PlineBot(W.PYpileRES.GetUpperBound(0))
            Select Case OptAxisType
                Case 0
                    If UseGlobalEnvelope Then
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).MTOP_XX_global

                            PlineBot(i) = W.PYpileRES(i).MBOT_XX_global

                        Next
                    Else
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).MTOP_XX

                            PlineBot(i) = W.PYpileRES(i).MBOT_XX

                        Next
                    End If

                Case 1
                    If UseGlobalEnvelope Then
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).MTOP_YY_global

                            PlineBot(i) = W.PYpileRES(i).MBOT_YY_global

                        Next
                    Else
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).MTOP_YY

                            PlineBot(i) = W.PYpileRES(i).MBOT_YY

                        Next
                    End If


                Case 2
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = W.PYpileRES(i).MTOP_COMB

                        PlineBot(i) = W.PYpileRES(i).MBOT_COMB

                    Next
            End Select


            Call Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, System.Drawing.Pens.Black, Offset, Pline, PlineBot, CountryLookup.GeneralInfo().RoundM, CountryLookup.GeneralInfo().UnitM, False, True)
L0:
        End Sub

        ''' <summary>
        ''' Draws the cap moment twice with a 2-pixel red pen: first as a filled outline of +Mcap,
        ''' then as an open curve of -Mcap, so the cap values appear mirrored about the pile axis.
        ''' Both passes use the same scale and offset as the moment plot.
        ''' </summary>
        Public Shared Sub Draw_PileCap_Moment(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As System.Drawing.SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            On Error GoTo L0
            Dim MyPen As New System.Drawing.Pen(Brushes.Red, 2)
            Dim i As Integer, Pline() As Double, PlineBot() As Double


            ReDim Pline(W.PYpileRES.GetUpperBound(0))
            ReDim PlineBot(W.PYpileRES.GetUpperBound(0))
            Select Case OptAxisType
                Case 0
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = W.PYpileRES(i).McapXX

                        PlineBot(i) = W.PYpileRES(i).McapXX

                    Next

                Case 1

                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = W.PYpileRES(i).McapYY

                        PlineBot(i) = W.PYpileRES(i).McapYY

                    Next

                Case 2
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = Math.Sqrt((W.PYpileRES(i).McapXX ^ 2 + W.PYpileRES(i).McapYY ^ 2))

                        PlineBot(i) = Pline(i)
                    Next
            End Select


            ' First pass: filled and labelled through the shorter overload.
            Call Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, MyPen, Offset, Pline, PlineBot, CountryLookup.GeneralInfo().RoundM, CountryLookup.GeneralInfo().UnitM, False, True)
            'Mi tocca fare questa forzatura per inversione...
            Select Case OptAxisType
                Case 0
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        ' Negated values for the mirrored second pass.
                        Pline(i) = -W.PYpileRES(i).McapXX

                        PlineBot(i) = -W.PYpileRES(i).McapXX

                    Next

                Case 1

                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = -W.PYpileRES(i).McapYY

                        PlineBot(i) = -W.PYpileRES(i).McapYY

                    Next

                Case 2
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = -Math.Sqrt((W.PYpileRES(i).McapXX ^ 2 + W.PYpileRES(i).McapYY ^ 2))

                        PlineBot(i) = Pline(i)
                    Next
            End Select


            ' The trailing False picks the filledIn overload, which leaves this pass unfilled and
            ' open.
            Call Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, MyPen, Offset, Pline, PlineBot, CountryLookup.GeneralInfo().RoundM, CountryLookup.GeneralInfo().UnitM, False, True, False)
L0:
        End Sub

        ''' <summary>
        ''' The top and bottom shears of each point become the left and right values, labelled with
        ''' force digits and unit; case 2 reads the COMB fields.
        ''' </summary>
        Public Shared Sub Draw_Pile_Shears(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As System.Drawing.SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            On Error GoTo L0

            Dim i As Integer, Pline() As Double, PlineBot() As Double


            ReDim Pline(W.PYpileRES.GetUpperBound(0))
            ReDim PlineBot(W.PYpileRES.GetUpperBound(0))
            Select Case OptAxisType
                ' YY reads the _global pair when UseGlobalEnvelope is True, and the plain pair
                ' otherwise.
                Case 1
                    If UseGlobalEnvelope Then
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).VTOP_YY_global

                            PlineBot(i) = W.PYpileRES(i).VBOT_YY_global

                        Next
                    Else
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).VTOP_YY

                            PlineBot(i) = W.PYpileRES(i).VBOT_YY

                        Next
                    End If

                ' For XX, the plain VTOP_XX/VBOT_XX pair is read when UseGlobalEnvelope is True
                ' and the _global pair when it is False.
                Case 0
                    If UseGlobalEnvelope Then
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).VTOP_XX

                            PlineBot(i) = W.PYpileRES(i).VBOT_XX

                        Next
                    Else
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).VTOP_XX_global

                            PlineBot(i) = W.PYpileRES(i).VBOT_XX_global

                        Next
                    End If

                Case 2
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = W.PYpileRES(i).VTOP_COMB

                        PlineBot(i) = W.PYpileRES(i).VBOT_COMB

                    Next
            End Select


            Call Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, System.Drawing.Pens.Black, Offset, Pline, PlineBot, CountryLookup.GeneralInfo().RoundF, CountryLookup.GeneralInfo().UnitF, False, True)
L0:
        End Sub

        ''' <summary>
        ''' Displacements go through the perpendicular drawer with displacement digits and unit;
        ''' case 2 uses the stored DxMax.
        ''' </summary>
        Public Shared Sub Draw_Pile_LateralDisplacements(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the lateral displacements of the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------

            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).DX
                        VAL2(j) = W.PYpileRES(j).DX
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).DY
                        VAL2(j) = W.PYpileRES(j).DY
                    Next
                Case 2
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).DxMax
                        VAL2(j) = W.PYpileRES(j).DxMax
                    Next
            End Select

            Draw_Along_Points_Perp(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, CountryLookup.GeneralInfo().RoundDX, CountryLookup.GeneralInfo().UnitD, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' No direction switch: DZ is drawn whatever OptAxisType is.
        ''' </summary>
        Public Shared Sub Draw_Pile_VerticalDisplacement(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the vertical displacements of the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer

            For j = 0 To Max
                VAL1(j) = W.PYpileRES(j).DZ
                VAL2(j) = W.PYpileRES(j).DZ
            Next


            Draw_Along_Points_Perp(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, CountryLookup.GeneralInfo().RoundDX, CountryLookup.GeneralInfo().UnitD, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' Draws RX, RY or their magnitude, according to OptAxisType, through the perpendicular
        ''' drawer.
        ''' </summary>
        Public Shared Sub Draw_Pile_RotationDisplacements(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the rotations of the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------

            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).RX
                        VAL2(j) = W.PYpileRES(j).RX
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).RY
                        VAL2(j) = W.PYpileRES(j).RY
                    Next
                Case 2
                    For j = 0 To Max
                        VAL1(j) = Math.Sqrt((W.PYpileRES(j).RX ^ 2 + W.PYpileRES(j).RY ^ 2))
                        VAL2(j) = Math.Sqrt((W.PYpileRES(j).RX ^ 2 + W.PYpileRES(j).RY ^ 2))
                    Next
            End Select

            ' Rotations use a fixed 6 digits and literal unit text instead of GeneralInfo
            ' settings.
            Draw_Along_Points_Perp(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, 6, "rad", False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' With OptShowCap, Pcap is drawn first with an orange fill and a 2-pixel red pen. Paxial
        ''' and PaxialBot are then drawn over it at the same offset as left and right values, so a
        ''' segment's top-to-bottom change appears as a step.
        ''' </summary>
        Public Shared Sub Draw_Pile_AxialLoadDistribution(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptShowCap As Boolean)
            '--------------------------------------------------------------------
            'This subroutine plot the distribution of axial load
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim mypenCap As Pen
            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            If OptShowCap = True Then
                For j = 0 To Max
                    VAL1(j) = W.PYpileRES(j).Pcap
                    VAL2(j) = W.PYpileRES(j).Pcap
                Next
                mypenCap = New Pen(Color.Red, 2)
                Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, Brushes.Orange, mypenCap, Offset, VAL1, VAL2, CountryLookup.GeneralInfo().RoundF, CountryLookup.GeneralInfo().UnitF, False, True)
            End If
            For j = 0 To Max
                VAL1(j) = W.PYpileRES(j).Paxial
                VAL2(j) = W.PYpileRES(j).PaxialBot
            Next
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, CountryLookup.GeneralInfo().RoundF, CountryLookup.GeneralInfo().UnitF, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' Sized from tf_shaft while a.c is read, so c must be at least that long. The outline pen
        ''' comes from ground layer 48.
        ''' </summary>
        Public Shared Sub Draw_Pile_SuOrC(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double)
            '--------------------------------------------------------------------
            'This subroutine plot the Su or c values along the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.tf_shaft.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer

            For j = 0 To Max
                VAL1(j) = W.c(j)
                VAL2(j) = W.c(j)
            Next

            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, UnitConversions.GroundLayers(48).LinePen, Offset, VAL1, VAL2, CountryLookup.GeneralInfo().RoundF, CountryLookup.GeneralInfo().UnitS, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' Plots tf_shaft with the pen of ground layer 44 and the UnitS unit, sized and read from
        ''' the same array.
        ''' </summary>
        Public Shared Sub Draw_Pile_SideShear(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double)
            '--------------------------------------------------------------------
            'This subroutine plot the shear force of the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.tf_shaft.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer

            For j = 0 To Max
                VAL1(j) = W.tf_shaft(j)
                VAL2(j) = W.tf_shaft(j)
            Next

            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, UnitConversions.GroundLayers(44).LinePen, Offset, VAL1, VAL2, CountryLookup.GeneralInfo().RoundF, CountryLookup.GeneralInfo().UnitS, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub
    End Class

End Module

''' <summary>
''' Result diagrams drawn in the foundations' section views.
''' </summary>
Module DiagramsModule

    ''' <summary>
    ''' Holds the side-wall drawer that DrawLateralAnalysisResultsPileCaps calls for footings with
    ''' UseSideWalls.
    ''' </summary>
    Public Class ResultDiagrams

        ''' <summary>
        ''' Draws the side walls of a footing in the section view of its piles (graph gs): each side
        ''' wall point whose plan Y lies in the cut (as the piles are chosen, between diaz and diax)
        ''' as its height from the wall top down, and, when showValues, its total horizontal load in
        ''' the load case as an arrow scaled to the largest one, with its value. The option flags,
        ''' their index, the drawing height and the selection are not read (guess: they choose what
        ''' the caller's other diagrams show).
        ''' </summary>
        Public Shared Sub Draw_MyResults(ByVal loadcase As Integer, ByRef g As Graphics, ByVal leftadj As Integer, ByVal topadj As Integer, ByVal height As Double,
                                         ByRef section As SummaryTableBuilder.DesignSection, ByVal showValues As Boolean, ByRef labelFont As Font, ByRef titleFont As Font,
                                         ByRef options() As Boolean, ByVal optionIndex As Integer, ByVal diax As Double, ByVal diaz As Double,
                                         ByRef fnd As FootingModule.Footing, ByRef gs As GraphDrawing2.GraphSettings, ByVal selected As Integer)
            ' Two parallel lists, holding each kept wall point and its force at the same position.
            Dim points As New List(Of WallAnalysis.WallSolver)
            Dim forces As New List(Of Double)
            Dim maxForce As Double = 0
            ' A first pass over every link's wall points collects the in-cut ones and the largest
            ' |force|, so arrows can be scaled before any is drawn.
            For Each link As FootingModule.FootingLink In fnd.FootingLinks
                For Each w As WallAnalysis.WallSolver In link.RES
                    ' The test is strict at both ends, so a y equal to diax or diaz is left out.
                    If Not (w.RES.y >= diax) AndAlso Not (w.RES.y <= diaz) Then
                        Dim f As Double = 0
                        ' If CalculateTotalForceXY throws, the force stays 0: the wall line is
                        ' still drawn but gets no arrow, and it does not raise maxForce.
                        Try
                            ' Only the X component of the total force, computed with second
                            ' argument 0, is used.
                            f = w.CalculateTotalForceXY(loadcase, 0).X
                        Catch ex As Exception
                        End Try
                        points.Add(w)
                        forces.Add(f)
                        maxForce = Math.Max(maxForce, Math.Abs(f))
                    End If
                Next
            Next
            Dim wallPen As New Pen(Color.SaddleBrown, 3)
            Dim loadPen As New Pen(Color.Blue, 1)
            Const arrowPixels As Double = 40
            For i As Integer = 0 To points.Count - 1
                Dim w As WallAnalysis.WallSolver = points(i)
                ' Model to pixel as elsewhere: X from gs.Xmin times XScale, and height measured
                ' down from gs.Ymax times YScale.
                Dim x As Single = CSng(leftadj + (w.RES.x - gs.Xmin) * gs.XScale)
                Dim yTop As Single = CSng(topadj + (gs.Ymax - w.RES.Top) * gs.YScale)
                ' The wall's bottom is its Top less its length L.
                Dim yBot As Single = CSng(topadj + (gs.Ymax - (w.RES.Top - w.RES.L)) * gs.YScale)
                g.DrawLine(wallPen, x, yTop, x, yBot)
                ' maxForce > 0 rules out dividing by zero below, and zero forces are skipped, so a
                ' section whose forces are all zero draws walls only.
                If showValues AndAlso maxForce > 0 AndAlso forces(i) <> 0 Then
                    Dim yMid As Single = 0.5F * (yTop + yBot)
                    ' Arrow length is proportional to force, and the largest reaches 40 pixels.
                    ' Example: force 5 with maxForce 20 gives 10 pixels. The line runs from x - dx
                    ' to the wall, so positive forces extend to the left and negative ones to the
                    ' right.
                    Dim dx As Single = CSng(arrowPixels * forces(i) / maxForce)
                    g.DrawLine(loadPen, x - dx, yMid, x, yMid)
                    ' The label sits at the arrow's outer end, rounded to 2 digits.
                    g.DrawString(Math.Round(forces(i), 2).ToString(), labelFont, Brushes.Blue, x - dx, yMid)
                End If
            Next
            ' Both pens are created per call and disposed here, after the last point is drawn.
            wallPen.Dispose()
            loadPen.Dispose()
        End Sub

    End Class

End Module
