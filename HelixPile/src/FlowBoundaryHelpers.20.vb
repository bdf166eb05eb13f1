' Builds stresses on a 2-D grid of FlowNode records, row by row and column by column. The
' soil-stress routines overwrite each node's Normal with a value from SurfaceCalculations.SVE.
' They then set Shear to Normal minus Cross, and FS to Normal over Cross.
' Calculate_GWT_SurchargeStresses adds load-induced stress on top of that: area surcharges,
' foundation base slabs, uniform surcharges, point loads and vehicles. It hands uniform and point
' loads to the two Calc_SZ3D helpers at the end, and these use +=, so running a helper twice on
' one grid adds its load twice.
Partial Module FlowBoundaryHelpers
    ''' <summary>
    ''' Single-wall pass. Normal is overwritten at every node, so earlier Normal values are lost.
    ''' Example: Normal 120 with Cross 40 gives Shear 80 and FS 3.
    ''' </summary>
    Public Sub Calculate_GWT_SoilStresses(ByRef nn(,) As FlowNode, ByRef n As AnalysisOptions, ByVal nw As Integer, ByRef na As StageListHelpers.StageSettings, ByRef nb As BoringHelpers.Boring, ByRef nc As WallAnalysis.RetainingWall, ByRef nx As Integer, ByRef nd As System.Collections.Generic.List(Of EarthPressure.SoilLayer2), ByRef oe As SummaryTableBuilder.DesignSection, ByRef og As SoilCodeDefaults.SoilCodeSet, ByRef nj As CountryLookup.ProjectModel)
        Dim i As Integer
        Dim lastRow As Integer = nn.GetUpperBound(0)
        Dim lastColumn As Integer = nn.GetUpperBound(1)
        Dim nsx, nsy, nSu As Double
        ' Without the water-line option, the surface level depends on which side of the wall the
        ' node lies. With it, the surface comes from the custom surface profile.
        If n.UseWaterLine = False Then
            For j = 0 To lastRow
                For i = 0 To lastColumn
                    nsx = nn(j, i).X
                    nsy = nn(j, i).Y
                    ' A node exactly at the wall's X counts as left of the wall and uses n.Z.
                    If nn(j, i).X <= nc.X Then nSu = n.Z Else nSu = n.PrimaryValue
                    nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, na, nb, nc, True, nx, nd, oe, True, oe.UseCustomLineMode, og, True, nj)
                    nn(j, i).Shear = nn(j, i).Normal - nn(j, i).Cross
                    ' IsTop nodes get zero Shear and Normal equal to Cross, so FS comes out as
                    ' exactly 1 whenever Cross is positive.
                    If nn(j, i).IsTop = True Then
                        nn(j, i).Shear = 0
                        nn(j, i).Normal = nn(j, i).Cross
                    End If
                    ' When Cross is zero or negative, FS is not written and keeps the value the
                    ' node already had.
                    If nn(j, i).Cross > 0 Then
                        nn(j, i).FS = nn(j, i).Normal / nn(j, i).Cross
                    End If
                Next i
            Next j
        Else
            For j = 0 To lastRow
                For i = 0 To lastColumn
                    nsx = nn(j, i).X
                    nsy = nn(j, i).Y
                    ' The surface level follows the custom profile at the node's X, so the wall
                    ' position plays no part here.
                    nSu = n.CustomSurface.Y_Surface(nsx)
                    nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, na, nb, nc, True, nx, nd, oe, True, oe.UseCustomLineMode, og, True, nj)
                    nn(j, i).Shear = nn(j, i).Normal - nn(j, i).Cross
                    If nn(j, i).IsTop = True Then
                        nn(j, i).Shear = 0
                        nn(j, i).Normal = nn(j, i).Cross
                    End If
                    If nn(j, i).Cross > 0 Then
                        nn(j, i).FS = nn(j, i).Normal / nn(j, i).Cross
                    End If
                Next i
            Next j
        End If
    End Sub

    ''' <summary>
    ''' Two-wall form of the soil-stress pass. Unlike the single-wall version, it gives IsTop nodes
    ''' no special values.
    ''' </summary>
    Public Sub Calculate_GWT_SoilStresses_2WALLS(ByRef nn(,) As FlowNode, ByRef n As AnalysisOptions, ByRef n2 As AnalysisOptions, ByVal nw As Integer, ByRef na As StageListHelpers.StageSettings, ByRef na2 As StageListHelpers.StageSettings, ByRef nb As BoringHelpers.Boring, ByRef nx As Integer, ByRef nd As System.Collections.Generic.List(Of EarthPressure.SoilLayer2), ByRef oe As SummaryTableBuilder.DesignSection, ByRef og As SoilCodeDefaults.SoilCodeSet, ByRef nj As CountryLookup.ProjectModel)
        Dim i As Integer
        Dim lastRow As Integer = nn.GetUpperBound(0)
        Dim lastColumn As Integer = nn.GetUpperBound(1)
        Dim nsx, nsy, nSu As Double

        If n.UseWaterLine = False Then
            For j = 0 To lastRow
                For i = 0 To lastColumn
                    nsx = nn(j, i).X
                    nsy = nn(j, i).Y
                    ' The grid is split into three zones by the walls' X values. Example, with
                    ' wall 0 at X=0 and wall 1 at X=10: a node at X=0 uses n.Z with wall 0, a node
                    ' at 5 uses n.PrimaryValue with wall 0, and a node at 12 uses n2.PrimaryValue
                    ' with the second stage settings and wall 1.
                    If nsx <= oe.Walls(0).MyWall.X Then
                        nSu = n.Z
                        nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, na, nb, oe.Walls(0).MyWall, True, nx, nd, oe, True, oe.UseCustomLineMode, og, True, nj)
                    ElseIf nsx > oe.Walls(0).MyWall.X And nsx <= oe.Walls(1).MyWall.X = True Then
                        nSu = n.PrimaryValue
                        nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, na, nb, oe.Walls(0).MyWall, True, nx, nd, oe, True, oe.UseCustomLineMode, og, True, nj)
                    ElseIf nsx > oe.Walls(1).MyWall.X Then
                        nSu = n2.PrimaryValue
                        nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, na2, nb, oe.Walls(1).MyWall, True, nx, nd, oe, True, oe.UseCustomLineMode, og, True, nj)
                    End If
                    nn(j, i).Shear = nn(j, i).Normal - nn(j, i).Cross
                    If nn(j, i).Cross > 0 Then
                        nn(j, i).FS = nn(j, i).Normal / nn(j, i).Cross
                    End If
                Next i
            Next j
        Else

            For j = 0 To lastRow
                For i = 0 To lastColumn
                    nsx = nn(j, i).X
                    nsy = nn(j, i).Y
                    ' Under the water-line option, only the first options' custom surface is used
                    ' across the whole grid.
                    nSu = n.CustomSurface.Y_Surface(nsx)

                    If nsx >= oe.Walls(0).Stages(0).RightSurface(0).X Then
                        j = j
                    End If

                    ' This SVE call takes no stage settings or wall arguments.
                    nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, nb, True, nx, nd, oe, True, oe.UseCustomLineMode, og, True, nj)

                    nn(j, i).Shear = nn(j, i).Normal - nn(j, i).Cross
                    If nn(j, i).Cross > 0 Then
                        nn(j, i).FS = nn(j, i).Normal / nn(j, i).Cross
                    End If
                Next i
            Next j
        End If
    End Sub

    ''' <summary>
    ''' Same as Calculate_GWT_SoilStresses, except two things. The wall data nh goes to SVE where
    ''' the other routines pass True. IsTop nodes get no override.
    ''' </summary>
    Public Sub Calculate_GWT_SoilStresses_RT_Wal(ByRef nn(,) As FlowNode, ByRef n As AnalysisOptions, ByVal nw As Integer, ByRef na As StageListHelpers.StageSettings, ByRef nb As BoringHelpers.Boring, ByRef nc As WallAnalysis.RetainingWall, ByRef nx As Integer, ByRef nd As System.Collections.Generic.List(Of EarthPressure.SoilLayer2), ByRef oe As SummaryTableBuilder.DesignSection, ByRef nh As WallStressCalculator.WallData, ByRef og As SoilCodeDefaults.SoilCodeSet, ByRef nj As CountryLookup.ProjectModel)
        Dim i As Integer
        Dim lastRow As Integer = nn.GetUpperBound(0)
        Dim lastColumn As Integer = nn.GetUpperBound(1)
        Dim nsx, nsy, nSu As Double
        If n.UseWaterLine = False Then
            For j = 0 To lastRow
                For i = 0 To lastColumn
                    nsx = nn(j, i).X
                    nsy = nn(j, i).Y
                    If nn(j, i).X <= nc.X Then nSu = n.Z Else nSu = n.PrimaryValue

                    nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, na, nb, nc, True, nx, nd, oe, nh, oe.UseCustomLineMode, og, True, nj)

                    nn(j, i).Shear = nn(j, i).Normal - nn(j, i).Cross
                    If nn(j, i).Cross > 0 Then
                        nn(j, i).FS = nn(j, i).Normal / nn(j, i).Cross
                    End If
                Next i
            Next j
        Else
            For j = 0 To lastRow
                For i = 0 To lastColumn
                    nsx = nn(j, i).X
                    nsy = nn(j, i).Y
                    nSu = n.CustomSurface.Y_Surface(nsx)
                    nn(j, i).Normal = SurfaceCalculations.SVE(nj.Slabs, nw, nsx, nsy, nSu, 0, na, nb, nc, True, nx, nd, oe, nh, oe.UseCustomLineMode, og, True, nj)
                    nn(j, i).Shear = nn(j, i).Normal - nn(j, i).Cross
                    If nn(j, i).Cross > 0 Then
                        nn(j, i).FS = nn(j, i).Normal / nn(j, i).Cross
                    End If
                Next i
            Next j
        End If
    End Sub

    ''' <summary>
    ''' Adds surcharge stresses to a grid that already holds soil stresses. First come the area
    ''' surcharges and foundation base slabs, then uniform surcharges, point loads and vehicles.
    ''' </summary>
    Public Sub Calculate_GWT_SurchargeStresses(ByRef nn(,) As FlowNode, ByRef n As AnalysisOptions, ByVal nw As Integer, ByRef na As StageListHelpers.StageSettings, ByRef nb As BoringHelpers.Boring, ByRef nx As WallAnalysis.WallSolver, ByRef ngi As Integer, ByRef nd As System.Collections.Generic.List(Of EarthPressure.SoilLayer2), ByRef oe As SummaryTableBuilder.DesignSection, ByRef og As SoilCodeDefaults.SoilCodeSet, ByRef nc As WallAnalysis.RetainingWall, ByRef nsw As WallDesign.Wall, ByRef nj As CountryLookup.ProjectModel)
        Dim i, nc_ As Integer
        Dim nsx As Double
        Dim Dz As Double = BinaryResources.GetDouble(103)
        Dim dzb As Double
        Dim nsz As Double
        Dim nsyw As Double
        Dim IsV As Boolean
        Dim lastRow As Integer = nn.GetUpperBound(0)
        Dim lastColumn As Integer = nn.GetUpperBound(1)
        Dim nrx As Double
        ' The solver result's x is passed unchanged to every Calculate_SZ3D_AtPoint call.
        dzb = nx.RES.x

        ' The block is skipped only when foundation elements, footings and line loads are all
        ' Nothing and there are no surcharges.
        If Not ((nj.FoundationElements Is Nothing) And (nj.Footings Is Nothing) And (oe.LineLoads Is Nothing And oe.Surcharges.Count = 0)) Then
            ' IsV becomes True only if at least one surcharge is active in stage nw and is not on
            ' the wall.
            If oe.Surcharges.Count <> 0 Then
                For i = 0 To oe.Surcharges.Count - 1
                    If oe.Surcharges(i).IsActive(nw) Then
                        If oe.Surcharges(i).IsOnWall = False Then
                            IsV = True
                        End If
                    End If
                Next i
            End If
            ' Footings or line loads alone, with no qualifying surcharge, do not trigger the grid
            ' pass or the base-slab pass.
            If IsV = True Then
                For j = 0 To lastRow
                    For i = 0 To lastColumn
                        nsx = nn(j, i).X
                        nsz = nn(j, i).Y
                        nsyw = SurfaceCalculations.Y_Surface(nw, nsx, na, nc, nj, False)
                        nrx = 0
                        ' Only nodes at or below the ground surface for this stage receive load;
                        ' nodes above keep their soil-stress values.
                        If nsz <= nsyw Then
                            ' PoreRatio, Driving and Resisting are overwritten here, while Normal
                            ' and Shear accumulate. Driving takes nrx as it stands after the call,
                            ' and Resisting takes the rest of PoreRatio.
                            nn(j, i).PoreRatio = SummaryTableBuilder.Calculate_SZ3D_AtPoint(nw, nj.FoundationElements, nj.Footings, oe.LineLoads, oe.Surcharges, nsx, dzb, nsz, Dz, na, nc, oe, og, nrx, False, nj, GeometryHelpers.ToRadians(oe.AngleFromY), False, BinaryResources.GetDouble(9))
                            nn(j, i).Driving = nrx
                            nn(j, i).Resisting = nn(j, i).PoreRatio - nrx
                            nn(j, i).Normal += nn(j, i).PoreRatio
                            nn(j, i).Shear += nn(j, i).PoreRatio
                        End If
                    Next i
                Next j
                If nj.FoundationElements IsNot Nothing Then
                    For i = 0 To nj.FoundationElements.Count - 1
                        ' Clamps the stage index to the last IsActive entry. Example: stage 5 with
                        ' IsActive bounds 0..3 reads entry 3.
                        nc_ = Math.Min(nw, nj.FoundationElements(i).IsActive.GetUpperBound(0))
                        If nj.FoundationElements(i).IsActive(nc_) Then
                            If nj.FoundationElements(i).UseBaseSlab = True Then
                                ' A failure in one base slab is swallowed and affects only that
                                ' slab.
                                Try
                                    Calc_SZ3D_DueToUniformAreaSurcharge(nw, nc, nn, nj.FoundationElements(i).BaseArea, na, og, nsw, nj)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Try
            ' Uniform surcharges flagged IsMarked are left out. An exception ends this loop but
            ' not the point-load or vehicle loops that follow.
            For i = 0 To nj.UniformSurcharges.Count - 1
                If nj.UniformSurcharges(i).IsMarked = False Then
                    Calc_SZ3D_DueToUniformAreaSurcharge(nw, nc, nn, nj.UniformSurcharges(i), na, og, nsw, nj)
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            ' PointLoads is read as an array. An exception stops any remaining point loads.
            For i = 0 To nj.PointLoads.GetUpperBound(0)
                Calc_SZ3D_DuePointLoadSurcharge(nw, nc, nn, nj.PointLoads(i), na, og, nj)
            Next
        Catch ex As Exception
        End Try
        Try
            ' The inner Try isolates each vehicle, and the outer Try covers failures while reading
            ' the array itself.
            For i = 0 To nj.Vehicles.GetUpperBound(0)
                Try
                    Calc_SZ3D_DueVehicleSurcharge(nw, nc, nn, nj.Vehicles(i), na, og, nj)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds one uniform area surcharge to every row that has a qualifying loaded column. The result
    ''' goes into PoreRatio, Normal and Shear, and into Driving or Resisting depending on whether
    ''' the surcharge is permanent.
    ''' </summary>
    Public Sub Calc_SZ3D_DueToUniformAreaSurcharge(ByRef nc_ As Integer, ByRef nx As WallAnalysis.RetainingWall, ByRef nn(,) As FlowNode, ByRef ns As UniformSurchargeTools.UniformSurcharge, ByRef nc As StageListHelpers.StageSettings, ByRef og As SoilCodeDefaults.SoilCodeSet, ByRef nsw As WallDesign.Wall, ByRef nj As CountryLookup.ProjectModel)
        ' As elsewhere, a stage beyond the end of IsActive reuses its last entry.
        Dim ncc As Integer = Math.Min(nc_, ns.IsActive.GetUpperBound(0))
        If ns.IsActive(ncc) Then
            Dim ofs As Double = nsw.GetPileOffsetBasedOnWallType()
            Dim ny As Integer = nn.GetUpperBound(0)
            Dim nz As Integer = nn.GetUpperBound(1)
            Dim Y_y As Integer
            Dim Y_z As Integer
            Dim Y_n As Integer
            Dim Y_m As Integer
            Dim Y_wb As Integer
            Dim Y_k(ny) As Double
            Dim nsx, Y_nzb As Double
            Dim Y_u() As Double
            Dim Y_a(), Y_x(), Y_id(), Y_n3_1() As Double
            Dim Y_nkth As Double
            Dim Y_wd As Double = BinaryResources.GetDouble(103)
            Dim Y_ne As Double
            ' Permanent loads use the first case's F_LP factor, and other loads use F_LV.
            If ns.IsPerm = True Then Y_ne = og.Cases(0).F_LP Else Y_ne = og.Cases(0).F_LV
            ' For each row, the search finds the first column whose Y is at or below the lower of
            ' the ground surface and the surcharge level.
            For Y_z = 0 To ny
                For Y_y = 0 To nz
                    nsx = nn(Y_z, Y_y).X
                    Y_nzb = nn(Y_z, Y_y).Y
                    Y_nkth = Math.Min(SurfaceCalculations.Y_Surface(ncc, nsx, nc, nx, nj, False), ns.Z(ncc))
                    ' Exit For leaves Y_y at the found column. If no column qualifies, Y_y ends at
                    ' nz+1, and the test below then fails.
                    If Y_nzb <= Y_nkth Then
                        Y_k(Y_z) = Y_y
                        Exit For
                    End If
                Next
                ' A value of -1 makes the apply loop below run zero times for rows that do not
                ' qualify.
                Y_wb = -1
                ' Load and node must be on the same side of the wall. Either both are at or left
                ' of the wall X, or both are at or beyond X plus wall width plus pile offset. Only
                ' the first qualifying node's X is tested.
                If Y_y <= nz AndAlso ((((ns.X(0) <= nx.X) = True) And ((nn(Y_z, Y_y).X <= nx.X) = True)) OrElse (((ns.X(0) >= (nx.X + (nx.WallWidth() + ofs))) = True) And ((nn(Y_z, Y_y).X >= (nx.X + (nx.WallWidth() + ofs))) = True))) Then
                    ' Every column from the found one to the end is loaded. Example: nz=4 with the
                    ' first hit at column 2 gives Y_wb=2, so columns 2, 3 and 4 are loaded.
                    Y_wb = nz - Y_k(Y_z)
                    If Y_wb >= 0 Then
                        ReDim Y_u(Y_wb)
                        ReDim Y_id(Y_wb)
                        ReDim Y_n3_1(Y_wb)
                        ReDim Y_x(Y_wb)
                        ReDim Y_a(Y_wb)
                        For Y_m = 0 To Y_wb
                            Y_n = (Y_m + Y_k(Y_z))
                            Y_id(Y_m) = nn(Y_z, Y_n).X
                            Y_x(Y_m) = nn(Y_z, Y_n).Y
                            Y_n3_1(Y_m) = nx.Y
                            ' Every point shares the wall's Y and one fixed resource value. The
                            ' node X and Y values go into Y_id and Y_x.
                            Y_a(Y_m) = Y_wd
                        Next
                        ' Fills Y_u with one stress per point, in the same order as the arrays
                        ' built above.
                        UniformSurchargeTools.CALC_UniformAreaSurchargeQz(ncc, Y_u, Y_id, Y_n3_1, Y_x, Y_a, ns, BinaryResources.GetDouble(1), BinaryResources.GetDouble(60), Y_ne)
                    End If
                End If
                ' Y_u is only read when Y_wb is at least 0, which is exactly when it was just
                ' sized and filled for this row.
                For Y_m = 0 To Y_wb
                    Y_n = (Y_m + Y_k(Y_z))
                    nn(Y_z, Y_n).PoreRatio += Y_u(Y_m)
                    nn(Y_z, Y_n).Normal += Y_u(Y_m)
                    nn(Y_z, Y_n).Shear += Y_u(Y_m)
                    ' Permanent surcharges accumulate into Driving, and variable ones into
                    ' Resisting.
                    If ns.IsPerm = True Then
                        nn(Y_z, Y_n).Driving += Y_u(Y_m)
                    Else
                        nn(Y_z, Y_n).Resisting += Y_u(Y_m)
                    End If
                Next
            Next Y_z
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the uniform-surcharge helper with a few differences. The pile offset comes from the
    ''' project wall at MyWallIndex, the level cap comes from Depths, the side test uses XCoord, and
    ''' the stresses come from LoadCalculator.CALC_PointLoadQz.
    ''' </summary>
    Public Sub Calc_SZ3D_DuePointLoadSurcharge(ByRef nc_ As Integer, ByRef nx As WallAnalysis.RetainingWall, ByRef nn(,) As FlowNode, ByRef ns As LoadCalculator.PointLoad, ByRef nc As StageListHelpers.StageSettings, ByRef og As SoilCodeDefaults.SoilCodeSet, ByRef nj As CountryLookup.ProjectModel)
        Dim ncc As Integer = Math.Min(nc_, ns.IsActive.GetUpperBound(0))
        If ns.IsActive(ncc) Then
            Dim ofs As Double = nj.Walls(nx.MyWallIndex).GetPileOffsetBasedOnWallType()
            Dim ny As Integer = nn.GetUpperBound(0)
            Dim nz As Integer = nn.GetUpperBound(1)
            Dim Y_y As Integer
            Dim Y_z As Integer
            Dim Y_n As Integer
            Dim Y_m As Integer
            Dim Y_wb As Integer
            Dim Y_k(ny) As Double
            Dim nsx, Y_nzb As Double
            Dim Y_u() As Double
            Dim Y_a(), Y_x(), Y_id(), Y_n3_1() As Double
            Dim Y_nkth As Double
            Dim Y_wd As Double = BinaryResources.GetDouble(103)
            Dim Y_ne As Double
            If ns.IsPerm = True Then Y_ne = og.Cases(0).F_LP Else Y_ne = og.Cases(0).F_LV
            For Y_z = 0 To ny
                For Y_y = 0 To nz
                    nsx = nn(Y_z, Y_y).X
                    Y_nzb = nn(Y_z, Y_y).Y
                    ' The threshold is the higher-placed of the ground surface and the point
                    ' load's depth for this stage, taken through Math.Min.
                    Y_nkth = Math.Min(SurfaceCalculations.Y_Surface(ncc, nsx, nc, nx, nj, False), ns.Depths(ncc))
                    If Y_nzb <= Y_nkth Then
                        Y_k(Y_z) = Y_y
                        Exit For
                    End If
                Next
                Y_wb = -1
                ' Uses the same same-side rule as the uniform helper, applied to the point load's
                ' XCoord.
                If Y_y <= nz AndAlso (((((ns.XCoord <= nx.X)) = True) And (((nn(Y_z, Y_y).X <= nx.X)) = True)) OrElse ((((ns.XCoord >= (nx.X + (nx.WallWidth() + ofs)))) = True) And (((nn(Y_z, Y_y).X >= (nx.X + (nx.WallWidth() + ofs)))) = True))) Then
                    Y_wb = nz - Y_k(Y_z)
                    If Y_wb >= 0 Then
                        ReDim Y_u(Y_wb)
                        ReDim Y_id(Y_wb)
                        ReDim Y_n3_1(Y_wb)
                        ReDim Y_x(Y_wb)
                        ReDim Y_a(Y_wb)
                        For Y_m = 0 To Y_wb
                            Y_n = (Y_m + Y_k(Y_z))
                            Y_id(Y_m) = nn(Y_z, Y_n).X
                            Y_x(Y_m) = nn(Y_z, Y_n).Y
                            Y_n3_1(Y_m) = nx.Y
                            Y_a(Y_m) = Y_wd
                        Next
                        LoadCalculator.CALC_PointLoadQz(ncc, Y_u, Y_id, Y_n3_1, Y_x, Y_a, ns, Y_ne)
                    End If
                End If
                ' Adds the point-load stresses into the grid the same way the uniform helper does,
                ' so repeated calls accumulate.
                For Y_m = 0 To Y_wb
                    Y_n = (Y_m + Y_k(Y_z))
                    nn(Y_z, Y_n).PoreRatio += Y_u(Y_m)
                    nn(Y_z, Y_n).Normal += Y_u(Y_m)
                    nn(Y_z, Y_n).Shear += Y_u(Y_m)
                    If ns.IsPerm = True Then
                        nn(Y_z, Y_n).Driving += Y_u(Y_m)
                    Else
                        nn(Y_z, Y_n).Resisting += Y_u(Y_m)
                    End If
                Next
            Next Y_z
        End If
    End Sub
End Module
