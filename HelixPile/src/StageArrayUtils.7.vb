Imports DeepEngine.ArrayTransformation.Vector
Imports DeepEngine.GeoTechnical
Imports DeepEngine.PlaneAndSpace
Imports DeepEx
Imports DeepEngine

Partial Friend Module StageArrayUtils
    ' Support.Type as the support routines set it and the support form lists the modes: 0 the
    ' tieback, 1 the strut, 2 the raker.
    Private Enum supportType
        Sp = 1
        Raker = 2
    End Enum
    ' WallData.Type of the retaining wall whose supports are set at the wall's gradient depth below
    ' their elevation (no other file names its code: numbered 1, as the support types here start).
    Private Enum soilType
        RockLayer = 1
    End Enum


    ''' <summary>
    ''' Recomputes where each support starts (BaseOffset) and, in some cases, its free and fixed
    ''' lengths (Lfree, Lfix) from the current wall geometry, and writes the results straight onto
    ''' the Support objects in the list. A section with a single wall goes through one block keyed
    ''' on whether AutoLength is set, and a section with several walls goes through another keyed on
    ''' the wall indices. Every support then passes the slave-wall and soldier-pile checks and the
    ''' heel-block connection. CheckSupportElementCoordinates runs once after the loop.
    ''' </summary>
    Public Sub Recheck_SupportLengths(ByRef Supports As List(Of SoilReinforcement.Support), ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef MyLog As ProjectInfoHelper.ProjectInfo2, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ProjectParameters As CountryLookup.ProjectModel)
        ' An empty list returns before any wall section is read, so neither CheckEmptyTags nor
        ' CheckSupportElementCoordinates runs.
        If Supports.Count = 0 Then Exit Sub
        ' SupportCount is the last valid index, not the count, so the loop below runs `0 To
        ' SupportCount` with no off-by-one.
        Dim SupportCount As Integer = Supports.Count - 1
        Dim StageCount As Integer = Stages.Count - 1
        Dim SupportCounter As Integer
        Dim WallIndex As Integer
        Dim WallIndexEnd As Integer
        Dim R_Xcos As Double
        Dim ExcavationSide As Double

        ' Wall section 0 supplies the "right" berm width and stepped berm. Most offsets below
        ' reuse these values even when the support belongs to another wall.
        Dim WallRightSTPB As Double = designSection.GetWallSection(0, ProjectParameters).RightSteppedBerm
        Dim WallRightBermWidth As Double = designSection.GetWallSection(0, ProjectParameters).BermWidth
        Dim WallLeftSTPB As Double
        Dim WallLeftBermWidth As Double
        ' Section 1 supplies the "left" berm values only when GetNumberOfWalls is above zero.
        ' Otherwise both stay 0, which matters where cases add WallLeftBermWidth.
        If (designSection.GetNumberOfWalls > 0) Then
            WallLeftSTPB = designSection.GetWallSection(1, ProjectParameters).RightSteppedBerm
            WallLeftBermWidth = designSection.GetWallSection(1, ProjectParameters).BermWidth
        End If

        designSection.CheckEmptyTags()
        Dim Soil_NodeCount As Integer
        ' GetUpperBound picks the last point of stage 0's right surface. Stage 0 must exist and
        ' its surface must hold at least one point, or the index in the next line fails.
        Dim SoilIndex As Integer = Stages.Item(0).RightSurface.GetUpperBound(0)
        ' The horizontal span from the wall's berm edge out to the surface's last point. For
        ' example, a surface end X of 30, wall X of 10, berm 2 and stepped berm 1 give 30 - 10 - 2
        ' - 1 = 17. It becomes Lfree for types 1 and 3 in the auto-length path.
        ExcavationSide = Stages.Item(0).RightSurface(SoilIndex).X - designSection.Walls(0).MyWall.X - WallRightBermWidth - WallRightSTPB

        For SupportCounter = 0 To SupportCount Step +1
            WallIndex = Supports.Item(SupportCounter).WallIndex
            WallIndexEnd = Supports.Item(SupportCounter).WallIndexEnd
            ' Cosine of the support angle in degrees. The 0.999 threshold used throughout is met
            ' only within about 2.56 degrees of 0 (acos 0.999 ≈ 0.0447 rad). Type 3 reads this
            ' value, while the other cases recompute the same cosine inline.
            R_Xcos = Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180)

            ' VB's And evaluates both sides. A support attached to no wall at either end is
            ' reassigned to wall 0 on the object itself, and that change persists after the call.
            If Supports.Item(SupportCounter).WallIndex < 0 And Supports.Item(SupportCounter).WallIndexEnd < 0 Then
                Supports.Item(SupportCounter).WallIndex = 0
            End If
            Soil_NodeCount = 0
            ' The single-wall path: every offset below is measured from wall 0's X, whatever
            ' WallIndex the support holds.
            If designSection.GetNumberOfWalls = 0 Then
                ' Not applies to the whole comparison, so this block runs only when wall 0 is not
                ' an RT wall.
                If Not designSection.Walls(0).MyWall.UseRT_Wall = True Then
                    ' AutoLength is read at index 0, since Soil_NodeCount was just reset. True
                    ' means the lengths are derived here, and the auto cases also set Lfree for
                    ' types 1 and 3.
                    If Supports.Item(SupportCounter).AutoLength(Soil_NodeCount) = True Then
                        If designSection.Walls(0).MyWall.UseRT_Wall = True Then
                            GoTo CheckCoordinates
                        End If
                        ' Types not listed in this Select keep their existing BaseOffset.
                        Select Case Supports(SupportCounter).Type
                            Case Is = 0 'Walij - left wall
                                ' Type 0 starts at the berm edge (wall X plus berm width plus
                                ' stepped berm). It moves back to the wall face only when the
                                ' angle is more than about 2.56 degrees off horizontal, which is
                                ' the opposite sense from types 8–10 below.
                                Supports.Item(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + WallRightBermWidth + WallRightSTPB
                                If Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) < 0.999 Then
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X
                                End If

                            Case 8, 9, 10
                                ' Near-horizontal supports of types 8–10 sit on the wall face, and
                                ' all others sit at the berm edge. The RT override below can
                                ' replace either value.
                                If Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) > 0.999 Then
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X
                                Else
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + WallRightBermWidth + WallRightSTPB
                                End If
                                ' When the support's own wall is an RT wall, its tie-rod outline
                                ' is cut at the support elevation, and the crossing X values
                                ' replace BaseOffset.
                                If (designSection.Walls(Supports(SupportCounter).WallIndex).MyWall.UseRT_Wall = True) Then
                                    WallIndex = Supports(SupportCounter).WallIndex
                                    Dim X1, X2 As Double
                                    Dim Y As Double = Supports(SupportCounter).Elevation
                                    ' For the rock-layer tie-rod type, the cut elevation is raised
                                    ' by the wall's R_WgradientDepth. For example, an elevation of
                                    ' -3 with a depth of 0.5 is cut at -2.5.
                                    If (designSection.Walls(Supports(SupportCounter).WallIndex).TieRods.Type = soilType.RockLayer) Then
                                        Y += designSection.Walls(Supports(SupportCounter).WallIndex).MyWall.R_WgradientDepth
                                    End If
                                    ' X1 and X2 are filled by the call. X1 is used for
                                    ' near-horizontal angles and X2 for the rest. If the call
                                    ' returns False, the offset set just above stays.
                                    If (GeometryHelpers.Inter_ClosedPath_Y(designSection.Walls(WallIndex).TieRods.NodeX, designSection.Walls(WallIndex).TieRods.NodeY, X1, X2, Y)) Then
                                        If Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) > 0.999 Then
                                            Supports(SupportCounter).BaseOffset = X1
                                        Else
                                            Supports(SupportCounter).BaseOffset = X2
                                        End If
                                    End If
                                End If
                            Case Is = 1 'Spertim Horizontal
                                ' An angle strictly between 179 and 181 degrees counts as
                                ' horizontal pointing back, so the strut starts at the wall face.
                                ' Any other angle starts at the berm edge.
                                If Supports(SupportCounter).Angle > 179 And Supports(SupportCounter).Angle < 181 Then
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X
                                Else
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + WallRightBermWidth + WallRightSTPB
                                End If
                                ' Multiplying by 1 leaves ExcavationSide unchanged. Rounding to 3
                                ' decimals keeps Lfree at millimetre precision when the units are
                                ' metres, for example 17.12345 → 17.123.
                                Supports(SupportCounter).Lfree = Math.Round(1 * ExcavationSide, 3)
                            Case Is = 2 'Spertim inclined
                                If Supports(SupportCounter).Angle > 179 And Supports(SupportCounter).Angle < 181 Then
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X
                                Else
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + WallRightBermWidth + WallRightSTPB
                                End If

                            Case Is = 3 'Trau i anazhvesuar
                                ' Type 3 sets the berm-edge offset and Lfree first, then moves the
                                ' offset back to the wall face when R_Xcos exceeds 0.999. Lfree is
                                ' not reduced by that move.
                                Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + WallRightBermWidth + WallRightSTPB
                                Supports(SupportCounter).Lfree = Math.Round(1 * ExcavationSide, 3)
                                If R_Xcos > 0.999 Then
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X
                                End If
                            Case Is = 4 'Bypasi Vertikal
                                ' Types 4 and 5 start at three quarters of the berm plus stepped
                                ' berm. For example, berm 2 and stepped berm 1 give wall X + 2.25.
                                Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + 0.75 * (WallRightBermWidth + WallRightSTPB)
                            Case Is = 5 'Bypasi Inklinuar
                                Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + 0.75 * (WallRightBermWidth + WallRightSTPB)
                        End Select

                    Else
                        ' The manual-length path uses the same offset rules as above but never
                        ' touches Lfree, and type 7 is handled together with type 2.
                        Select Case Supports(SupportCounter).Type
                            Case Is = 0 'Walij - left wall
                                If (Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) < 0.999) Then
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X
                                Else
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + WallRightBermWidth + WallRightSTPB
                                End If
                            Case 8, 9, 10
                                If (Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) > 0.999) Then
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X
                                Else
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + WallRightBermWidth + WallRightSTPB
                                End If
                                If (designSection.Walls(Supports(SupportCounter).WallIndex).MyWall.UseRT_Wall = True) Then
                                    WallIndex = Supports(SupportCounter).WallIndex
                                    Dim X1, X2 As Double
                                    Dim Y As Double = Supports(SupportCounter).Elevation
                                    If (designSection.Walls(Supports(SupportCounter).WallIndex).TieRods.Type = soilType.RockLayer) Then
                                        Y += designSection.Walls(Supports(SupportCounter).WallIndex).MyWall.R_WgradientDepth
                                    End If
                                    If (GeometryHelpers.Inter_ClosedPath_Y(designSection.Walls(WallIndex).TieRods.NodeX, designSection.Walls(WallIndex).TieRods.NodeY, X1, X2, Y) = True) Then
                                        If Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) > 0.999 Then
                                            Supports(SupportCounter).BaseOffset = X1
                                        Else
                                            Supports(SupportCounter).BaseOffset = X2
                                        End If
                                    End If
                                End If

                            Case Is = 1 'Spertim Horizontal
                                If Supports(SupportCounter).Angle > 179 And Supports(SupportCounter).Angle < 181 Then
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X
                                Else
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + WallRightBermWidth + WallRightSTPB
                                End If
                            Case Is = 2, 7  'Spertim inclined
                                If Supports(SupportCounter).Angle > 179 And Supports(SupportCounter).Angle < 181 Then
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X
                                Else
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + WallRightBermWidth + WallRightSTPB
                                End If
                            ' Same two-step offset as the auto type 3 case: berm edge first, then
                            ' the wall face when near horizontal.
                            Case Is = 3 'Trau i anazhvesuar
                                Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + WallRightBermWidth + WallRightSTPB
                                If (R_Xcos > 0.999) Then
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X
                                End If
                            Case Is = 4 'Bypasi Vertikal
                                Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + 0.75 * (WallRightBermWidth + WallRightSTPB)
                            Case Is = 5 'Bypasi Inklinuar
                                Supports(SupportCounter).BaseOffset = designSection.Walls(0).MyWall.X + 0.75 * (WallRightBermWidth + WallRightSTPB)
                        End Select
                    End If
                    ' For a battered wall, the face shifts with depth. BaseOffset grows by (Top −
                    ' Elevation) × tan(BetaWall). For example, Top 0, elevation -4 and BetaWall 5°
                    ' add 4 × 0.0875 = 0.35. This applies to both the auto and manual paths.
                    If designSection.Walls(0).MyWall.WallIsInclined = True Then
                        Supports.Item(SupportCounter).BaseOffset += (designSection.Walls(0).MyWall.Top - Supports.Item(SupportCounter).Elevation) * Math.Tan(designSection.Walls(0).MyWall.BetaWall * Math.PI / 180)
                    End If
                End If
            Else
                ' The multi-wall path, taken when the support's own wall is an RT wall. Only types
                ' 0, 2 and 18–21 change here, and every other type keeps its values.
                If designSection.MyWall(Supports(SupportCounter).WallIndex).UseRT_Wall = True Then
                    Select Case Supports(SupportCounter).Type
                        ' Types 18–21 use the same tie-rod cut as types 8–10: X1 when near
                        ' horizontal, X2 otherwise.
                        Case 18 To 21 '<>Pali nga e anj epjeser me ngjit me rt
                            If (designSection.Walls(Supports(SupportCounter).WallIndex).MyWall.UseRT_Wall = True) Then
                                WallIndex = Supports(SupportCounter).WallIndex
                                Dim X1, X2 As Double
                                Dim Y As Double = Supports(SupportCounter).Elevation
                                If (designSection.Walls(Supports(SupportCounter).WallIndex).TieRods.Type = soilType.RockLayer) Then
                                    Y += designSection.Walls(Supports(SupportCounter).WallIndex).MyWall.R_WgradientDepth
                                End If
                                If GeometryHelpers.Inter_ClosedPath_Y(designSection.Walls(WallIndex).TieRods.NodeX, designSection.Walls(WallIndex).TieRods.NodeY, X1, X2, Y) Then
                                    If (Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) > 0.999) Then
                                        Supports(SupportCounter).BaseOffset = X1
                                    Else
                                        Supports(SupportCounter).BaseOffset = X2
                                    End If
                                End If
                            End If
                        Case 0, 2 ' Nese eshte i anazhvesuar dhe inclined
                            ' Both end walls must be RT walls. The result depends on the wall at
                            ' WallIndexEnd as well as the start wall.
                            If designSection.Walls(Supports(SupportCounter).WallIndex).MyWall.UseRT_Wall = True And designSection.Walls(Supports(SupportCounter).WallIndexEnd).MyWall.UseRT_Wall = True Then
                                Dim IsopachElevations() As Double
                                ' BaseOffset becomes the largest value returned for the start
                                ' wall's outline. The same array is then refilled for the end
                                ' wall, and Lfree is its smallest value minus BaseOffset. For
                                ' example, {3, 5} and {12, 14} give BaseOffset 5 and Lfree 7. If a
                                ' call fails, the earlier value is kept.
                                If GeometryHelpers.Inter_ClosedPath_MultiYatX(designSection.Walls(Supports(SupportCounter).WallIndex).TieRods.NodeY, designSection.Walls(Supports(SupportCounter).WallIndex).TieRods.NodeX, IsopachElevations, Supports(SupportCounter).Elevation, True) And IsopachElevations IsNot Nothing Then
                                    Supports(SupportCounter).BaseOffset = GeometryHelpers.Array_FindMax(IsopachElevations)
                                End If
                                If GeometryHelpers.Inter_ClosedPath_MultiYatX(designSection.Walls(Supports(SupportCounter).WallIndexEnd).TieRods.NodeY, designSection.Walls(Supports(SupportCounter).WallIndexEnd).TieRods.NodeX, IsopachElevations, Supports(SupportCounter).Elevation, True) And IsopachElevations IsNot Nothing Then
                                    Supports(SupportCounter).Lfree = GeometryHelpers.Array_FindMin(IsopachElevations) - Supports(SupportCounter).BaseOffset
                                End If
                            End If
                    End Select

                Else
                    ' Non-RT multi-wall cases are tried in order. A type 3 non-pile support is
                    ' handled first and skips all the index-based blocks further down.
                    If (Supports.Item(SupportCounter).Type = 3 And Supports.Item(SupportCounter).IsPile = 0) Then
                        If R_Xcos > 0.999 Then
                            Supports(SupportCounter).BaseOffset = designSection.MyWall(Supports(SupportCounter).WallIndex).X
                        Else
                            If (Supports(SupportCounter).WallIndex >= 0) Then
                                ' Away from horizontal, the offset adds only the wall's own
                                ' section berm width, with no stepped berm. A negative WallIndex
                                ' leaves BaseOffset unchanged.
                                Supports(SupportCounter).BaseOffset = designSection.MyWall(Supports(SupportCounter).WallIndex).X + designSection.GetWallSection(Supports(SupportCounter).WallIndex, ProjectParameters).BermWidth
                            End If
                        End If
                    ElseIf (Supports.Item(SupportCounter).Type = 2 And Supports.Item(SupportCounter).IsPile = 0) AndAlso Supports(SupportCounter).WallIndexEnd < 0 Then 'Pali 
                        If R_Xcos > 0.999 Then
                            Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X
                        Else
                            Select Case Supports(SupportCounter).WallIndex
                                Case Is = 0
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + WallRightBermWidth + WallRightSTPB
                                Case Is = 1
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + WallLeftBermWidth + WallLeftSTPB
                            End Select
                        End If
                        ' The same battered-wall shift as in the single-wall path, taken from the
                        ' support's own wall.
                        If designSection.Walls(WallIndex).MyWall.WallIsInclined = True Then
                            Supports.Item(SupportCounter).BaseOffset += (designSection.Walls(WallIndex).MyWall.Top - Supports.Item(SupportCounter).Elevation) * Math.Tan(designSection.Walls(WallIndex).MyWall.BetaWall * Math.PI / 180)
                        End If
                    Else
                        ' In VB, True compares as -1 and False as 0, so `(x < 0) = 0` means x >=
                        ' 0. This block covers a support fixed to one wall with no end wall.
                        If (Supports.Item(SupportCounter).WallIndex < 0) = 0 And Supports.Item(SupportCounter).WallIndexEnd < 0 Then
                            ' The berm width comes from this wall's own section, but the stepped
                            ' berm is still WallRightSTPB from section 0.
                            Dim BermWidth As Double = designSection.GetWallSection(WallIndex, ProjectParameters).BermWidth
                            Select Case Supports.Item(SupportCounter).Type
                                Case Is = 0 'Walij - left wall
                                    If Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) < 0.999 Then
                                        Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X
                                    Else
                                        Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + BermWidth + WallRightSTPB
                                    End If
                                Case 8, 9, 10
                                    If (Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) > 0.999) Then
                                        Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X
                                    Else
                                        Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + WallRightBermWidth + WallRightSTPB
                                    End If
                                    If (designSection.Walls(Supports(SupportCounter).WallIndex).MyWall.UseRT_Wall = True) Then
                                        Dim X1, X2 As Double
                                        Dim Y As Double = Supports(SupportCounter).Elevation
                                        If (designSection.Walls(Supports(SupportCounter).WallIndex).TieRods.Type = soilType.RockLayer) Then
                                            Y += designSection.Walls(Supports(SupportCounter).WallIndex).MyWall.R_WgradientDepth
                                        End If
                                        If (GeometryHelpers.Inter_ClosedPath_Y(designSection.Walls(WallIndex).TieRods.NodeX, designSection.Walls(WallIndex).TieRods.NodeY, X1, X2, Y) = True) Then
                                            If Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) > 0.999 Then
                                                Supports(SupportCounter).BaseOffset = X1
                                            Else
                                                Supports(SupportCounter).BaseOffset = X2
                                            End If
                                        End If
                                    End If
                                Case Is = 1 'Spertim Horizontal
                                    ' Type 1 here uses the cosine test (wall face within about
                                    ' 2.56 degrees of horizontal) rather than the 179–181 degree
                                    ' window used in the single-wall path.
                                    If Math.Cos(Supports(SupportCounter).Angle * Math.PI / 180) >= 0.999 Then
                                        Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X
                                    Else
                                        Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + BermWidth + WallRightSTPB
                                    End If
                                Case Is = 2, 7 'Spertim Inclinuar
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + BermWidth + WallRightSTPB
                                Case Is = 3 'Trau i anazhvesuar
                                    ' Type 3 defaults to the wall face and moves to the berm edge
                                    ' only when R_Xcos is below 0.999, which is the same outcome
                                    ' as the two-step form above.
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X
                                    If R_Xcos < 0.999 Then
                                        Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + BermWidth + WallRightSTPB
                                    End If
                                Case Is = 4 'Bypasi Vertikal
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + 0.75 * (BermWidth + WallRightSTPB)
                                Case Is = 5 'Bypasi Inklinuar
                                    Supports(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + 0.75 * (BermWidth + WallRightSTPB)
                            End Select
                            If designSection.Walls(WallIndex).MyWall.WallIsInclined = True Then
                                Supports.Item(SupportCounter).BaseOffset += (designSection.Walls(WallIndex).MyWall.Top - Supports.Item(SupportCounter).Elevation) * Math.Tan(designSection.Walls(WallIndex).MyWall.BetaWall * Math.PI / 180)
                            End If
                        End If
                        If (Supports.Item(SupportCounter).WallIndex < 0) = 0 And (Supports.Item(SupportCounter).WallIndexEnd < 0) = 0 And (WallIndex = WallIndexEnd) = 0 Then 'Nese menga muri i pare punon me ngjit me rightwall
                            Dim WallLeftSTPB1 As Double = designSection.GetWallSection(WallIndex, ProjectParameters).LeftSteppedBerm
                            ' Despite its name, WallRightSTPB1 holds the end wall's
                            ' LeftSteppedBerm. WallLeftSTPB1 holds the start wall's.
                            Dim WallRightSTPB1 As Double = designSection.GetWallSection(Supports.Item(SupportCounter).WallIndexEnd, ProjectParameters).LeftSteppedBerm
                            Select Case Supports(SupportCounter).Type
                                Case Is = 0 'Walij - left wall
                                    Supports.Item(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X
                                    Supports.Item(SupportCounter).Lfix = 0.999
                                    ' Type 0 spans from the start wall face to the end wall face
                                    ' plus its stepped berm. For example, start X 0, end X 20 and
                                    ' stepped berm 1 give Lfree 21.
                                    Supports.Item(SupportCounter).Lfree = designSection.Walls(Supports.Item(SupportCounter).WallIndexEnd).MyWall.X + WallRightSTPB1 - designSection.Walls(WallIndex).MyWall.X
                                Case Is = 1, 3 'Spertim Horizontal
                                    ' Types 1 and 3 start past the start wall's stepped berm and
                                    ' end at the end wall face. For example, start X 0 with
                                    ' stepped berm 1.5 and end X 20 give BaseOffset 1.5 and Lfree
                                    ' 18.5. Types 4 and 5 are left unchanged.
                                    Supports.Item(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + WallLeftSTPB1
                                    Supports.Item(SupportCounter).Lfix = 0.999
                                    Supports.Item(SupportCounter).Lfree = designSection.Walls(Supports.Item(SupportCounter).WallIndexEnd).MyWall.X - designSection.Walls(WallIndex).MyWall.X - WallLeftSTPB1
                                Case Is = 2 'Spertim inclinuar
                                    Supports.Item(SupportCounter).BaseOffset = designSection.Walls(WallIndex).MyWall.X + WallRightSTPB
                                Case Is = 4 'Bypasi Vertikal
                                Case Is = 5 'Bypasi Inklinuar
                            End Select
                            ' `(Type > 2) = 0` limits this to types 0–2. When the start wall is
                            ' battered, BaseOffset shifts and Lfree is recomputed as the end wall
                            ' X minus the new offset, which replaces the value set in the Select
                            ' above.
                            If designSection.Walls(WallIndex).MyWall.WallIsInclined = True And (Supports.Item(SupportCounter).Type > 2) = 0 Then
                                Dim Addition As Double = (designSection.Walls(WallIndex).MyWall.Top - Supports.Item(SupportCounter).Elevation) * Math.Tan(designSection.Walls(WallIndex).MyWall.BetaWall * Math.PI / 180)
                                Supports.Item(SupportCounter).BaseOffset += Addition
                                Supports.Item(SupportCounter).Lfree = designSection.Walls(WallIndexEnd).MyWall.X - Supports.Item(SupportCounter).BaseOffset
                            End If
                            ' The end wall's own batter at the support elevation is then added to
                            ' Lfree, so both wall shifts are counted.
                            If designSection.Walls(WallIndexEnd).MyWall.WallIsInclined = True And (Supports.Item(SupportCounter).Type > 2) = 0 Then
                                Dim Addition As Double = (designSection.Walls(WallIndexEnd).MyWall.Top - Supports.Item(SupportCounter).Elevation) * Math.Tan(designSection.Walls(WallIndexEnd).MyWall.BetaWall * Math.PI / 180)
                                Supports.Item(SupportCounter).Lfree += Addition
                            End If
                        End If
                        If (Supports.Item(SupportCounter).WallIndex < Supports.Item(SupportCounter).WallIndexEnd) = 0 And (Supports.Item(SupportCounter).WallIndexEnd < 0) = 0 Then
                            Select Case Supports.Item(SupportCounter).Type
                                Case Is = 0 'Walij - left wall
                                    Supports.Item(SupportCounter).BaseOffset = designSection.Walls(WallIndexEnd).MyWall.X + WallLeftBermWidth
                                    Supports.Item(SupportCounter).Lfix = 0.999
                                    ' Type 0 starts at the end wall plus the left berm width.
                                    ' Lfree is the gap between that point and the start wall's
                                    ' berm edge. For example, 25 + 2 − 5 − 3 − 1 = 18. These berm
                                    ' values come from sections 0 and 1, not from the indexed
                                    ' walls.
                                    Supports.Item(SupportCounter).Lfree = designSection.Walls(WallIndexEnd).MyWall.X + WallLeftBermWidth - designSection.Walls(WallIndex).MyWall.X - WallRightBermWidth - WallRightSTPB
                                Case Is = 1 'Spertim Horizontal
                                    Supports.Item(SupportCounter).BaseOffset = designSection.Walls(WallIndexEnd).MyWall.X
                                    Supports.Item(SupportCounter).Lfix = 0.999
                                    Supports.Item(SupportCounter).Lfree = designSection.Walls(WallIndexEnd).MyWall.X - designSection.Walls(WallIndex).MyWall.X - WallRightBermWidth - WallRightSTPB
                                Case Is = 2 'Spertim inclinuar
                                    Supports.Item(SupportCounter).BaseOffset = designSection.Walls(WallIndexEnd).MyWall.X
                                Case Is = 3 'Spertim rrethor
                                    Supports.Item(SupportCounter).BaseOffset = designSection.Walls(WallIndexEnd).MyWall.X
                                    Supports.Item(SupportCounter).Lfix = 0.999
                                    Supports.Item(SupportCounter).Lfree = designSection.Walls(WallIndexEnd).MyWall.X - designSection.Walls(WallIndex).MyWall.X - WallRightBermWidth - WallRightSTPB
                                    ' When both walls are RT walls, the outline results replace
                                    ' the values just set: BaseOffset becomes the start wall's
                                    ' largest value, and Lfree becomes the end wall's smallest
                                    ' value minus that offset.
                                    If designSection.Walls(Supports(SupportCounter).WallIndex).MyWall.UseRT_Wall = True And designSection.Walls(Supports(SupportCounter).WallIndexEnd).MyWall.UseRT_Wall = True Then
                                        Dim IsopachElevations() As Double
                                        If GeometryHelpers.Inter_ClosedPath_MultiYatX(designSection.Walls(Supports(SupportCounter).WallIndex).TieRods.NodeX, designSection.Walls(Supports(SupportCounter).WallIndex).TieRods.NodeY, IsopachElevations, Supports(SupportCounter).Elevation, True) And IsopachElevations IsNot Nothing Then
                                            Supports(SupportCounter).BaseOffset = GeometryHelpers.Array_FindMax(IsopachElevations)
                                        End If
                                        If GeometryHelpers.Inter_ClosedPath_MultiYatX(designSection.Walls(Supports(SupportCounter).WallIndexEnd).TieRods.NodeX, designSection.Walls(Supports(SupportCounter).WallIndexEnd).TieRods.NodeY, IsopachElevations, Supports(SupportCounter).Elevation, True) And IsopachElevations IsNot Nothing Then
                                            Supports(SupportCounter).Lfree = GeometryHelpers.Array_FindMin(IsopachElevations) - Supports(SupportCounter).BaseOffset
                                        End If
                                    End If
                                Case Is = 4 'Bypasi Vertikal
                                Case Is = 5 'Bypasi Inklinuar
                                Case Is = 6 'Dioga
                                Case Is = 7 'Spertim inclinuar sipas stapit
                            End Select
                            ' For types 0–2, the end wall's batter moves BaseOffset and adds the
                            ' same amount to Lfree. The start wall's batter, applied next, is
                            ' subtracted from Lfree.
                            If (designSection.Walls(WallIndexEnd).MyWall.WallIsInclined = True And (Supports.Item(SupportCounter).Type > 2) = 0) Then
                                Dim Addition As Double = (designSection.Walls(WallIndexEnd).MyWall.Top - Supports.Item(SupportCounter).Elevation) * Math.Tan(designSection.Walls(WallIndexEnd).MyWall.BetaWall * Math.PI / 180)
                                Supports.Item(SupportCounter).BaseOffset += Addition
                                Supports.Item(SupportCounter).Lfree += Addition
                            End If
                            If (designSection.Walls(WallIndex).MyWall.WallIsInclined = True And (Supports.Item(SupportCounter).Type > 2) = 0) Then
                                Dim Addition As Double = (designSection.Walls(WallIndex).MyWall.Top - Supports.Item(SupportCounter).Elevation) * Math.Tan(designSection.Walls(WallIndex).MyWall.BetaWall * Math.PI / 180)
                                Supports.Item(SupportCounter).Lfree += -Addition
                            End If
                        End If
                    End If
                End If
            End If

CheckCoordinates:
            'Check For Slave Wall Elements
            BeamDrawing.CheckSupportCoordinatesWithSlaveWallElements(Supports(SupportCounter), designSection.Anchors, ProjectParameters.Walls)
            'Check for Rock layer between soldier piles when a cut block excavation is selected
            CheckSupportCoordinatesForSoldierPileCut(Supports(SupportCounter), designSection, ProjectParameters)
            Try
                ' Only types 1 and 2 (Sp and Raker) that are flagged as connected and hold an
                ' index of zero or more are attached to a footing.
                If (Supports(SupportCounter).Type = supportType.Sp Or Supports(SupportCounter).Type = supportType.Raker) AndAlso (Supports(SupportCounter).IsConnectedToHeelBlock = True And (Supports(SupportCounter).HeelBlockConnectionIndex < 0) = 0) Then
                    designSection.FootingList(Supports(SupportCounter).HeelBlockConnectionIndex).ConnectRakerSupportToHeelBlock(Supports(SupportCounter), designSection.ProjectInfo)
                End If
            Catch ex As Exception
                ' Any exception while connecting clears the link, setting IsConnectedToHeelBlock
                ' to False and the index to 0, so the loop carries on with the next support.
                Supports(SupportCounter).IsConnectedToHeelBlock = False
                Supports(SupportCounter).HeelBlockConnectionIndex = 0
            End Try
        Next
        ' Runs once after every support has been updated, so it sees the whole adjusted set.
        designSection.CheckSupportElementCoordinates()
    End Sub

    ''' <summary>
    ''' For each stage index of Stages, the right surface is handed to Copy_Surface as the source
    ''' for the same-index stage's LeftSurface in StagesLeftSide. StagesLeftSide must have at least
    ''' as many entries as Stages.
    ''' </summary>
    Public Sub CopyStageSurfaceRightSideToLeft(ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef StagesLeftSide As List(Of StageListHelpers.StageSettings))

        For StageCounter As Integer = 0 To Stages.Count - 1
            Copy_Surface(Stages.Item(StageCounter).RightSurface, StagesLeftSide.Item(StageCounter).LeftSurface)
        Next

    End Sub
    ''' <summary>
    ''' The mirror of the routine above: each stage's LeftSurface is the source for the same-index
    ''' RightSurface in StagesLeftSide, with the same requirement on list length.
    ''' </summary>
    Public Sub CopyStageSurfaceLeftSideToRight(ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef StagesLeftSide As List(Of StageListHelpers.StageSettings))

        For StageCounter As Integer = 0 To Stages.Count - 1
            Copy_Surface(Stages.Item(StageCounter).LeftSurface, StagesLeftSide.Item(StageCounter).RightSurface)
        Next


    End Sub
    ''' <summary>
    ''' For each stage, the water Z from Stages becomes PrimaryValue on the matching StagesLeftSide
    ''' stage. UseDifferentCenterWaterEL is switched off there, so that side uses this value rather
    ''' than a separate centre elevation. Both lists must align by index.
    ''' </summary>
    Public Sub PassLeftZSideWaterToRightZexc(ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef StagesLeftSide As List(Of StageListHelpers.StageSettings))

        For StageCounter As Integer = 0 To Stages.Count - 1
            StagesLeftSide.Item(StageCounter).WaterData.PrimaryValue = Stages.Item(StageCounter).WaterData.Z
            StagesLeftSide.Item(StageCounter).UseDifferentCenterWaterEL = False
        Next


    End Sub

End Module
