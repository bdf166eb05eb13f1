Partial Module WallStressCalculator
    ' Diaphragm (ConcreteSection) Type codes read here. No file names the elastic frame mesh code:
    ' numbered 1, the one code other than 0 (plain section) and the pipe fills 15/18 that the wall
    ' catalog sets.
    Private Class Diaphragm
        Public Enum TypeOfDiaphragm
            ElasticFrameMesh = 1
        End Enum
    End Class
    ''' <summary>
    ''' Adds a triangular horizontal traction from surcharge a at stage j to the qx loads at the
    ''' points of w's line segments. loadcom picks the side. On the left, t = -tan s and the first
    ''' segment and the left surface are used. On the right, t = tan s and the segment found by a
    ''' downward scan and the right surface are used. A line from the surcharge edge at slope t
    ''' gives the triangle's lower end yy. The load grows linearly from zero at yy to kj at y0 and
    ''' is always added, never replaced.
    ''' </summary>
    Public Sub RT_Wall_PlaceHorizontalTractionSurchargeTriangleApproach(ByRef j As Integer, ByRef w As WallData, ByRef i As StageListHelpers.StageSettings, ByRef a As SurchargeCalculations.Surcharge, ByRef loadcom As Integer, ByRef s As Double, ByRef wall As WallAnalysis.RetainingWall)
        ' Region stays -1 unless the right-side scan picks a segment; it then gives the starting
        ' index for the right-side intersection search and for the right-side loading loop.
        Dim Region As Integer = -1
        Dim x0, y0, y1 As Double
        Dim tL, yt As Double
        Dim t As Double
        ' loadcom at or below the resource threshold selects the left-side geometry and anything
        ' above it selects the right side; the same test chooses the matching branch twice more
        ' further down.
        If loadcom <= BinaryResources.GetInt(1) Then
            ' Negated so that the shared yy formula below tilts the line the opposite way from the
            ' right side; s goes through Math.Tan, so it is in radians.
            t = -Math.Tan(s)
            x0 = a.GetX(BinaryResources.GetInt(1))
            ' tL and yt come from the same point of the first segment: the x where the slope line
            ' is evaluated, and the elevation that y0 and yy are tested against.
            tL = w.LineSegments(BinaryResources.GetInt(1)).xp(BinaryResources.GetInt(1))
            a.GetX(BinaryResources.GetInt(0))
            y0 = a.GetZ(BinaryResources.GetInt(1), j)
            yt = w.LineSegments(BinaryResources.GetInt(1)).yp(BinaryResources.GetInt(1))
            ' A surcharge whose elevation is at or below yt adds nothing.
            If y0 <= yt Then
                Exit Sub
            Else
                ' y1 is the left ground surface; y0 is later lowered to it when the surcharge sits
                ' higher, so the triangle never starts above that surface.
                y1 = i.GetSurfaceELleft
            End If
        Else
            x0 = a.GetX(BinaryResources.GetInt(0))
            a.GetX(BinaryResources.GetInt(1))
            t = Math.Tan(s)
            y0 = a.GetZ(BinaryResources.GetInt(0), j)
            If y0 <= yt Then
                Exit Sub
            End If
            ' Scans from the last segment downward and takes the first one that has an IsAtBot
            ' array whose flag at the resource index is False. Its last point supplies tL and yt,
            ' and its index is kept in Region. If none qualifies, tL and yt keep their zero
            ' defaults and Region stays -1.
            For k As Integer = w.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(0) Step -1
                If w.LineSegments(k).IsAtBot Is Nothing = False Then
                    If Not w.LineSegments(k).IsAtBot(BinaryResources.GetInt(1)) Then
                        Dim tmp As Integer = w.LineSegments(k).xp.GetUpperBound(BinaryResources.GetInt(1))
                        tL = w.LineSegments(k).xp(tmp)
                        yt = w.LineSegments(k).yp(tmp)
                        Region = k
                        Exit For
                    End If
                End If
            Next
            ' Right ground surface, used the way y1 is used on the left.
            y1 = i.GetSurfaceELright
        End If
        ' Elevation of the slope line at x = tL. Example: y0 = 10, x0 = 5, tL = 2 and t = -0.5
        ' give yy = 10 + (2 - 5)(-0.5) = 11.5.
        Dim yy As Double = y0 + (tL - x0) * t
        ' bb records which segment the slope line hit; it stays -1 when the search finds none, and
        ' that ends the sub below.
        Dim bb As Integer = -1
        ' If the line is still above yt at tL, the triangle's lower end is found by intersecting a
        ' ray from (tL, y0) with the wall segments; otherwise yy is used as it is.
        If yy > yt Then
            Dim p As New NodeTools.Node(BinaryResources.GetInt(1) <> 0) With {.X = tL, .Y = y0}
            Dim slope As Double
            If loadcom <= BinaryResources.GetInt(1) Then
                ' Ray direction on the left is a resource angle minus s; the right side uses
                ' another resource angle plus s.
                slope = BinaryResources.GetDouble(397) - s

                ' Searches segments in index order from the resource start, and the first hit
                ' wins. A segment whose first point lies at the wall top, compared after rounding
                ' to a resource number of decimals, ends the sub with no load.
                For g As Integer = BinaryResources.GetInt(1) To w.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    If w.LineSegments(g).xp Is Nothing = False Then
                        If Math.Round(w.LineSegments(g).yp(BinaryResources.GetInt(1)), BinaryResources.GetInt(15)) = Math.Round(wall.Top, BinaryResources.GetInt(15)) Then
                            Exit Sub
                        End If
                        Dim va As Integer = w.LineSegments(g).xp.GetUpperBound(BinaryResources.GetInt(1))
                        Dim p1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0) With {.X = w.LineSegments(g).xp(BinaryResources.GetInt(1)), .Y = w.LineSegments(g).yp(BinaryResources.GetInt(1))}
                        Dim p2 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0) With {.X = w.LineSegments(g).xp(va), .Y = w.LineSegments(g).yp(va)}
                        Dim ip As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                        ' On a hit, ip receives the intersection; its Z value becomes the new yy
                        ' and g is kept in bb. The final argument is a flag built from comparing s
                        ' with a resource value.
                        Dim bd As Boolean = GeometryHelpers.VectorLineSegmentIntersect(p, slope, p1, p2, ip, If(s = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1))
                        If bd Then
                            bb = g
                            yy = ip.Z
                            Exit For
                        End If
                    End If
                Next
            Else
                slope = BinaryResources.GetDouble(10) + s
                ' Right side searches from Region downward, so only segments at or before the one
                ' chosen by the scan are tried; a segment whose last point equals both the wall
                ' top and wall X ends the sub.
                For g As Integer = Region To BinaryResources.GetInt(0) Step -1
                    If w.LineSegments(g).xp Is Nothing = False Then
                        Dim va As Integer = w.LineSegments(g).xp.GetUpperBound(BinaryResources.GetInt(1))
                        If Math.Round(w.LineSegments(g).yp(va), BinaryResources.GetInt(15)) = Math.Round(wall.Top, BinaryResources.GetInt(15)) And Math.Round(w.LineSegments(g).xp(va), BinaryResources.GetInt(15)) = Math.Round(wall.X, BinaryResources.GetInt(15)) Then
                            Exit Sub
                        End If

                        Dim p1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0) With {.X = w.LineSegments(g).xp(BinaryResources.GetInt(1)), .Y = w.LineSegments(g).yp(BinaryResources.GetInt(1))}

                        Dim p2 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0) With {.X = w.LineSegments(g).xp(va), .Y = w.LineSegments(g).yp(va)}
                        Dim ip As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                        Dim bd As Boolean = GeometryHelpers.VectorLineSegmentIntersect(p, slope, p1, p2, ip, If(s = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1))
                        If bd Then
                            bb = g
                            yy = ip.Z
                            Exit For
                        End If
                    End If
                Next
            End If
        Else
            ' No search is needed here: bb gets the very value the next check uses as its lower
            ' bound, so the check passes and yy keeps the plain line value.
            bb = BinaryResources.GetInt(1)
        End If
        ' No intersected segment means no load.
        If bb < BinaryResources.GetInt(1) Then
            Exit Sub
        End If
        ' Top of the triangle is the lower of the surcharge elevation and the ground surface on
        ' that side.
        y0 = Math.Min(y1, y0)
        ' A lower end at or above yt leaves no height to load.
        If yy >= yt Then
            Exit Sub
        End If
        ' Peak intensity at y0: a resource factor times the sum of the surcharge's two stage-j
        ' values times its plan width, spread over the height y0 - yy. Example with factor F:
        ' values 10 and 20, width 4 and height 6 give kj = F × 30 × 4 / 6 = 20F. A triangle rising
        ' from 0 to 20F over a height of 6 carries 60F in total.
        Dim kj As Double = BinaryResources.GetDouble(9) * (a.GetStageX(BinaryResources.GetInt(1), j) + a.GetStageX(BinaryResources.GetInt(0), j)) * Math.Abs(a.GetX(BinaryResources.GetInt(1)) - a.GetX(BinaryResources.GetInt(0))) / (y0 - yy)
        Dim RangeHeight = y0 - yy
        If loadcom <= BinaryResources.GetInt(1) Then
            ' Left side walks segments in index order; reaching one that starts at the wall top
            ' ends the sub, so that segment and those after it get nothing.
            For y As Integer = BinaryResources.GetInt(1) To w.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If w.LineSegments(y).xp Is Nothing = False Then
                    If Math.Round(w.LineSegments(y).yp(BinaryResources.GetInt(1)), BinaryResources.GetInt(15)) = Math.Round(wall.Top, BinaryResources.GetInt(15)) Then
                        Exit Sub
                    End If
                    Dim tmp As Integer = w.LineSegments(y).np
                    ' Skips segments whose first and np-th points share one elevation, and
                    ' segments whose first yDir value is above a resource threshold; np serves as
                    ' the last point index of each segment.
                    If w.LineSegments(y).yp(BinaryResources.GetInt(1)) = w.LineSegments(y).yp(tmp) OrElse w.LineSegments(y).yDir(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                        Continue For
                    End If
                    ' Points are loaded in order; the first point at or above y0 ends the sub, so
                    ' it and all later points and segments get nothing.
                    For z As Integer = BinaryResources.GetInt(1) To tmp Step BinaryResources.GetInt(0)
                        If w.LineSegments(y).yp(z) >= y0 Then
                            Exit Sub
                        End If
                        ' Linear from zero at yy to kj at y0. Example: yy = 2, y0 = 10, kj = 5 and
                        ' a point at 6 give ru = 5 × 4 / 8 = 2.5.
                        Dim ru = kj * (w.LineSegments(y).yp(z) - yy) / RangeHeight
                        ' Adds to the stage-j qx already at the point, so loads from several
                        ' surcharges accumulate.
                        w.LineSegments(y).qx(z, j) += ru
                    Next
                End If
            Next
        Else
            ' Right side walks from Region down toward the resource bound. A segment whose np-th
            ' point is at the wall top stops only this loop, not the sub. Its filter and point
            ' loop mirror the left side.
            For y As Integer = Region To BinaryResources.GetInt(1) Step -1
                If Not w.LineSegments(y).xp Is Nothing Then
                    Dim tmp As Integer = w.LineSegments(y).np
                    If Math.Round(w.LineSegments(y).yp(tmp), BinaryResources.GetInt(15)) = Math.Round(wall.Top, BinaryResources.GetInt(15)) Then
                        Exit For
                    End If
                    If w.LineSegments(y).yp(BinaryResources.GetInt(1)) <> w.LineSegments(y).yp(tmp) AndAlso w.LineSegments(y).yDir(BinaryResources.GetInt(1)) <= BinaryResources.GetInt(1) Then
                        For z As Integer = BinaryResources.GetInt(1) To tmp Step BinaryResources.GetInt(0)
                            If w.LineSegments(y).yp(z) >= y0 Then
                                Exit Sub
                            End If
                            Dim ru = kj * (w.LineSegments(y).yp(z) - yy) / RangeHeight
                            w.LineSegments(y).qx(z, j) += ru
                        Next
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Places the same triangular surcharge as
    ''' RT_Wall_PlaceHorizontalTractionSurchargeTriangleApproach, but on a plain wall solved by def.
    ''' The slope line is evaluated at wall.X, yt is the stage's WallBottomActive, and no segment
    ''' intersection is searched. The load goes to the solver's SurchargeK and SurchargeL at its
    ''' nodes. Left-side loads are added where active springs A or B are active at stage j.
    ''' Right-side loads are subtracted where passive springs are active.
    ''' </summary>
    Public Sub RT_Wall_PlaceHorizontalTractionSurchargeTriangleApproachOnRegularWall(ByRef j As Integer, ByRef i As StageListHelpers.StageSettings, ByRef aj As SurchargeCalculations.Surcharge, ByRef loadcom As Integer, ByRef s As Double, ByRef wall As WallAnalysis.RetainingWall, ByRef def As WallAnalysis.WallSolver)
        Dim x0, y0, y1 As Double
        Dim tL, yt As Double
        Dim t As Double
        If loadcom <= BinaryResources.GetInt(1) Then
            t = -Math.Tan(s)
            x0 = aj.GetX(BinaryResources.GetInt(1))
            tL = wall.X
            aj.GetX(BinaryResources.GetInt(0))
            y0 = aj.GetZ(BinaryResources.GetInt(1), j)
            ' yt is the stage's active wall bottom; no load is placed unless the surcharge lies
            ' above it.
            yt = i.WallBottomActive
            If y0 <= yt Then
                Exit Sub
            Else
                y1 = i.GetSurfaceELleft
            End If
        Else
            x0 = aj.GetX(BinaryResources.GetInt(0))
            aj.GetX(BinaryResources.GetInt(1))
            t = Math.Tan(s)
            y0 = aj.GetZ(BinaryResources.GetInt(0), j)
            If y0 <= yt Then
                Exit Sub
            End If
            ' On the right side, y0 is tested against the stage's active wall bottom here, and y1
            ' then takes the right surface elevation.
            yt = i.WallBottomActive
            If y0 <= yt Then
                Exit Sub
            Else
                y1 = i.GetSurfaceELright
            End If
        End If
        Dim yy As Double = y0 + (tL - x0) * t
        ' Here y0 is capped before the yy test, and load is placed only when the slope line at
        ' wall.X lies below the active wall bottom.
        y0 = Math.Min(y1, y0)
        If yy >= yt Then
            Exit Sub
        End If
        ' Same peak intensity as in the segment version: resource factor × sum of the stage-j
        ' values × plan width / (y0 - yy).
        Dim kj As Double = BinaryResources.GetDouble(9) * (aj.GetStageX(BinaryResources.GetInt(1), j) + aj.GetStageX(BinaryResources.GetInt(0), j)) * Math.Abs(aj.GetX(BinaryResources.GetInt(1)) - aj.GetX(BinaryResources.GetInt(0))) / (y0 - yy)
        Dim RangeHeight = y0 - yy
        If loadcom <= BinaryResources.GetInt(1) Then
            ' Every solver node at or below y0 gets kj × (EL - yy) / RangeHeight; nodes above y0
            ' are left alone.
            For z As Integer = BinaryResources.GetInt(1) To def.GetNd() Step BinaryResources.GetInt(0)
                If def.RES.EL(z) <= y0 Then
                    Dim ru = kj * (def.RES.EL(z) - yy) / RangeHeight
                    ' A node takes load in both SurchargeK and SurchargeL when both its A and B
                    ' active springs are active at stage j.
                    If def.ActiveSpringsA(z).IsActive(j) Then
                        def.SurchargeK(z, j) += ru
                    End If
                    If def.ActiveSpringsB(z).IsActive(j) Then
                        def.SurchargeL(z, j) += ru
                    End If
                End If
            Next
        Else
            For z As Integer = BinaryResources.GetInt(1) To def.GetNd() Step BinaryResources.GetInt(0)
                If def.RES.EL(z) <= y0 Then
                    Dim ru = kj * (def.RES.EL(z) - yy) / RangeHeight
                    If def.PassiveSpringsA(z).IsActive(j) Then
                        ' Right-side load enters with the opposite sign, on nodes whose passive
                        ' springs are active.
                        def.SurchargeK(z, j) += -ru
                    End If
                    If def.PassiveSpringsB(z).IsActive(j) Then
                        def.SurchargeL(z, j) += -ru
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills CapacityNegative and CapacityPositive at stage i for every element of csect. When the
    ''' user flag is set, both take one resource value. Otherwise each element gets a unit strip
    ''' section cut from the wall outline at its ElementLengths elevation. Its capacities come from
    ''' Mn_Conc_Rect when the stage ignores wall axial force, or from Mu_RectConc with the element's
    ''' axial force sawtc(j) when it uses it.
    ''' </summary>
    Public Sub Mcapacity_RetainingWall(ByRef csect As WallAnalysis3.WallSection, ByRef sawtc() As Double, ByVal i As Integer, ByRef aaba As Integer, ByRef p As SummaryTableBuilder.DesignSection, ByRef asa As WallData, ByRef wall As WallDesign.Wall)
        Dim slab As SectionModule.ConcreteSection
        Dim j As Integer
        ' Shrinkage minimum steel is worked out only at stage 0. Any exception is swallowed, so
        ' asa's shrinkage fields stay as they were and the capacities are still computed.
        If i = 0 Then
            Try
                ShrinkageAsMin_RT_Wal(asa, wall.Fc, wall.FyRebar, aaba, p.ConcCodeIndex, p.ProjectInfo)
            Catch ex As Exception
            End Try
        End If
        ' One section object serves every element; RT_Wall_GetSlabAtZ overwrites its
        ' reinforcement, size and materials on each call.
        slab = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
        SlabReportHelpers.SlabResetReinforcementLayers(slab, BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        If asa.useUserPTS = True Then

            ' With the user flag set, no section is built and both capacities take the same
            ' resource value for every element.
            For j = BinaryResources.GetInt(1) To csect.GetElementUpperBound() Step BinaryResources.GetInt(0)
                csect.CapacityNegative(j, i) = BinaryResources.GetDouble(8)
                csect.CapacityPositive(j, i) = BinaryResources.GetDouble(8)
            Next
        Else
            For j = BinaryResources.GetInt(1) To csect.GetElementUpperBound() Step BinaryResources.GetInt(0)
                ' ElementLengths(j) is used as the elevation at which the wall outline is cut for
                ' element j.
                RT_Wall_GetSlabAtZ(asa, csect.ElementLengths(j), slab, p.ProjectInfo.UnitSystem, wall.Fc, wall.FyRebar, wall.Econc, wall.Esteel, p.ProjectInfo)
                If p.Walls(BinaryResources.GetInt(1)).Stages(i).UseWallAxial = False Then
                    ' Each pair of calls differs only in the Boolean face flag: the first pair
                    ' fills the negative capacity and the second pair the positive one.
                    csect.CapacityNegative(j, i) = SlabDesign.Mn_Conc_Rect(slab, BinaryResources.GetInt(1) <> 0, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending, aaba)
                    csect.CapacityNegative(j, i) = SlabDesign.Mn_Conc_Rect(slab, BinaryResources.GetInt(1) <> 0, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending, aaba)
                    csect.CapacityPositive(j, i) = SlabDesign.Mn_Conc_Rect(slab, BinaryResources.GetInt(0) <> 0, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending, aaba)
                    csect.CapacityPositive(j, i) = SlabDesign.Mn_Conc_Rect(slab, BinaryResources.GetInt(0) <> 0, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending, aaba)
                End If
                If p.Walls(BinaryResources.GetInt(1)).Stages(i).UseWallAxial = True Then
                    ' sawtc(j) is the element's axial force, so sawtc needs an entry for every
                    ' element index of csect.
                    csect.CapacityNegative(j, i) = SlabDesign.Mu_RectConc(slab, sawtc(j), BinaryResources.GetInt(0) <> 0, aaba, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending)
                    csect.CapacityPositive(j, i) = SlabDesign.Mu_RectConc(slab, sawtc(j), BinaryResources.GetInt(1) <> 0, aaba, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending)
                End If
            Next
            ' This pass runs over the same elements, and its results are the ones left in csect.
            ' With axial force on, it rewrites the capacities only when the first diaphragm's Type
            ' is ElasticFrameMesh; otherwise the values from the pass above remain.
            For j = BinaryResources.GetInt(1) To csect.GetElementUpperBound() Step BinaryResources.GetInt(0)
                RT_Wall_GetSlabAtZ(asa, csect.ElementLengths(j), slab, p.ProjectInfo.UnitSystem, wall.Fc, wall.FyRebar, wall.Econc, wall.Esteel, p.ProjectInfo)
                If p.Walls(BinaryResources.GetInt(1)).Stages(i).UseWallAxial = False Then
                    csect.CapacityNegative(j, i) = SlabDesign.Mn_Conc_Rect(slab, BinaryResources.GetInt(1) <> 0, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending, aaba)
                    csect.CapacityNegative(j, i) = SlabDesign.Mn_Conc_Rect(slab, BinaryResources.GetInt(1) <> 0, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending, aaba)
                    csect.CapacityPositive(j, i) = SlabDesign.Mn_Conc_Rect(slab, BinaryResources.GetInt(0) <> 0, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending, aaba)
                    csect.CapacityPositive(j, i) = SlabDesign.Mn_Conc_Rect(slab, BinaryResources.GetInt(0) <> 0, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending, aaba)
                End If
                If p.Walls(BinaryResources.GetInt(1)).Stages(i).UseWallAxial = True Then
                    If wall.Diaphragm(BinaryResources.GetInt(1)).Type = Diaphragm.TypeOfDiaphragm.ElasticFrameMesh Then
                        csect.CapacityNegative(j, i) = SlabDesign.Mu_RectConc(slab, sawtc(j), BinaryResources.GetInt(0) <> 0, aaba, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending)
                    End If
                    If wall.Diaphragm(BinaryResources.GetInt(1)).Type = Diaphragm.TypeOfDiaphragm.ElasticFrameMesh Then
                        csect.CapacityPositive(j, i) = SlabDesign.Mu_RectConc(slab, sawtc(j), BinaryResources.GetInt(1) <> 0, aaba, SlabDesign.MaterialCodes(p.ConcCodeIndex).AllowBending)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Cuts the wall outline in asa at elevation z and loads slab with a rectangular unit-strip
    ''' section. Its depth is the outline's width at that elevation. Its faces take the
    ''' reinforcement of the outline edges that cross the cut nearest the left and right x-limits.
    ''' The edge near the left limit feeds RStop and _val, and the edge near the right limit feeds
    ''' RSbot and _ival. Callers read _val and _ival to learn which reinforcement index each face
    ''' came from.
    ''' </summary>
    Public Sub RT_Wall_GetSlabAtZ(ByRef asa As WallData, ByRef z As Double, ByRef slab As SectionModule.ConcreteSection, ByRef UnitSystem As Integer, ByRef Fc As Double, ByRef Fy As Double, ByRef Ec As Double, ByRef Es As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, Optional ByRef _val As Integer = -1, Optional ByRef _ival As Integer = -1)
        Dim htmax, htmin, zz As Double
        zz = z
        Dim y As Integer
        ' prec scales lengths: it is a resource default, replaced by the project's Scale when
        ' UnitSystem is at or above the resource threshold. It multiplies the thickness and sets
        ' the strip width ay.
        Dim prec As Double = BinaryResources.GetDouble(95)
        If UnitSystem >= BinaryResources.GetInt(3) Then
            prec = GeneralInfo.Scale
        End If
        y = asa.NodeX.GetUpperBound(BinaryResources.GetInt(1))
        ' htmax ends as the highest node elevation of the outline; both extremes are seeded from
        ' the same node before the scan.
        htmax = asa.NodeY(BinaryResources.GetInt(1))
        htmin = asa.NodeY(BinaryResources.GetInt(1))
        For g As Integer = BinaryResources.GetInt(1) To y Step BinaryResources.GetInt(0)
            htmax = Math.Max(htmax, asa.NodeY(g))
            htmin = Math.Min(htmin, asa.NodeY(g))
        Next
        ' eltop is the first node's elevation plus the larger of Th and Tt.
        Dim eltop As Double = Math.Max(asa.NodeY(BinaryResources.GetInt(1)) + asa.Th, asa.NodeY(BinaryResources.GetInt(1)) + asa.Tt)
        ' Clamps the cut to at least a resource offset above eltop and at most the same offset
        ' below htmax. Example with offset d, eltop = 1 and htmax = 5: z = 0.2 becomes 1 + d and z
        ' = 7 becomes 5 - d. If the two bounds cross, the upper one wins because it is applied
        ' last.
        zz = Math.Max(zz, eltop + BinaryResources.GetDouble(795))
        zz = Math.Min(zz, htmax - BinaryResources.GetDouble(795))
        Dim rrr_R As Double = BinaryResources.GetDouble(8)
        Dim rrr_L As Double = BinaryResources.GetDouble(8)
        Dim ht, hb As Integer
        Dim tt, b_R, tb, b_L As Double
        ' b_L and b_R receive the outline's smallest and largest x at zz.
        Find_RT_Xlimits_AtEL(asa, zz, b_L, b_R)

        Dim ay As Double = BinaryResources.GetDouble(9)
        Dim ax As Double = BinaryResources.GetDouble(8)
        Dim bx As Double = BinaryResources.GetDouble(16)
        ' Section depth is the wall width at zz scaled by prec, and the strip width ay is prec
        ' itself.
        tt = (b_R - b_L) * prec
        ay = prec
        ' Each index g stands for a reinforcement and also for the outline edge from node g to the
        ' partner node reached by adding the loop step; horizontal edges are passed over.
        For g As Integer = BinaryResources.GetInt(1) To asa.Reinforcements.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            If asa.NodeY(g) <> asa.NodeY(g + BinaryResources.GetInt(0)) Then
                ' The y-range test of zz against the edge is written as two flags, each turned
                ' into 0 or 1 and compared with a resource integer; only edges that pass are
                ' located.
                If If(Not (zz <= Math.Max(asa.NodeY(g), asa.NodeY(g + BinaryResources.GetInt(0)))), 1, 0) = BinaryResources.GetInt(1) And If(Not (zz >= Math.Min(asa.NodeY(g), asa.NodeY(g + BinaryResources.GetInt(0)))), 1, 0) = BinaryResources.GetInt(1) Then
                    ' Finds where the edge crosses zz: at its own x for a vertical edge, otherwise
                    ' by inverting the slope. Example: nodes (0, 0) and (2, 4) give ax = 2, and zz
                    ' = 3 gives tb = 0 + 3 / 2 = 1.5.
                    If asa.NodeX(g) = asa.NodeX(g + BinaryResources.GetInt(0)) Then
                        tb = asa.NodeX(g)
                    Else
                        ax = (asa.NodeY(g + BinaryResources.GetInt(0)) - asa.NodeY(g)) / (asa.NodeX(g + BinaryResources.GetInt(0)) - asa.NodeX(g))
                        tb = asa.NodeX(g) + (zz - asa.NodeY(g)) / ax
                    End If
                    ' The crossing goes to the left face if it lies within bx of b_L, otherwise to
                    ' the right face if it lies within bx of b_R, using the same flag form. A
                    ' crossing near neither limit is ignored. When several edges match one face,
                    ' the last in index order is kept.
                    If If(Not (tb <= b_L + bx), 1, 0) = BinaryResources.GetInt(1) And If(Not (tb >= b_L - bx), 1, 0) = BinaryResources.GetInt(1) Then
                        asa.GetReinforcementCover(g)
                        ht = g
                        ' The first an value of segment g, taken as an absolute angle, later
                        ' scales the bar area by its sine.
                        rrr_R = Math.Abs(asa.LineSegments(g).an(BinaryResources.GetInt(1)))
                        If asa.NodeY(g) = asa.NodeY(g + BinaryResources.GetInt(0)) Then
                            rrr_R = BinaryResources.GetDouble(8)
                        End If
                    ElseIf If(Not (tb <= b_R + bx), 1, 0) = BinaryResources.GetInt(1) And If(Not (tb >= b_R - bx), 1, 0) = BinaryResources.GetInt(1) Then
                        asa.GetReinforcementCover(g)
                        hb = g
                        rrr_L = Math.Abs(asa.LineSegments(g).an(BinaryResources.GetInt(1)))
                        If asa.NodeY(g) = asa.NodeY(g + BinaryResources.GetInt(0)) Then
                            rrr_L = BinaryResources.GetDouble(8)
                        End If
                    End If
                End If
            End If
        Next
        ' If no edge matched the left face, ht keeps its default 0 and reinforcement 0 is tested.
        ' Position2 is the number of bars in the strip, ay over the spacing, and SteelArea is bar
        ' area × that count × |sin angle|. Example: ay = 1000 and spacing 200 give 5 bars; bar
        ' area 100 at angle π/2 then gives 500.
        If asa.REB_Use(ht) = True Then
            _val = ht
            slab.RStop(BinaryResources.GetInt(1)).Position2 = ay / asa.GetReinforcementSpacing(ht)
            slab.RStop(BinaryResources.GetInt(1)).SteelArea = asa.GetReinforcementArea(ht) * slab.RStop(BinaryResources.GetInt(1)).Position2 * Math.Abs(Math.Sin(rrr_R))
            slab.RStop(BinaryResources.GetInt(1)).Bar = asa.GetReinforcement(ht)
            slab.RStop(BinaryResources.GetInt(1)).CentreCoord = asa.GetReinforcementCover(ht)
        Else
            _val = -1
            slab.RStop(BinaryResources.GetInt(1)).SteelArea = BinaryResources.GetDouble(8)
        End If
        ' Right face mirrors the left: hb also defaults to 0. An unused reinforcement gives RSbot
        ' the resource area and sets _ival to a resource integer rather than -1.
        If asa.REB_Use(hb) = True Then
            _ival = hb
            slab.RSbot(BinaryResources.GetInt(1)).Position2 = ay / asa.GetReinforcementSpacing(hb)
            slab.RSbot(BinaryResources.GetInt(1)).SteelArea = asa.GetReinforcementArea(hb) * slab.RSbot(BinaryResources.GetInt(1)).Position2 * Math.Abs(Math.Sin(rrr_L))
            slab.RSbot(BinaryResources.GetInt(1)).Bar = asa.GetReinforcement(hb)
            slab.RSbot(BinaryResources.GetInt(1)).CentreCoord = asa.GetReinforcementCover(hb)
        Else
            slab.RSbot(BinaryResources.GetInt(1)).SteelArea = BinaryResources.GetDouble(8)
            _ival = BinaryResources.GetInt(1)
        End If
        ' Strip width ay and depth tt define a plain rectangle: Area is ay × tt, and the flange
        ' thickness equals the depth.
        slab.FlangeWidth = ay
        slab.WebThickness = ay
        slab.Height = tt
        slab.Type = BinaryResources.GetInt(1)
        slab.IsSpiral = BinaryResources.GetInt(1) <> 0
        slab.ElasticModulus = Ec
        slab.ConcreteStrength = Fc
        slab.SteelYieldStrength = Fy
        slab.Area = ay * tt
        slab.Name = ""
        slab.Weight = BinaryResources.GetDouble(8)
        slab.FlangeThickness = tt
        slab.WebThickness = tt
    End Sub
#Region "Shear"
    ''' <summary>
    ''' For stage i, writes one shear reserve ratio per element of csect into both
    ''' ReserveRatioPositive and ReserveRatioNegative. Each element's section is cut from asa at its
    ''' ElementLengths elevation, with concrete and rebar picked from SteelTable by asa's material
    ''' indices. When aaba reaches the resource threshold, the section is run through a unit
    ''' convertor and the moment, shear and pressure factors follow that convertor.
    ''' </summary>
    Public Sub Vcapacity_RetainingWall(ByRef csect As WallAnalysis3.WallSection, ByRef sawtc() As Double, ByVal i As Integer, ByRef aaba As Integer, ByRef p As SummaryTableBuilder.DesignSection, ByRef asa As WallData, ByRef Concrete As ConcreteCodeDefaults.ConcreteCode, ByRef SteelTable As CountryLookup.ProjectModel)
        Dim j As Integer
        Dim slab As SectionModule.ConcreteSection = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
        Dim ur, n, simgaa As Double
        Dim t As UnitConversions.UnitConversion
        Dim y As Double
        Dim Bfc As Double = BinaryResources.GetDouble(9)
        Dim Bm As Double = BinaryResources.GetDouble(9)
        Dim Bte As Double = BinaryResources.GetDouble(9)
        y = Concrete.AllowShear
        ' t is created only under this condition and is used only under the same condition inside
        ' the loop.
        If aaba >= BinaryResources.GetInt(3) Then
            t = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(aaba - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
        End If
        For j = BinaryResources.GetInt(1) To csect.GetElementUpperBound() Step BinaryResources.GetInt(0)
            RT_Wall_GetSlabAtZ(asa, csect.ElementLengths(j), slab, p.ProjectInfo.UnitSystem, SteelTable.Concrete(asa.ConcMatIndex).Fc, SteelTable.RebarSteel(asa.ConcSteelIndex).Fb, SteelTable.Concrete(asa.ConcMatIndex).E, SteelTable.RebarSteel(asa.ConcSteelIndex).E, SteelTable.GeneralInfo)
            If aaba >= BinaryResources.GetInt(3) Then
                slab.ModifyUnits(t, BinaryResources.GetInt(1) <> 0)
                ' Bfc is a resource value divided by the convertor's PoissonRatio field, and Bte
                ' is that field itself; without conversion, all three factors keep their resource
                ' value.
                Bfc = BinaryResources.GetDouble(9) / t.PoissonRatio
                Bte = t.PoissonRatio
                Bm = t.Moment
            End If
            ur = Math.Max(Math.Abs(csect.ShearI(j, i)), Math.Abs((csect.ShearJ(j, i))))
            If ur > BinaryResources.GetDouble(8) Then
                Dim ratioI = Math.Abs(csect.ShearI(j, i)) / ur
                If ratioI = BinaryResources.GetDouble(9) Then
                    n = csect.ShearI(j, i)
                Else
                    n = csect.ShearJ(j, i)
                End If
            Else
                n = BinaryResources.GetDouble(8)
            End If
            Dim v2 = Bfc * y
            Dim V3 = BinaryResources.GetDouble(8)
            Dim vp = BinaryResources.GetDouble(8)
            Dim Mcd = Bm * csect.Moment(j, i)
            Dim P33 = Bte * n
            Dim p3 = Bte * csect.Pressure(j, i)
            ' Vconc_Cap_Rect receives the scaled moment, shear and pressure and the stage's
            ' UseWallAxial flag. Its result times AllowShear and Bfc is stored as one ratio for
            ' both signs.
            simgaa = v2 * SlabDesign.Vconc_Cap_Rect(slab, V3, vp, Mcd, P33, p3, p.Walls(BinaryResources.GetInt(1)).Stages(i).UseWallAxial, BinaryResources.GetInt(1) <> 0)
            csect.ReserveRatioPositive(j, i) = simgaa
            csect.ReserveRatioNegative(j, i) = simgaa
        Next
    End Sub
    ''' <summary>
    ''' Works out the wall's minimum shrinkage steel from its outline, as the larger of a
    ''' ratio-based area and a bar count along the reinforced perimeter, and stores it in Depth2.
    ''' REB_ShrinkAS and ProfileCount then get the shrink bar area times the point count of all used
    ''' reinforcements, and that count. When j is at or above the resource threshold, lengths are
    ''' scaled by the project Scale.
    ''' </summary>
    Public Sub ShrinkageAsMin_RT_Wal(ByRef a As WallData, ByRef Concrete_C As Double, ByRef FyRebar As Double, ByRef j As Integer, ByRef ConcreteIndex As Integer, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2)
        Dim puc As Double
        Dim sf As Integer
        Dim bf As Double
        Dim jl As Double = BinaryResources.GetDouble(95)
        If j >= BinaryResources.GetInt(3) Then
            jl = GeneralInfo.Scale
        End If
        Dim qzc As Double
        ' Outline area, scaled by jl raised to a resource power.
        qzc = GeometryHelpers.Region_Area(a.NodeX, a.NodeY, BinaryResources.GetInt(0) <> 0) * jl ^ BinaryResources.GetDouble(11)
        Dim Asd As Double
        ' puc is the shrinkage steel ratio for the concrete code, steel, concrete strength and
        ' GFRP choice; Asd is handed to the routine and then divides the perimeter as the bar
        ' spacing.
        puc = SlabDesign.ShrinkageReinforcementRatio(ConcreteIndex, FyRebar, Concrete_C, j, Asd, a.UseGFRP, CountryLookup.Project3D.GFRP_Materials(a.GFRPmatIndex), a.REB_Shrink, GeneralInfo)
        Dim GH As Double = qzc * puc
        ' Bar count along the perimeter of the used reinforcement edges. Example: a scaled
        ' perimeter of 10 and Asd of 0.3 give 33.33, which CInt rounds to 33; CInt rounds halves
        ' to even.
        Dim mf As Integer = CInt(GeometryHelpers.Region_Perimeter(a.NodeX, a.NodeY, BinaryResources.GetInt(0) <> 0, a.REB_Use()) * jl / Asd)
        ' Example: shrink bar area 0.5 × 33 bars gives 16.5, against a ratio area of 20, so 20 is
        ' kept.
        bf = Math.Max(a.REB_Shrink.SteelArea * mf, GH)
        a.Depth2 = bf
        Dim n As Integer
        Dim i As Integer
        ' For each used reinforcement, sf is the upper bound of its PileResults XValues plus a
        ' resource integer; n starts at zero and sums these values.
        For i = BinaryResources.GetInt(1) To a.Reinforcements.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            If a.REB_Use(i) Then
                sf = a.PileResults(i).XValues.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)
                n += sf
            End If
        Next
        a.REB_ShrinkAS = a.REB_Shrink.SteelArea * n
        a.ProfileCount = n
    End Sub
#End Region
End Module
