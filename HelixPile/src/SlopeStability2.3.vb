Partial Module SlopeStability2

    ''' <summary>
    ''' Fills MySP with the default search settings. Most values come from BinaryResources, so this
    ''' routine does not fix any number itself. The one derived value, FinishRadiusEL, reads
    ''' designSection.Walls(0), so at least one wall must exist before calling. Active and passive
    ''' wedges are switched off here, which also keeps Slope_ExamineBishopNotApplicable from
    ''' objecting to the default Type of 0.
    ''' </summary>
    Sub DefaultSlopeSearch(ByRef MySP As SlopeSearchSettings, ByRef designSection As SummaryTableBuilder.DesignSection)
        With MySP
            .A_act = BinaryResources.GetDouble(195)
            .PassiveArea = BinaryResources.GetDouble(98)

            .IncludeAct = False
            .IncludePas = False
            .nIter = BinaryResources.GetInt(45)
            .RadiusCount = BinaryResources.GetInt(16)
            .XSteps = BinaryResources.GetInt(16)
            .YSteps = BinaryResources.GetInt(16)
            .nMIN = BinaryResources.GetDouble(85)
            .LeftX = BinaryResources.GetDouble(1687)
            .RightX = BinaryResources.GetDouble(97)
            .BottomY = 0
            .TopY = BinaryResources.GetDouble(359)
            .R_FinType = 0
            .R_StartType = 0
            ' The finish-radius elevation is the first wall's Top, less its L, less one more
            ' resource offset, so it follows that wall's geometry.
            .FinishRadiusEL = designSection.Walls(0).MyWall.Top - designSection.Walls(0).MyWall.L - BinaryResources.GetDouble(85)
            .Rf_StrP = BinaryResources.GetDouble(85)
            .Rs_FromBot = 0
            .Rs_FromSub = BinaryResources.GetDouble(60)
            .SUP_Type = 1
            .Tolerance = BinaryResources.GetDouble(241)
            .UseWallShear = True
            .UseWallVult = False

            ' Type 0 is the value that Slope_ExamineBishopNotApplicable and
            ' ChangeBishopSettingsIfApplicable check against. Setting it here leaves that check to
            ' decide whether the Bishop search must be swapped out.
            .Type = 0 'search method bishop
            .SliceWidth = BinaryResources.GetDouble(60)
            ' XSteps, YSteps and RadiusCount are assigned again with the same resource indices as
            ' above, so the values stay unchanged.
            .XSteps = BinaryResources.GetInt(16)
            .YSteps = BinaryResources.GetInt(16)
            .RadiusCount = BinaryResources.GetInt(16)
            .VER_Ndiv = BinaryResources.GetInt(76)
            .VER_Type = 1

            .L3D_Type = BinaryResources.GetInt(3)

            .L3D_Ymin = BinaryResources.GetDouble(1653)
            .L3D_Yplus = BinaryResources.GetDouble(85)

        End With

    End Sub
    ''' <summary>
    ''' Resets the surface list to a single default element, index 0, and drops whatever it held
    ''' before.
    ''' </summary>
    Sub SetDefaultSlopeSurface(ByRef Surf() As SlopeSurfaceData)
        ReDim Surf(0)
    End Sub
    ''' <summary>
    ''' Returns True only when Type is 0 and at least one of these holds: block analysis is on, a
    ''' user surface is used, or an active or passive wedge is included. In every other case the
    ''' function ends without a Return, so it yields the Boolean default of False.
    ''' </summary>
    Public Function Slope_ExamineBishopNotApplicable(ByRef MySP As SlopeSearchSettings) As Boolean
        If MySP.Type = 0 Then
            If MySP.UseBlockAnalysis = True Then
                Return True
            ElseIf MySP.UseUserSurface = True Then
                Return True
            ElseIf MySP.IncludeAct Or MySP.IncludePas Then
                Return True
            End If
        End If

    End Function
    ''' <summary>
    ''' When the Bishop search cannot serve the current options, tells the user (unless
    ''' WallDesign.SuppressMessages is set) and forces Type to 1. MySP is ByRef, so the caller's
    ''' settings change in place.
    ''' </summary>
    Sub ChangeBishopSettingsIfApplicable(ByRef MySP As SlopeSearchSettings)
        Dim buttons, messageBodySt As String
        Dim mystyle As Microsoft.VisualBasic.MsgBoxStyle
        If Slope_ExamineBishopNotApplicable(MySP) = True Then
            ' The third MsgBox argument is the window title: the application title joined by a
            ' semicolon to a text file name. The string differs by stage count.
            buttons = UnitConversions.AppTitle & ";BlockFailure.txt"
            messageBodySt = TextDecoder.Decode("", 61313)
            ' With a StageCount of exactly 1, both the title suffix and the decoded message body
            ' are replaced by the alternate pair.
            If UnitConversions.StageCount = 1 Then
                buttons = UnitConversions.AppTitle & ";BlockFailureEn.txt"
                messageBodySt = TextDecoder.Decode("", 59623)
            End If
            mystyle = MsgBoxStyle.OkOnly
            If Not WallDesign.SuppressMessages Then MsgBox(messageBodySt, mystyle, buttons)
            ' Type is switched even when the message is suppressed, so batch runs still get
            ' settings they can use.
            MySP.Type = 1

        End If
    End Sub

    '********************************************************************************************************************
    Sub GenerateSlipSurface(ByRef n As Integer, ByRef x() As Double, ByRef y() As Double, ByRef yb() As Double,
                       ByRef MySP As SlopeSearchSettings, ByRef MyStage As StageListHelpers.StageSettings,
                            ByVal aL As Double, ByVal aT As Double, ByVal aR As Double, ByVal SurfaceType As Integer,
                       ByRef Wall As WallAnalysis.RetainingWall, ByRef designSection As SummaryTableBuilder.DesignSection,
                       ByRef MyBoring As BoringHelpers.Boring, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet,
                       ByRef TensionCrkChanged As Boolean, ByRef MyList As List(Of EarthPressure.SoilLayer2),
                       ByRef IsBlockArrowChanged As Boolean, ByRef RegOptions As CountryLookup.ProjectModel)


        Dim ActRot, PasRot As Boolean
        Dim axL, axR As Double
        Dim blnJustRotatedXY As Boolean = True

        ' Only SurfaceType values -1 and 1 build a new surface here; any other value leaves x and
        ' y as passed in. Even then, the tension-crack and point-insertion steps below still run
        ' on them.
        If SurfaceType = -1 Then
            If MySP.IncludeAct = False And MySP.IncludePas = False Then
                GenerateSimpleCircleSlip(n, x, y, yb, MySP, MyStage, aL, aT, aR, SurfaceType, designSection, RegOptions)
            Else
                ' blnJustRotatedXY drops to False only on the wedge-circle path.
                ' InsertWall_PointsForWalls receives it to tell the two kinds of surface apart.
                blnJustRotatedXY = False
                GenerateWedgeCircleSlip(n, x, y, yb, MySP, MyStage, aL, aT, aR, SurfaceType, Wall, RegOptions)
            End If
        End If

        If SurfaceType = 1 Then
            If MySP.IncludeAct = False And MySP.IncludePas = False Then
                GenerateSimpleCircleSlip(n, x, y, yb, MySP, MyStage, aL, aT, aR, SurfaceType, designSection, RegOptions)
            Else
                GenerateWedgeCircleSlip(n, x, y, yb, MySP, MyStage, aL, aT, aR, SurfaceType, Wall, RegOptions)
                blnJustRotatedXY = False
            End If
        End If

        ' The tension crack is applied before wall and soil-zone points are inserted, so those
        ' insertions work on the surface after the crack has changed it.
        TensionCrack_AdjustSurface(x, y, designSection, CodeSet, MyBoring, n, MyList, MySP, SurfaceType, TensionCrkChanged, IsBlockArrowChanged, RegOptions)

        Call InsertWall_PointsForWalls(x, y, yb, MySP, aL, aT, aR, SurfaceType, designSection, blnJustRotatedXY, ActRot, PasRot, axL, axR)

        Call InsertPointsForSoilZonesCustomLinesEtc(x, y, yb, designSection, n, TensionCrkChanged, MyBoring)

    End Sub
    ''' <summary>
    ''' Builds one trial slip surface and then conforms it to the section. The choice of generator
    ''' runs in this order: a user surface (or a pending user-surface change) first, then block
    ''' analysis, then the circle generators picked by SurfaceType. After that, every point is kept
    ''' at or below the ground line, the end point is snapped or clipped, and the shared
    ''' post-processing chain runs in a fixed order.
    ''' </summary>
    Sub GenerateSlipSurface(ByRef n As Integer, ByRef x() As Double, ByRef y() As Double, ByRef yb() As Double,
                       ByRef MySP As SlopeSearchSettings, ByRef MyStage As StageListHelpers.StageSettings,
                            ByVal aL As Double, ByVal aT As Double, ByVal aR As Double, ByVal SurfaceType As Integer,
                       ByRef Wall As WallAnalysis.RetainingWall, ByRef designSection As SummaryTableBuilder.DesignSection,
                       ByRef SearchR_x() As Double, ByRef SearchR_y() As Double,
                       ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef MyBoring As BoringHelpers.Boring,
                       ByRef MyList As List(Of EarthPressure.SoilLayer2), ByRef TensionCrkChanged As Boolean,
                        ByRef SearchL As GraphDrawing2.DataPoint, ByRef SearchR As GraphDrawing2.DataPoint, ByRef xCritL As Double, ByRef xCritR As Double,
                        ByRef LineCritSurf As SurfaceLineModule.SurfaceLine, ByRef IsBlockArrowChanged As Boolean, ByRef UserSurfaceChanged As Boolean,
                        ByRef RegOptions As CountryLookup.ProjectModel)


        Dim ActRot, PasRot As Boolean
        Dim axL, axR As Double
        Dim LeftR, EndIdx As Integer
        Dim blnJustRotatedXY As Boolean = True

        If MySP.UseUserSurface Or UserSurfaceChanged Then
            blnJustRotatedXY = False
            Call GenerateCustomSurface(n, x, y, SearchR_x, SearchR_y, MySP, designSection, LineCritSurf, SurfaceType)
        ElseIf MySP.UseBlockAnalysis = True Then
            blnJustRotatedXY = False
            GenerateBlockSurface(n, x, y, yb, MySP, aL, aT, aR, SurfaceType, SearchR_x, SearchR_y, designSection, SearchL, SearchR, xCritL, xCritR, ActRot, PasRot, axL, axR, RegOptions)
        Else
            ' SurfaceType values -1 and 0 share one branch and 1 has its own. Other values fall
            ' through with no circle generated but still pass through the clipping below.
            If SurfaceType = -1 Or SurfaceType = 0 Then
                If MySP.IncludeAct = False And MySP.IncludePas = False Then
                    GenerateSimpleCircleSlip(n, x, y, yb, MySP, aL, aT, aR, SurfaceType, SearchR_x, SearchR_y, designSection, RegOptions)
                Else
                    blnJustRotatedXY = True
                    GenerateWedgeCircleSlipNEW(n, x, y, yb, MySP, aL, aT, aR, SurfaceType, SearchR_x, SearchR_y, designSection, xCritL, xCritR, ActRot, PasRot, axL, axR, RegOptions)
                End If

            End If

            If SurfaceType = 1 Then
                If MySP.IncludeAct = False And MySP.IncludePas = False Then
                    GenerateSimpleCircleSlip(n, x, y, yb, MySP, aL, aT, aR, SurfaceType, SearchR_x, SearchR_y, designSection, RegOptions)
                Else
                    GenerateWedgeCircleSlipNEW(n, x, y, yb, MySP, aL, aT, aR, SurfaceType, SearchR_x, SearchR_y, designSection, xCritL, xCritR, ActRot, PasRot, axL, axR, RegOptions)
                    blnJustRotatedXY = True
                End If
            End If
        End If

        ' The clip range depends on which end of the array the surface finishes at. For
        ' SurfaceType <= 0 the last index is the end point, and indices 0 to UpperIdx-1 are
        ' clipped. For SurfaceType > 0 index 0 is the end point, and indices 1 to UpperIdx are
        ' clipped. The end point gets the special treatment further down.
        Dim uu As Integer
        ' MIN&MAX
        ' lower surface
        Dim LeftL As Integer = 0
        Dim UpperIdx As Integer = x.GetUpperBound(0)

        If SurfaceType <= 0 Then
            LeftR = UpperIdx - 1
            EndIdx = UpperIdx
        End If
        If SurfaceType > 0 Then
            LeftL = 1
            LeftR = UpperIdx
            EndIdx = 0
        End If

        Dim yy As Double
        For uu = LeftL To LeftR
            yy = SurfaceCalculations.Y_SurfaceGeneral(n, x(uu), designSection, RegOptions)
            ' A point above the ground is pulled down onto it, because Min keeps the lower of the
            ' slip y and the ground y at that x.
            y(uu) = Math.Min(y(uu), yy)
        Next
        Dim uU2 As Integer
        If SurfaceType <= 0 Then

            ' If the end point matches wall 0's first right-surface x after rounding, x is snapped
            ' to the exact value. Its y is left as it is, with no clip.
            If Math.Round(x(EndIdx), BinaryResources.GetInt(2)) = Math.Round(designSection.Walls(0).Stages(n).RightSurface(0).X, BinaryResources.GetInt(2)) Then
                x(EndIdx) = designSection.Walls(0).Stages(n).RightSurface(0).X
            ElseIf designSection.UseRightWall AndAlso Math.Round(x(EndIdx), BinaryResources.GetInt(2)) = Math.Round(designSection.Walls(1).Stages(n).RightSurface(0).X, BinaryResources.GetInt(2)) Then
                ' For the right wall the snapped value is itself rounded, unlike the wall-0 branch
                ' that uses the raw x.
                x(EndIdx) = Math.Round(designSection.Walls(1).Stages(n).RightSurface(0).X, BinaryResources.GetInt(2))
            Else
                yy = SurfaceCalculations.Y_SurfaceGeneral(n, x(EndIdx), designSection, RegOptions)
                uU2 = SearchR_x.GetUpperBound(0)
                ' The loop starts at 1 because each step compares point uu with uu-1. Two
                ' consecutive SearchR points with equal x form a vertical segment. If the end
                ' point sits in that segment's y range (lower bound inclusive, upper exclusive),
                ' the GoTo skips the clip. Example: segment (5,0)-(5,3) and end point (5,2): 2 < 3
                ' and 2 >= 0, so y stays 2.
                For uu = 1 To uU2
                    If Math.Round(SearchR_x(uu), BinaryResources.GetInt(15)) = Math.Round(x(EndIdx), BinaryResources.GetInt(15)) Then
                        If SearchR_x(uu) = SearchR_x(uu - 1) Then
                            If y(EndIdx) < Math.Max(SearchR_y(uu), SearchR_y(uu - 1)) And y(EndIdx) >= Math.Min(SearchR_y(uu), SearchR_y(uu - 1)) Then
                                GoTo exitt
                            End If
                        End If
                    End If
                Next
                y(EndIdx) = Math.Min(y(EndIdx), yy)
            End If

        Else
            ' For SurfaceType > 0 the end point is compared exactly, with no rounding, against
            ' each wall's X. A match leaves x and y untouched, since both branches are empty.
            If x(EndIdx) = designSection.Walls(0).MyWall.X Then
            ElseIf designSection.UseRightWall AndAlso x(EndIdx) = designSection.Walls(1).MyWall.X Then
            Else
                yy = SurfaceCalculations.Y_SurfaceGeneral(n, x(EndIdx), designSection, RegOptions)
                ' This is the same vertical-segment test as above, but it scans SearchR from the
                ' last index down, so the first match found is the highest-indexed segment.
                For uu = SearchR_x.GetUpperBound(0) To 1 Step -1
                    If Math.Round(SearchR_x(uu), BinaryResources.GetInt(15)) = Math.Round(x(EndIdx), BinaryResources.GetInt(15)) Then
                        If SearchR_x(uu) = SearchR_x(uu - 1) Then
                            If y(EndIdx) < Math.Max(SearchR_y(uu), SearchR_y(uu - 1)) And y(EndIdx) >= Math.Min(SearchR_y(uu), SearchR_y(uu - 1)) Then
                                GoTo exitt
                            End If
                        End If
                    End If
                Next
                y(EndIdx) = Math.Min(y(EndIdx), yy)
            End If
        End If
exitt:

        ' This order is required: tension crack first, then wall points are removed, then surface,
        ' wall and soil-zone points are inserted. RemoveWall_PointsWithinWalls runs again at the
        ' end, so its filter also applies to the points just added.
        Call TensionCrack_AdjustSurface(x, y, designSection, CodeSet, MyBoring, n, MyList, MySP, SurfaceType, TensionCrkChanged, IsBlockArrowChanged, RegOptions)

        Call RemoveWall_PointsWithinWalls(x, y, yb, MySP, aL, aT, aR, SurfaceType, designSection, blnJustRotatedXY, ActRot, PasRot, axL, axR)
        Call InsertSurface_Points(x, y, yb, MySP, aL, aT, aR, SurfaceType, designSection, blnJustRotatedXY, ActRot, PasRot, axL, axR, n)
        Call InsertWall_PointsForWalls(x, y, yb, MySP, aL, aT, aR, SurfaceType, designSection, blnJustRotatedXY, ActRot, PasRot, axL, axR)
        Call InsertPointsForSoilZonesCustomLinesEtc(x, y, yb, designSection, n, TensionCrkChanged, MyBoring)

        Call RemoveWall_PointsWithinWalls(x, y, yb, MySP, aL, aT, aR, SurfaceType, designSection, blnJustRotatedXY, ActRot, PasRot, axL, axR)
    End Sub
    ''' <summary>
    ''' Builds the surface only from the user's custom line, then applies the same ground clipping
    ''' and end-point rules as GenerateSlipSurface. Unlike that routine, the list is not passed
    ''' through RemoveWall_PointsWithinWalls a second time after the insertions.
    ''' </summary>
    Sub GenerateSlipSurfaceCustom(ByRef n As Integer, ByRef x() As Double, ByRef y() As Double, ByRef yb() As Double,
                       ByRef MySP As SlopeSearchSettings, ByRef MyStage As StageListHelpers.StageSettings,
                            ByVal aL As Double, ByVal aT As Double, ByVal aR As Double, ByVal SurfaceType As Integer,
                       ByRef Wall As WallAnalysis.RetainingWall, ByRef designSection As SummaryTableBuilder.DesignSection,
                       ByRef SearchR_x() As Double, ByRef SearchR_y() As Double,
                       ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef MyBoring As BoringHelpers.Boring,
                       ByRef MyList As List(Of EarthPressure.SoilLayer2), ByRef TensionCrkChanged As Boolean,
                         ByRef LineCritSurf As SurfaceLineModule.SurfaceLine, ByRef IsBlockArrowChanged As Boolean, ByRef UserSurfaceChanged As Boolean,
                         ByRef RegOptions As CountryLookup.ProjectModel)


        Dim ActRot, PasRot As Boolean
        Dim axL, axR As Double
        Dim LeftR, EndIdx As Integer
        Dim blnJustRotatedXY As Boolean = True

        ' A custom surface is never treated as just-rotated, so the flag is forced False before
        ' the wall-point routines read it.
        blnJustRotatedXY = False
        Call GenerateCustomSurface(n, x, y, SearchR_x, SearchR_y, MySP, designSection, LineCritSurf, SurfaceType)


        Dim uu As Integer
        ' MIN&MAX
        ' lower surface
        Dim LeftL As Integer = 0
        Dim UpperIdx As Integer = x.GetUpperBound(0)

        If SurfaceType <= 0 Then
            LeftR = UpperIdx - 1
            EndIdx = UpperIdx
        End If
        If SurfaceType > 0 Then
            LeftL = 1
            LeftR = UpperIdx
            EndIdx = 0
        End If

        Dim yy As Double
        For uu = LeftL To LeftR
            yy = SurfaceCalculations.Y_SurfaceGeneral(n, x(uu), designSection, RegOptions)
            y(uu) = Math.Min(y(uu), yy)
        Next
        Dim uU2 As Integer
        If SurfaceType <= 0 Then

            ' The end-point rules match GenerateSlipSurface: a rounded match with a wall's first
            ' right-surface point snaps x. Otherwise y is clipped to the ground unless the point
            ' lies on a vertical SearchR segment.
            If Math.Round(x(EndIdx), BinaryResources.GetInt(2)) = Math.Round(designSection.Walls(0).Stages(n).RightSurface(0).X, BinaryResources.GetInt(2)) Then
                x(EndIdx) = designSection.Walls(0).Stages(n).RightSurface(0).X
            ElseIf designSection.UseRightWall AndAlso Math.Round(x(EndIdx), BinaryResources.GetInt(2)) = Math.Round(designSection.Walls(1).Stages(n).RightSurface(0).X, BinaryResources.GetInt(2)) Then
                x(EndIdx) = Math.Round(designSection.Walls(1).Stages(n).RightSurface(0).X, BinaryResources.GetInt(2))
            Else
                yy = SurfaceCalculations.Y_SurfaceGeneral(n, x(EndIdx), designSection, RegOptions)
                uU2 = SearchR_x.GetUpperBound(0)
                For uu = 1 To uU2
                    If Math.Round(SearchR_x(uu), BinaryResources.GetInt(15)) = Math.Round(x(EndIdx), BinaryResources.GetInt(15)) Then
                        If SearchR_x(uu) = SearchR_x(uu - 1) Then
                            If y(EndIdx) < Math.Max(SearchR_y(uu), SearchR_y(uu - 1)) And y(EndIdx) >= Math.Min(SearchR_y(uu), SearchR_y(uu - 1)) Then
                                GoTo exitt
                            End If
                        End If
                    End If
                Next
                y(EndIdx) = Math.Min(y(EndIdx), yy)
            End If

        Else
            ' Exact matches with either wall's X leave the end point alone, so a surface ending on
            ' a wall face keeps its y.
            If x(EndIdx) = designSection.Walls(0).MyWall.X Then
            ElseIf designSection.UseRightWall AndAlso x(EndIdx) = designSection.Walls(1).MyWall.X Then

            Else
                yy = SurfaceCalculations.Y_SurfaceGeneral(n, x(EndIdx), designSection, RegOptions)
                For uu = SearchR_x.GetUpperBound(0) To 1 Step -1
                    If Math.Round(SearchR_x(uu), BinaryResources.GetInt(15)) = Math.Round(x(EndIdx), BinaryResources.GetInt(15)) Then
                        If SearchR_x(uu) = SearchR_x(uu - 1) Then
                            If y(EndIdx) < Math.Max(SearchR_y(uu), SearchR_y(uu - 1)) And y(EndIdx) >= Math.Min(SearchR_y(uu), SearchR_y(uu - 1)) Then
                                GoTo exitt
                            End If
                        End If
                    End If
                Next
                y(EndIdx) = Math.Min(y(EndIdx), yy)
            End If
        End If
exitt:

        Call TensionCrack_AdjustSurface(x, y, designSection, CodeSet, MyBoring, n, MyList, MySP, SurfaceType, TensionCrkChanged, IsBlockArrowChanged, RegOptions)

        ' The order of the post-processing calls matters here too, since each one edits x, y and
        ' yb in place for the next.
        Call RemoveWall_PointsWithinWalls(x, y, yb, MySP, aL, aT, aR, SurfaceType, designSection, blnJustRotatedXY, ActRot, PasRot, axL, axR)
        Call InsertSurface_Points(x, y, yb, MySP, aL, aT, aR, SurfaceType, designSection, blnJustRotatedXY, ActRot, PasRot, axL, axR, n)
        Call InsertWall_PointsForWalls(x, y, yb, MySP, aL, aT, aR, SurfaceType, designSection, blnJustRotatedXY, ActRot, PasRot, axL, axR)
        Call InsertPointsForSoilZonesCustomLinesEtc(x, y, yb, designSection, n, TensionCrkChanged, MyBoring)

    End Sub

    '********************************************************************************************************************
    Function GenerateSimpleCircleSlip(ByRef n As Integer, ByRef x() As Double, ByRef y() As Double, ByRef yb() As Double,
                       ByRef MySP As SlopeSearchSettings, ByRef MyStage As StageListHelpers.StageSettings,
                            ByVal aL As Double, ByVal aT As Double, ByVal aR As Double, ByVal SurfaceType As Integer,
                       ByRef Wall As WallAnalysis.RetainingWall, ByRef MyWall As Boolean, ByRef RegOptions As CountryLookup.ProjectModel) As Boolean
        ' Samples the lower part of a circle with centre (aL, aT) and radius aR, in slices on each
        ' side of the wall. It returns False and leaves x and y untouched when either end of the
        ' circle finds no ground intersection.
        Dim i As Integer
        Dim mWallIsValid As Boolean = False

        Dim Str As String = ""

        Dim rr As Double

        Dim xx1, flagL, flagR, xs1, ys1, xs2, ys2, DeltaL, deltaR As Double
        Dim res As Double


        ' rr and xx1 are the circle's leftmost and rightmost x: the centre less and plus the
        ' radius.
        rr = aL - aR
        xx1 = aL + aR

        res = SurfaceCalculations.Y_Surface(n, rr, MyStage, Wall, RegOptions, False)
        ' If the centre is at or below the ground at the circle's leftmost x, the slip starts
        ' exactly at rr. Otherwise the start comes from a circle-ground intersection. Note that
        ' that search passes LeftSide False, so it scans MyStage.RightSurface.
        If aT <= res Then
            flagL = BinaryResources.GetDouble(10)
            xs1 = rr
            mWallIsValid = True
        Else
            mWallIsValid = SurfaceCircleInter(False, MyStage, aL, aT, aR, xs1, ys1, flagL)
            If mWallIsValid = False Then
                Str = Str & TextDecoder.Decode("", 61971)
                ' On failure the GoTo jumps past all array resizing, so the caller's arrays keep
                ' their earlier contents and the function returns False.
                GoTo skip
            End If
        End If

        res = SurfaceCalculations.Y_Surface(n, xx1, MyStage, Wall, RegOptions, False)
        If aT <= res Then
            flagR = BinaryResources.GetDouble(397)
            xs2 = xx1
            mWallIsValid = True
        Else
            ' The right end uses the same rule at xx1. The search passes LeftSide True, so it
            ' scans MyStage.LeftSurface.
            mWallIsValid = SurfaceCircleInter(True, MyStage, aL, aT, aR, xs2, ys2, flagR)
            If mWallIsValid = False Then
                Str = Str & TextDecoder.Decode("", 62954)
                GoTo skip
            End If
        End If

        ' slip
        DeltaL = Math.Max(Int((Wall.X - xs1) / MySP.SliceWidth), BinaryResources.GetDouble(60))
        deltaR = Math.Max(Int((xs2 - (Wall.X + Wall.WallWidth())) / MySP.SliceWidth), BinaryResources.GetDouble(60))
        ' When the two counts together fall short of XSteps, they are reassigned so that DeltaL
        ' plus deltaR equals XSteps exactly.
        If DeltaL + deltaR < MySP.XSteps Then
            DeltaL = Int(MySP.XSteps / DeltaL)
            deltaR = MySP.XSteps - DeltaL
        End If

        Dim stepL, stepR As Double
        ' Because stepL divides the left span into DeltaL equal parts, x(DeltaL) lands on Wall.X.
        ' The right side works the same way from the wall's right face.
        stepL = (Wall.X - xs1) / DeltaL
        stepR = (xs2 - (Wall.X + Wall.WallWidth())) / deltaR

        ReDim x(0 To DeltaL + deltaR + BinaryResources.GetDouble(9))
        ReDim y(0 To DeltaL + deltaR + BinaryResources.GetDouble(9))

        x(0) = xs1
        ' Each y uses the circle equation about (aL, aT) with the negative root, so every sampled
        ' point lies at or below the centre.
        y(0) = -Math.Sqrt(Math.Pow(aR, BinaryResources.GetDouble(11)) - Math.Pow(x(0) - aL, BinaryResources.GetDouble(11))) + aT

        For i = 1 To DeltaL
            x(i) = x(i - 1) + stepL
            y(i) = -Math.Sqrt(Math.Pow(aR, BinaryResources.GetDouble(11)) - Math.Pow(x(i) - aL, BinaryResources.GetDouble(11))) + aT
        Next

        ' The point after the left run is put at the wall's right face, so the wall width is
        ' crossed in one jump with no slices inside it.
        x(DeltaL + BinaryResources.GetDouble(9)) = Wall.X + Wall.WallWidth()
        y(DeltaL + BinaryResources.GetDouble(9)) = -Math.Sqrt(Math.Pow(aR, BinaryResources.GetDouble(11)) - Math.Pow(x(DeltaL + BinaryResources.GetDouble(9)) - aL, BinaryResources.GetDouble(11))) + aT

        For i = DeltaL + BinaryResources.GetDouble(11) To DeltaL + deltaR + BinaryResources.GetDouble(9)
            x(i) = x(i - 1) + stepR
            ' Math.Abs keeps the root real if a right-side step lands past the circle's horizontal
            ' extent. The left-side loop has no such guard.
            y(i) = -Math.Sqrt(Math.Abs(Math.Pow(aR, BinaryResources.GetDouble(11)) - Math.Pow(x(i) - aL, BinaryResources.GetDouble(11)))) + aT
        Next

        ' yb gets one entry per slice boundary counted by DeltaL + deltaR, and each entry is zero.
        ReDim yb(0 To DeltaL + deltaR)
        For i = 0 To DeltaL + deltaR
            yb(i) = 0

        Next
skip:
        Return mWallIsValid

    End Function

    ''' <summary>
    ''' Finds where a circle (xc, yc, r) meets one ground profile, taken from LeftSurface or
    ''' RightSurface depending on LeftSide. It returns True at the first segment hit in index order.
    ''' If none is hit and the circle reaches past the profile's outer end, it also tests a
    ''' horizontal extension from that end.
    ''' </summary>
    Function SurfaceCircleInter(ByRef LeftSide As Boolean, ByRef MyStage As StageListHelpers.StageSettings,
                                ByRef xc As Double, ByRef yc As Double, ByVal r As Double,
                                ByRef xInt As Double, ByRef yInt As Double, ByRef flag As Double) As Boolean
        Dim Tangent As Boolean
        Dim ub, k, y1, x2, y2 As Integer
        Dim Found As Boolean = False

        If LeftSide Then
            ub = MyStage.LeftSurface.GetUpperBound(0)
            For k = 0 To ub - 1
                ' Segment ends are converted with CInt, which rounds to the nearest whole number
                ' (halves go to even), so intersections are found against a rounded profile, not
                ' the exact one.
                Dim x1 As Integer = CInt(MyStage.LeftSurface(k).X)
                y1 = CInt(MyStage.LeftSurface(k).Y)
                x2 = CInt(MyStage.LeftSurface(k + 1).X)
                y2 = CInt(MyStage.LeftSurface(k + 1).Y)
                If GeometryHelpers.Circle_InterLine(x1, y1, x2, y2, xc, yc, r, xInt, yInt, Tangent) Then
                    Found = True
                    ' flag is a Double, so VB stores the Boolean Tangent as -1 for True and 0 for
                    ' False.
                    flag = Tangent
                    ' The GoTo stops at the first intersecting segment, so later segments that
                    ' also cross the circle are ignored.
                    GoTo done
                End If
            Next
            ' If the circle extends left of the first profile point, a level segment is tried. It
            ' runs from that point out to a distance of a resource multiple of r, at the same y,
            ' which continues the ground beyond the defined profile.
            If xc - r < MyStage.LeftSurface(0).X Then
                Dim x0 As Integer = CInt(MyStage.LeftSurface(0).X - BinaryResources.GetDouble(60) * r)
                y1 = CInt(MyStage.LeftSurface(0).Y)
                x2 = CInt(MyStage.LeftSurface(0).X)
                y2 = CInt(MyStage.LeftSurface(0).Y)
                If GeometryHelpers.Circle_InterLine(x0, y1, x2, y2, xc, yc, r, xInt, yInt, Tangent) Then
                    Found = True
                    flag = Tangent
                End If
            End If
        Else
            ub = MyStage.RightSurface.GetUpperBound(0)
            For k = 0 To ub - 1
                Dim x1 As Integer = CInt(MyStage.RightSurface(k).X)
                y1 = CInt(MyStage.RightSurface(k).Y)
                x2 = CInt(MyStage.RightSurface(k + 1).X)
                y2 = CInt(MyStage.RightSurface(k + 1).Y)
                If GeometryHelpers.Circle_InterLine(x1, y1, x2, y2, xc, yc, r, xInt, yInt, Tangent) Then
                    Found = True
                    flag = Tangent
                    GoTo done
                End If
            Next
            ' This mirrors the left side: if the circle reaches right of the last profile point, a
            ' level extension beyond that point is tested.
            If xc + r > MyStage.RightSurface(ub).X Then
                Dim x0 As Integer = CInt(MyStage.RightSurface(ub).X + BinaryResources.GetDouble(60) * r)
                y1 = CInt(MyStage.RightSurface(ub).Y)
                x2 = CInt(MyStage.RightSurface(ub).X)
                y2 = CInt(MyStage.RightSurface(ub).Y)
                If GeometryHelpers.Circle_InterLine(x0, y1, x2, y2, xc, yc, r, xInt, yInt, Tangent) Then
                    Found = True
                    flag = Tangent
                End If
            End If
        End If
done:
        ' A False result leaves xInt, yInt and flag as GeometryHelpers.Circle_InterLine last set
        ' them, or as passed in if it was never called.
        Return Found
    End Function
End Module
