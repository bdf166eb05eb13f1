Partial Module WallStressCalculator
#Region "Wall"
#Region "Calc Surcharge"
    ''' <summary>
    ''' Adds the vertical pressure of every surcharge active in stage i to the qy arrays of the
    ''' wall's line segments. For each active surcharge it gets a factor Qyz from
    ''' LoadFactor_StripSurcharge. It then walks every segment that has points and a non-vertical
    ''' end-to-end span, and asks Qy_StripLoad for the left and right loads of each span. Those
    ''' loads are clamped at zero and added to the span's nodes.
    ''' </summary>
    Public Sub Calc_RT_Wall_Sur(ByRef i As Integer, ByRef cBl As WallData, ByRef cBr As WallAnalysis.RetainingWall, ByRef angle As Double, ByRef PileDiameter As Double, ByRef bb As StageListHelpers.StageSettings, ByRef co As FlowBoundaryHelpers.AnalysisOptions, ByRef A As BoringHelpers.Boring, ByRef j As Integer, ByRef e As List(Of EarthPressure.SoilLayer2), ByRef ob As SummaryTableBuilder.DesignSection, ByRef stc As SoilCodeDefaults.SoilCodeSet, ByRef lf As CountryLookup.ProjectModel, Optional NoTConsider As Boolean = False)
        ' With no surcharges the qy arrays are left exactly as they were.
        If ob.Surcharges.Count <> 0 Then
            ' Exceptions are swallowed, so a failure part way through leaves qy holding whatever
            ' loads were already added.
            Try
                Dim m As Integer
                Dim n As Integer
                Dim gg As Integer
                Dim gft As Integer

                ' The first code case's F_LV is only a starting value; each active surcharge
                ' resets Factor before it is used.
                Dim Factor As Double = stc.Cases(0).F_LV
                For k = 0 To ob.Surcharges.Count - 1
                    Dim Qyz As Double
                    If ob.Surcharges(k).IsActive(i) Then
                        gg = cBl.LineSegments.GetUpperBound(0)
                        ' Qyz is handed to Qy_StripLoad below and, when NoTConsider is set, also
                        ' multiplies the resulting loads.
                        Qyz = FootingLoadFactors.LoadFactor_StripSurcharge(i, ob.Surcharges(k), k, ob, bb, stc, 0, "", bb.DR_Side, False, 1, "", False, Nothing)
                        ' By default the strip loads are added unscaled; NoTConsider makes Qyz the
                        ' multiplier, for example Qyz = 1.35 turns a LoadL of 10 into 13.5.
                        Factor = 1
                        If NoTConsider Then
                            Factor = Qyz
                        End If
                        Try
                            For m = 0 To gg
                                If Not (cBl.LineSegments(m).xp Is Nothing) Then
                                    ' Segments whose IsAtBot array is Nothing are skipped, as are
                                    ' segments flagged at element 1 as bottom or key segments.
                                    If cBl.LineSegments(m).IsAtBot Is Nothing Then
                                    ElseIf Not cBl.LineSegments(m).IsAtBot(1) And Not cBl.LineSegments(m).IsKey(1) Then
                                        gft = cBl.LineSegments(m).xp.GetUpperBound(0)
                                        ' A segment whose first and last x are equal is vertical
                                        ' and receives no surcharge, which also avoids zero-width
                                        ' spans.
                                        If cBl.LineSegments(m).xp(0) <> cBl.LineSegments(m).xp(gft) Then
                                            For n = 0 To gft - 1
                                                Dim LoadL As Double = 0
                                                Dim LoadR As Double = 0
                                                Dim qxl As Double = cBl.LineSegments(m).xp(n)
                                                Dim Y1Word As Double = cBl.LineSegments(m).yp(n)
                                                Dim qxr As Double = cBl.LineSegments(m).xp(n + 1)
                                                Dim Y2Word As Double = cBl.LineSegments(m).yp(n + 1)
                                                ' The ground surface elevation at each end of the
                                                ' span is passed on, so the strip load is evaluated
                                                ' against the surface above that span.
                                                Dim qyl As Double = SurfaceCalculations.Y_Surface(i, qxl, bb, cBr, lf, False)
                                                Dim qyr As Double = SurfaceCalculations.Y_Surface(i, qxr, bb, cBr, lf, False)
                                                ' LoadL and LoadR come back through ByRef arguments,
                                                ' and those two values are what gets accumulated.
                                                Dim qyt As Double = SlopeStability2.Qy_StripLoad(i, ob.Surcharges(k), qxl, Y1Word, qxr, Y2Word, qyl, qyr, bb, cBr, LoadL, LoadR, Qyz, lf)

                                                ' Negative loads become zero, so a surcharge can
                                                ' only push; for example, LoadL = -0.3 adds nothing.
                                                LoadL = Math.Max(LoadL * Factor, 0.00)
                                                LoadR = Math.Max(LoadR * Factor, 0.00)

                                                ' The loads accumulate with +=, so several
                                                ' surcharges sum at a node, and calling again
                                                ' without resetting qy for stage i adds them a
                                                ' second time.
                                                cBl.LineSegments(m).qy(n, i) += LoadL
                                                ' Each node takes the left load of the span that
                                                ' starts at it, and only the last node takes a right
                                                ' load. With gft = 3, spans 0, 1 and 2 feed nodes 0,
                                                ' 1 and 2, and node 3 takes LoadR of span 2.
                                                If n + 1 = gft Then
                                                    cBl.LineSegments(m).qy(n + 1, i) += LoadR
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds the vertical pressure of every active surcharge that overlaps the line in x to the qy
    ''' array of one RtLine. Each load is factored in the vertical direction and evaluated span by
    ''' span with Qy_StripLoad. Unlike Calc_RT_Wall_Sur, no further factor is applied after the zero
    ''' clamp.
    ''' </summary>
    Public Sub RT_Line_PlaceQy_Surcharges(ByRef cay As SectionGeometry.RtLine, ByRef Surchs As List(Of SurchargeCalculations.Surcharge), ByRef i As Integer, ByRef bb As StageListHelpers.StageSettings, ByRef cBr As WallAnalysis.RetainingWall, ByRef lf As CountryLookup.ProjectModel, ByRef stc As SoilCodeDefaults.SoilCodeSet, ByRef j As Integer, ByRef ob As SummaryTableBuilder.DesignSection, ByRef NewSur As Boolean,
                                                 ByVal AsNocalc_IgnoreAll As Boolean, ByVal VerticalSurT As Double, ByVal AlsoFieldSur As Boolean)
        ' The empty-list exit comes before cay.xp is indexed; after that, xp is read without a
        ' Nothing check, so the line must have points.
        If Surchs.Count = 0 Then Exit Sub
        Dim gg As Integer = cay.xp.GetUpperBound(0)
        Dim ff As String = ""
        ' A line with equal first and last x is vertical and gets no surcharge.
        If Not (cay.xp(0) = cay.xp(gg)) Then
            Dim m As Integer

            ' cs follows the position of ff1 in Surchs; it is the index handed to the load factor
            ' routine.
            Dim cs As Integer = -1
            ' Taking the min and max of the end points gives the line's x range whichever way its
            ' points run.
            Dim CurrentX_UPLine As Double = Math.Min(cay.xp(0), cay.xp(gg))
            Dim CurrentX_DOWNLine As Double = Math.Max(cay.xp(0), cay.xp(gg))
            For Each ff1 In Surchs
                cs += 1
                If ff1.IsActive(i) Then
                    ' Field surcharges that are not on the wall are excluded unless AlsoFieldSur
                    ' is set; all other active surcharges pass this test.
                    If AlsoFieldSur OrElse Not (ff1.IsFieldSurcharge And Not ff1.IsOnWall) Then


                        Dim LineLengthTotal As Double = Math.Max(CurrentX_DOWNLine, ff1.GetX(1)) - Math.Min(CurrentX_UPLine, ff1.GetX(0))
                        Dim LineLengthWall As Double = ff1.GetX(1) - ff1.GetX(0) + (CurrentX_DOWNLine - CurrentX_UPLine)
                        If LineLengthTotal <= LineLengthWall And LineLengthTotal > 0.0 Then

                            Dim Qyz As Double
                            ' The vertical-direction factor receives NewSur, AsNocalc_IgnoreAll
                            ' and VerticalSurT as given, and ff stays an empty string.
                            Qyz = FootingLoadFactors.LoadFactor_StripSurchargeVerticalDirection(i, ff1, cs, ob, bb, stc, j, ff, NewSur, AsNocalc_IgnoreAll, VerticalSurT, "", False, Nothing)

                            For m = 0 To gg - 1
                                Dim LoadL As Double = 0
                                Dim LoadR As Double = 0
                                Dim qxl As Double = cay.xp(m)
                                Dim Y1Word As Double = cay.yp(m)
                                Dim qxr As Double = cay.xp(m + 1)
                                Dim Y2Word As Double = cay.yp(m + 1)
                                Dim qyl As Double = SurfaceCalculations.Y_Surface(i, qxl, bb, cBr, lf, False)
                                Dim qyr As Double = SurfaceCalculations.Y_Surface(i, qxr, bb, cBr, lf, False)
                                ' The return value is not kept; the loads arrive through the ByRef
                                ' LoadL and LoadR.
                                SlopeStability2.Qy_StripLoad(i, ff1, qxl, Y1Word, qxr, Y2Word, qyl, qyr, bb, cBr, LoadL, LoadR, Qyz, lf)
                                LoadL = Math.Max(LoadL, 0.00)
                                LoadR = Math.Max(LoadR, 0.00)
                                ' The node rule matches Calc_RT_Wall_Sur: node m takes the left
                                ' load of its span, and only the final node takes the right load.
                                cay.qy(m, i) += LoadL
                                If m + 1 = gg Then
                                    cay.qy(m + 1, i) += LoadR
                                End If
                            Next m
                        End If
                    End If
                End If
            Next
        End If
    End Sub


#End Region
#Region "Calc QyLineLoads"
    ''' <summary>
    ''' Places every line load active in stage i on the wall through Calc_RT_Wall_QyLineLoad, using
    ''' the first code case's F_LV as the factor.
    ''' </summary>
    Public Sub Calc_RT_Wall_QyLineLoads(ByRef i As Integer, ByRef cBl As WallData, ByRef bb As StageListHelpers.StageSettings, ByRef cBr As WallAnalysis.RetainingWall, ByRef ar As List(Of LineLoads.LineLoad), ByRef stc As SoilCodeDefaults.SoilCodeSet, ByRef lf As CountryLookup.ProjectModel)
        If ar.Count <> 0 Then
            Try
                Dim k As Integer
                ' If stc.Cases is empty this throws and the outer Try skips every load.
                Dim Factor As Double = stc.Cases(0).F_LV
                For k = 0 To ar.Count - 1
                    ' The per-load Try lets the remaining loads still be placed when one of them
                    ' fails.
                    Try
                        If ar(k).IsActive(i) Then
                            Calc_RT_Wall_QyLineLoad(i, cBl, bb, cBr, ar(k), Factor, lf)
                        End If
                    Catch ex As Exception
                    End Try
                Next k
            Catch ex As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Writes one line load into the QLy entry of the wall segment span that lies under it. The
    ''' load must fall inside the wall's node bounding box in x and not below its lowest node.
    ''' Detect_RT_Wall_POS then selects the branch. The value is assigned rather than added, so a
    ''' later load on the same span replaces an earlier one, and the method exits after the first
    ''' placement.
    ''' </summary>
    Public Sub Calc_RT_Wall_QyLineLoad(ByRef i As Integer, ByRef cBl As WallData, ByRef bb As StageListHelpers.StageSettings, ByRef cBr As WallAnalysis.RetainingWall, ByRef PLL As LineLoads.LineLoad, ByRef Factor As Double, ByRef lf As CountryLookup.ProjectModel)
        Dim Ys() As Double
        Try
            Dim j As Integer
            Dim k As Integer
            Dim n As Integer
            ' The bounds start from node 0 (Ym from node 1), and the loop below widens them to all
            ' nodes.
            Dim Xmin As Double = cBl.NodeX(0)
            Dim Xmax As Double = cBl.NodeX(0)
            Dim Yl As Double = cBl.NodeY(0)
            Dim Ym As Double = cBl.NodeY(1)
            ' An inactive load, or one with zero magnitude in this stage, changes nothing.
            If PLL.IsActive(i) AndAlso PLL.PzLoads(i) <> 0.0 Then

                For j = 0 To cBl.NodeX.GetUpperBound(0)
                    Xmin = Math.Min(cBl.NodeX(j), Xmin)
                    Xmax = Math.Max(cBl.NodeX(j), Xmax)
                    Yl = Math.Min(cBl.NodeY(j), Yl)
                    Ym = Math.Max(cBl.NodeY(j), Ym)
                Next j
                ' Yl is the lowest node elevation here, so loads located below the wall are
                ' ignored.
                If (PLL.XPosition >= Xmin And PLL.XPosition <= Xmax) AndAlso (PLL.ZPositions(i) >= Yl) Then
                    Dim Y_Surf As Double = SurfaceCalculations.Y_Surface(i, PLL.XPosition, bb, cBr, cBl, lf)
                    Dim PosInt As Integer = Detect_RT_Wall_POS(cBl, PLL.XPosition, PLL.ZPositions(i))
                    ' PosInt 0, or a negative PosInt with the load above the ground surface, is
                    ' matched against a wall boundary elevation found below the load; a positive
                    ' PosInt is matched against the load's own elevation.
                    If PosInt = 0 OrElse ((PosInt < 0) And PLL.ZPositions(i) > Y_Surf) Then
                        ' Ys receives the elevations where the vertical through XPosition crosses
                        ' the closed node path; when the call returns False nothing is placed.
                        If GeometryHelpers.Inter_ClosedPath_MultiYatX(cBl.NodeX, cBl.NodeY, Ys, PLL.XPosition, True) Then
                            ' Yref becomes the first entry of Ys, in Ys order, that is at or below
                            ' the load elevation; if there is none, NodeY(0) is kept.
                            Dim Yref As Double = cBl.NodeY(0)
                            For j = 0 To Ys.GetUpperBound(0)
                                If Ys(j) <= PLL.ZPositions(i) Then
                                    Yref = Ys(j)
                                    Exit For
                                End If
                            Next j
                            For k = 0 To cBl.LineSegments.GetUpperBound(0)
                                If Not (cBl.LineSegments(k).xp Is Nothing) Then
                                    n = cBl.LineSegments(k).xp.GetUpperBound(0)
                                    If cBl.LineSegments(k).xp(0) <> cBl.LineSegments(k).xp(n) Then
                                        Ym = Math.Max(cBl.LineSegments(k).xp(0), cBl.LineSegments(k).xp(n))
                                        Xmin = Math.Max(cBl.LineSegments(k).xp(0), cBl.LineSegments(k).xp(n))
                                        If PLL.XPosition >= Xmin And PLL.XPosition <= Ym Then
                                            ' w is the end-to-end slope dy/dx of segment k; for
                                            ' example, ends (0, 0) and (4, 2) give w = 0.5.
                                            Dim w As Double = (cBl.LineSegments(k).yp(n) - cBl.LineSegments(k).yp(0)) / (cBl.LineSegments(k).xp(n) - cBl.LineSegments(k).xp(0))
                                            If Math.Round((PLL.XPosition - cBl.LineSegments(k).xp(0)) * w, 2) = Math.Round(Yref) Then
                                                For j = 0 To n - 1
                                                    ' The first span whose x interval contains XPosition
                                                    ' takes the load; at a shared node that is the
                                                    ' earlier span.
                                                    If cBl.LineSegments(k).xp(j) <= PLL.XPosition And cBl.LineSegments(k).xp(j + 1) >= PLL.XPosition Then
                                                        ' The load is scaled by Factor and stored for stage
                                                        ' i, and Exit Sub ends the search so the load lands
                                                        ' on at most one span.
                                                        cBl.LineSegments(k).QLy(j, i) = PLL.PzLoads(i) * Factor
                                                        Exit Sub
                                                    End If
                                                Next j
                                            End If
                                        End If

                                    End If
                                End If
                            Next k
                        End If
                    ElseIf PosInt > 0 Then
                        For k = 0 To cBl.LineSegments.GetUpperBound(0)
                            If Not (cBl.LineSegments(k).xp Is Nothing) Then
                                n = cBl.LineSegments(k).xp.GetUpperBound(0)
                                If cBl.LineSegments(k).xp(0) <> cBl.LineSegments(k).xp(n) Then
                                    Ym = Math.Max(cBl.LineSegments(k).xp(0), cBl.LineSegments(k).xp(n))
                                    Xmin = Math.Max(cBl.LineSegments(k).xp(0), cBl.LineSegments(k).xp(n))
                                    If PLL.XPosition >= Xmin And PLL.XPosition <= Ym Then
                                        Dim w As Double = (cBl.LineSegments(k).yp(n) - cBl.LineSegments(k).yp(0)) / (cBl.LineSegments(k).xp(n) - cBl.LineSegments(k).xp(0))
                                        ' This branch compares against the load's own elevation
                                        ' ZPositions(i) instead of a boundary crossing.
                                        If Math.Round((PLL.XPosition - cBl.LineSegments(k).xp(0)) * w, 2) = Math.Round(PLL.ZPositions(i)) Then
                                            For j = 0 To n - 1
                                                If cBl.LineSegments(k).xp(j) <= PLL.XPosition And cBl.LineSegments(k).xp(j + 1) >= PLL.XPosition Then
                                                    cBl.LineSegments(k).QLy(j, i) = PLL.PzLoads(i) * Factor
                                                    Exit Sub
                                                End If
                                            Next j
                                        End If
                                    End If

                                End If
                            End If
                        Next k
                    End If

                End If

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Puts a line load on the first span of an RtLine whose x interval holds the load's x,
    ''' provided the load is not below the line there. Xmin holds the larger end x and Xmax the
    ''' smaller, as the two assignments below show. QLy is assigned, not added.
    ''' </summary>
    Public Sub Calc_RT_Line_QyLineLoad(ByRef cay As SectionGeometry.RtLine, ByRef i As Integer, ByRef ar As LineLoads.LineLoad, ByRef Factor As Double)
        If Not (cay.xp Is Nothing) Then
            Dim n As Integer = cay.xp.GetUpperBound(0)
            If Not (cay.xp(0) = cay.xp(n)) Then
                Dim Xmin As Double = Math.Max(cay.xp(0), cay.xp(n))
                Dim Xmax As Double = Math.Min(cay.xp(0), cay.xp(n))

                If (ar.XPosition >= Xmax And ar.XPosition <= Xmin) Then
                    For k = 0 To n - 1
                        ' Using min and max of the span ends lets spans that run in either x
                        ' direction match; a load exactly at a shared node goes to the earlier
                        ' span.
                        If Math.Min(cay.xp(k), cay.xp(k + 1)) <= ar.XPosition And Math.Max(cay.xp(k + 1), cay.xp(k)) >= ar.XPosition Then
                            Dim w As Double = GeometryHelpers.Find_VALinBetweenX(ar.XPosition, cay.xp(k), cay.yp(k), cay.xp(k + 1), cay.yp(k + 1))
                            ' If the load elevation is below the value w found for the span at the
                            ' load's x, the load is dropped and no other span is tried.
                            If ar.ZPositions(i) < w Then
                                Exit Sub
                            Else
                                cay.QLy(k, i) = ar.PzLoads(i) * Factor
                                Exit Sub
                            End If
                        End If
                    Next k
                End If
            End If
        End If
    End Sub

#End Region
#Region "SelfWeight"
    ''' <summary>
    ''' Computes the wall's weight w1 and the centroid (A, B). Type 25 walls take both from their
    ''' blocks. Other walls use the node polygon, remove any circular galleries from its area and
    ''' centroid, and multiply the net area by gamma_CalcPassive. GeneralType 0 walls then scale the
    ''' weight by WidthH / SpaceH.
    ''' </summary>
    Public Sub Calc_RT_Wall_SelfW(ByRef cBl As WallData, ByRef w1 As Double, ByRef A As Double, ByRef B As Double, ByRef gamma_CalcPassive As Double, ByRef allc As ProjectInfoHelper.ProjectInfo2, ByRef PileDiameter As Double)
        ' Exceptions are swallowed, so w1, A and B keep whatever values they had when the failure
        ' occurred.
        Try
            Dim Ar As Double
            If cBl.Type = 25 Then
                w1 = SegmentGeometry.SegmentBlock.WeightAndCentroid(cBl.Blocks, A, B, allc)
            Else
                ' Later uses take the absolute value of Ar, so the sign that node order gives the
                ' area does not reach the weight.
                Ar = GeometryHelpers.Region_Area(cBl.NodeX, cBl.NodeY, False)
                GeometryHelpers.Region_Area_Centroid(cBl.NodeX, cBl.NodeY, Ar, A, B)
                If cBl.Galleries.Count > 0 Then

                    ' The area is made positive before holes are removed, so each subtraction
                    ' shrinks it.
                    Ar = Math.Abs(Ar)
                    For Each cgl In cBl.Galleries
                        ' The gallery centre is offset in x by PileDiameter and in y from the
                        ' first node's elevation.
                        Dim x As Double = PileDiameter + cgl.CenterX
                        Dim Y As Double = cBl.NodeY(0) + cgl.CenterY
                        ' Each hole is removed as a negative area in the composite centroid. For
                        ' example, Ar = 10, A = 2 and a hole of radius 0.5 at x = 3 give an =
                        ' 9.215 and A = (20 - 2.356) / 9.215 ≈ 1.915. Several galleries are
                        ' removed one after another from the running values. A hole as large as
                        ' the remaining area makes an zero, and Double division then gives an
                        ' infinite or NaN centroid instead of throwing.
                        Dim wej As Double = ((System.Math.PI * cgl.Radius ^ 2))
                        Dim an As Double = Ar - wej
                        Dim Km As Double = (Ar * A - wej * x) / an
                        Dim Km1 As Double = (Ar * B - wej * Y) / an
                        A = Km
                        B = Km1
                        Ar = an
                    Next cgl

                End If

                ' The weight is the net area times the unit weight, for example 9.215 × 24 ≈
                ' 221.2.
                w1 = (Math.Abs(Ar) * gamma_CalcPassive)
            End If

            If cBl.GeneralType = 0 Then
                ' With WidthH = 1 and SpaceH = 2, half the weight is kept.
                w1 = w1 * (cBl.WidthH / cBl.SpaceH)
            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Returns the vertical stress at horizontal position y, which is used as an x coordinate.
    ''' Where the surface is offset from the boring level, x1 is first pulled back to the end of the
    ''' ground surface. The base stress comes from SVE_BASE, evaluated either with an equivalent
    ''' boring built at x1 or with boring A, and field surcharges at x1 can then be added on top.
    ''' </summary>
    Public Function SVE_RT(ByVal i As Integer, ByVal y As Double, ByVal w2 As Double, ByVal Y3 As Double, ByVal Bm As Double, ByRef bb As StageListHelpers.StageSettings, ByRef A As BoringHelpers.Boring, ByRef cBr As WallAnalysis.RetainingWall, ByVal DefinedK As Boolean,
                           ByVal j As Integer, ByRef e As List(Of EarthPressure.SoilLayer2), ByRef ob As SummaryTableBuilder.DesignSection, ByRef cBl As WallData,
                           ByRef BoringExist As Boolean, ByRef stc As SoilCodeDefaults.SoilCodeSet, ByRef JustCalc_QlyAlso As Boolean, ByRef AlsoCalcSurcharges As Boolean, ByRef lf As CountryLookup.ProjectModel, ByRef HorizonToBoringPointLevel As Double) As Double

        Dim x1 As Double = y
        ' A positive offset caps x1 at the last left-surface point, and a negative offset raises
        ' it to the first right-surface point. For example, a left surface ending at X = 5 turns y
        ' = 8 into x1 = 5. A zero offset leaves x1 unchanged.
        If HorizonToBoringPointLevel <> 0 Then
            If HorizonToBoringPointLevel > 0 Then
                Dim MaxOW As Double = bb.LeftSurface(bb.LeftSurface.GetUpperBound(0)).X
                If x1 > MaxOW Then
                    x1 = MaxOW
                End If
            Else
                Dim MaxOW As Double = bb.RightSurface(0).X
                If x1 < MaxOW Then
                    x1 = MaxOW
                End If
            End If
        End If

        Dim gh As Double
        If BoringExist Then
            Dim qw As New BoringHelpers.Boring(False, False)
            ob.SurfaceLines(0).GenerateEquivalentBoringAtX(i, x1, ob, qw, e, lf)
            gh = SurfaceCalculations.SVE_BASE(i, x1, w2, Y3, Bm, bb, qw, cBr, DefinedK, j, e, ob, cBl, lf)
        Else
            gh = SurfaceCalculations.SVE_BASE(i, x1, w2, Y3, Bm, bb, A, cBr, DefinedK, j, e, ob, cBl, lf)
        End If

        If AlsoCalcSurcharges Then
            ' Surcharges are added only when AlsoCalcSurcharges is set and the section has at
            ' least one surcharge.
            If Not (ob.Surcharges.Count = 0) Then
                Dim Qf_Surcharges As Double = SoilSpringSetup.QfieldSuchargesAtX(i, x1, ob.Surcharges)
                gh = gh + Qf_Surcharges
            End If
        End If
        Return gh
    End Function
#Region "AllBlocks"
    ' Stability factors of the retaining wall (or of the part from a block up) in a stage, from
    ' the forces Calc_RT_Wall_M_F_Over sums about the toe (ToeX, at the base elevation BaseY, the
    ' lowest node when 0 is given): sliding (base shear resistance and passive thrust over the
    ' driving thrust) in slideFSmin, bearing (the base soil's strip bearing capacity,
    ' c Nc + q Nq + 0.5 gamma B' Ngamma with Vesic's factors and the effective width B' = 2 x of
    ' the resultant, over the base's largest pressure) in BearingFSmin. The other arguments are
    ' those of the wall stress run; they take no part in these factors.
    Public Sub Calc_RT_Wall_Factors(ByRef stageIndex As Integer, ByRef wall As WallData, ByRef retWall As WallAnalysis.RetainingWall, ByRef ToeX As Double, ByRef TopY As Double, ByRef stage As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByRef boring As BoringHelpers.Boring, ByRef calcMode As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef section As SummaryTableBuilder.DesignSection, ByRef segmentStart As Integer, ByRef loopCount As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef caseIndex As Integer, ByRef isFinalStage As Boolean, ByRef scaleFactor As Double, ByRef concreteCode As ConcreteCodeDefaults.ConcreteCode, ByRef keyFlag As Boolean, ByRef stepIndex As Integer, ByRef solver As WallAnalysis.WallSolver, ByVal flagA As Boolean, ByRef log As FileUtilities.LogFile, ByVal flagB As Boolean, ByVal BaseY As Double, ByRef project As CountryLookup.ProjectModel, ByRef waterSupports As List(Of SoilReinforcement.Support), ByVal flagC As Boolean, ByVal blockIndex As Integer, ByRef xml As FormulaFormatting.FractionBuilder)
        Dim Mover, Mres, Ha, Hp, Vnet, ha_a As Double
        ' Fp and hw_a go ByRef into Calc_RT_Wall_M_F_Over, starting from the toe x and the base
        ' elevation.
        Dim Fp As Double = ToeX
        Dim hw_a As Double = BaseY
        ' A BaseY of 0 is treated as not given, so a base that really lies at elevation 0 is also
        ' replaced by the lowest node.
        If hw_a = 0 AndAlso wall.NodeY IsNot Nothing Then hw_a = GeometryHelpers.Array_FindMin(wall.NodeY)
        Dim Ws, Uw, Qv_Pos, Qv_Neg, Ws_M, Uw_M, Qv_Pos_M, Qv_Neg_M, Hp_Soil_M, Hp_Water_M, Hp_Load_M, Ha_Load_M, Ha_Water_M As Double
        Dim Hp_Soil, Ha_Soil, Hp_Water, Ha_Water, Hp_Load, Ha_Load, Uw_Base, Fw, Fw_M, Ha_Soil_M, Uw_Base_M As Double
        Dim Wave_Pos, Wave_Pos_M, Wave_Neg, Wave_Neg_M, Ha_Wave, Hp_Wave, Ha_Wave_M, Hp_Wave_M, Ha_Flow, Hp_Flow, Ha_Flow_M, Hp_Flow_M As Double
        Calc_RT_Wall_M_F_Over(stageIndex, wall, stage, stage.DR_Side, Mover, Mres, Ha, Hp, Vnet, ha_a, Fp, hw_a, retWall, Ws, Uw, Qv_Pos, Qv_Neg, Ws_M, Uw_M,
                              Qv_Pos_M, Qv_Neg_M, Hp_Soil_M, Hp_Water_M, Hp_Load_M, Ha_Load_M, Ha_Water_M, Hp_Soil, Ha_Soil, Hp_Water, Ha_Water, Hp_Load, Ha_Load,
                              Uw_Base, Fw, Fw_M, Ha_Soil_M, Uw_Base_M, Wave_Pos, Wave_Pos_M, Wave_Neg, Wave_Neg_M, Ha_Wave, Hp_Wave, Ha_Wave_M, Hp_Wave_M,
                              Ha_Flow, Hp_Flow, Ha_Flow_M, Hp_Flow_M)

        ' sliding
        Dim resist As Double = Calc_RT_Wall_BaseShear(stageIndex, wall, stage, True, retWall) + Math.Abs(Hp)
        ' Sliding is total resistance over the magnitude of the driving thrust. For example, a
        ' resistance of 120 against Ha = -80 gives 1.5. With no driving thrust the factor is 0,
        ' not infinite.
        stage.slideFSmin = If(Math.Abs(Ha) > 0, resist / Math.Abs(Ha), 0)

        ' bearing: resultant at xr from the toe, base pressure over B' = 2 xr (Meyerhof)
        stage.BearingFSmin = 0
        Dim B As Double = wall.BaseWidth
        ' A bearing factor is computed only with positive net vertical load, a positive base
        ' width, and a boring that has more than one layer.
        If Vnet > 0 AndAlso B > 0 AndAlso boring IsNot Nothing AndAlso boring.Layers.Count > 1 Then
            ' xr is clamped between 0 and B/2, so Beff never exceeds B. For example, Mres = 300,
            ' Mover = 100 and Vnet = 100 give xr = 2; with B = 5 that means Beff = 4 and qmax =
            ' 25.
            Dim xr As Double = Math.Min(Math.Max((Mres - Mover) / Vnet, 0), B / 2.0)
            Dim Beff As Double = 2.0 * xr
            If Beff > 0 Then
                Dim qmax As Double = Vnet / Beff
                ' The soil is taken from the boring layer at the base elevation, through that
                ' layer's SoilTypeIndex into soilLayers.
                Dim soil As EarthPressure.SoilLayer2 = soilLayers(boring.Layers(boring.LayerIndexAtEL(hw_a)).SoilTypeIndex)
                ' The friction angle is converted from degrees to radians for the Vesic factor
                ' functions.
                Dim phi As Double = soil.FrictionAngle * Math.PI / 180.0
                Dim Nq As Double = BearingCapacityFactors.Vesic_Nq(phi)
                Dim Nc As Double = BearingCapacityFactors.Vesic_Nc(phi)
                Dim Ng As Double = BearingCapacityFactors.Vesic_Ng(phi)
                ' The overburden q is the soil from the passive-side level down to the base, and
                ' it is zero when the base lies above that level.
                Dim q As Double = soil.UnitWeightTotal * Math.Max(retWall.ELpass - hw_a, 0)
                Dim qult As Double = soil.Cohesion * Nc + q * Nq + 0.5 * soil.UnitWeightTotal * Beff * Ng
                stage.BearingFSmin = qult / qmax
            End If
        End If

        If xml IsNot Nothing Then
            ' The log line shows both factors rounded to two decimals.
            xml.Add_SimpleText("FS sliding = " & Math.Round(stage.slideFSmin, 2) & ", FS bearing = " & Math.Round(stage.BearingFSmin, 2))
        End If
    End Sub

    ''' <summary>
    ''' Runs the stability factors again for each partial wall made of one block and everything
    ''' above it, starting from the second block. Each pass uses its own copy of the stage and its
    ''' own base elevation. It hands that stage to the block's anchor and then lowers bq and bn of
    ''' the main stage to the smallest values found.
    ''' </summary>
    Public Sub Calc_RT_Wall_AllBlocks(ByRef i As Integer, ByRef cBl As WallData, ByRef cBr As WallAnalysis.RetainingWall, ByRef w1 As Double, ByRef w4 As Double, ByRef bb As StageListHelpers.StageSettings, ByRef co As FlowBoundaryHelpers.AnalysisOptions, ByRef A As BoringHelpers.Boring, ByRef j As Integer, ByRef e As List(Of EarthPressure.SoilLayer2), ByRef ob As SummaryTableBuilder.DesignSection, ByRef Pile_NaturalPP_Blocks As Integer, ByRef Pile_Edge_Block As Integer, ByRef stc As SoilCodeDefaults.SoilCodeSet, ByRef Slice1 As Integer, ByRef AlsoRedDragForce As Boolean, ByRef Unsupported_Pile_Height As Double, ByRef nn As ConcreteCodeDefaults.ConcreteCode,
                                      ByRef Calc_PileKa_Kp_EarthPressure As Boolean, ByRef stage As Integer, ByRef Piles As WallAnalysis.WallSolver, ByRef epp As FileUtilities.LogFile, ByRef lf As CountryLookup.ProjectModel)
        ' Block 0 is skipped, so a wall with a single block runs no passes.
        For k = 1 To cBl.Blocks.Count - 1
            Dim cqx As New WallData

            ' The new WallData made on the line above is replaced here by the partial wall built
            ' from block k upward.
            cqx = cBl.GenerateFromBlockNumberAndAbove(k, ob.ProjectInfo, i, cBr, ob.GetNumberOfStages)

            Dim MinY As Double = GeometryHelpers.Array_FindMin(cqx.NodeY)

            Dim blockStage As New StageListHelpers.StageSettings
            ' Each pass writes its factors into its own copy, so the main stage's own values are
            ' not overwritten.
            bb.Copy(blockStage, False, False, False, False)
            Dim InterestingWaterLevels As New List(Of SoilReinforcement.Support)
            If ob.Supports2.Count > 0 Then
                For iw = 0 To ob.Supports2.Count - 1
                    ' Only supports lying strictly more than 1 above the partial wall's lowest
                    ' node are handed to this pass.
                    If ob.Supports2(iw).Elevation > MinY + 1 Then
                        InterestingWaterLevels.Add(ob.Supports2(iw))
                    End If
                Next iw
            End If

            If Not (bb.MyXML Is Nothing) Then
                ' k + 1 gives the block number counted from 1.
                bb.MyXML.Add_SimpleText("Calculation Of Block Number: " & k + 1 & "At minY = " & Math.Round(MinY, 2))
            End If

            ' w1 is passed as the toe x, w4 as TopY, MinY as the base elevation and k as the block
            ' index.
            Calc_RT_Wall_Factors(i, cqx, cBr, w1, w4, blockStage, co, A, j, e, ob, Pile_NaturalPP_Blocks, Pile_Edge_Block, stc, Slice1, AlsoRedDragForce, Unsupported_Pile_Height, nn,
                                 Calc_PileKa_Kp_EarthPressure, stage, Piles, False, epp, False, MinY, lf, InterestingWaterLevels, False, k, bb.MyXML)

            ' cBl.Anchors must have an entry for every block index k.
            cBl.Anchors(k).PassFromStage(blockStage, cqx, i)

            ' bq and bn keep the smallest values over all passes, and bt is recomputed each pass
            ' as the smaller of the two.
            bb.bq = Math.Min(bb.bq, blockStage.bq)
            bb.bn = Math.Min(bb.bn, blockStage.bn)

            bb.bt = Math.Min(bb.bq, bb.bn)

        Next k
    End Sub

#End Region
#End Region
End Module
