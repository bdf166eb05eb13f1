' Works out the unbraced lengths of a wall's nodes for one load case, and in one routine the
' moment capacity per node. Both routines follow the same steps. They collect the active Story
' supports tied to the wall, map each support to a node index with Find_iAtEL, and sort those
' indices. They then cut the list at Board.RES.bb for the load case and add bb as the last bound.
' Each node up to bb gets the length of the segment it falls in. CONCCOLWALL_Mcapacity passes
' these values on to SlabDesign.CIRCOL_MultCONV, while WallUnbraced returns them through its ByRef
' arrays.
Imports System.Drawing.Imaging
Imports System.Numerics
Imports System.Runtime.InteropServices
Imports ETABSv1
Imports MathNet.Numerics.Optimization
Imports netDxf.Entities
Imports netDxf.Tables
Imports TriangleNet.Geometry

Partial Module WallDesign
    ''' <summary>
    ''' Splits the wall into segments between supports and writes one capacity per non-excluded node
    ''' into both CapacityPositive and CapacityNegative for the load case.
    ''' </summary>
    Public Sub CONCCOLWALL_Mcapacity(ByVal LoadCaseIndex As Integer, ByRef Board As WallAnalysis.WallSolver, ByRef GridArray As StageListHelpers.StageSettings, ByRef Story As List(Of SoilReinforcement.Support), ByVal OUTPUT_ElementDistribution() As Double, ByRef LidIndex_ As Integer, ByRef WallIndex_ As Integer, ByRef ConcRebarArray() As MaterialRoutines.Material, ByRef SteelRebarArray() As MaterialRoutines.Material, ByRef ConcreteSteelArray As ProjectInfoHelper.ProjectInfo2, ByRef TargetWall As Wall)
        Dim I_EL_WallTop() As Integer = Nothing
        Dim I_Story_Top() As Integer = Nothing

        'FIND ELEVATION GRIDS INTERSECTING THE WALL
        Dim ELPoint As SteelBeamXml.BeamCheckData = Nothing
        ' Index of the last support recorded so far. The value -1 means none has been recorded,
        ' and later checks compare it with GetInt(1) to decide between the support-based path and
        ' the surface-based one.
        Dim iWallTop As Integer = -1

        'Zero the Mcapacity arrays
        Dim nELLast As Integer
        Dim index As Integer
        Dim index2 As Integer
        Dim sTemp As Integer
        Dim iTemp As Integer
        Dim iTop As Integer
        Dim nEL As Integer = Board.NodeCount()
        Dim LEquivalent() As Double
        Dim Lb() As Double
        Dim YDim As Double
        Dim LEquivalent1 As Double
        Dim Law As Double

        ' Both arrays are sized from the node count, so the node loops below can store one entry
        ' per node.
        ReDim LEquivalent(nEL + BinaryResources.GetInt(0) - 1)
        ReDim Lb(nEL + BinaryResources.GetInt(0) - 1)
        '*****************************
        'CONC COLUMN LINE DISTRIBUTION
        '*****************************

        'FIND IF TOP OF WALL EXCEEDS LOWEST ELEVATION STUDIED DUE TO REQWALLHEIGHT (SEISMIC)
        Try
            ' A support counts only if it is active in this load case and its WallIndex or
            ' WallIndexEnd matches the wall. Each match grows both arrays by one slot, keeping
            ' node index and story index side by side.
            For i = BinaryResources.GetInt(1) To Story.Count - BinaryResources.GetInt(0)
                If Story(i).IsActive(LoadCaseIndex) = True AndAlso (Story(i).WallIndex = WallIndex_ Or Story(i).WallIndexEnd = WallIndex_) Then
                    iWallTop = iWallTop + BinaryResources.GetInt(0)
                    ReDim Preserve I_EL_WallTop(iWallTop + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve I_Story_Top(iWallTop + BinaryResources.GetInt(0) - 1)
                    I_EL_WallTop(iWallTop) = Find_iAtEL(Board, Story(i).Elevation)
                    I_Story_Top(iWallTop) = i
                End If
            Next
        Catch ex As Exception
            ' Any exception while collecting drops the partial list by resetting the counter to
            ' its starting value.
            iWallTop = -1
        End Try

        Try 'Approximate for REQWALLHEIGHT. Algorithm does not find the upper slab elevation.
            ' When too few supports were found, lengths come from the ground surfaces instead of
            ' from supports, and the segment logic is skipped.
            If iWallTop < BinaryResources.GetInt(1) Then
                nELLast = GridArray.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                ' YDim is the lower of the last LeftSurface point's Y and the RightSurface point's
                ' Y at GetInt(1).
                YDim = Math.Min(GridArray.LeftSurface(nELLast).Y, GridArray.RightSurface(BinaryResources.GetInt(1)).Y)
                For i = BinaryResources.GetInt(1) To Board.NodeCount()
                    If Board.RES.EL(i) >= YDim Then
                        ' Nodes whose EL is at or above YDim share one length, Top minus YDim,
                        ' floored at GetDouble(9). Nodes below YDim get GetDouble(9) for both
                        ' arrays.
                        LEquivalent(i) = Math.Max(Board.RES.Top - YDim, BinaryResources.GetDouble(9))
                        Lb(i) = TargetWall.Lb
                    Else
                        LEquivalent(i) = BinaryResources.GetDouble(9)
                        Lb(i) = BinaryResources.GetDouble(9)
                    End If
                Next
                ' If anything in this block throws, the empty Catch lets execution fall through to
                ' the support-based path.
                GoTo CalcCapacity
            End If
        Catch ex As Exception

        End Try

        'SORT I_EL_WallTop, I_Story_Top SO THAT the lowest value in I_EL_WallTop comes first
        For index = BinaryResources.GetInt(1) To iWallTop
            ' Exchange sort on node index; the story indices are swapped in step so pairs stay
            ' matched. For example, 7, 3, 5 ends as 3, 5, 7.
            For index2 = index To iWallTop
                If I_EL_WallTop(index) > I_EL_WallTop(index2) Then
                    sTemp = I_EL_WallTop(index)
                    iTemp = I_Story_Top(index)
                    I_EL_WallTop(index) = I_EL_WallTop(index2)
                    I_Story_Top(index) = I_Story_Top(index2)
                    I_EL_WallTop(index2) = sTemp
                    I_Story_Top(index2) = iTemp
                End If
            Next
        Next

        'DEACTIVATE ELs ABOVE Board.RES.bb(LoadCaseIndex)
        iTop = Board.RES.bb(LoadCaseIndex)
        ' Because the list is sorted, the first index above bb marks where to cut, and everything
        ' from there on is dropped. For example, 3, 5, 9 with bb = 6 keeps 3, 5.
        For i = BinaryResources.GetInt(1) To iWallTop
            If I_EL_WallTop(i) > iTop Then
                iWallTop = i - BinaryResources.GetInt(0)
                ReDim Preserve I_EL_WallTop(iWallTop + BinaryResources.GetInt(0) - 1)
                ReDim Preserve I_Story_Top(iWallTop + BinaryResources.GetInt(0) - 1)
                Exit For
            End If
        Next

        'ADD ELEVATION AT VERY TOP OF WALL
        iWallTop = iWallTop + BinaryResources.GetInt(0)
        ReDim Preserve I_EL_WallTop(iWallTop + BinaryResources.GetInt(0) - 1)
        ' bb always closes the list as its last bound, so the example above becomes 3, 5, 6.
        I_EL_WallTop(iWallTop) = Board.RES.bb(LoadCaseIndex)

        'GET RID OF WALL GRID LINES BETWEEN BOTTOM AND tOP OF SLAB
        'REFERENCE ELEVATION OF FIRST SLAB CONTROLS LOWEST WALL ELEVATION WHERE SLAB TRANSFERS LOAD TO WALL
        nELLast = GridArray.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        YDim = Math.Min(GridArray.LeftSurface(nELLast).Y, GridArray.RightSurface(BinaryResources.GetInt(1)).Y)

        'apply to all cases, THIS WILL CHANGE PER WALL. Does find which slabs affect this particular wall
        Try
            ' The first segment runs from the EL of the first node to the EL of the first bound.
            ' For example, with EL 10 and 7 that gives 3.
            LEquivalent1 = Board.RES.EL(BinaryResources.GetInt(1)) - Board.RES.EL(I_EL_WallTop(BinaryResources.GetInt(1)))
            index2 = BinaryResources.GetInt(1)
            For i = BinaryResources.GetInt(1) To Board.NodeCount()
                If i <= Board.RES.bb(LoadCaseIndex) Then
                    LEquivalent(i) = LEquivalent1
                    Lb(i) = TargetWall.Lb
                    ' The step to the next bound is checked after the current node is assigned.
                    ' The node that first passes a bound therefore still gets the old length, and
                    ' the new length (EL of previous bound minus EL of next bound) starts at the
                    ' following node. With a single bound, no step happens.
                    If i > I_EL_WallTop(index2) And iWallTop > BinaryResources.GetInt(1) Then
                        index2 = index2 + BinaryResources.GetInt(0)
                        LEquivalent1 = Board.RES.EL(I_EL_WallTop(index2 - BinaryResources.GetInt(0))) - Board.RES.EL(I_EL_WallTop(index2))
                    End If
                Else
                    LEquivalent(i) = BinaryResources.GetDouble(9)
                    Lb(i) = BinaryResources.GetDouble(9)
                End If
            Next
        Catch ex As Exception
            ' If indexing the bound list fails, every node up to bb gets one length, from the
            ' first node's EL down to the EL at bb.
            LEquivalent1 = Board.RES.EL(BinaryResources.GetInt(1)) - Board.RES.EL(Board.RES.bb(LoadCaseIndex))
            For i = BinaryResources.GetInt(1) To Board.NodeCount()
                If i <= Board.RES.bb(LoadCaseIndex) Then
                    LEquivalent(i) = LEquivalent1
                    Lb(i) = TargetWall.Lb
                Else
                    LEquivalent(i) = BinaryResources.GetDouble(9)
                    Lb(i) = BinaryResources.GetDouble(9)
                End If
            Next
        End Try

CalcCapacity:
        ' The check record is reset before the node loop and then carries each node's Lb and
        ' lengths.
        ELPoint.Kx = BinaryResources.GetDouble(9)
        ELPoint.Ky = BinaryResources.GetDouble(9)
        ELPoint.FlexuralCapacity = BinaryResources.GetDouble(9)
        ELPoint.ShearCapacity = BinaryResources.GetDouble(9)
        ELPoint.Eccentricity = BinaryResources.GetDouble(9)
        For i = BinaryResources.GetInt(1) To Board.NodeCount()
            ' Nodes marked Excluded for this load case are skipped, so they keep whatever capacity
            ' they already held.
            If Board.RES.Excluded(i, LoadCaseIndex) = False Then
                ELPoint.Lb = Lb(i)
                ELPoint.Lx = LEquivalent(i)
                ELPoint.Ly = Lb(i)
                ' The diaphragm is chosen per node through SlabIndex, and the steel stress comes
                ' from the wall's ConcSteelIndex material. The same result is used for both
                ' bending signs.
                Law = SlabDesign.CIRCOL_MultCONV(TargetWall.Diaphragm(Board.RES.SlabIndex(i)), BinaryResources.GetDouble(8), LidIndex_, BinaryResources.GetInt(1) <> 0, SteelRebarArray(TargetWall.ConcSteelIndex).Stresses(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), ConcRebarArray, SteelRebarArray, ConcreteSteelArray)
                Board.RES.CapacityPositive(i, LoadCaseIndex) = Law
                Board.RES.CapacityNegative(i, LoadCaseIndex) = Law
            End If
        Next
    End Sub


    ''' <summary>
    ''' Fills the caller's LEquivalent, Lb and Lw arrays for each node. Lb is LocalWidth on braced
    ''' nodes, and the lengths include a neutral-axis offset that depends on wall type. The arrays
    ''' are reallocated here, so any old contents the caller held are replaced.
    ''' </summary>
    Public Sub WallUnbraced(ByVal LoadCaseIndex As Integer, ByRef Board As WallAnalysis.WallSolver, ByRef GridArray As StageListHelpers.StageSettings, ByRef Story As List(Of SoilReinforcement.Support), ByRef LEquivalent() As Double, ByRef Lb() As Double, ByRef Lw() As Double, ByRef LocalWidth As Double, ByRef WallIndex_ As Integer, ByRef TargetWall As Wall)
        Dim I_EL_WallTop() As Integer = Nothing
        Dim I_Story_Top() As Integer = Nothing
        Dim iWallTop As Integer = -1

        Dim nELLast As Integer
        Dim index As Integer
        Dim index2 As Integer
        Dim sTemp As Integer
        Dim iTemp As Integer
        Dim iTop As Integer
        Dim nEL As Integer = Board.NodeCount()
        Dim YDim As Double
        Dim LEquivalent1 As Double

        ReDim LEquivalent(nEL + BinaryResources.GetInt(0) - 1)
        ReDim Lb(nEL + BinaryResources.GetInt(0) - 1)
        ReDim Lw(nEL + BinaryResources.GetInt(0) - 1)
        ' The neutral-axis offset defaults to GetDouble(8) and is added to the lengths below.
        Dim Wall_DistFromTopToNeutralAxis As Double = BinaryResources.GetDouble(8)
        ' Wall types from 0 to GetInt(2) take the offset only when they use no reinforcement, and
        ' type GetInt(16) always takes it. The offset is Width times LxUnbraced_Subgrade, so a
        ' width of 0.3 with a factor of 2 adds 0.6.
        Select Case TargetWall.WallType
            Case 0 To BinaryResources.GetInt(2)
                If TargetWall.UseReinforcement = True Then
                    'Do nothing
                Else
                    Wall_DistFromTopToNeutralAxis = TargetWall.Width * TargetWall.LxUnbraced_Subgrade
                End If
            Case BinaryResources.GetInt(16)
                Wall_DistFromTopToNeutralAxis = TargetWall.Width * TargetWall.LxUnbraced_Subgrade
        End Select

        '*****************************
        'CONC COLUMN LINE DISTRIBUTION
        '*****************************

        'FIND IF TOP OF WALL EXCEEDS LOWEST ELEVATION STUDIED DUE TO REQWALLHEIGHT (SEISMIC)
        Try
            ' The support collection, sort, cut at bb and appending of bb match
            ' CONCCOLWALL_Mcapacity step for step.
            For i = BinaryResources.GetInt(1) To Story.Count - BinaryResources.GetInt(0)
                If Story(i).IsActive(LoadCaseIndex) = True AndAlso (Story(i).WallIndex = WallIndex_ Or Story(i).WallIndexEnd = WallIndex_) Then
                    iWallTop = iWallTop + BinaryResources.GetInt(0)
                    ReDim Preserve I_EL_WallTop(iWallTop + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve I_Story_Top(iWallTop + BinaryResources.GetInt(0) - 1)
                    I_EL_WallTop(iWallTop) = Find_iAtEL(Board, Story(i).Elevation)
                    I_Story_Top(iWallTop) = i
                End If
            Next
        Catch ex As Exception
            iWallTop = -1
        End Try

        Try 'Approximate for REQWALLHEIGHT. Algorithm does not find the upper slab elevation.
            If iWallTop < BinaryResources.GetInt(1) Then
                nELLast = GridArray.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                YDim = Math.Min(GridArray.LeftSurface(nELLast).Y, GridArray.RightSurface(BinaryResources.GetInt(1)).Y)
                For i = BinaryResources.GetInt(1) To Board.NodeCount()
                    If Board.RES.EL(i) >= YDim Then
                        ' On the surface path the offset is added before the floor. For example,
                        ' an offset of 0.6 with Top minus YDim of 4 gives 4.6.
                        LEquivalent(i) = Math.Max(Wall_DistFromTopToNeutralAxis + Board.RES.Top - YDim, BinaryResources.GetDouble(9))
                        Lb(i) = LocalWidth
                    Else
                        LEquivalent(i) = BinaryResources.GetDouble(9)
                        Lb(i) = BinaryResources.GetDouble(9)
                    End If
                Next
                ' This jump still reaches the Lw copy, so Lw is filled on both paths.
                GoTo CopyWidths
            End If
        Catch ex As Exception

        End Try

        'SORT I_EL_WallTop, I_Story_Top SO THAT the lowest value in I_EL_WallTop comes first
        For index = BinaryResources.GetInt(1) To iWallTop
            For index2 = index To iWallTop
                If I_EL_WallTop(index) > I_EL_WallTop(index2) Then
                    sTemp = I_EL_WallTop(index)
                    iTemp = I_Story_Top(index)
                    I_EL_WallTop(index) = I_EL_WallTop(index2)
                    I_Story_Top(index) = I_Story_Top(index2)
                    I_EL_WallTop(index2) = sTemp
                    I_Story_Top(index2) = iTemp
                End If
            Next
        Next

        'DEACTIVATE ELs ABOVE Board.RES.bb(LoadCaseIndex)
        iTop = Board.RES.bb(LoadCaseIndex)
        For i = BinaryResources.GetInt(1) To iWallTop
            If I_EL_WallTop(i) > iTop Then
                iWallTop = i - BinaryResources.GetInt(0)
                ReDim Preserve I_EL_WallTop(iWallTop + BinaryResources.GetInt(0) - 1)
                ReDim Preserve I_Story_Top(iWallTop + BinaryResources.GetInt(0) - 1)
                Exit For
            End If
        Next

        'ADD ELEVATION AT VERY TOP OF WALL
        iWallTop = iWallTop + BinaryResources.GetInt(0)
        ReDim Preserve I_EL_WallTop(iWallTop + BinaryResources.GetInt(0) - 1)
        I_EL_WallTop(iWallTop) = Board.RES.bb(LoadCaseIndex)

        'GET RID OF WALL GRID LINES BETWEEN BOTTOM AND tOP OF SLAB
        'REFERENCE ELEVATION OF FIRST SLAB CONTROLS LOWEST WALL ELEVATION WHERE SLAB TRANSFERS LOAD TO WALL
        nELLast = GridArray.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        YDim = Math.Min(GridArray.LeftSurface(nELLast).Y, GridArray.RightSurface(BinaryResources.GetInt(1)).Y)

        'apply to all cases, THIS WILL CHANGE PER WALL. Does find which slabs affect this particular wall
        Try
            ' Segments are walked as in CONCCOLWALL_Mcapacity, with LocalWidth in place of the
            ' wall's own Lb.
            LEquivalent1 = Board.RES.EL(BinaryResources.GetInt(1)) - Board.RES.EL(I_EL_WallTop(BinaryResources.GetInt(1)))
            index2 = BinaryResources.GetInt(1)
            For i = BinaryResources.GetInt(1) To Board.NodeCount()
                If i <= Board.RES.bb(LoadCaseIndex) Then
                    LEquivalent(i) = LEquivalent1
                    Lb(i) = LocalWidth
                    If i > I_EL_WallTop(index2) And iWallTop > BinaryResources.GetInt(1) Then
                        index2 = index2 + BinaryResources.GetInt(0)
                        LEquivalent1 = Board.RES.EL(I_EL_WallTop(index2 - BinaryResources.GetInt(0))) - Board.RES.EL(I_EL_WallTop(index2))
                    End If

                    ' The inline If gives 1 or 0, which is compared with GetInt(1). When it
                    ' matches and more than one bound exists, this check runs after the step to
                    ' the next bound and can replace the length that step chose.
                    If If(i < I_EL_WallTop(iWallTop), 1, 0) = BinaryResources.GetInt(1) And iWallTop > BinaryResources.GetInt(1) Then
                        If i < I_EL_WallTop(iWallTop - BinaryResources.GetInt(0)) Then
                            ' Nodes below the second-to-last bound take the top segment's length
                            ' plus the offset. For example, a top segment of 3 with offset 0.6
                            ' gives 3.6 from the next node on.
                            LEquivalent1 = Board.RES.EL(I_EL_WallTop(iWallTop - BinaryResources.GetInt(0))) - Board.RES.EL(I_EL_WallTop(iWallTop)) + Wall_DistFromTopToNeutralAxis
                        End If
                    End If

                Else
                    LEquivalent(i) = BinaryResources.GetDouble(9)
                    Lb(i) = BinaryResources.GetDouble(9)
                End If
            Next
        Catch ex As Exception
            ' The fallback length covers the whole height from the first node's EL to bb, plus the
            ' offset.
            LEquivalent1 = Wall_DistFromTopToNeutralAxis + Board.RES.EL(BinaryResources.GetInt(1)) - Board.RES.EL(Board.RES.bb(LoadCaseIndex))
            For i = BinaryResources.GetInt(1) To Board.NodeCount()
                If i <= Board.RES.bb(LoadCaseIndex) Then
                    LEquivalent(i) = LEquivalent1
                    Lb(i) = LocalWidth
                Else
                    LEquivalent(i) = BinaryResources.GetDouble(9)
                    Lb(i) = BinaryResources.GetDouble(9)
                End If
            Next
        End Try

CopyWidths:
        ' Lw mirrors Lb for every node, so callers receive two identical width arrays.
        For i = BinaryResources.GetInt(1) To Board.NodeCount()
            Lw(i) = Lb(i)
        Next

    End Sub


End Module
