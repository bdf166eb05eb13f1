' Builds embankment geometry for a design section and merges it into the stage surfaces of its
' walls. FindEmbankmentBasePoints drops each side slope from the crest edges onto the ground
' profile and appends the two toe points to the caller's list. SetStageSurfacePointsForEmbankment
' takes an embankment profile and, for each wall's chosen stage, first inserts surface vertices at
' every profile X through Split_StageLine, then raises each vertex to the profile. The split must
' run before the raise so the profile's breakpoints become vertices that can be raised.
Partial Module SummaryTableBuilder

    Partial Public Class DesignSection

        Public Sub FindEmbankmentBasePoints(ByRef eCN As Integer, ByRef LeftBasePoint_Right As List(Of GraphDrawing2.DataPoint),
                                           ByRef d As CountryLookup.ProjectModel, ByRef mysec As EmbankmentTemplateModule.EmbankmentTemplate, ByRef zzz As Double, ByRef xxx As Double)
            Dim GroundSurfaceLevel_Right(), GroundSurfaceToSide_Right() As Double
            Dim SideSlope_Right, SideSlope_Left, newx, newz As Double
            Dim p, pr As GraphDrawing2.DataPoint
            Dim iP1, iP2 As Integer
            ' The ground profile for wall eCN is loaded once and used for both slope
            ' intersections.
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(eCN, Me, GroundSurfaceToSide_Right, GroundSurfaceLevel_Right, True)

            ' Slopes are rise over run. The right slope is passed negated, and the two searches
            ' below run in opposite directions (False, then True).
            SideSlope_Right = mysec.SLOPE_RIGHT_V / mysec.SLOPE_RIGHT_H
            SideSlope_Left = mysec.SLOPE_LEFT_V / mysec.SLOPE_LEFT_H


            ' Crest edges sit half the top width either side of xxx at level zzz. For example,
            ' xxx=10 and TOP_WIDTH=6 give 7 and 13.
            newx = xxx - mysec.TOP_WIDTH / 2
            newz = zzz
            If StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(newx, newz, SideSlope_Left, p.X, p.Y, GroundSurfaceToSide_Right,
                                                      GroundSurfaceLevel_Right, False,
                                                      iP1, iP2) Then
            Else
                ' If the slope line never meets the ground, the toe falls back to the crest edge,
                ' so a point is still appended.
                p.X = newx
                p.Y = newz
            End If
            ' Each call appends exactly two points: the left toe, then the right toe.
            LeftBasePoint_Right.Add(p)

            newx = xxx + mysec.TOP_WIDTH / 2
            newz = zzz
            If StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(newx, newz, -SideSlope_Right, pr.X, pr.Y, GroundSurfaceToSide_Right,
                                                      GroundSurfaceLevel_Right, True,
                                                      iP1, iP2) Then
            Else
                pr.X = newx
                pr.Y = newz
            End If
            LeftBasePoint_Right.Add(pr)

        End Sub


        Public Sub SetStageSurfacePointsForEmbankment(ByRef p As List(Of GraphDrawing2.DataPoint), ByRef stg As Integer,
                                                      ByRef d As CountryLookup.ProjectModel)

            Dim i, j, lb_EW, ub_EW As Integer
            Dim sur As StageListHelpers.StageSettings
            Dim xxx As Double

            ' The loop bound is inclusive, so wall indices 0 through GetNumberOfWalls() are all
            ' visited.
            lb_EW = GetNumberOfWalls()
            For i = 0 To lb_EW
                sur = Walls(i).Stages(stg)
                ub_EW = p.Count - 1
                For j = 0 To ub_EW
                    Split_StageLine(stg, p(j).X, sur, Walls(i).MyWall, d)
                Next

                ub_EW = sur.LeftSurface.GetUpperBound(0)
                For j = 0 To ub_EW
                    ' Where Find_VALatX finds no profile value at that X, the vertex keeps its Y.
                    ' Elsewhere the vertex takes the higher of the ground and the embankment.
                    If GeometryHelpers.Find_VALatX(p, sur.LeftSurface(j).X, xxx, 0) Then sur.LeftSurface(j).Y = Math.Max(sur.LeftSurface(j).Y, xxx)
                Next
                ub_EW = sur.RightSurface.GetUpperBound(0)
                For j = 0 To ub_EW
                    If GeometryHelpers.Find_VALatX(p, sur.RightSurface(j).X, xxx, 0) Then sur.RightSurface(j).Y = Math.Max(sur.RightSurface(j).Y, xxx)
                Next

            Next
        End Sub


        ''' <summary>
        ''' Inserts a vertex at xPoint into whichever side surface spans it. Its Y comes from the
        ''' current surface, so the surface shape is unchanged.
        ''' </summary>
        Private Sub Split_StageLine(ByRef stg As Integer, ByRef xPoint As Double, ByRef sur As StageListHelpers.StageSettings,
                                    ByRef d As WallAnalysis.RetainingWall, ByRef dd As CountryLookup.ProjectModel)
            Dim j, UB_L, UB_R, k, i_FoundLocation, i_nqu_Bef, i_b_Bef As Integer
            Dim aboveZ, pz As Double
            Dim bln_LeftOrigin As Boolean
            UB_R = sur.RightSurface.GetUpperBound(0)
            ' Any X outside the full left-to-right extent is ignored.
            If xPoint < sur.LeftSurface(0).X OrElse xPoint > sur.RightSurface(UB_R).X Then Exit Sub

            UB_L = sur.LeftSurface.GetUpperBound(0)

            If xPoint < sur.LeftSurface(UB_L).X Then bln_LeftOrigin = True
            ' If xPoint lies in both ranges, the right surface wins because this test runs second.
            If xPoint > sur.RightSurface(0).X Then bln_LeftOrigin = False


            ' Points in the gap between the last left vertex and the first right vertex are
            ' skipped.
            If bln_LeftOrigin = False And xPoint < sur.RightSurface(0).X Then Exit Sub

            If bln_LeftOrigin Then

                UB_L = sur.LeftSurface.GetUpperBound(0)
                For j = 0 To UB_L - 1
                    ' This is a half-open search. If no segment matches, i_FoundLocation stays 0.
                    If xPoint < sur.LeftSurface(j + 1).X And xPoint >= sur.LeftSurface(j).X = True Then
                        i_FoundLocation = j
                        Exit For
                    End If
                Next
                i_nqu_Bef = i_FoundLocation + 1

                If xPoint = sur.LeftSurface(i_FoundLocation + 1).X Or xPoint = sur.LeftSurface(i_FoundLocation).X Then
                Else
                    ' The height is read before the resize, so Y_Surface sees the original
                    ' surface.
                    aboveZ = SurfaceCalculations.Y_Surface(stg, xPoint, sur, d, dd, False)
                    ReDim Preserve sur.LeftSurface(UB_L + 1)
                    ' The tail is shifted upward from the end. For example, X {0,5,10} with xPoint
                    ' 7 finds segment 1, moves 10 to slot 3, and puts 7 in slot 2, giving
                    ' {0,5,7,10}.
                    For k = UB_L To i_FoundLocation + 1 Step -1
                        sur.LeftSurface(k + 1).X = sur.LeftSurface(k).X
                        sur.LeftSurface(k + 1).Y = sur.LeftSurface(k).Y
                    Next
                    sur.LeftSurface(i_nqu_Bef).X = xPoint
                    sur.LeftSurface(i_nqu_Bef).Y = aboveZ

                End If
            Else

                UB_R = sur.RightSurface.GetUpperBound(0)
                For j = 0 To UB_R - 1
                    ' Unlike the left search, this test is closed at both ends. An interior-vertex
                    ' X matches the earlier segment, and the equality check then skips it.
                    If xPoint >= sur.RightSurface(j).X = True And xPoint <= sur.RightSurface(j + 1).X = True Then
                        i_FoundLocation = j
                        Exit For
                    End If
                Next

                i_b_Bef = i_FoundLocation + 1
                If xPoint = sur.RightSurface(i_FoundLocation + 1).X Or xPoint = sur.RightSurface(i_FoundLocation).X Then
                Else
                    pz = SurfaceCalculations.Y_Surface(stg, xPoint, sur, d, dd, False)
                    ReDim Preserve sur.RightSurface(UB_R + 1)
                    For k = UB_R To i_FoundLocation + 1 Step -1
                        sur.RightSurface(k + 1).X = sur.RightSurface(k).X
                        sur.RightSurface(k + 1).Y = sur.RightSurface(k).Y
                    Next
                    sur.RightSurface(i_b_Bef).X = xPoint
                    sur.RightSurface(i_b_Bef).Y = pz
                End If
            End If

        End Sub

    End Class

End Module
