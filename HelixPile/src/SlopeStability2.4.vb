' Builds trial slip surfaces for a slope stability search on a circle with centre (Cx, Cy) and a
' given radius. SurfaceCircleInterNew walks a ground polyline from one end and collects the points
' where the circle crosses it. When the circle reaches past the polyline's ends, it also tests
' horizontal extensions of those ends. GenerateWedgeCircleSlip finds the two ends of a slip
' surface on the circle and can replace either end with a straight wedge line running to a stage
' boundary. It then samples the whole path into point arrays FiX/FiY plus a per-segment horizontal
' offset FiA. Results come back through ByRef arrays that are resized inside, and through a
' Boolean that is False when an end could not be found.
Partial Module SlopeStability2
#Region "Surface Functions"
#Region "Create Surface Functions"
    'this function calculates the intersection of a circle with the modified surface to be used for curved failure surface searching
    Public Function SurfaceCircleInterNew(ByRef OnS As Boolean, ByRef Cx As Double, ByRef Cy As Double, ByVal Cr As Double, ByRef NewSurX() As Double, ByRef NewSurY() As Double, ByRef NewSurI() As Double, ByRef x() As Double, ByRef y() As Double) As Boolean
        Dim InterX(), InterY(), InterI() As Double 'X and Y coordinates of Intersection Points
        Dim pntx, pnty, inter As Double
        Dim Point1, Point2, Direction As Integer 'Probables
        Dim LinesCount As Integer 'Number of Lines
        Dim InterIndex As Integer, LineIndex As Integer 'Indeces
        Dim L1 As Integer, L2 As Integer ' intersection sections indeces
        Dim SurX1 As Double, SurX2 As Double 'Section Coordinates
        Dim SurY1 As Double, SurY2 As Double 'Section Coordinates
        Dim cond As Boolean = 0
        ' LinesCount is the upper bound of x, so segments run from point i to i+1 for i = 0 ..
        ' LinesCount-1; y must be at least as long as x.
        LinesCount = x.GetUpperBound(0)
        Point1 = 0
        Point2 = LinesCount - 1
        Direction = 1
        InterIndex = -1
        LineIndex = -1
        ' With OnS False the segments are scanned from the right end back to the left, so the
        ' first crossings stored are those nearest the right end.
        If OnS = False Then
            Point1 = LinesCount - 1
            Point2 = 0
            Direction = -1
        End If
        L1 = Point1
        L2 = Point2
        For i = L1 To L2 Step Direction
            SurX1 = x(i)
            SurY1 = y(i)
            SurX2 = x(i + 1)
            SurY2 = y(i + 1)
            ' Circle_InterLine fills InterX/InterY/InterI with this segment's crossings;
            ' InterIndex marks the last filled slot of the NewSur arrays and starts at -1, so the
            ' first copy lands at index 0.
            If GeometryHelpers.Circle_InterLine(SurX1, SurY1, SurX2, SurY2, Cx, Cy, Cr, InterX, InterY, InterI, False) = True Then
                ' Crossings whose last point lies no higher than Cy + 1.333 are kept as found.
                ' Otherwise each crossing is moved to the circle's side point at centre height, on
                ' the left (Cx - Cr) or the right (Cx + Cr) depending on which side of Cx it fell.
                ' Example: with Cx 10 and Cr 5, a high crossing at x 12 becomes (15, Cy).
                If InterY(InterY.GetUpperBound(0)) <= Cy + 1.333 Then
                    LineIndex = InterIndex + 1
                    InterIndex = InterIndex + 1 + InterX.GetUpperBound(0)
                    ' ReDim Preserve sizes the caller's arrays to exactly InterIndex + 1 points
                    ' and keeps earlier entries, so arrays passed in longer are cut to this size.
                    ReDim Preserve NewSurX(InterIndex)
                    ReDim Preserve NewSurY(InterIndex)
                    ReDim Preserve NewSurI(InterIndex)
                    For k = LineIndex To InterIndex
                        cond = 1
                        NewSurX(k) = InterX(k - LineIndex)
                        NewSurY(k) = InterY(k - LineIndex)
                        NewSurI(k) = InterI(k - LineIndex)
                    Next
                Else
                    LineIndex = InterIndex + 1
                    InterIndex = InterIndex + 1 + InterX.GetUpperBound(0)
                    ReDim Preserve NewSurX(InterIndex)
                    ReDim Preserve NewSurY(InterIndex)
                    ReDim Preserve NewSurI(InterIndex)
                    For k = LineIndex To InterIndex
                        cond = 1
                        If InterX(k - LineIndex) < Cx Then
                            NewSurX(k) = (Cx - Cr)
                        Else
                            NewSurX(k) = (Cx + Cr)
                        End If
                        NewSurY(k) = Cy
                        NewSurI(k) = InterI(k - LineIndex)
                    Next
                End If
                ' Scanning stops as soon as two or more points are stored.
                If InterIndex >= 1 Then
                    GoTo exiting
                End If
            End If
        Next
        If (Cx - Cr) < x(0) Then
            SurX1 = x(0) - (15.0! * 4 * Cr)
            SurY1 = y(0)
            SurX2 = x(0)
            SurY2 = y(0)
            If GeometryHelpers.Circle_InterLine(SurX1, SurY1, SurX2, SurY2, Cx, Cy, Cr, pntx, pnty, inter) = True Then
                If pnty <= Cy + 1.333 Then
                    InterIndex = InterIndex + 1
                    ReDim Preserve NewSurX(InterIndex)
                    ReDim Preserve NewSurY(InterIndex)
                    ReDim Preserve NewSurI(InterIndex)
                    cond = 1
                    NewSurX(InterIndex) = pntx
                    NewSurY(InterIndex) = pnty
                    NewSurI(InterIndex) = inter
                    ' Only a second stored point ends the search here; with a single point, the
                    ' right-end extension is still tried.
                    If InterIndex = 1 Then
                        GoTo exiting
                    End If
                End If
            End If
        End If
        ' Same horizontal extension to the right of the last point; a hit here is always the final
        ' point stored.
        If (Cx + Cr) > x(LinesCount) Then
            SurX1 = x(LinesCount) + (15.0! * 4 * Cr)
            SurY1 = y(LinesCount)
            SurX2 = x(LinesCount)
            SurY2 = y(LinesCount)
            If GeometryHelpers.Circle_InterLine(SurX1, SurY1, SurX2, SurY2, Cx, Cy, Cr, pntx, pnty, inter) = True Then
                If pnty <= Cy + 1.333 Then
                    InterIndex = InterIndex + 1
                    ReDim Preserve NewSurX(InterIndex)
                    ReDim Preserve NewSurY(InterIndex)
                    ReDim Preserve NewSurI(InterIndex)
                    cond = 1
                    NewSurX(InterIndex) = pntx
                    NewSurY(InterIndex) = pnty
                    NewSurI(InterIndex) = inter
                    GoTo exiting
                End If
            End If
        End If
exiting:
        ' True once any point has been stored, even a single one, so callers needing a pair must
        ' check the array size.
        Return cond
    End Function
    Public Function GenerateWedgeCircleSlip(ByRef WedgeCount As Integer, ByRef FiX() As Double, ByRef FiY() As Double, ByRef FiA() As Double, ByRef InitialValues As SlopeSearchSettings, ByRef DefaultValues As StageListHelpers.StageSettings, ByVal Cx As Double, ByVal Cy As Double, ByVal CRad As Double, ByVal ResultsChanged As Integer, ByRef SlipSurface As WallAnalysis.RetainingWall, ByRef SectionsCollection As CountryLookup.ProjectModel) As Boolean
        Dim mpy, m1, m2 As Double
        Dim RadAct, RadPas As Double
        Dim SurRadAct, SurRadPas As Double
        Dim CondAct As Boolean = 0, CondPas As Boolean = 0, ConfL As Boolean = 0
        Dim ErrorL As String = vbNullString
        Dim CountBT As Integer, CountBT2 As Integer
        Dim PAx, PAy, PPx, PPy As Double
        Dim A_ActorPass, A_PassorAct As Double
        Dim StepAct, StepPas As Double
        Dim surX, cnX, cnY, surY As Double, surXi As Double, surYi As Double
        Dim cnXi, cnYi As Double
        Dim Ys, Yc As Double
        Dim cns1, cns2, PasIndex As Integer
        Dim acx As Double
        ' ResultsChanged -1 puts the A_act angle on the left end and PassiveArea on the right, and
        ' 1 swaps them. Angles are in degrees: pi + a gives a lower-left circle point and 2*pi - a
        ' a lower-right one. Example: a = 30 gives cos(210 deg) = -0.866, so PAx = Cx - 0.866*CRad
        ' and PAy = Cy - 0.5*CRad.
        If ResultsChanged = -1 Then
            If InitialValues.IncludeAct = True Then
                RadAct = Math.PI + InitialValues.A_act * Math.PI / 180
                PAx = Cx + CRad * Math.Cos(RadAct)
                PAy = Cy + CRad * Math.Sin(RadAct)
            End If
            If InitialValues.IncludePas = True Then
                RadPas = 2 * Math.PI - InitialValues.PassiveArea * Math.PI / 180
                PPx = Cx + CRad * Math.Cos(RadPas)
                PPy = Cy + CRad * Math.Sin(RadPas)
            End If
        End If
        If ResultsChanged = 1 Then
            If InitialValues.IncludePas = True Then
                RadAct = Math.PI + InitialValues.PassiveArea * Math.PI / 180
                PAx = Cx + CRad * Math.Cos(RadAct)
                PAy = Cy + CRad * Math.Sin(RadAct)
            End If
            If InitialValues.IncludeAct = True Then
                RadPas = 2 * Math.PI - InitialValues.A_act * Math.PI / 180
                PPx = Cx + CRad * Math.Cos(RadPas)
                PPy = Cy + CRad * Math.Sin(RadPas)
            End If
        End If
10:     If (ResultsChanged = -1 AndAlso InitialValues.IncludeAct = False) OrElse (ResultsChanged <> -1 AndAlso InitialValues.IncludePas = False) Then
            ' Without a wedge on the left, the end is the circle's crossing with the ground from
            ' SurfaceCircleInter, and CondAct stays False so no straight part is added.
            ConfL = SurfaceCircleInter(True, DefaultValues, Cx, Cy, CRad, surX, surY, SurRadAct)
            If ConfL = False Then
                ErrorL = ErrorL & "Cannot Find Active Section Intersect"
                GoTo endd
            End If
        Else
            ' Ys is the ground height at the wedge start point; the wedge is used only when that
            ' circle point is at or below ground, otherwise the end falls back to the plain
            ' circle-ground crossing.
            Ys = SurfaceCalculations.Y_Surface(WedgeCount, PAx, DefaultValues, SlipSurface, SectionsCollection, False)
            If PAy <= Ys Then
                SurRadAct = RadAct
                surX = PAx
                surY = PAy
                ConfL = True
                ' The wedge line leaves the circle at RadAct plus a stored offset angle; it is
                ' followed at slope mpy until it meets a stage boundary at (cnX, cnY).
                mpy = Math.Tan((RadAct) + BinaryResources.GetDouble(12))
                CondAct = StageArrayUtils.Find_Line_StageIntersection(True, surX, surY, mpy, DefaultValues, cnX, cnY)
                If CondAct = False Then
                    ErrorL = ErrorL & "Cannot Find Active Section Intersect"
                    GoTo endd
                End If
            Else
                ConfL = SurfaceCircleInter(True, DefaultValues, Cx, Cy, CRad, surX, surY, SurRadAct)
                If ConfL = False Then
                    ErrorL = ErrorL & "Cannot Find Active Section Intersect"
                    GoTo endd
                End If
            End If
        End If
20:
        If (ResultsChanged = -1 AndAlso InitialValues.IncludePas = False) OrElse (ResultsChanged <> -1 AndAlso InitialValues.IncludeAct = False) Then
            ' Mirror of the left side: False selects the right-hand crossing, and the stored
            ' offset is subtracted from RadPas.
            ConfL = SurfaceCircleInter(False, DefaultValues, Cx, Cy, CRad, surXi, surYi, SurRadPas)
            If ConfL = False Then
                ErrorL = ErrorL & "Cannot Find Passive Section Intersect"
                GoTo endd
            End If
        Else
            Yc = SurfaceCalculations.Y_Surface(WedgeCount, PPx, DefaultValues, SlipSurface, SectionsCollection, False)
            If PPy <= Yc Then
                SurRadPas = RadPas
                surXi = PPx
                surYi = PPy
                ConfL = True
                mpy = Math.Tan((RadPas) - BinaryResources.GetDouble(14))
                CondPas = StageArrayUtils.Find_Line_StageIntersection(False, surXi, surYi, mpy, DefaultValues, cnXi, cnYi)
                If CondPas = False Then
                    ErrorL = ErrorL & "Cannot Find Passive Section Intersect"
                    GoTo endd
                End If
            Else
                ConfL = SurfaceCircleInter(False, DefaultValues, Cx, Cy, CRad, surXi, surYi, SurRadPas)
                If ConfL = False Then
                    ErrorL = ErrorL & "Cannot Find Passive Section Intersect"
                    GoTo endd
                End If
            End If
        End If
30:
        ' cns1 and cns2 count the straight wedge slices and stay 0 when no wedge is used, so the
        ' arrays then start and end on the circle.
        cns1 = 0
        cns2 = 0
        If CondAct = True Then
            ' The wedge width divided by SliceWidth and rounded down, but never below a stored
            ' minimum; StepAct is then the equal x step per slice.
            cns1 = CInt(Math.Max(Int((surX - cnX) / InitialValues.SliceWidth), BinaryResources.GetDouble(15)))
            StepAct = (surX - cnX) / cns1
        End If
        If CondPas = True Then
            cns2 = CInt(Math.Max(Int((cnXi - surXi) / InitialValues.SliceWidth), BinaryResources.GetDouble(15)))
            StepPas = (cnXi - surXi) / cns2
        End If
        ' The arc is split into two runs, each with at least 60 slices: from the left end to the
        ' wall face at SlipSurface.X, and from the far face (X + WallWidth) to the right end.
        CountBT = CInt(Math.Max(Int((SlipSurface.X - surX) / InitialValues.SliceWidth), 60))
        CountBT2 = CInt(Math.Max(Int((surXi - (SlipSurface.X + SlipSurface.WallWidth())) / InitialValues.SliceWidth), 60))
        ' If the two runs total fewer than XSteps, CountBT becomes Int(XSteps / CountBT) and
        ' CountBT2 takes the rest so the sum equals XSteps. For example, XSteps 200 with 60 and 60
        ' gives 3 and 197.
        If CountBT + CountBT2 < InitialValues.XSteps Then
            CountBT = CInt(Int(InitialValues.XSteps / CountBT))
            CountBT2 = InitialValues.XSteps - CountBT
        End If
        A_ActorPass = (SlipSurface.X - surX) / CountBT
        A_PassorAct = (surXi - (SlipSurface.X + SlipSurface.WallWidth())) / CountBT2
        ' There is one point per slice boundary: cns1 wedge slices, CountBT arc slices, one jump
        ' across the wall, CountBT2 arc slices and cns2 wedge slices, giving cns1 + CountBT +
        ' CountBT2 + cns2 + 2 points.
        ReDim FiX(cns1 + CountBT + CountBT2 + cns2 + 1)
        ReDim FiY(cns1 + CountBT + CountBT2 + cns2 + 1)
        If CondAct = True Then
            FiX(0) = cnX
            FiY(0) = cnY
            mpy = Math.Tan((RadAct) + BinaryResources.GetDouble(12))
            ' Wedge points advance in equal x steps along the straight line from (cnX, cnY)
            ' towards the circle.
            For i = 1 To cns1
                FiX(i) = FiX(0) + i * StepAct
                FiY(i) = FiY(0) + (mpy) * (FiX(i) - FiX(0))
            Next
        End If
        ' Index cns1 is placed on the lower half of the circle, y = Cy - sqrt(CRad^2 - (x -
        ' Cx)^2), which joins the wedge to the arc.
        FiX(cns1) = surX
        FiY(cns1) = -Math.Sqrt((Math.Pow(CRad, 2)) - (Math.Pow(FiX(cns1) - Cx, 2))) + Cy
        For i = cns1 + 1 To cns1 + CountBT
            FiX(i) = FiX(i - 1) + (A_ActorPass)
            FiY(i) = -Math.Sqrt(Math.Pow(CRad, 2) - Math.Pow(FiX(i) - Cx, 2)) + Cy
        Next
        ' After CountBT steps the previous point sits at SlipSurface.X, so this single point spans
        ' the whole wall width.
        FiX(cns1 + CountBT + 1) = SlipSurface.X + SlipSurface.WallWidth()
        FiY(cns1 + CountBT + 1) = -Math.Sqrt(((Math.Pow(CRad, 2)) - (Math.Pow(FiX(cns1 + CountBT + 1) - Cx, 2)))) + Cy
        For i = cns1 + CountBT + 2 To cns1 + CountBT + CountBT2 + 1
            FiX(i) = FiX(i - 1) + (A_PassorAct)
            ' Abs keeps Sqrt from returning NaN when the repeated additions put x slightly outside
            ' the circle.
            FiY(i) = -Math.Sqrt(Math.Abs((Math.Pow(CRad, 2)) - (Math.Pow(FiX(i) - Cx, 2)))) + Cy
        Next
        If CondPas = True Then
            ' PasIndex is the last arc point, which the steps bring to surXi; it is set to the
            ' exact crossing before the right wedge is laid out from it.
            PasIndex = cns1 + CountBT + CountBT2 + 1
            FiX(PasIndex) = surXi
            FiY(PasIndex) = surYi
            mpy = Math.Tan((RadPas) - BinaryResources.GetDouble(14))
            For i = PasIndex + 1 To PasIndex + cns2
                FiX(i) = FiX(PasIndex) + (i - PasIndex) * StepPas
                FiY(i) = FiY(PasIndex) + (mpy) * (FiX(i) - FiX(PasIndex))
            Next
        End If
        ' FiA holds one entry per segment, one fewer than the number of points.
        ReDim FiA(cns1 + CountBT + CountBT2 + cns2)
        If CondAct = True Then
            For i = 0 To cns1 - 1
                ' For a wedge segment, the perpendicular bisector through the midpoint (m1, m2)
                ' with slope mpy is followed to the centre height Cy, and FiA is the horizontal
                ' distance from that crossing to Cx. A vertical segment gives mpy 0 and falls back
                ' to Cx - m1.
                mpy = -(FiX(i + 1) - FiX(i)) / (FiY(i + 1) - FiY(i))
                m1 = (FiX(i) + FiX(i + 1)) / 2
                m2 = (FiY(i) + FiY(i + 1)) / 2
                If mpy <> 0 Then
                    acx = (Cy - m2) / (mpy) + m1
                    FiA(i) = (Cx - acx)
                Else
                    FiA(i) = (Cx - m1)
                End If
            Next
        End If
        ' Arc segments are chords of the circle, whose bisectors pass through the centre, so their
        ' offset is 0.
        For i = cns1 To cns1 + CountBT + CountBT2 - 1
            FiA(i) = 0
        Next
        If CondPas = True Then
            ' This loop starts at the last arc segment, whose chord offset also comes out near 0;
            ' when CondPas is False, that entry keeps its default of 0.
            For i = cns1 + CountBT + CountBT2 To cns1 + CountBT + CountBT2 + cns2
                mpy = -(FiX(i + 1) - FiX(i)) / (FiY(i + 1) - FiY(i))
                m1 = (FiX(i) + FiX(i + 1)) / 2
                m2 = (FiY(i) + FiY(i + 1)) / 2
                If mpy <> 0 Then
                    acx = (Cy - m2) / (mpy) + m1
                    FiA(i) = (Cx - acx)
                Else
                    FiA(i) = (Cx - m1)
                End If
            Next
        End If
endd:
        ' False whenever either end was not found; in that case the jump to endd comes before any
        ' ReDim, so FiX, FiY and FiA are left untouched.
        Return ConfL
    End Function
#End Region
#End Region
End Module
