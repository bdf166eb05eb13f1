' Post-processes a design section's analysis results and builds support queries over them. All
' routines work in place on the section's shared Walls, Supports2, Surcharges2, Anchors and
' ControlPoints collections, keyed by a wall index w and a stage index s that run from 0 to
' GetNumberOfWalls and GetNumberOfStages. Per-stage factors from the user soil code are applied to
' wall, support and anchor results, and FEM element results are copied or reversed into the
' support records. Results below an RT wall's stem are overwritten, and support stage inputs are
' resized to the stage count. Index lists of supports are built by wall, stage, type and
' elevation, and reinforcement material indexes are remapped to list positions. The scaling,
' reversing and remapping steps change stored values directly, so running one of them twice
' compounds, undoes or re-maps the first run.
Partial Friend Module SummaryTableBuilder

' WallData.Type of the segmental block retaining wall (25, as Calc_RT_Wall_SelfW reads it): a
' wall of blocks, without the stem and base slab that the stem moment adjustment works on.
Private Enum Numvirtuallevels
    Type_SlabSuspBeam = 25
End Enum

Partial Public Class DesignSection

    ' Support.Type codes met in this file (Slab 3 and the grid 1 as SoilReinforcement's
    ' StrutChecker reads them; the others numbered in the order the routines here list them).
    Private Enum St
        GeoGrid = 1
        Slab = 3
        GeoSpring = 4
        GeoNailGrid = 5
        GeoPile = 6
        GeoPatchReinf = 7
    End Enum
    ' Control point (soil reinforcement) Type codes: 0 to 2 are the strip, geogrid and
    ' geotextile of AnchorModule's Type field; rock and plate numbered after them.
    Private Enum St_Geo
        Geogrid_Primary = 1
        Rock = 3
        GeoPlate = 4
    End Enum
    Public ConvergeIterations As Integer
    Public IsDesignCheckPassed As Boolean

    Public Function UsesGFRP(ByRef walldata() As WallDesign.Wall, ByRef s As Integer, ByRef project As CountryLookup.ProjectModel) As Boolean

        ' Returns at the first GFRP match. RT walls are looked up in the project's wall items
        ' through MyRT_WallIndex, and other walls in walldata through MyWallIndex. Anchors come
        ' next, looked up through their wall property for stage s.
        For w = 0 To Me.GetNumberOfWalls()
            If Walls(w).MyWall.UseRT_Wall Then
                If project.WallDataItems(MyRT_WallIndex(w)).UseGFRP Then Return True
            Else
                If walldata(Walls(w).MyWall.MyWallIndex).UseGFRP Then Return True
            End If
        Next

        If Anchors.Count > 0 Then
            For Each beam In Anchors
                If walldata(beam.WallProperty(s)).UseGFRP Then Return True
            Next
        End If

        Return False

    End Function

    ''' <summary>
    ''' Counts wall-stage pairs, not stages. With 2 walls of 3 stages each, where 4 of the 6 pairs
    ''' are calculated, the result is 4.
    ''' </summary>
    Public Function GetNumberOfCalculatedStages() As Integer
        Dim count As Integer
        For w = 0 To Me.GetNumberOfWalls()
            For s = 0 To Me.GetNumberOfStages()
                If Walls(w).Stages(s).IsCalculated Then count += 1
            Next
        Next
        Return count
    End Function

    Public Sub SetDataSeriesSettings()

        ' ReDim Preserve to 2 gives three soil layer entries and keeps existing ones, but only
        ' entries 0 and 1 are styled here.
        ReDim Preserve SoilLayers(2)
        SoilLayers(1).BackColor = Color.White
        SoilLayers(1).LineColor = Color.Black
        SoilLayers(1).MarkerSize = 16
        SoilLayers(1).UseBackColor = False
        SoilLayers(1).LineWidth = 16

        SoilLayers(0).BackColor = Color.White
        SoilLayers(0).LineColor = Color.Magenta
        SoilLayers(0).MarkerSize = 1
        SoilLayers(0).UseBackColor = True
        SoilLayers(0).LineWidth = 1
        SoilLayers(0).ShowSymbols = False
        SoilLayers(0).LinePen = New Pen(SoilLayers(0).LineColor, 6)

        ' ReDim Preserve to 0 trims the bearing layers and ties to one entry each, keeping the
        ' first and dropping the rest.
        ReDim Preserve BearingLayers(0)
        BearingLayers(0).LinePen = New Pen(Color.Blue, 2)
        BearingLayers(0).BackColor = Color.White
        BearingLayers(0).LineColor = Color.Black
        BearingLayers(0).MarkerSize = 16
        BearingLayers(0).UseBackColor = False
        BearingLayers(0).LineWidth = 16

        ReDim Preserve Ties(0)
        Ties(0).LinePen = New Pen(Color.LightGray, 0)
        Ties(0).LinePen.DashStyle = Drawing2D.DashStyle.Solid
        Ties(0).BackColor = Color.White
        Ties(0).LineColor = Color.Black
        Ties(0).MarkerSize = 16
        Ties(0).UseBackColor = False
        Ties(0).LineWidth = 16

    End Sub

    Public Sub AdjustWallSupportResultsForSafetyFactorAllStages(Optional ByVal mutualstages As Boolean = True)

        ' The code set is reset once and then filled for each stage by Return_TempUserCode, so
        ' each stage reads its own case 0 and not the previous stage's.
        Dim tempallusercode As New SoilCodeDefaults.SoilCodeSet
        Dim tempcurcode As Integer = Return_CurrentUserSoilCode()
        SoilCodeDefaults.Reset_SoilCode(tempallusercode)
        For s = 0 To Me.GetNumberOfStages()
            Dim useactivestateonly As Boolean = True
            ' With mutualstages left at its default True, only stages where wall 0 is active are
            ' scaled. With False, every stage is scaled.
            If mutualstages Then useactivestateonly = Walls(0).Stages(s).IsActive
            If useactivestateonly Then
                Return_TempUserCode(s, tempcurcode, tempallusercode)
                ' Any one of the three global-multiplier options is enough, and the factor used is
                ' always case 0's F_DriveEarth.
                If tempallusercode.Cases(0).UseGlobalMultiplierInParatie _
                    Or tempallusercode.Cases(0).UseGlobalMultiplierInLEM _
                    Or tempallusercode.Cases(0).FEM_GlobalMultiplierMode > 0 Then
                    AdjustWallSupportResultsForSafetyFactor(s, tempallusercode.Cases(0).F_DriveEarth)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Multiplies stage s results in place, so calling it twice for a stage squares the factor.
    ''' Walls get moments and shears, plus hoop values when ShapeType is 2. Supports get reactions
    ''' and any FEM moments and shears. Anchors are scaled only when active in stage s.
    ''' </summary>
    Public Sub AdjustWallSupportResultsForSafetyFactor(ByRef s As Integer, ByRef safetyfactor As Double)

        For w = 0 To Me.GetNumberOfWalls

            Multiply_WallM(Walls(w).Settings, s, safetyfactor)
            Multiply_WallV(Walls(w).Settings, s, safetyfactor)
            If Me.ShapeType = 2 Then Multiply_Wall_Hoop(Walls(w).Settings, s, safetyfactor)

        Next

        ' An exception from any support ends the support loop and is swallowed. The remaining
        ' supports stay unscaled, but the anchor step below still runs.
        Try

            For Each sup In Supports2

                Multiply_SupportR(sup, s, safetyfactor)

                If sup.FemResults IsNot Nothing Then

                    sup.FemResults(s).MultMomentsShears(safetyfactor)

                End If

            Next

        Catch ex As Exception

        End Try

        If Anchors.Count = 0 Then Exit Sub

        For i = 0 To Anchors.Count - 1

            If Anchors(i).IsActive(s) Then

                Anchors(i).Multiply_WallM(Anchors(i), s, safetyfactor)
                Anchors(i).Multiply_WallV(Anchors(i), s, safetyfactor)
                If Me.ShapeType = 2 Then Anchors(i).Multiply_WallHoop(Anchors(i), s, safetyfactor)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Reverses FEM moments and shears of each active support stage in place. A second call
    ''' reverses them back, so it belongs once after the FEM run.
    ''' </summary>
    Public Sub AdjustMomentShearSupportFEM()

        For Each sup In Supports2
            If sup.FemResults IsNot Nothing Then
                For s = 0 To Me.GetNumberOfStages()
                    If sup.IsActive(s) Then
                        sup.FemResults(s).ReverseMomentsShears()
                    End If
                Next
            End If
        Next

    End Sub

    Public Sub SetLeftRightMomentsFEMslabs()

        For Each sup In Supports2
            If sup.Type = St.Slab Then
                If sup.FemResults IsNot Nothing Then

                    For s = 0 To Me.GetNumberOfStages()
                        If sup.IsActive(s) Then
                            ' The left values come from element 0's top, and the right values from
                            ' the last element's bottom, whose index is x's upper bound. Shear at
                            ' each end is stored in AdhesionFactors and AuxValue6.
                            sup.LeftMoments(s) = sup.FemResults(s).TopMoment(0)
                            sup.AdhesionFactors(s) = sup.FemResults(s).TopShear(0)
                            Dim el_bottomnode = sup.FemResults(s).x.GetUpperBound(0)
                            sup.RightMoments(s) = sup.FemResults(s).BottomMoment(el_bottomnode)
                            sup.AuxValue6(s) = sup.FemResults(s).BottomShear(el_bottomnode)

                            ' Needs at least three entries in x so that an interior element
                            ' exists. Interior elements 1 to upper bound minus 1 are scanned,
                            ' leaving out both ends.
                            If el_bottomnode >= 2 Then
                                ' Both extremes start at 0, so an all-positive span keeps minm at
                                ' 0, and an all-negative span keeps maxm at 0.
                                Dim maxm As Double = 0
                                Dim minm As Double = 0
                                For e = 1 To sup.FemResults(s).x.GetUpperBound(0) - 1
                                    maxm = Math.Max(sup.FemResults(s).BottomMoment(e), maxm)
                                    minm = Math.Min(sup.FemResults(s).BottomMoment(e), minm)
                                Next
                                sup.MomentsPrimary(s) = maxm
                                ' The larger magnitude wins, and a tie keeps the positive value.
                                ' For example, maxm 12 and minm -15 store -15.
                                If Math.Abs(minm) > maxm Then sup.MomentsPrimary(s) = minm
                            End If

                        End If

                    Next

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' For spring and grid elements, the normal force at the last bottom entry of each active stage
    ''' is passed to the owning support's AxialForces. Nail grid elements are left unchanged.
    ''' </summary>
    Public Sub PassSupportElementAxialForcesFromFEM()
        For Each suppel In Me.Surcharges2
            ' The Try wraps the whole stage loop of one element, so a failure skips that element's
            ' later stages but not the other elements.
            Try
                For s = 0 To Me.GetNumberOfStages()
                    If suppel.IsActive(s) Then
                        Select Case suppel.Type
                            Case St.GeoSpring
                                suppel.MySupport.AxialForces(s) = suppel.FemResults(s).BottomNormal(suppel.FemResults(s).BottomNormal.GetUpperBound(0))
                            Case St.GeoGrid
                                suppel.MySupport.AxialForces(s) = suppel.FemResults(s).BottomNormal(suppel.FemResults(s).BottomNormal.GetUpperBound(0))
                            Case St.GeoNailGrid

                        End Select
                    End If
                Next
            Catch ex As Exception
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Piles take their axial force from the last bottom normal of each active stage. As above, a
    ''' failure on one support only stops that support.
    ''' </summary>
    Public Sub PassSupportPileAxialForcesFromFEM()
        For Each sup In Supports2
            Try
                For s = 0 To Me.GetNumberOfStages()
                    If sup.IsActive(s) Then
                        Select Case sup.Type
                            Case St.GeoPile
                                sup.AxialForces(s) = sup.FemResults(s).BottomNormal(sup.FemResults(s).BottomNormal.GetUpperBound(0))
                        End Select
                    End If
                Next
            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Makes each element's StageInput have one entry per stage, from 0 to GetNumberOfStages, and
    ''' then rechecks its connections.
    ''' </summary>
    Public Sub SupportElementConsistencyCheck()
        Dim numberofstages = Me.GetNumberOfStages()
        For Each suppel In Surcharges2
            Dim laststage = suppel.StageInput.Count - 1
            If laststage <> numberofstages Then
                If laststage < numberofstages Then
                    ' Missing stages are filled with copies of the last existing entry. For
                    ' example, 3 entries (last index 2) against a stage upper bound of 4 adds
                    ' stages 3 and 4 as copies of stage 2.
                    For stg = laststage + 1 To numberofstages
                        Dim Stage As New SupportElements.SupportElementStageParameters
                        suppel.StageInput(laststage).CopyTo(Stage)
                        suppel.StageInput.Add(Stage)
                    Next
                ElseIf laststage > numberofstages Then
                    ' Extra entries are removed from the end backwards, so each RemoveAt targets
                    ' an index that still exists.
                    For stg = laststage To numberofstages + 1 Step -1
                        suppel.StageInput.RemoveAt(stg)
                    Next
                End If
            End If
            suppel.CheckConnections2D(Me)
        Next
    End Sub


    Public Sub ResetMSEFS()

        ' Both loops start at 1, so wall 0 and stage 0 keep their values. The other entries get
        ' both MSE flags set and all three factors zeroed.
        For w = 1 To Me.GetNumberOfWalls()

            For s = 1 To Walls(w).Stages.Count - 1

                Walls(w).Stages(s).UseMseFS1 = True
                Walls(w).Stages(s).MseFS1 = 0
                Walls(w).Stages(s).UseMseFS2 = True
                Walls(w).Stages(s).MseFS2 = 0
                Walls(w).Stages(s).MseFS3 = 0

            Next

        Next

    End Sub

    ''' <summary>
    ''' For each RT wall whose tie rod type is not the segmental block type, overwrites moment,
    ''' shear and pressure at the nodes below the stem for every stage, using a tiny negative value.
    ''' </summary>
    Public Sub FEM_RTWALL_MOMENTSBELOWSTEM_ADJUST()

        Dim iAtELbottomDiafram As Integer
        For w = 0 To Me.GetNumberOfWalls
            If Me.UseRT_Wall(w) = False Then GoTo nextw
            If Walls(w).TieRods.Type <> Numvirtuallevels.Type_SlabSuspBeam Then
                iAtELbottomDiafram = ReturnRTstemFEM(Walls(w).MyWall, w, Walls(w).Settings)
                Try
                    If iAtELbottomDiafram > 0 Then
                        ' Nd starts at GetNd less the index found in the reversed elevations and
                        ' counts down to node 0. An index of 0 or less leaves the wall unchanged.
                        For Nd = Walls(w).Settings.GetNd - iAtELbottomDiafram To 0 Step -1
                            For s = 0 To Me.GetNumberOfStages
                                Walls(w).Settings.RES.Moment(Nd, s) = -0.0000000001
                                Walls(w).Settings.RES.ShearI(Nd, s) = -0.0000000001
                                Walls(w).Settings.RES.ShearJ(Nd, s) = -0.0000000001
                                Walls(w).Settings.RES.Pressure(Nd, s) = -0.0000000001
                            Next
                        Next
                    End If
                Catch ex As Exception

                End Try
            End If
nextw:
        Next
    End Sub

    ''' <summary>
    ''' The elevation searched is the bottom node's Y plus the smaller of Th and Tt. Walls that do
    ''' not use an RT wall return GetNd.
    ''' </summary>
    Public Function ReturnRTstem(ByRef WallR As WallAnalysis.RetainingWall, ByRef w As Integer, ByRef D As WallAnalysis.WallSolver) As Integer
        Dim iAtELbottomDiafram As Integer
        If WallR.UseRT_Wall Then
            Dim elevbottomdiaf As Double = Walls(w).TieRods.NodeY(0) + Math.Min(Walls(w).TieRods.Th, Walls(w).TieRods.Tt)
            iAtELbottomDiafram = Find_iAtEL(D, elevbottomdiaf)
        Else
            iAtELbottomDiafram = D.GetNd
        End If
        Return iAtELbottomDiafram
    End Function

    ''' <summary>
    ''' Differs from ReturnRTstem in searching a reversed copy of RES.EL, so the index it returns
    ''' counts from the other end of the result arrays. Array_Copy fills the local copy, which keeps
    ''' RES.EL itself unreversed.
    ''' </summary>
    Public Function ReturnRTstemFEM(ByRef WallR As WallAnalysis.RetainingWall, ByRef w As Integer, ByRef D As WallAnalysis.WallSolver) As Integer
        Dim iAtELbottomDiafram As Integer
        If WallR.UseRT_Wall Then
            Dim EL_Dblegc As Double() = Nothing
            Array_Copy(Walls(w).Settings.RES.EL, EL_Dblegc, 0)
            Array.Reverse(EL_Dblegc)
            Dim elevbottomdiaf As Double = Walls(w).TieRods.NodeY(0) + Math.Min(Walls(w).TieRods.Th, Walls(w).TieRods.Tt)
            iAtELbottomDiafram = Find_iAtEL(EL_Dblegc, elevbottomdiaf)
        Else
            iAtELbottomDiafram = D.GetNd
        End If
        Return iAtELbottomDiafram
    End Function

    Public Function IntersectsLinePath(ByRef tunnelaxisprojection As List(Of SlabReinforcement.SlabPoint), ByRef ln As SlabReinforcement.SlabPoint) As Boolean

        ' A missing or empty path counts as intersecting. A path with only one point has no
        ' segments and returns False.
        If tunnelaxisprojection Is Nothing Then Return True
        If tunnelaxisprojection.Count = 0 Then Return True

        ' Tests each consecutive point pair as a segment and stops at the first hit.
        For i = 0 To tunnelaxisprojection.Count - 2

            If Me.IntersectsLineSegment(tunnelaxisprojection(i), tunnelaxisprojection(i + 1), ln) Then Return True

        Next

        Return False

    End Function

    Public Function IntersectsLineSegment(ByRef pnt1 As SlabReinforcement.SlabPoint, ByRef pnt2 As SlabReinforcement.SlabPoint, ByRef ln As SlabReinforcement.SlabPoint) As Boolean

        Dim PointA As New SlabReinforcement.SlabPoint
        Dim PointB As New SlabReinforcement.SlabPoint
        Dim angle As Double = ToRadians(Me.AngleFromY)
        ' Builds the section line from ProjectInfo.Left to Right, measured as offsets from wall
        ' 0's X. The line is rotated by AngleFromY about wall 0's position, and the same offset
        ' feeds both the cos and sin terms.
        PointA.X = Walls(0).MyWall.X + (Me.ProjectInfo.Left - Walls(0).MyWall.X) * Math.Cos(angle)
        PointA.Y = Walls(0).MyWall.Y + (Me.ProjectInfo.Left - Walls(0).MyWall.X) * Math.Sin(angle)
        PointB.X = Walls(0).MyWall.X + (Me.ProjectInfo.Right - Walls(0).MyWall.X) * Math.Cos(angle)
        PointB.Y = Walls(0).MyWall.Y + (Me.ProjectInfo.Right - Walls(0).MyWall.X) * Math.Sin(angle)

        Return LineSegmentsIntesect(PointA, PointB, pnt1, pnt2, ln)

    End Function

    Public Sub RemoveItemsConnectedToTunnelInstance(ByRef tunnelinstancetag As String)
        If Surcharges2 Is Nothing Then Exit Sub
        If Surcharges2.Count > 1 Then
            ' Walks backwards so RemoveAt does not shift items still to be visited. Index 0 is
            ' never checked, and a list of one item is left as is.
            For i = Surcharges2.Count - 1 To 1 Step -1
                If Surcharges2(i).ConnectionTypeStart = SupportElements.ConnectionType.Beam Then
                    If Surcharges2(i).ConnectStartItemTag = tunnelinstancetag Then
                        Surcharges2.RemoveAt(i)
                    End If
                End If
            Next
        End If
    End Sub

    Public Sub DeactivateActivateSupportList(ByRef sl As List(Of Integer), ByRef s As Integer, ByRef value As Boolean)

        Dim slc = Supports2.Count - 1
        For Each supindex In sl
            ' Indices outside Supports2 are skipped without error.
            If supindex >= 0 And supindex <= slc Then
                Supports2(supindex).IsActive(s) = value
            End If
        Next

    End Sub

    ''' <summary>
    ''' Collects indices of supports on wall w that are active in stage s and whose Type is in
    ''' SupportTypes, in Supports2 order unless sorting is asked for.
    ''' </summary>
    Public Function ReturnSupportList(ByRef w As Integer, ByRef SupportTypes As List(Of Integer), ByRef s As Integer, _
                                      ByVal SortListByElevation As Boolean, _
                                      ByVal GoTopBottomWhere_DR_Present As Boolean, _
                                      ByRef DR As Integer) As List(Of Integer)


        Dim supportlist As New List(Of Integer)

        For i = 0 To Me.Supports2.Count - 1
            If Me.Supports2(i).WallIndex = w Then
                If Me.Supports2(i).IsActive(s) Then
                    If SupportTypes.Contains(Me.Supports2(i).Type) Then
                        supportlist.Add(i)
                    End If
                End If
            End If
        Next

        ' With more than one wall and the flag set, neighbouring walls are added. The walk goes to
        ' lower indices when DR is 0 or less and to higher indices otherwise. It stops at the
        ' first neighbour whose active top in stage s is not above wall w's.
        If Me.GetNumberOfWalls > 0 Then
            If GoTopBottomWhere_DR_Present Then
                If DR <= 0 Then
                    If w <> 0 Then
                        For i = w - 1 To 0 Step -1
                            If Me.Walls(i).Stages(s).WallTopActive <= Me.Walls(w).Stages(s).WallTopActive Then Exit For
                            supportlist.AddRange(ReturnSupportListSimple(i, SupportTypes, s))
                        Next
                    End If
                Else
                    Dim highestw = Me.GetNumberOfWalls
                    If w <> highestw Then
                        For i = w + 1 To highestw
                            If Me.Walls(i).Stages(s).WallTopActive <= Me.Walls(w).Stages(s).WallTopActive Then Exit For
                            supportlist.AddRange(ReturnSupportListSimple(i, SupportTypes, s))
                        Next
                    End If
                End If
            End If
        End If

        If SortListByElevation Then SortSupportElevationList(supportlist)

        Return supportlist

    End Function

    Public Function ReturnSupportListAboveElevation(ByRef El As Double, ByRef SupportTypes As List(Of Integer), ByRef s As Integer) As List(Of Integer)
        Dim sl As New List(Of Integer)
        ' Walls are gathered from index 1 up, without the neighbour walk, each with its own DR
        ' side for stage s.
        For w = 1 To Me.GetNumberOfWalls
            Dim wsl As New List(Of Integer)
            wsl = Me.ReturnSupportList(w, SupportTypes, s, False, False, Me.Walls(w).Stages(s).DR_Side)
            sl.AddRange(wsl)
        Next
        ' After a descending sort, entries below El are dropped from the end. Entry 0, the
        ' highest, is always kept, and a single entry is returned unfiltered.
        If sl.Count > 1 Then
            Me.SortSupportElevationList(sl)
            For i = sl.Count - 1 To 1 Step -1
                If Me.Supports2(sl(i)).Elevation < El Then sl.RemoveAt(i)
            Next
        End If
        Return sl
    End Function

    Public Sub SortSupportElevationList(ByRef supportlist As List(Of Integer))

        If supportlist.Count > 0 Then

            ' Exchange sort into descending elevation. Elevations 2, 5, 3 become 5, 2, 3 after the
            ' first pass and 5, 3, 2 after the second.
            For i = 0 To supportlist.Count - 2
                For n = i + 1 To supportlist.Count - 1
                    If Me.Supports2(supportlist(i)).Elevation < Me.Supports2(supportlist(n)).Elevation Then
                        Call SwapValues(supportlist(i), supportlist(n))
                    End If
                Next
            Next

        End If

    End Sub

    Public Function ReturnSupportListSimple(ByVal w As Integer, ByRef SupportTypes As List(Of Integer), ByRef s As Integer) As List(Of Integer)

        Dim supportlist As New List(Of Integer)

        For i = 0 To Me.Supports2.Count - 1
            If Me.Supports2(i).WallIndex = w Then
                If Me.Supports2(i).IsActive(s) Then
                    If SupportTypes.Contains(Me.Supports2(i).Type) Then
                        supportlist.Add(i)
                    End If
                End If
            End If
        Next

        Return supportlist

    End Function
    ''' <summary>
    ''' Same filter without the stage check, so inactive supports are included.
    ''' </summary>
    Public Function ReturnSupportListSimple(ByVal w As Integer, ByRef SupportTypes As List(Of Integer))
        Dim supportlist As New List(Of Integer)
        For i = 0 To Me.Supports2.Count - 1
            If Me.Supports2(i).WallIndex = w Then
                If SupportTypes.Contains(Me.Supports2(i).Type) Then
                    supportlist.Add(i)
                End If
            End If
        Next
        Return supportlist
    End Function
    ''' <summary>
    ''' Filters only by type, over all walls and stages.
    ''' </summary>
    Public Function ReturnSupportListSimple(ByRef SupportTypes As List(Of Integer)) As List(Of Integer)
        Dim supportlist As New List(Of Integer)
        For i = 0 To Me.Supports2.Count - 1
            If SupportTypes.Contains(Me.Supports2(i).Type) Then
                supportlist.Add(i)
            End If
        Next
        Return supportlist
    End Function

    ''' <summary>
    ''' Needs at least one entry, since element 0 is read first. Returns the support with the
    ''' largest subgrade reaction in stage s, and a tie keeps the earlier one. The tiny negative
    ''' start lets a zero reaction still be chosen.
    ''' </summary>
    Public Function ReturnCriticalGeoSupportIndex(ByRef gridsupportlist As List(Of Integer), ByRef s As Integer) As Integer
        Dim max As Double = -0.0000000001
        Dim isup As Integer = gridsupportlist(0)
        For Each supindex In gridsupportlist
            If Me.Supports2(supindex).SubgradeReactions(s) > max Then
                isup = supindex
                max = Me.Supports2(supindex).SubgradeReactions(s)
            End If
        Next
        Return isup
    End Function

    Public Function HasSoilReinforcements() As Boolean

        ' More than one control point is needed for control points alone to count.
        If Me.ControlPoints IsNot Nothing Then
            If Me.ControlPoints.Count > 1 Then Return True
        End If

        For Each sup In Me.Supports2
            If sup.Type = St.GeoGrid Or sup.Type = St.GeoPatchReinf Or sup.Type = St.GeoSpring Then
                Return True
            End If
        Next

        Return False

    End Function
    Public Function HasSoilReinforcementSupports() As Boolean
        For Each sup In Me.Supports2
            If sup.Type = St.GeoGrid Or sup.Type = St.GeoPatchReinf Or sup.Type = St.GeoSpring Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Function HasSoilReinforcementSupports(ByVal w As Integer) As Boolean
        For Each sup In Me.Supports2
            If sup.WallIndex = w Then
                If sup.Type = St.GeoGrid Or sup.Type = St.GeoPatchReinf Or sup.Type = St.GeoSpring Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Remaps each stage's section that has reinforcements, using the same three lists for every
    ''' one.
    ''' </summary>
    Public Shared Sub AdjustSoilReinforcementsIndexesGeoGrids(ByRef Of_Stages() As DesignSection, _
                                                      ByRef GridMat_Prim2List As List(Of Integer), _
                                                      ByRef GridMat_GenList As List(Of Integer),
                                                      ByRef NailMatList As List(Of Integer))

        For s = 0 To Of_Stages.GetUpperBound(0)
            If Of_Stages(s).HasSoilReinforcements Then Of_Stages(s).AdjustSoilReinforcementsIndexesGeoGrids(GridMat_Prim2List, GridMat_GenList, NailMatList)
        Next

    End Sub

    ''' <summary>
    ''' Each Index becomes its position in the matching list, or 0 if absent. For example, with list
    ''' {4, 7, 9}, Index 7 becomes 1 and Index 5 becomes 0. Running it again would map the new
    ''' positions a second time.
    ''' </summary>
    Public Sub AdjustSoilReinforcementsIndexesGeoGrids(ByRef GridMat_Prim2List As List(Of Integer), _
                                                       ByRef GridMat_GenList As List(Of Integer), _
                                                       ByRef NailMatList As List(Of Integer))

        If Me.Supports2.Count > 0 Then

            ' Grid supports and primary geogrid control points share GridMat_Prim2List, patch
            ' supports and plates share GridMat_GenList, and spring supports and rock points share
            ' NailMatList.
            If GridMat_Prim2List IsNot Nothing Then
                For Each sup In Me.Supports2
                    If sup.Type = St.GeoGrid Then
                        If GridMat_Prim2List.Contains(sup.Index) Then
                            sup.Index = GridMat_Prim2List.IndexOf(sup.Index)
                        Else
                            sup.Index = 0
                        End If
                    End If
                Next
            End If

            If GridMat_GenList IsNot Nothing Then
                For Each sup In Me.Supports2
                    If sup.Type = St.GeoPatchReinf Then
                        If GridMat_GenList.Contains(sup.Index) Then
                            sup.Index = GridMat_GenList.IndexOf(sup.Index)
                        Else
                            sup.Index = 0
                        End If
                    End If
                Next
            End If

            If NailMatList IsNot Nothing Then
                For Each sup In Me.Supports2
                    If sup.Type = St.GeoSpring Then
                        If NailMatList.Contains(sup.Index) Then
                            sup.Index = NailMatList.IndexOf(sup.Index)
                        Else
                            sup.Index = 0
                        End If
                    End If
                Next
            End If

        End If

        ' ControlPoints may be Nothing here, and then the block is skipped. The Count is used as a
        ' condition, so any nonzero count enters the block.
        If Me.ControlPoints IsNot Nothing AndAlso Me.ControlPoints.Count Then

            If NailMatList IsNot Nothing Then
                ' Rock control points take their positions from the nail list, just as spring
                ' supports do above.
                For Each inc In Me.ControlPoints
                    If inc.Type = St_Geo.Rock Then
                        If NailMatList.Contains(inc.Index) Then
                            inc.Index = NailMatList.IndexOf(inc.Index)
                        Else
                            inc.Index = 0
                        End If
                    End If
                Next
            End If

            If GridMat_Prim2List IsNot Nothing Then
                ' Primary geogrid control points use the same list as grid supports.
                For Each inc In Me.ControlPoints
                    If inc.Type = St_Geo.Geogrid_Primary Then
                        If GridMat_Prim2List.Contains(inc.Index) Then
                            inc.Index = GridMat_Prim2List.IndexOf(inc.Index)
                        Else
                            inc.Index = 0
                        End If
                    End If
                Next
            End If

            If GridMat_GenList IsNot Nothing Then
                ' Plate control points use the general grid list, as patch supports do.
                For Each inc In Me.ControlPoints
                    If inc.Type = St_Geo.GeoPlate Then
                        If GridMat_GenList.Contains(inc.Index) Then
                            inc.Index = GridMat_GenList.IndexOf(inc.Index)
                        Else
                            inc.Index = 0
                        End If
                    End If
                Next
            End If

        End If

    End Sub


End Class

End Module
