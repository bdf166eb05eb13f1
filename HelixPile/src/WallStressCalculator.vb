Partial Friend Module WallStressCalculator

    ''' <summary>
    ''' Fills a wall with its default geometry, then builds its outline before setting the remaining
    ''' defaults. Every numeric default comes from BinaryResources lookups, and the back slope,
    ''' front slope and key are all switched on. The shrinkage rebar is picked by
    ''' SlabDesign.RebarFrom from the list that CountryLookup.Rebars() returns.
    ''' </summary>
    Public Sub Set_Default_RTwall(ByRef wall As WallData, ByRef site As WallAnalysis.RetainingWall, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef model As CountryLookup.ProjectModel)
        wall.WallHeight = BinaryResources.GetDouble(373)
        wall.BaseWidth = BinaryResources.GetDouble(373)
        wall.UseBackSlope = True
        wall.UseFrontSlope = True
        wall.Xs = BinaryResources.GetDouble(316)
        wall.Ys = BinaryResources.GetDouble(96)
        wall.Ts = BinaryResources.GetDouble(60)
        wall.UseKey = True
        wall.Xk = BinaryResources.GetDouble(318)
        wall.Yk = BinaryResources.GetDouble(690)
        wall.Tk = BinaryResources.GetDouble(690)
        wall.Xh = BinaryResources.GetDouble(96)
        wall.Th = BinaryResources.GetDouble(96)
        wall.Tt = BinaryResources.GetDouble(96)
        wall.Xt = BinaryResources.GetDouble(60)
        wall.REB_Shrink = SlabDesign.RebarFrom(CountryLookup.Rebars(), "")
        wall.Depth = BinaryResources.GetDouble(92)
        wall.REB_ShrinkAS = BinaryResources.GetDouble(8)

        ' The path is built here because Set_RT_WallPath_BASE reads Xs, Ys, Th, Ts, Tt, Xk, Yk,
        ' Tk, Xh, Xt, BaseWidth and WallHeight, which are all assigned above. GeneralType is set
        ' to 0 only after this call. So the pile reset inside Set_RT_WallPath tests whatever
        ' GeneralType the wall held before.
        Set_RT_WallPath(wall, site, project, model)
        wall.GeneralType = 0
        wall.WidthH = BinaryResources.GetDouble(9)
        wall.SpaceH = BinaryResources.GetDouble(9)
        wall.Sact = BinaryResources.GetDouble(9)
        wall.Spass = BinaryResources.GetDouble(9)
    End Sub


    ''' <summary>
    ''' Allocates every per-station result array on the wall and on wall.Analysis with count as the
    ''' upper bound. ReDim without Preserve is used, so all earlier results are discarded and the
    ''' values reset to defaults. When resizeLines is True, each line segment is resized first with
    ''' resizePoints False, so its point coordinates are kept. count is passed ByRef but is never
    ''' changed here.
    ''' </summary>
    Public Sub Redim_RT_Wall_Param(ByRef wall As WallData, ByRef count As Integer, resizeLines As Boolean)
        If resizeLines Then
            ' LineSegments must already be allocated when resizeLines is True, or GetUpperBound
            ' throws.
            For i = 0 To wall.LineSegments.GetUpperBound(0)
                Redim_RT_Line(wall.LineSegments(i), count, False)
            Next
        End If
        ' VB ReDim takes the upper bound, not the length, so count = 50 gives 51 slots indexed 0
        ' to 50.
        ReDim wall.Heights2(count)
        ReDim wall.PassiveForces(count)
        ReDim wall.ActiveForces(count)
        ReDim wall.Deflections2(count)
        ReDim wall.Moments(count)
        ReDim wall.Shears(count)
        ReDim wall.ShearForces(count)
        ReDim wall.ShearStrengths(count)
        ReDim wall.Forces(count)
        ReDim wall.AxialForces(count)
        ReDim wall.Weights(count)
        ReDim wall.Deflections(count)
        ReDim wall.Depths(count)
        ReDim wall.Bearings(count)
        ReDim wall.StabilityHeights(count)
        ReDim wall.UnitWeights(count)
        ReDim wall.Uplifts(count)
        ReDim wall.StabilityThrusts(count)
        ReDim wall.Heights(count)
        ReDim wall.ShotPressures(count)
        ReDim wall.EffectiveStresses(count)
        ReDim wall.CohesionValues(count)
        ReDim wall.FrictionAngles(count)
        ReDim wall.DepthLimits(count)
        ReDim wall.Qmax(count)
        ReDim wall.SeismicPressures(count)
        ReDim wall.SeismicHeights(count)
        ReDim wall.SeismicAngles(count)
        ReDim wall.Angles(count)
        ReDim wall.SlidingFactors(count)
        ReDim wall.ShearVelocities(count)
        ReDim wall.Fcd(count)
        ReDim wall.LeverArms(count)
        ReDim wall.FinalSeismicCoefficients(count)
        ReDim wall.Accumulators(count)
        ReDim wall.VerticalSeismicCoefficients(count)
        ReDim wall.UpliftPressures(count)
        ReDim wall.HorizontalCoefficients(count)
        ReDim wall.PorePressures(count)
        ReDim wall.SeismicIncrements(count)
        ReDim wall.LiquefactionLoads(count)
        ReDim wall.Accelerations(count)
        ReDim wall.MomentCapacities(count)
        ReDim wall.Yields(count)

        ' wall.Analysis must be non-null here; its series, qMax, FSbear and Sections all get the
        ' same 0..count range as the arrays above.
        ReDim wall.Analysis.SeriesA(count)
        ReDim wall.Analysis.SeriesNvd(count)
        ReDim wall.Analysis.SeriesC(count)
        ReDim wall.Analysis.SeriesD(count)
        ReDim wall.Analysis.SeriesE(count)
        ReDim wall.Analysis.SeriesF(count)
        ReDim wall.Analysis.SeriesG(count)
        ReDim wall.Analysis.SeriesH(count)
        ReDim wall.Analysis.SeriesI(count)
        ReDim wall.Analysis.SeriesJ(count)
        ReDim wall.Analysis.SeriesK(count)
        ReDim wall.Analysis.SeriesM(count)
        ReDim wall.Analysis.SeriesN(count)
        ReDim wall.Analysis.SeriesL(count)
        ReDim wall.Analysis.SeriesO(count)
        ReDim wall.Analysis.SeriesP(count)
        ReDim wall.Analysis.SeriesQ(count)
        ReDim wall.Analysis.SeriesR(count)
        ReDim wall.Analysis.SeriesS(count)
        ReDim wall.Analysis.SeriesT(count)
        ReDim wall.Analysis.SeriesU(count)
        ReDim wall.Analysis.SeriesV(count)
        ReDim wall.Analysis.SeriesW(count)
        ReDim wall.Analysis.SeriesX(count)
        ReDim wall.Analysis.SeriesY(count)
        ReDim wall.Analysis.SeriesZ(count)
        ReDim wall.Analysis.SeriesAa(count)
        ReDim wall.Analysis.SeriesAb(count)
        ReDim wall.Analysis.SeriesAc(count)
        ReDim wall.Analysis.SeriesAd(count)
        ReDim wall.Analysis.SeriesAe(count)
        ReDim wall.Analysis.SeriesAf(count)
        ReDim wall.Analysis.SeriesAg(count)
        ReDim wall.Analysis.SeriesAh(count)
        ReDim wall.Analysis.SeriesAi(count)
        ReDim wall.Analysis.SeriesAj(count)
        ReDim wall.Analysis.SeriesAk(count)
        ReDim wall.Analysis.SeriesAl(count)
        ReDim wall.Analysis.SeriesAm(count)
        ReDim wall.Analysis.SeriesAn(count)
        ReDim wall.Analysis.SeriesAo(count)
        ReDim wall.Analysis.SeriesAp(count)
        ReDim wall.Analysis.SeriesAq(count)
        ReDim wall.Analysis.SeriesAr(count)
        ReDim wall.Analysis.SeriesAs(count)
        ReDim wall.Analysis.SeriesAt(count)
        ReDim wall.Analysis.SeriesAu(count)
        ReDim wall.Analysis.SeriesAv(count)
        ReDim wall.Analysis.SeriesAw(count)
        ReDim wall.Analysis.SeriesAx(count)
        ReDim wall.Analysis.SeriesAy(count)
        ReDim wall.Analysis.SeriesAz(count)
        ReDim wall.Analysis.SeriesBa(count)
        ReDim wall.Analysis.SeriesBb(count)
        ReDim wall.Analysis.SeriesBc(count)
        ReDim wall.Analysis.SeriesBd(count)
        ReDim wall.Analysis.SeriesBe(count)
        ReDim wall.Analysis.SeriesBf(count)
        ReDim wall.Analysis.SeriesBg(count)
        ReDim wall.Analysis.SeriesBh(count)
        ReDim wall.Analysis.SeriesBi(count)
        ReDim wall.Analysis.SeriesBj(count)
        ReDim wall.Analysis.SeriesBk(count)
        ReDim wall.Analysis.SeriesBl(count)
        ReDim wall.Analysis.SeriesBm(count)
        ReDim wall.Analysis.SeriesBn(count)
        ReDim wall.Analysis.SeriesBo(count)
        ReDim wall.Analysis.SeriesBp(count)
        ReDim wall.Analysis.SeriesBq(count)
        ReDim wall.Analysis.SeriesBr(count)
        ReDim wall.Analysis.SeriesBs(count)
        ReDim wall.Analysis.SeriesBt(count)
        ReDim wall.Analysis.SeriesBu(count)
        ReDim wall.Analysis.SeriesBv(count)
        ReDim wall.Analysis.SeriesBw(count)
        ReDim wall.Analysis.SeriesBx(count)
        ReDim wall.Analysis.SeriesBy(count)
        ReDim wall.Analysis.SeriesBz(count)
        ReDim wall.Analysis.qMax(count)
        ReDim wall.Analysis.SeriesCa(count)
        ReDim wall.Analysis.SeriesCb(count)
        ReDim wall.Analysis.SeriesCc(count)
        ReDim wall.Analysis.SeriesCd(count)
        ReDim wall.Analysis.SeriesCe(count)
        ReDim wall.Analysis.SeriesCf(count)
        ReDim wall.Analysis.SeriesCg(count)
        ReDim wall.Analysis.SeriesCh(count)
        ReDim wall.Analysis.SeriesCi(count)
        ReDim wall.Analysis.SeriesCj(count)
        ReDim wall.Analysis.SeriesCk(count)
        ReDim wall.Analysis.SeriesCl(count)
        ReDim wall.Analysis.FSbear(count)
        ReDim wall.Analysis.Sections(count)

        ' Anchors is cleared on every call and rebuilt only for the wall type matched by
        ' GetInt(25). That rebuild creates one StageResults per block, each resized to count. With
        ' no blocks, kk is -1 and Anchors stays Nothing.
        wall.Anchors = Nothing
        If wall.Type = BinaryResources.GetInt(25) Then
            Dim kk As Integer = wall.Blocks.Count - 1
            If kk >= 0 Then
                ReDim wall.Anchors(kk)
                For k = 0 To kk
                    wall.Anchors(k) = New SegmentGeometry.StageResults
                    wall.Anchors(k).Resize(count)
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' tx = line.np serves as the upper bound of every per-point array, so a line with np = 3 gets
    ''' four point rows (0 to 3). The two-dimensional arrays hold one row per point and one column
    ''' per station (0..count). Point coordinates and flags are reallocated only when resizePoints
    ''' is True.
    ''' </summary>
    Public Sub Redim_RT_Line(ByRef line As SectionGeometry.RtLine, ByRef count As Integer, Optional resizePoints As Boolean = False)
        Dim tx As Integer = line.np
        If resizePoints Then
            ReDim line.xp(tx)
            ReDim line.yp(tx)
            ReDim line.an(tx)
            ReDim line.xDir(tx)
            ReDim line.yDir(tx)
            ReDim line.xDir(tx)
            ReDim line.yDir(tx)
            ReDim line.IsAtBot(tx)
            ReDim line.IsKey(tx)
        End If

        ' ecc depends only on the station count, not on the number of points.
        ReDim line.ecc(count)
        ReDim line.sy(tx, count)
        ReDim line.sxi(tx, count)
        ReDim line.sxj(tx, count)
        ReDim line.sve(tx, count)
        ReDim line.sveb(tx, count)
        ReDim line.svt(tx, count)
        ReDim line.st(tx, count)
        ReDim line.up(tx, count)
        ReDim line.uWave(tx, count)
        ReDim line.uFlow(tx, count)
        ReDim line.EQx(tx, count)
        ReDim line.EQy(tx, count)
        ReDim line.QLx(tx, count)
        ReDim line.QLy(tx, count)
        ReDim line.qx(tx, count)
        ReDim line.qy(tx, count)
        ' The per-point soil and material arrays from here on are reallocated on every call,
        ' whatever resizePoints is, so their earlier values are lost.
        ReDim line.cj(tx)
        ReDim line.ci(tx)
        ReDim line.fri(tx)
        ReDim line.frj(tx)
        ReDim line.EurI(tx)
        ReDim line.EurJ(tx)
        ReDim line.SoilType(tx)
        ReDim line.gd(tx)
        ReDim line.gt(tx)
        ReDim line.Kx(tx)
        ReDim line.v(tx)

    End Sub


    ''' <summary>
    ''' Copies one wall into another, field by field. Lists are rebuilt with Clone or Copy so the
    ''' target gets its own item objects. target is ByRef, so if the caller passes Nothing, the
    ''' caller's variable receives the new WallData. The node and reinforcement blocks swallow any
    ''' exception. A failure there leaves the target's arrays or list as they were, or partly
    ''' filled, while copying carries on.
    ''' </summary>
    Public Sub Copy_RT_Wall(ByRef source As WallData, ByRef target As WallData)
        If target Is Nothing Then target = New WallData
        target.Type = source.Type

        target.BaseWidth = source.BaseWidth
        target.WallHeight = source.WallHeight
        target.BottomRightIndex = source.BottomRightIndex
        target.iKey1 = source.iKey1
        target.iKey2 = source.iKey2
        target.iTopL = source.iTopL
        target.iTopR = source.iTopR
        target.Th = source.Th
        target.Tk = source.Tk
        target.Ts = source.Ts
        target.TstemExtend = source.TstemExtend
        target.Tt = source.Tt
        target.UseBackSlope = source.UseBackSlope
        target.UseFrontSlope = source.UseFrontSlope
        target.UseKey = source.UseKey
        target.Xh = source.Xh
        target.Xk = source.Xk
        target.Xs = source.Xs
        target.Xt = source.Xt
        target.Yk = source.Yk
        target.Ys = source.Ys
        target.REB_Shrink = source.REB_Shrink
        target.Depth = source.Depth
        target.REB_ShrinkAS = source.REB_ShrinkAS
        target.GeneralType = source.GeneralType
        target.Sact = source.Sact
        target.SpaceH = source.SpaceH
        target.Spass = source.Spass
        target.WidthH = source.WidthH
        target.AbutmentWidth = source.AbutmentWidth
        target.UseCap = source.UseCap
        target.h1_cap = source.h1_cap
        target.h2_cap = source.h2_cap
        target.L1_cap = source.L1_cap
        target.L2_cap = source.L2_cap
        target.CopeTop = source.CopeTop
        target.Hcope = source.Hcope
        target.AngleCope = source.AngleCope
        target.UserHasKey = source.UserHasKey
        target.Name = source.Name

        'Points
        Try
            ' If source.NodeX is Nothing, this line throws before the ReDim, so the target keeps
            ' its old nodes. NodeY is sized from NodeX's bound, so both source arrays need the
            ' same length.
            Dim kk As Integer = source.NodeX.GetUpperBound(0)
            ReDim target.NodeX(kk), target.NodeY(kk)
            For k = 0 To kk
                target.NodeX(k) = source.NodeX(k)
                target.NodeY(k) = source.NodeY(k)
            Next
        Catch ex As Exception

        End Try

        Try
            ' kk is read before the new list is created. So if source.Reinforcements is Nothing,
            ' the exception leaves target.Reinforcements unchanged instead of empty.
            Dim kk As Integer = source.Reinforcements.Count - 1
            target.Reinforcements = New List(Of SectionModule.RebarGroup)
            For k = 0 To kk
                target.Reinforcements.Add(source.Reinforcements(k).clone)
            Next
        Catch ex As Exception

        End Try
        target.UseStem = source.UseStem
        target.UseToe = source.UseToe
        target.DrainBackFace = source.DrainBackFace
        target.UseHeel = source.UseHeel
        target.UseDriveAtBackEdge = source.UseDriveAtBackEdge


        target.ConcSteelIndex = source.ConcSteelIndex
        target.ConcMatIndex = source.ConcMatIndex

        'RETAINING WALL PATH
        'UserPT
        target.useUserPTS = source.useUserPTS
        ' Clear is called on the target's list, so target.UserPT must already exist. Each source
        ' point is copied into a new DataPoint that carries only X and Y.
        target.UserPT.Clear()
        Dim kmax As Integer = source.UserPT.Count
        If kmax > 0 Then
            For k = 0 To kmax - 1
                Dim newPt As New GraphDrawing2.DataPoint
                newPt.X = source.UserPT(k).X
                newPt.Y = source.UserPT(k).Y
                target.UserPT.Add(newPt)
            Next
        End If

        'Piles
        target.FootingPiles.Clear()
        target.GeneralType = source.GeneralType
        target.PilesAreFixed = source.PilesAreFixed
        ' Each pile is written into a fresh FootingPile through the source pile's Copy method, and
        ' then added in source order.
        For k = 0 To source.FootingPiles.Count - 1
            Dim pil As New FootingModule.FootingPile
            source.FootingPiles(k).Copy(pil)
            target.FootingPiles.Add(pil)
        Next

        target.Quay_Nx = source.Quay_Nx
        target.Quay_Ny = source.Quay_Ny
        target.Quay_TwallExternal = source.Quay_TwallExternal
        target.Quay_TwallInternal = source.Quay_TwallInternal
        target.Quay_Tceiling = source.Quay_Tceiling
        target.Quay_Tfloor = source.Quay_Tfloor

        ' As with UserPT, the target's InfillZones, Blocks and Galleries lists are cleared in
        ' place, so they must exist. Each item is then replaced by its Clone, keeping the source
        ' order.
        target.InfillZones.Clear()
        For Each zz As FillZoneTools.FillZone In source.InfillZones
            target.InfillZones.Add(zz.Clone)
        Next
        'For BUILDING OF TUNNEL
        target.Blocks.Clear()
        For Each block As SegmentGeometry.SegmentBlock In source.Blocks
            target.Blocks.Add(block.Clone)
        Next
        target.Galleries.Clear()
        For Each gall As Gallery In source.Galleries
            target.Galleries.Add(gall.Clone)
        Next

    End Sub
    ''' <summary>
    ''' Picks how the outline is built. User points take priority. Otherwise the type matched by
    ''' GetInt(25) builds the outline from blocks and then its lines, and every other type uses the
    ''' parametric BASE outline, which builds its own lines. After the outline exists, walls whose
    ''' GeneralType matches GetInt(3) have their piles re-placed from site.X, site.Y and the base
    ''' elevation site.Top - WallHeight.
    ''' </summary>
    Public Sub Set_RT_WallPath(ByRef wall As WallData, ByRef site As WallAnalysis.RetainingWall, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef model As CountryLookup.ProjectModel)

        If wall.useUserPTS Then
            Set_RT_WallPath_USER(wall, site, project)
        Else
            If wall.Type = BinaryResources.GetInt(25) Then
                Set_RT_WallPath_Blocks(wall, site, project)
                Set_RT_Wall_Lines(wall, site)
            Else
                Set_RT_WallPath_BASE(wall, site, project)
            End If
        End If
        If wall.GeneralType = BinaryResources.GetInt(3) Then
            wall.ResetPileXYZ(site.X, site.Y, site.Top - wall.WallHeight, model, BinaryResources.GetDouble(8))
        End If

    End Sub

    ''' <summary>
    ''' Builds the wall outline as a closed polygon in NodeX/NodeY. The path starts at the back
    ''' bottom corner, rises over the heel, goes up the back face to the stem top, comes down the
    ''' front face to the toe, runs along the base, optionally goes around the key, and returns to
    ''' the start. The arrays are sized up front from the enabled features and trimmed with ReDim
    ''' Preserve wherever a vertex is skipped. The points are then deduplicated, rotated if the wall
    ''' is inclined, turned into lines, and used to place reinforcement along each edge.
    ''' </summary>
    Public Sub Set_RT_WallPath_BASE(ByRef wall As WallData, ByRef site As WallAnalysis.RetainingWall, ByRef project As ProjectInfoHelper.ProjectInfo2)
        'SET POINTS OF RT_WALL
        Dim step_x As Integer = BinaryResources.GetInt(19)
        ' step_x is the planned upper bound of the node arrays. Each optional feature raises it,
        ' and the key branch further down writes four extra vertices.
        If wall.UseBackSlope And wall.UseStem Then step_x += 1
        If wall.UseFrontSlope Then step_x += 1
        If wall.UseKey Then step_x += BinaryResources.GetInt(15)
        ReDim wall.NodeX(step_x), wall.NodeY(step_x)
        '1 POINT TOP BACK WALL
        Dim j As Integer = 0
        ' First vertex: the back end of the base, Xs behind site.X and at the base elevation. For
        ' example, site.X = 10, Xs = 2, Top = 5 and WallHeight = 6 give (8, -1).
        wall.NodeX(j) = site.X - wall.Xs
        wall.NodeY(j) = site.Top - wall.WallHeight
        '2 POINT THE RECTANGLE
        j = 1
        wall.NodeX(j) = wall.NodeX(j - 1)
        ' Straight up by the heel thickness Th; with Th = 0.5 the example gives (8, -0.5).
        wall.NodeY(j) = wall.NodeY(j - 1) + wall.Th
        j += 1
        ' Without a back slope, the next vertex runs horizontally by Xs, which lands on x =
        ' site.X.
        If wall.UseBackSlope = False Then
            wall.NodeX(j) = wall.NodeX(j - 1) + wall.Xs
            wall.NodeY(j) = wall.NodeY(j - 1)
            j += 1
        Else
            If wall.UseStem Then
                If wall.UseHeel Then
                    wall.NodeX(j) = wall.NodeX(j - 1) + wall.Xh
                    wall.NodeY(j) = wall.NodeY(j - 1)
                    j += 1
                Else
                    ' With no heel, one planned vertex is not written, so the arrays lose their
                    ' last slot here.
                    step_x = wall.NodeX.GetUpperBound(0)
                    ReDim Preserve wall.NodeX(step_x - 1)
                    ReDim Preserve wall.NodeY(step_x - 1)
                End If
                ' The sloped back face reaches x = NodeX(0) + Xs at depth Ys below the top; in the
                ' example that is x = 10.
                wall.NodeX(j) = wall.NodeX(0) + wall.Xs
                wall.NodeY(j) = site.Top - wall.Ys
                j += 1
            Else
                If wall.UseHeel Then
                    wall.NodeX(j) = wall.NodeX(j - 1) + wall.Xh
                    wall.NodeY(j) = wall.NodeY(j - 1)
                    j += 1
                    step_x = step_x + 1
                    ReDim Preserve wall.NodeX(step_x)
                    ReDim Preserve wall.NodeY(step_x)
                End If
            End If
        End If
        ' UseStem = 0 compares a Boolean with 0, so this branch runs when there is no stem but
        ' there is a back slope. The next vertex then sits on site.Top.
        If wall.UseStem = 0 And wall.UseBackSlope Then
            If wall.UseHeel = 0 Then
                wall.NodeX(j) = wall.NodeX(j - 1) + wall.Xs
                wall.NodeY(j) = site.Top
                j += 1
                ReDim Preserve wall.NodeX(step_x - 1)
                ReDim Preserve wall.NodeY(step_x - 1)
            Else
                wall.NodeX(j) = wall.NodeX(0) + wall.Xs
                wall.NodeY(j) = site.Top
                j += 1
                ReDim Preserve wall.NodeX(step_x - 1)
                ReDim Preserve wall.NodeY(step_x - 1)
            End If
        Else
            ' With a stem, the new top vertex keeps the previous x, while the vertex below it is
            ' pulled back by TstemExtend. That makes the stem wider at its foot than at the top.
            wall.NodeX(j) = wall.NodeX(j - 1)
            wall.NodeX(j - 1) += -wall.TstemExtend
            wall.NodeY(j) = site.Top
            j += 1
        End If
        ' The stem top spans Ts horizontally at site.Top.
        wall.NodeX(j) = wall.NodeX(j - 1) + wall.Ts
        wall.NodeY(j) = site.Top
        j += 1
        ' With no front slope, the front face drops vertically to the top of the toe at base
        ' elevation + Tt.
        If wall.UseFrontSlope = False Then
            wall.NodeX(j) = wall.NodeX(j - 1)
            wall.NodeY(j) = site.Top - wall.WallHeight + wall.Tt
            j += 1
        ElseIf wall.UseStem Then
            ' The front slope gives back TstemExtend, so the front face widens at depth Ys just as
            ' the back face did.
            wall.NodeX(j) = wall.NodeX(j - 1) + wall.TstemExtend
            wall.NodeY(j) = site.Top - wall.Ys
            j += 1
            If wall.UseToe Then
                ' The toe vertex sits Xt short of the far end of the base, measured from the first
                ' vertex.
                wall.NodeX(j) = wall.NodeX(0) + wall.BaseWidth - wall.Xt
                wall.NodeY(j) = site.Top - wall.WallHeight + wall.Tt
                j += 1
            Else
                step_x = wall.NodeX.GetUpperBound(0)
                ReDim Preserve wall.NodeX(step_x - 1)
                ReDim Preserve wall.NodeY(step_x - 1)
            End If
        Else
            If wall.UseToe Then
                wall.NodeX(j) = wall.NodeX(0) + wall.BaseWidth - wall.Xt
                wall.NodeY(j) = site.Top - wall.WallHeight + wall.Tt
                j += 1
            Else
                step_x = wall.NodeX.GetUpperBound(0)
                ReDim Preserve wall.NodeX(step_x - 1)
                ReDim Preserve wall.NodeY(step_x - 1)
            End If
            step_x = wall.NodeX.GetUpperBound(0)
            ReDim Preserve wall.NodeX(step_x - 1)
            ReDim Preserve wall.NodeY(step_x - 1)
        End If
        ' The far base corner is at NodeX(0) + BaseWidth. Starting Tt above the base, the path
        ' drops to base level; with BaseWidth = 4 in the example this is x = 12.
        wall.NodeX(j) = wall.NodeX(0) + wall.BaseWidth
        wall.NodeY(j) = wall.NodeY(0) + wall.Tt
        j += 1
        wall.NodeX(j) = wall.NodeX(j - 1)
        wall.NodeY(j) = wall.NodeY(0)
        j += 1
        ' The key is a rectangle below the base, spanning NodeX(0)+Xk to NodeX(0)+Xk+Tk and
        ' hanging Yk deep. It is walked from the front edge back toward the start.
        If wall.UseKey Then
            wall.NodeX(j) = wall.NodeX(0) + wall.Xk + wall.Tk
            wall.NodeY(j) = wall.NodeY(0)
            j += 1
            wall.NodeX(j) = wall.NodeX(j - 1)
            wall.NodeY(j) = wall.NodeY(0) - wall.Yk
            j += 1
            wall.NodeX(j) = wall.NodeX(0) + wall.Xk
            wall.NodeY(j) = wall.NodeY(0) - wall.Yk
            j += 1
            wall.NodeX(j) = wall.NodeX(j - 1)
            wall.NodeY(j) = wall.NodeY(0)
            j += 1
        End If
        'return to 1st point
        wall.NodeX(j) = wall.NodeX(0)
        wall.NodeY(j) = wall.NodeY(0)
        'INSERT COPE FOOT IN RT WALL
        If wall.UseCap Then InsertCapToPath(wall)
        ' The last node copies the first to close the polygon. This scan walks backward so a
        ' removal never shifts an index not yet checked. It drops any vertex exactly equal to its
        ' predecessor: with Tt = 0, for example, the vertices from the far-base-corner step
        ' coincide, and one is removed.
        For i = wall.NodeX.GetUpperBound(0) To 1 Step -1
            If (wall.NodeX(i) = wall.NodeX(i - 1)) Then
                If (wall.NodeY(i) = wall.NodeY(i - 1)) Then
                    GeometryHelpers.Array_RemoveItem(wall.NodeX, i)
                    GeometryHelpers.Array_RemoveItem(wall.NodeY, i)
                End If
            End If
        Next
        ' The rotation uses (site.X, site.Top) as its pivot, with BetaWall converted from degrees
        ' to radians. It runs after deduplication and before the lines are built, so the lines use
        ' the rotated coordinates.
        If site.WallIsInclined Then
            GeometryHelpers.Rotate_CoordinatesMult(wall.NodeX, wall.NodeY, site.X, site.Top, GeometryHelpers.ToRadians(site.BetaWall))
        End If

        ' The lines are built from the final node arrays, so any change to the node order above
        ' changes the lines as well.
        Set_RT_Wall_Lines(wall, site)


        'RT WALL BLINDAGE
        Dim unts As Integer = project.UnitSystem
        ' PileResults is resized, keeping existing entries, to one slot per reinforcement group.
        ' Group i is laid along the edge from node i to node i+1, which needs at least Count + 1
        ' nodes. Any error, including running past the node arrays, silently ends the loop with
        ' the remaining groups unset.
        Try
            If wall.Reinforcements Is Nothing Then Exit Sub
            If wall.Reinforcements.Count = 0 Then Exit Sub
            ReDim Preserve wall.PileResults(wall.Reinforcements.Count - 1)
            For i = 0 To wall.PileResults.GetUpperBound(0)
                Dim j1 As Integer = i + 1
                Dim gbar As SlabDesign.Rebar = wall.GetReinforcement(i)
                SetNormalLine_Reinforcement(gbar,
                                            wall.REB_Shrink,
                                            wall.Depth,
                                            wall.PileResults(i).XValues,
                                            wall.PileResults(i).YValues,
                                            wall.NodeX(i),
                                            wall.NodeX(j1),
                                            wall.NodeY(i),
                                            wall.NodeY(j1),
                                          wall.GetReinforcementCover(i),
                                          -wall.GetReinforcementCover(i),
                                          -wall.GetReinforcementCover(i), unts, project)

            Next
        Catch ex As Exception

        End Try

    End Sub

End Module
