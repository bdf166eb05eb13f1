' Adjusts a grid of FlowNode entries around a retaining wall for a groundwater flow model. It
' moves nodes onto wall and water-level lines, sets their IsActive, IsTop, IsBottom and IsBase
' flags, and writes one of two levels, MC.Z or MC.PrimaryValue, into each node's H and Cohesion.
' The per-row array iRight holds the column of each row's right boundary node and is shared
' between routines: Refine_RTwall_NyA and Third_Round_Refine_GW_RT_Wal rewrite it, and
' Second_Round_Refine_GW_RT_Wal reads it. Node positions are tested against wall corners in
' Defined_Geo and against X limits from WallStressCalculator.Find_RT_Xlimits_AtEL, and neighbour
' lists Nodes and Edges are set through Set_StandardGWTboundary or written directly.
Partial Module FlowBoundaryHelpers

    ''' <summary>
    ''' Refines each row's right boundary node in four passes. First it snaps a node onto the left
    ''' wall crossing X1 at level MC.Z. Next it follows iRight past nodes that share a position.
    ''' Then it copies a boundary node into the next row at the wall. Last, when MC.PrimaryValue is
    ''' high enough, it clamps nodes to that level and to X2, working upward from the last row.
    ''' </summary>
    Sub Refine_RTwall_NyA(ByVal Case_InputMode As Integer, ByRef Defined_Geo As WallStressCalculator.WallData, ByRef Geometry(,) As FlowNode, ByRef MC As AnalysisOptions, ByRef iRight() As Integer, ByRef RES As WallAnalysis.RetainingWall)

        Dim X1, X2 As Double
        Dim i, j As Integer
        ' M limits the i loops and N limits the j loops in every pass of this routine.
        Dim M As Integer = Geometry.GetUpperBound(1)
        Dim N As Integer = Geometry.GetUpperBound(0)
        ' min_X is the stopping X for the last pass. Example: RES.X = 2 and NodeX(3) = 3.5 with
        ' NodeY(0) = NodeY(3) gives min_X = 3.5.
        Dim min_X As Double = RES.X
        If Defined_Geo.NodeY(0) = Defined_Geo.NodeY(3) Then min_X = Math.Max(min_X, Defined_Geo.NodeX(3))

        If MC.Z > Defined_Geo.NodeY(0) Then

            ' Returns in X1 and X2 the X values where level MC.Z meets the closed outline of the
            ' wall nodes.
            Call GeometryHelpers.Inter_ClosedPath_Y(Defined_Geo.NodeX, Defined_Geo.NodeY, X1, X2, MC.Z)
            For i = 1 To (M - 1)

                j = iRight(i)
                ' The scan ends at the first row whose boundary node already lies right of X1, so
                ' only the first crossing is snapped.
                If Geometry(i, j).X > X1 Then Exit For
                ' A node moves only when X1 lies strictly between this row's boundary X and the
                ' next row's, and the next X is still left of X2. Example: X = 1.0 at row i, 1.6
                ' at row i+1, X1 = 1.3 and X2 = 2.0, so the node at row i+1 moves to (1.3, MC.Z).
                If Not (Geometry(i, j).X < X1 And Geometry(i + 1, j).X > X1 And Geometry(i + 1, j).X < X2) Then Continue For
                Geometry(i + 1, j).X = X1
                Geometry(i + 1, j).Y = MC.Z
                ' The next row is pointed at column j so that later passes see the moved node.
                iRight(i + 1) = j
                Geometry(i + 1, j).IsBottom = True
                Geometry(i + 1, j).IsTop = True
                Geometry(i + 1, j).IsActive = True
                Geometry(i + 1, j).H = MC.Z
                Geometry(i + 1, j).Cohesion = MC.Z
            Next

        End If

        ' Capping by both the grid and iRight keeps iRight(i) in range.
        Dim LastI As Integer = Math.Min(M, iRight.GetUpperBound(0))

        For i = 1 To LastI
' The GoTo returns here after iRight(i) changes, so chains of nodes at one position are followed
' until no other node in the row matches.
Continue_Pipe:

            j = iRight(i)
            ' Xp holds the node's Y despite its name. Xf is that Y raised by RES.dx, for example 5
            ' + 0.25 = 5.25.
            Dim Xp As Double = Geometry(i, j).Y
            Dim Xf As Double = Xp + RES.dx
            Dim s As Integer
            For s = 0 To N

                If s = j Then Continue For
                ' A match needs exact equality of both X and Y.
                If Not (Geometry(i, j).X = Geometry(i, s).X And Xp = Geometry(i, s).Y) Then Continue For
                iRight(i) = s
                ' Lifting the old node off the shared position stops the restarted search from
                ' matching it again.
                Geometry(i, j).Y = Xf
                Geometry(i, j).IsActive = True
                Geometry(i, s).IsActive = True
                Geometry(i, s).IsTop = True
                GoTo Continue_Pipe

            Next

        Next

        ' APLY MC_A
        Dim RM As Integer = Math.Min(M, iRight.GetUpperBound(0))
        ' Only the first row whose boundary X equals RES.X exactly is handled, because of the Exit
        ' For below.
        For i = 1 To RM

            j = iRight(i)
            If Geometry(i, j).X = RES.X Then

                WallStressCalculator.Find_RT_Xlimits_AtEL(Defined_Geo, MC.Z, X1, X2)
                ' The node is copied only for a flat wall base (NodeY(0) = NodeY(3)) that reaches
                ' right of RES.X, and only while the node is left of X1 at level MC.Z.
                If Defined_Geo.NodeY(0) = Defined_Geo.NodeY(3) And Defined_Geo.NodeX(3) > RES.X And Geometry(i, j).X < X1 Then

                    If Geometry(i, j).Y > Defined_Geo.NodeY(0) Then
                        ' A row that already points at column j is left unchanged.
                        If iRight(i + 1) <> j Then
                            Geometry(i + 1, j).IsTop = True
                            Geometry(i + 1, j).IsActive = True
                            Geometry(i + 1, j).IsBottom = True
                            Geometry(i + 1, j).Y = Geometry(i, j).Y
                            Geometry(i + 1, j).Cohesion = MC.Z
                            Geometry(i + 1, j).H = MC.Z
                            iRight(i + 1) = j
                        End If
                    End If

                End If
                Exit For

            End If
        Next

        ' Runs only when MC.PrimaryValue is above NodeY(1) + Tt. Example: NodeY(1) = 0, Tt = 0.5
        ' and PrimaryValue = 3 passes the test.
        If MC.PrimaryValue > (Defined_Geo.NodeY(1) + Defined_Geo.Tt) Then

            WallStressCalculator.Find_RT_Xlimits_AtEL(Defined_Geo, MC.PrimaryValue, X1, X2)
            ' Rows are walked from the last one down to 1, so index i - 1 never falls below 0.
            For i = Math.Min(M, iRight.GetUpperBound(0)) To 1 Step -1

                ' j is refreshed to this row's right-boundary column before the exit test.
                j = iRight(i)
                ' The whole routine stops once the previous row's boundary is at or left of min_X,
                ' which leaves those rows untouched.
                If Geometry(i - 1, j).X <= min_X Then Exit Sub

                ' A boundary node above MC.PrimaryValue is lowered onto that level.
                If Geometry(i, j).Y > MC.PrimaryValue Then
                    Geometry(i, j).Y = MC.PrimaryValue
                    Geometry(i, j).IsTop = True
                    Geometry(i, j).IsActive = True
                    Geometry(i, j).IsBottom = True
                    Geometry(i, j).Y = Geometry(i, j).Y
                    Geometry(i, j).Cohesion = MC.Z
                    Geometry(i, j).H = MC.Z
                End If

                ' When X2 falls between the previous row and this row, the previous row's node
                ' moves onto X2 and takes this row's Y. The routine then ends, since the crossing
                ' has been placed.
                If Geometry(i, j).X > X2 And Geometry(i - 1, j).X < X2 Then
                    Geometry(i - 1, j).X = X2
                    Geometry(i - 1, j).IsTop = True
                    Geometry(i - 1, j).IsActive = True
                    Geometry(i - 1, j).IsBottom = True
                    Geometry(i - 1, j).Y = Geometry(i, j).Y
                    Geometry(i - 1, j).Cohesion = MC.PrimaryValue
                    Geometry(i - 1, j).H = MC.PrimaryValue
                    iRight(i - 1) = j
                    Exit Sub
                End If

                ' A node still left of X2 is pushed right onto X2 and given the PrimaryValue
                ' level.
                If Geometry(i, j).X < X2 Then
                    Geometry(i, j).X = X2
                    Geometry(i, j).X = X2
                    Geometry(i, j).IsTop = True
                    Geometry(i, j).IsActive = True
                    Geometry(i, j).IsBottom = True
                    Geometry(i, j).Y = Geometry(i, j).Y
                    Geometry(i, j).Cohesion = MC.PrimaryValue
                    Geometry(i, j).H = MC.PrimaryValue
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Recomputes activity for every node from its Material and iRight, then gives the cells left
    ''' of each row's boundary column the boundary's X.
    ''' </summary>
    Sub Second_Round_Refine_GW_RT_Wal(ByVal Case_InputMode As Integer, ByRef Defined_Geo As WallStressCalculator.WallData, ByRef Geometry(,) As FlowNode, ByRef iRight() As Integer, ByRef MC As AnalysisOptions)

        ' CHECK IF USER DEFINED GEO POINTS ARE IN RIGHT SIDE OF RT WALL. IF NOT CHECK REFINMENT CONTROLS ZONE 1 & 2 IF RIGHT OF RT-WALL

        Dim i, j As Integer
        Dim M As Integer = Geometry.GetUpperBound(1)
        Dim N As Integer = Geometry.GetUpperBound(0)

        For i = 0 To M
            For j = 0 To N

                ' Material 0 nodes are always active and skip the material checks below.
                If Geometry(i, j).Material = 0 Then

                    Geometry(i, j).IsActive = True
                    Continue For

                Else

                    ' Nodes left of the row's boundary column become active, and the rest
                    ' inactive. Every node with a nonzero material gets IsBase.
                    If j < iRight(i) Then
                        Geometry(i, j).IsActive = True
                        Geometry(i, j).IsBase = True
                    Else
                        Geometry(i, j).IsActive = False
                        Geometry(i, j).IsBase = True
                    End If

                    ' Materials 18 and 23 get the same handling. Below MC.Z a node is inactive and
                    ' marked top. Exactly at MC.Z it is inactive and marked bottom. Above MC.Z it
                    ' keeps the flags set just before.
                    Select Case Geometry(i, j).Material
                        Case 18
                            If Geometry(i, j).Y < MC.Z Then
                                Geometry(i, j).IsActive = False
                                Geometry(i, j).IsBottom = False
                                Geometry(i, j).IsTop = True
                            ElseIf Geometry(i, j).Y = MC.Z Then
                                Geometry(i, j).IsActive = False
                                Geometry(i, j).IsBottom = True
                                Geometry(i, j).IsTop = False
                            End If

                        Case 23
                            If Geometry(i, j).Y < MC.Z Then
                                Geometry(i, j).IsActive = False
                                Geometry(i, j).IsBottom = False
                                Geometry(i, j).IsTop = True
                            ElseIf Geometry(i, j).Y = MC.Z Then
                                Geometry(i, j).IsActive = False
                                Geometry(i, j).IsBottom = True
                                Geometry(i, j).IsTop = False
                            End If
                    End Select

                End If

            Next
        Next

        ' Each row with a boundary column above 0 copies that column's X into columns 0 through
        ' iRight(i) - 1. Example: iRight(4) = 3 with X = 2.7 at (4, 3) gives X = 2.7 at (4, 0),
        ' (4, 1) and (4, 2). The last row is not aligned.
        For i = 0 To M - 1
            If iRight(i) > (0) Then
                For j = 0 To iRight(i) - 1
                    Geometry(i, j).X = Geometry(i, iRight(i)).X
                Next

            End If
        Next

    End Sub

    ''' <summary>
    ''' Marks material 18 and 23 nodes that lie above both MC.Z and NodeY(0) as fixed-level nodes,
    ''' with H and Cohesion at max(Y, MC.PrimaryValue).
    ''' </summary>
    Sub RT_Wall_DrainBackFace(ByRef case_inputmode As Integer, ByRef Geometry(,) As FlowNode, ByRef MC As AnalysisOptions, ByVal Xb As Double, ByRef Defined_Geo As WallStressCalculator.WallData)

        Dim i, j As Integer

        For i = 0 To Geometry.GetUpperBound(1)

            For j = 0 To Geometry.GetUpperBound(0)

                ' The test does not depend on the node, so either every node is checked or none
                ' is.
                If MC.Z > MC.PrimaryValue Then

                    Dim Xf As Double = Defined_Geo.NodeY(0)
                    If (Geometry(i, j).Material = 18 Or Geometry(i, j).Material = 23) Then
                        If Geometry(i, j).Y > MC.Z Then
                            'FIRST FIND INTERSECTION WITH DRAIN EL OF WALL
                            If Geometry(i, j).Y > Xf Then
                                Geometry(i, j).IsTop = True
                                Geometry(i, j).IsBottom = True
                                ' Example: Y = 6 and PrimaryValue = 4 give H = 6. A node never
                                ' gets a level below its own Y here.
                                Geometry(i, j).H = Math.Max(Geometry(i, j).Y, MC.PrimaryValue)
                                Geometry(i, j).Cohesion = Geometry(i, j).H

                            End If

                        End If

                    End If

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Snaps one node in each row onto the lower of the water level and the ground surface, and
    ''' records that node in iRight. It then places a node at the wall crossing of the water Z level
    ''' and raises inactive nodes onto a flat wall base.
    ''' </summary>
    Sub Third_Round_Refine_GW_RT_Wal(ByVal Case_InputMode As Integer, ByRef Defined_Geo As WallStressCalculator.WallData, ByRef RES As WallAnalysis.RetainingWall, ByRef Geometry(,) As FlowNode, ByRef XYZmesh As StageListHelpers.StageSettings, ByRef MC As AnalysisOptions, ByRef iRight() As Integer, ByRef Boundaries As CountryLookup.ProjectModel)

        'check if surface is updated after GW model
        'first check upper point layers from top
        'search for the cells inside the wall area
        Dim M As Integer = Geometry.GetUpperBound(1)
        Dim N As Integer = Geometry.GetUpperBound(0)
        Dim Y1, Y2, Xat As Double
        Dim Xf, Yf As Double
        Dim i As Integer
        Dim j As Integer, Ywt As Double

        For i = 0 To M
            For j = 0 To N - 1

                Y1 = Geometry(i, j).Y
                Y2 = Geometry(i, j + 1).Y
                'check if the j point is not pop out of the surface
                Ywt = Y_water(Case_InputMode, XYZmesh.WaterData, Geometry(i, j).X, XYZmesh.RightSurface(1).X)
                ' Ywt is the lower of the water level and the surface at the node's X, so the
                ' snapped node never stands above the surface.
                Ywt = Math.Min(Ywt, SurfaceCalculations.Y_Surface(Case_InputMode, Geometry(i, j).X, XYZmesh, RES, Boundaries, True))

                ' A bracket is found where Y falls from column j to j + 1 across Ywt.
                If (Y1 >= Ywt) = True And (Ywt >= Y2) = True Then

                    ' The closer of the two nodes takes Ywt, and a tie goes to j + 1. Example: Y1
                    ' = 5, Y2 = 4 and Ywt = 4.8 give 0.2 < 0.8, so node j moves and iRight(i) = j.
                    If ((Y1 - Ywt) < (Ywt - Y2)) = True Then
                        Geometry(i, j).Y = Ywt
                        Geometry(i, j).IsTop = True
                        Geometry(i, j).H = Ywt
                        Geometry(i, j).Cohesion = Ywt
                        iRight(i) = j
                        Exit For
                    Else
                        Geometry(i, j + 1).Y = Ywt
                        Geometry(i, j + 1).IsTop = True
                        Geometry(i, j + 1).H = Ywt
                        Geometry(i, j + 1).Cohesion = Ywt
                        iRight(i) = (j + 1)
                        Exit For
                    End If

                End If

            Next
        Next

        'now check for the top of the wall

        Yf = XYZmesh.WaterData.Z
        Xat = XYZmesh.WaterData.PrimaryValue

        ' Xf and Xat are overwritten with the wall X limits at level Yf.
        WallStressCalculator.Find_RT_Xlimits_AtEL(Defined_Geo, Yf, Xf, Xat)
        Dim NN As Integer = N
        ' The search uses the first column whose row 1 node lies exactly at Yf, and the first row
        ' pair in that column that brackets Xf. The node moves to (Xf, Yf), and the GoTo leaves
        ' both loops after the first move.
        For j = 1 To NN
            If Geometry(1, j).Y = Yf Then

                For i = 0 To M - 1
                    If Geometry(i, j).X < Xf And Geometry(i + 1, j).X > Xf Then
                        Geometry(i + 1, j).X = Xf
                        Geometry(i + 1, j).Y = Yf
                        Geometry(i + 1, j).IsTop = True
                        Geometry(i + 1, j).Cohesion = Yf
                        Geometry(i + 1, j).H = Yf
                        Geometry(i + 1, j).IsActive = True
                        GoTo Fist_Pipe
                    End If
                Next

            End If
        Next

Fist_Pipe:

        ' This runs only when wall points 0 and 3 share Y, and point 3 lies right of point 0 and of RES.X.
        If Defined_Geo.NodeX(0) < Defined_Geo.NodeX(3) And Defined_Geo.NodeY(3) = Defined_Geo.NodeY(0) And Defined_Geo.NodeX(3) > RES.X Then
            For i = 0 To M
                For j = N To 1 Step -1
                    ' This finds the node where column j first drops below NodeY(0) between the
                    ' wall X of points 0 and 3, with the node at j - 1 still above.
                    If Geometry(i, j).X > Defined_Geo.NodeX(0) And Geometry(i, j).X < Defined_Geo.NodeX(3) And Geometry(i, j).Y < Defined_Geo.NodeY(0) And Geometry(i, j - 1).Y > Defined_Geo.NodeY(0) Then

                        ' Only inactive nodes are raised onto NodeY(0) and given level MC.Z.
                        If Not Geometry(i, j).IsActive Then

                            Geometry(i, j).IsActive = True
                            Geometry(i, j).Y = Defined_Geo.NodeY(0)
                            Geometry(i, j).IsBottom = True
                            Geometry(i, j).IsTop = True
                            Geometry(i, j).Cohesion = MC.Z
                            Geometry(i, j).H = MC.Z
                            ' ReDim Preserve keeps the existing entries and grows both arrays to
                            ' indices 0 to 3. Nodes then hold row indices and Edges hold column
                            ' indices of the neighbours.
                            ReDim Preserve Geometry(i, j).Nodes(3)
                            ReDim Preserve Geometry(i, j).Edges(3)

                            Geometry(i, j).Nodes(1) = i + 1
                            Geometry(i, j).Nodes(0) = i
                            Geometry(i, j).Nodes(3) = i - 1
                            Geometry(i, j).Edges(1) = j
                            Geometry(i, j).Edges(0) = j - 1
                            Geometry(i, j).Edges(3) = j
                            Geometry(i, j).IsBase = True

                        End If

                    End If
                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Fixes boundary nodes where a flat wall base meets the grid. It activates nodes on the base,
    ''' sets levels on either side of the wall's X limits at each node's Y, and then recentres
    ''' bottom nodes that dip below the node before them in the column.
    ''' </summary>
    Sub Fourth_Round_CheckCF_ATline1(ByVal Case_InputMode As Integer, ByRef Defined_Geo As WallStressCalculator.WallData, ByRef RES As WallAnalysis.WallSolver, ByRef Geometry(,) As FlowNode, ByRef XYZmesh As StageListHelpers.StageSettings, ByRef MC As AnalysisOptions)

        Dim M As Integer = Geometry.GetUpperBound(1)
        Dim N As Integer = Geometry.GetUpperBound(0)
        Dim iOther, jOther As Integer
        Dim X1, X2 As Double
        'CHECK IF CF TRANSITION TO THE RT WALL INTERSECTION
        Dim i, j As Integer
        ' This runs only when wall points 0 and 3 share Y, point 3 lies right of point 0, and the
        ' solver's x lies left of NodeX(3).
        If Defined_Geo.NodeX(0) < Defined_Geo.NodeX(3) And Defined_Geo.NodeY(3) = Defined_Geo.NodeY(0) Then
            If RES.RES.x < Defined_Geo.NodeX(3) Then

                For i = 0 To M
                    For j = 0 To N
                        ' Bottom nodes on the base level strictly between the wall X of points 0
                        ' and 3 get code 0. If neighbour 3 is already bottom or active, the link
                        ' is redirected to (i, j - 1).
                        If Geometry(i, j).IsBottom And Geometry(i, j).Y = Defined_Geo.NodeY(0) And Geometry(i, j).X > Defined_Geo.NodeX(0) And Geometry(i, j).X < Defined_Geo.NodeX(3) Then
                            Geometry(i, j).IsActive = True
                            Call Set_StandardGWTboundary_RT_Wall(Defined_Geo, Geometry, i, j, 0)
                            iOther = Geometry(i, j).Nodes(3)
                            jOther = Geometry(i, j).Edges(3)
                            If Geometry(iOther, jOther).IsBottom Or Geometry(iOther, jOther).IsActive = True Then
                                Geometry(i, j).Nodes(3) = i
                                Geometry(i, j).Edges(3) = j - 1
                            End If
                            Geometry(i, j).Cohesion = MC.Z
                            Geometry(i, j).H = MC.Z
                        ElseIf Math.Round(Geometry(i, j).X, 15) = Math.Round(Defined_Geo.NodeX(3), 15) And Math.Round(Geometry(i, j).Y, 15) = Math.Round(Defined_Geo.NodeY(3), 15) Then

                            Geometry(i, j).IsBottom = True
                            Geometry(i, j).IsActive = True
                            Geometry(i, j).Cohesion = MC.Z
                            Geometry(i, j).H = MC.Z
                            ' Nodes grows to four entries and Edges to three before the neighbour
                            ' indices are written.
                            ReDim Preserve Geometry(i, j).Nodes(3)
                            ReDim Preserve Geometry(i, j).Edges(2)
                            Geometry(i, j).Nodes(1) = i
                            Geometry(i, j).Nodes(0) = i + 1
                            Geometry(i, j).Edges(1) = j - 1
                            Geometry(i, j).Edges(0) = j
                            Call Set_StandardGWTboundary_RT_Wall(Defined_Geo, Geometry, i, j, 23)

                        End If
                        ' Nodes above both levels are switched off. Example: PrimaryValue = 3, Z =
                        ' 4.5 and Y = 5 make the node inactive.
                        If Geometry(i, j).Y > Math.Max(MC.PrimaryValue, MC.Z) Then
                            Geometry(i, j).IsActive = False
                        End If

                        ' IsArec is true when the wall has X limits X1 and X2 at the node's Y.
                        ' Only those nodes get the left and right level rules below.
                        Dim IsArec = WallStressCalculator.Find_RT_Xlimits_AtEL(Defined_Geo, Geometry(i, j).Y, X1, X2)
                        If IsArec Then
                            Dim kl As Integer = WallStressCalculator.Detect_RT_Wall_POS(Defined_Geo, Geometry(i, j).X, Geometry(i, j).Y)
                            If i > 1 Then
                                If kl = 1 And Geometry(i - 1, j).X < X1 And j < 0 = 1 Then
                                    If Geometry(i, j).Y > Defined_Geo.NodeY(3) Then
                                        Geometry(i, j).X = X1
                                        Call Set_StandardGWTboundary_RT_Wall(Defined_Geo, Geometry, i, j, 18)
                                        Geometry(i, j).IsBottom = True
                                        Geometry(i, j).IsActive = True
                                    End If
                                End If
                            End If

                            If Geometry(i, j).X <= X1 Then
                                ' Not Y <> MC.Z holds only when Y equals MC.Z exactly.
                                If Not Geometry(i, j).Y <> MC.Z Then

                                    Geometry(i, j).Y = MC.Z
                                    Geometry(i, j).Cohesion = MC.Z
                                    Geometry(i, j).H = MC.Z
                                    Geometry(i, j).IsTop = True
                                    Geometry(i, j).IsBottom = True

                                End If

                                If kl < 1 And Geometry(i, j).IsTop = True And Geometry(i, j).Y < MC.Z Then

                                    Geometry(i, j).IsActive = True
                                    Try

                                        Geometry(i, j).Nodes.GetUpperBound(1)

                                    Catch ex As Exception
                                        Call Set_StandardGWTboundary(Geometry, i, j, 1)
                                    End Try

                                End If

                            End If

                            ' Nodes at or right of X2 are moved onto level MC.PrimaryValue.
                            If Geometry(i, j).X >= X2 Then

                                Geometry(i, j).Y = MC.PrimaryValue
                                Geometry(i, j).Cohesion = MC.PrimaryValue
                                Geometry(i, j).H = MC.PrimaryValue
                                Geometry(i, j).IsTop = True
                                Geometry(i, j).IsBottom = True

                            End If

                        End If

                        ' And does not short-circuit, so Find_RT_Xlimits_AtEL always runs here and
                        ' refreshes X1 and X2 at the node's Y.
                        If Geometry(i, j).Y > Defined_Geo.NodeY(3) And WallStressCalculator.Find_RT_Xlimits_AtEL(Defined_Geo, Geometry(i, j).Y, X1, X2) Then
                            If Geometry(i, j).IsBottom = True And i > 1 And i < Geometry.GetUpperBound(1) Then
                                ' A zero in Nodes(3) is treated as unset and is pointed at (i + 1,
                                ' j + 1).
                                If Geometry(i, j).Nodes(3) = 0 Then

                                    Geometry(i, j).Nodes(3) = i + 1
                                    Geometry(i, j).Edges(3) = j + 1
                                End If
                            Else
                                ' Active nodes left of X1 and below MC.Z, away from the first rows
                                ' and columns, are switched off and given code 1.
                                If Geometry(i, j).X < X1 And Geometry(i, j).IsActive = True And Geometry(i, j).Y < MC.Z And i > 1 And j > 1 Then
                                    Geometry(i, j).IsActive = False
                                    Call Set_StandardGWTboundary(Geometry, i, j, 1)
                                End If
                            End If
                        End If

                    Next
                Next

                ' Columns run from N - 1 down to 3, so j - 1 and j + 1 stay in range and the node
                ' at j + 1 is read before this sweep changes it.
                For i = 0 To M

                    For j = N - 1 To 3 Step -1

                        If Geometry(i, j).IsActive = True And Geometry(i, j - 1).IsActive = True And Geometry(i, j).IsBottom = True And Geometry(i, j).Y < Geometry(i, j - 1).Y And Geometry(i, j).X < Defined_Geo.NodeX(3) Then

                            ' The node moves to the midpoint of its neighbours j - 1 and j + 1.
                            ' Example: (2, 5) and (2.4, 6) give (2.2, 5.5).
                            Geometry(i, j).Y = (Geometry(i, j - 1).Y + Geometry(i, j + 1).Y) / 2
                            Geometry(i, j).X = (Geometry(i, j - 1).X + Geometry(i, j + 1).X) / 2
                            Call Set_StandardGWTboundary(Geometry, i, j, 1)
                            Geometry(i, j).IsBottom = True
                            Geometry(i, j).IsActive = True

                            If Geometry(i, j).X < Defined_Geo.NodeX(3) Then
                                Geometry(i, j).IsBase = True

                                Geometry(i, j).Cohesion = MC.Z
                                Geometry(i, j).H = MC.Z
                            End If

                            Call Set_StandardGWTboundary(Geometry, i, j + 1, 0)

                            ' After code 1 is applied, neighbour 1 shifts to (iOther + 1, jOther -
                            ' 1) if it is already bottom or active.
                            iOther = Geometry(i, j).Nodes(1)
                            jOther = Geometry(i, j).Edges(1)
                            If Geometry(iOther, jOther).IsBottom Or Geometry(iOther, jOther).IsActive = True Then
                                Geometry(i, j).Nodes(1) = iOther + 1
                                Geometry(i, j).Edges(1) = jOther - 1
                            End If

                            ' The node at j + 1 also becomes an active bottom node. Left of
                            ' NodeX(3) it is base and takes level MC.Z.
                            Geometry(i, j + 1).IsBottom = True
                            Geometry(i, j + 1).IsActive = True

                            If Geometry(i, j).X < Defined_Geo.NodeX(3) Then
                                Geometry(i, j + 1).IsBase = True
                                Geometry(i, j + 1).Cohesion = MC.Z
                                Geometry(i, j + 1).H = MC.Z
                            End If

                        End If

                    Next

                Next

            End If
        End If

    End Sub

    ''' <summary>
    ''' Gives every node with material 0 or above a level and a boundary code. It then lays the
    ''' fixed-level edges of the grid, with a layout chosen by whether MC.Z is at least
    ''' MC.PrimaryValue. Here M comes from dimension 0 and N from dimension 1.
    ''' </summary>
    Sub Set_DefaultFlowBoundaries_RT_Wall(ByVal Case_InputMode As Integer, ByRef Defined_Geo As WallStressCalculator.WallData, ByRef RES As WallAnalysis.WallSolver, ByRef XYZmesh As StageListHelpers.StageSettings, ByRef Geometry(,) As FlowNode, ByRef MC As AnalysisOptions, ByVal Xb As Integer, ByVal i_end As Integer, ByVal j_end As Integer)

        Dim N As Integer = Geometry.GetUpperBound(1)
        Dim M As Integer = Geometry.GetUpperBound(0)
        Dim S As Double = MC.Z
        Dim C As Double = MC.PrimaryValue
        Dim min_X As Double = RES.RES.x
        Dim minY As Double = Defined_Geo.NodeY(1)
        min_X = RES.RES.x
        ' Same min_X rule as in Refine_RTwall_NyA: a flat wall base moves it out to NodeX(3).
        If Defined_Geo.NodeY(0) = Defined_Geo.NodeY(3) Then min_X = Math.Max(min_X, Defined_Geo.NodeX(3))
        'first move the holding y face BC
        Dim i, j As Integer
        Dim Yu As Double
        For i = 0 To M - 1
            For j = 0 To N - 1

                If Geometry(i, j).Material >= 0 Then

                    Call Set_StandardGWTboundary_RT_Wall(Defined_Geo, Geometry, i, j, Geometry(i, j).Material)
                    Geometry(i, j).IsBottom = True
                    ' Nodes at or left of min_X, or of material 18, take MC.Z. Nodes right of
                    ' min_X, or of material 2, take MC.PrimaryValue.
                    If (Geometry(i, j).X <= min_X = True) Or Geometry(i, j).Material = 18 Then
                        Yu = MC.Z
                    ElseIf (Geometry(i, j).X > min_X) Or Geometry(i, j).Material = 2 Then
                        Yu = MC.PrimaryValue
                    End If

                    ' H is never below the node's own Y. Example: Yu = 3 and Y = 4 give H = 4.
                    Geometry(i, j).H = Math.Max(Yu, Geometry(i, j).Y)
                    Geometry(i, j).Cohesion = Geometry(i, j).H
                    ' Galleries are checked only when there are more than one, and only for nodes
                    ' at level NodeY(1). A node whose X equals min_X plus a gallery sample is
                    ' marked IsSubmerged.
                    If Defined_Geo.Galleries.Count > 1 Then
                        If Math.Round(Geometry(i, j).Y, 15) = Math.Round(minY, 15) Then
                            For Each Gal In Defined_Geo.Galleries
                                For Each x In Gal.Samples
                                    If Math.Round(x + min_X, 15) = Math.Round(Geometry(i, j).X, 15) Then
                                        Geometry(i, j).IsSubmerged = True
                                        ' Example: CenterY = 1, minY = 0 and Radius = 0.3 give
                                        ' FrictionAngle = 0.7.
                                        Geometry(i, j).FrictionAngle = Gal.CenterY + minY - Gal.Radius
                                        ' Jumps past the remaining samples of this gallery and
                                        ' goes on to the next gallery.
                                        GoTo NextDrain
                                    End If
                                Next
NextDrain:
                            Next
                        End If
                    End If

                End If
            Next
        Next

        ' When S >= C, every node of index 0 takes S. Nodes of index M take C with code 15, and
        ' the corner (M, N) gets code 17.
        If S >= C Then

            'draw holding buard
            For j = 0 To N
                Geometry(0, j).IsTop = True
                Geometry(0, j).IsBottom = True
                Geometry(0, j).Cohesion = S
                Geometry(0, j).H = S
            Next
            'draw lower BC
            For j = 0 To N - 1
                Geometry(M, j).IsBottom = True
                Geometry(M, j).IsTop = True
                Geometry(M, j).Cohesion = C
                Geometry(M, j).H = C
                Call Set_StandardGWTboundary(Geometry, M, j, 15)
            Next

            Geometry(M, N).IsBottom = True
            Geometry(M, N).IsTop = True
            Geometry(M, N).Cohesion = C
            Geometry(M, N).H = C
            Call Set_StandardGWTboundary(Geometry, M, N, 17)
            'draw seepage face

            For i = 0 To M - 1

                Geometry(i, N).IsBottom = True
                Geometry(i, N).IsTop = True
                ' Along column N, nodes right of RES.RES.x take C and the rest take S, all with
                ' code 0.
                If Geometry(i, N).X > RES.RES.x Then
                    Geometry(i, N).Cohesion = C
                    Geometry(i, N).H = C
                Else
                    Geometry(i, N).Cohesion = S
                    Geometry(i, N).H = S
                End If

                Call Set_StandardGWTboundary(Geometry, i, N, 0)

            Next
        Else
            'check if there is a seepage face at right side

            'first move the second BC of upstream head
            'draw holding buard
            For j = 0 To N - 1
                ' Otherwise index 0 takes S with code 3 for j < N, and the corner (0, N) takes C
                ' with code 16.
                Geometry(0, j).IsTop = True
                Geometry(0, j).IsBottom = True
                Geometry(0, j).Cohesion = S
                Geometry(0, j).H = S
                Call Set_StandardGWTboundary(Geometry, 0, j, 3)
            Next
            'draw lower BC
            Geometry(0, N).IsBottom = True
            Geometry(0, N).IsTop = True
            Geometry(0, N).Cohesion = C
            Geometry(0, N).H = C
            Call Set_StandardGWTboundary(Geometry, 0, N, 16)

            'draw seepage face
            For j = 0 To N
                ' Index M takes C in every column. No boundary code is set in this loop.
                Geometry(M, j).IsBottom = True
                Geometry(M, j).IsTop = True
                Geometry(M, j).Cohesion = C
                Geometry(M, j).H = C
            Next

            For i = 0 To M - 1

                Geometry(i, N).IsBottom = True
                Geometry(i, N).IsTop = True
                If Geometry(i, N).X > RES.RES.x Then
                    Geometry(i, N).Cohesion = C
                    Geometry(i, N).H = C
                Else
                    Geometry(i, N).Cohesion = S
                    Geometry(i, N).H = S
                End If

                Call Set_StandardGWTboundary(Geometry, i, N, 0)

            Next

        End If

    End Sub

    ''' <summary>
    ''' Sets the standard proportion values of a retaining wall's flow node, depending on the
    ''' geometry: the wall's faces already stand in the node grid, so the node gets the same
    ''' proportions as Set_StandardGWTboundary gives it.
    ''' </summary>
    Public Sub Set_StandardGWTboundary_RT_Wall(ByRef Defined_Geo As WallStressCalculator.WallData, ByRef P(,) As FlowNode, ByVal I As Integer, ByVal J As Integer, ByVal Geometry As Integer)
        ' I, J and the code passed as Geometry go through unchanged. Defined_Geo is not read.
        Set_StandardGWTboundary(P, I, J, Geometry)
    End Sub

End Module
