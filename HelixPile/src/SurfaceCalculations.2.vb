' Returns the ground-surface elevation at a horizontal position x for one stage, and the surface
' slope near x. Every lookup walks a polyline of DataPoints, LeftSurface and, when a wall splits
' the ground, RightSurface, and interpolates linearly on the segment that holds x. DesignSection
' entry points first let Y_SurfaceGeneral pick the wall whose stage right limit covers x, then
' route on UseRT_Wall. Without RT_Wall, a wall footprint or an inclined face is placed between the
' two polylines. With RT_Wall, the polylines, and optionally wall-section nodes, are joined and
' the highest interpolated elevation wins. The angle functions first call one of these elevation
' lookups, then measure the chord to a neighbouring polyline vertex.
Partial Module SurfaceCalculations
    '
    ' ── Y_Surface ─────────────
    '
    ' PROFILE ONLY
    Public Function Y_Surface(ByRef it As Integer, ByRef x1 As Double, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ElementsX As CountryLookup.ProjectModel) As Double
        ' Forwards to Y_SurfaceGeneral, which selects the wall covering x and routes to a
        ' wall-aware overload; it and x are ByRef but are not changed on this path.
        Return Y_SurfaceGeneral(it, x1, designSection, ElementsX)
    End Function

    ' No RT_wall
    Public Function Y_Surface(it As Integer, x As Double, ByRef MyWall As StageListHelpers.StageSettings, ByRef MywAL As WallAnalysis.RetainingWall, ByRef elx As CountryLookup.ProjectModel, Optional ClearOutWalls As Boolean = False) As Double

        ' Two geometries are handled here. Without RT_Wall the wall sits between LeftSurface and
        ' RightSurface, as a footprint [X, X+Width] or as a sloped face. With RT_Wall both
        ' polylines are joined and the highest surface over x is returned. The footprint width is
        ' read from CountryLookup.Project3D, not from the elx argument.
        If MywAL.UseRT_Wall = False Then
            Dim Y As Double, i As Integer
            ' With no RightSurface there is no wall split, so only LeftSurface is interpolated.
            If MyWall.RightSurface Is Nothing Then
                Return Y_SurfaceNoWalls(it, x, MyWall)
            Else
                '
                ' If the current segment is inclined we identify the segment iyt which contains point x
                ' This segment may be or not in contact with the wall which has supports the retaining construction
                ' The intersection point between the x vertical and segment iyt is denoted as x3
                '
                Dim It0 As Integer, dXdY1 As Double, it8 As Integer
                ' Vertical wall: x left of the wall's X reads LeftSurface, x at or right of the
                ' back face X+Width reads RightSurface, and x strictly inside the footprint reads
                ' the wall top.
                If MywAL.WallIsInclined = False Then
                    'out of the wall, not in contact with the retaining construction
                    If x <= MywAL.X Then
                        It0 = MyWall.LeftSurface.GetUpperBound(0)
                        ' Fallback when no segment contains x, for example x at or left of the
                        ' first point: the first point's elevation is kept, and later branches may
                        ' still replace it.
                        Y = MyWall.LeftSurface(0).Y
                        ' Segments are half-open (X(i), X(i+1)], so a vertical segment (equal X)
                        ' never takes the interpolation branch and cannot divide by zero; the
                        ' ElseIf handles it when x sits exactly on it, returning the higher of its
                        ' two ends. Example: points (0,10),(4,8): slope −0.5, so x=1 gives 10 −
                        ' 0.5 = 9.5.
                        For i = 0 To It0 - 1
                            If x > MyWall.LeftSurface(i).X And x <= MyWall.LeftSurface(i + 1).X Then
                                dXdY1 = (MyWall.LeftSurface(i + 1).Y - MyWall.LeftSurface(i).Y) / (MyWall.LeftSurface(i + 1).X - MyWall.LeftSurface(i).X)
                                Y = MyWall.LeftSurface(i).Y + dXdY1 * (x - MyWall.LeftSurface(i).X)
                                Return Y
                            ElseIf MyWall.LeftSurface(i).X = MyWall.LeftSurface(i + 1).X And MyWall.LeftSurface(i).X = x AndAlso MyWall.LeftSurface(i).Y <> MyWall.LeftSurface(i + 1).X Then
                                Y = Math.Max(MyWall.LeftSurface(i).Y, MyWall.LeftSurface(i + 1).Y)
                                Return Y
                            End If
                        Next i
                    End If
                    ' Both sides are rounded to two decimals, so an x within 0.005 of the back
                    ' face counts as right of the wall. Example: wall X=2, width 0.6: x=2.5951
                    ' rounds to 2.60 and reads RightSurface.
                    If Math.Round(x, 2) >= Math.Round(MywAL.X + CountryLookup.Project3D.Walls(MywAL.MyWallIndex).Width, 2) Then
                        'segment n-(n-1) is in contact with the retaining construction
                        'inclined segments in contact with wall if iyt=2
                        It0 = MyWall.RightSurface.GetUpperBound(0)
                        ' Here the test is closed at both ends [X(i), X(i+1)], so x equal to a
                        ' vertex interpolates on the first segment that touches it and gets that
                        ' vertex's elevation.
                        For i = 0 To It0 - 1
                            If x >= MyWall.RightSurface(i).X And x <= MyWall.RightSurface(i + 1).X Then
                                dXdY1 = (MyWall.RightSurface(i + 1).Y - MyWall.RightSurface(i).Y) / (MyWall.RightSurface(i + 1).X - MyWall.RightSurface(i).X)
                                Y = MyWall.RightSurface(i).Y + dXdY1 * (x - MyWall.RightSurface(i).X)
                                Return Y
                            ElseIf MyWall.RightSurface(i).X = MyWall.RightSurface(i + 1).X And MyWall.RightSurface(i).X = x AndAlso MyWall.RightSurface(i).Y <> MyWall.RightSurface(i + 1).X Then
                                Y = Math.Max(MyWall.RightSurface(i).Y, MyWall.RightSurface(i + 1).Y)
                                Return Y
                            End If
                        Next i
                        ' x beyond the last RightSurface vertex takes the last elevation. An x
                        ' that only rounds onto the first vertex, admitted by the rounded test
                        ' above, is pinned to the first vertex's elevation instead.
                        Y = MyWall.RightSurface(It0).Y
                        If Math.Round(x, 2) = Math.Round(MyWall.RightSurface(0).X, 2) Then Y = MyWall.RightSurface(0).Y
                    ElseIf x > MywAL.X And x < MywAL.X + CountryLookup.Project3D.Walls(MywAL.MyWallIndex).Width Then
                        ' With ClearOutWalls, Top is used only where the last left ground level
                        ' and the first right ground level agree to two decimals, and it is raised
                        ' to the right ground level if that is higher.
                        If ClearOutWalls Then
                            It0 = MyWall.LeftSurface.GetUpperBound(0)
                            If Math.Round(MyWall.LeftSurface(It0).Y, 2) = Math.Round(MyWall.RightSurface(0).Y, 2) Then
                                Y = MywAL.Top
                                Y = Math.Max(Y, MyWall.RightSurface(0).Y)
                            End If
                        Else
                            Y = MywAL.Top
                        End If

                    End If
                Else
                    'inclined wall
                    If Not MyWall.LeftSurface Is Nothing Then
                        ' Inclined wall: the footprint edges are the last LeftSurface point and
                        ' the first RightSurface point rather than X and Width.
                        it8 = MyWall.LeftSurface.GetUpperBound(0)

                        If x <= MyWall.LeftSurface(it8).X Then
                            It0 = MyWall.LeftSurface.GetUpperBound(0)
                            Y = MyWall.LeftSurface(0).Y
                            ' x at or left of the first left point returns that point's elevation
                            ' immediately.
                            If x <= MyWall.LeftSurface(0).X Then Return Y
                            For i = 0 To It0 - 1
                                If x > MyWall.LeftSurface(i).X And x <= MyWall.LeftSurface(i + 1).X Then
                                    dXdY1 = (MyWall.LeftSurface(i + 1).Y - MyWall.LeftSurface(i).Y) / (MyWall.LeftSurface(i + 1).X - MyWall.LeftSurface(i).X)
                                    Y = MyWall.LeftSurface(i).Y + dXdY1 * (x - MyWall.LeftSurface(i).X)
                                    Return Y
                                ElseIf MyWall.LeftSurface(i).X = MyWall.LeftSurface(i + 1).X And MyWall.LeftSurface(i).X = x AndAlso MyWall.LeftSurface(i).Y <> MyWall.LeftSurface(i + 1).X Then
                                    Y = Math.Max(MyWall.LeftSurface(i).Y, MyWall.LeftSurface(i + 1).Y)
                                    Return Y
                                End If

                            Next i
                        End If

                    End If
                    If Not MyWall.RightSurface Is Nothing Then
                        ' From the first right point on, RightSurface is read: x at or beyond its
                        ' last point returns the last elevation, otherwise the same
                        ' closed-interval scan as the vertical case runs.
                        If x >= MyWall.RightSurface(0).X Then
                            It0 = MyWall.RightSurface.GetUpperBound(0)
                            If x >= MyWall.RightSurface(It0).X Then
                                Y = MyWall.RightSurface(It0).Y
                                Return Y
                            End If
                            For i = 0 To It0 - 1
                                If x >= MyWall.RightSurface(i).X And x <= MyWall.RightSurface(i + 1).X Then
                                    dXdY1 = (MyWall.RightSurface(i + 1).Y - MyWall.RightSurface(i).Y) / (MyWall.RightSurface(i + 1).X - MyWall.RightSurface(i).X)
                                    Y = MyWall.RightSurface(i).Y + dXdY1 * (x - MyWall.RightSurface(i).X)
                                    Return Y
                                ElseIf MyWall.RightSurface(i).X = MyWall.RightSurface(i + 1).X And MyWall.RightSurface(i).X = x AndAlso MyWall.RightSurface(i).Y <> MyWall.RightSurface(i + 1).X Then
                                    Y = Math.Max(MyWall.RightSurface(i).Y, MyWall.RightSurface(i + 1).Y)
                                    Return Y
                                End If

                            Next i
                        End If
                    End If

                    ' Reached when x lies between the last left point and the first right point.
                    ' The inclined face is followed from the left ground level down to the right
                    ' ground level.
                    If Not MyWall.LeftSurface Is Nothing And Not MyWall.RightSurface Is Nothing Then
                        If MyWall.LeftSurface(it8).Y = MyWall.RightSurface(0).Y Then 'horizontal shear on wall
                            Y = MyWall.RightSurface(0).Y
                            Return Y
                        End If
                        ' xi9 is where the face, leaning BetaWall degrees from vertical, reaches
                        ' the right ground level: offset = tan(BetaWall) × drop. Example: left end
                        ' (5,10), right start Y=4, BetaWall=10°: xi9 = 5 + 0.1763×6 ≈ 6.06. x at
                        ' or past 6.06 returns 4. Earlier x is taken by Find_VALinBetweenX between
                        ' (5,10) and (6.06,4).
                        Dim xi9 = MyWall.LeftSurface(it8).X + Math.Tan(GeometryHelpers.ToRadians(MywAL.BetaWall)) * (MyWall.LeftSurface(it8).Y - MyWall.RightSurface(0).Y)
                        If x >= xi9 Then
                            Y = MyWall.RightSurface(0).Y
                        Else
                            Y = GeometryHelpers.Find_VALinBetweenX(x, MyWall.LeftSurface(it8).X, MyWall.LeftSurface(it8).Y, xi9, MyWall.RightSurface(0).Y)
                        End If
                    ElseIf MyWall.LeftSurface Is Nothing And Not MyWall.RightSurface Is Nothing Then
                        ' With only a right polyline, x at or left of its first point takes that
                        ' point's elevation.
                        If x <= MyWall.RightSurface(0).X Then Y = MyWall.RightSurface(0).Y
                    End If

                End If
            End If

            Return Y
        Else
            '
            ' With RT_Wall and geometry
            '
            Dim Ys() As Double
            ' RT_Wall path: LeftSurface and RightSurface are joined left-then-right, every segment
            ' holding x contributes an interpolated elevation, and the maximum is returned, so
            ' where the polylines overlap in X the higher ground wins.
            Dim itn2 As Integer, Y1 As Double, ixn As Integer
            Dim ITn1 As Integer, isw As Boolean
            Try
                Dim iT01 As Integer

                'combine the left surface with the right surface
                iT01 = -1

                ' mylweX is the joined polyline. iT01 ends as the last index of the left part, or
                ' stays −1 with no left part, so the right part always starts at index iT01+1.
                Dim mylweX() As GraphDrawing2.DataPoint
                If Not MyWall.LeftSurface Is Nothing Then
                    itn2 = MyWall.LeftSurface.GetUpperBound(0)
                    ReDim mylweX(itn2)
                    For ITn1 = 0 To itn2
                        mylweX(ITn1) = MyWall.LeftSurface(ITn1)
                    Next ITn1
                    iT01 = mylweX.GetUpperBound(0)
                End If

                If Not MyWall.RightSurface Is Nothing Then
                    ' Example: 3 left points (iT01=2) and 4 right points (upper bound 3) give itn2
                    ' = 2+1+3 = 6; index 6 then takes RightSurface(6−1−2) = RightSurface(3).
                    itn2 = iT01 + 1 + MyWall.RightSurface.GetUpperBound(0)
                    ReDim Preserve mylweX(itn2)
                    For ITn1 = iT01 + 1 To itn2
                        mylweX(ITn1) = MyWall.RightSurface(ITn1 - 1 - iT01)
                    Next
                End If

                itn2 = mylweX.GetUpperBound(0)

                isw = False

                'interpolate

                ixn = -1
                ' If no segment contains x, for example x at or left of the first point, Y1 keeps
                ' the first point's elevation.
                Y1 = mylweX(0).Y
                For ITn1 = 0 To itn2 - 1
                    ' Only pairs with X(i) < x <= X(i+1) match, so the step from the last left
                    ' point to the first right point works as an ordinary segment, and pairs that
                    ' step backwards in X never contribute.
                    If x > mylweX(ITn1).X And x <= mylweX(ITn1 + 1).X Then
                        If mylweX(ITn1 + 1).X = mylweX(ITn1).X Then
                            Y1 = Math.Max(mylweX(ITn1).Y, mylweX(ITn1 + 1).Y) : isw = True
                        Else
                            Dim dXdY1 = (mylweX(ITn1 + 1).Y - mylweX(ITn1).Y) / (mylweX(ITn1 + 1).X - mylweX(ITn1).X)
                            Y1 = mylweX(ITn1).Y + dXdY1 * (x - mylweX(ITn1).X) : isw = True
                        End If
                        ixn += 1
                        ReDim Preserve Ys(ixn)
                        Ys(ixn) = Y1
                    End If
                Next ITn1

                ' isw is set only after Ys has received at least one value, so Ys(0) exists when
                ' it is read.
                If isw = True Then

                    Y1 = Ys(0)
                    For ITn1 = 0 To Ys.GetUpperBound(0)
                        Y1 = Math.Max(Y1, Ys(ITn1))
                    Next
                End If

            Catch ex As Exception
                ' Exceptions are shown in a message box, and the method still returns the Y1
                ' reached so far.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(171))
            End Try

            Return Y1

        End If
    End Function

    ''' <summary>
    ''' Stage-only lookup with no wall object: x up to the last left point reads LeftSurface, x from
    ''' the first right point reads RightSurface, and the gap between is bridged by
    ''' Find_VALinBetweenX between those two end points.
    ''' </summary>
    Public Function Y_Surface(ByRef x As Double, ByRef MyWall As StageListHelpers.StageSettings) As Double
        If MyWall.RightSurface Is Nothing Then Return Y_SurfaceNoWalls(x, MyWall)

        Dim xLeftEnd As Double = MyWall.LeftSurface(MyWall.LeftSurface.GetUpperBound(0)).X
        If x <= xLeftEnd Then
            Return Y_SurfaceNoWalls(x, MyWall)
        ElseIf Math.Round(x, 2) >= Math.Round(MyWall.RightSurface(0).X, 2) Then
            Dim It0 As Integer = MyWall.RightSurface.GetUpperBound(0)
            Dim dXdY1 As Double, Y As Double
            For i = 0 To It0 - 1
                If x >= MyWall.RightSurface(i).X And x <= MyWall.RightSurface(i + 1).X Then
                    dXdY1 = (MyWall.RightSurface(i + 1).Y - MyWall.RightSurface(i).Y) / (MyWall.RightSurface(i + 1).X - MyWall.RightSurface(i).X)
                    Y = MyWall.RightSurface(i).Y + dXdY1 * (x - MyWall.RightSurface(i).X)
                    Return Y
                ElseIf MyWall.RightSurface(i).X = MyWall.RightSurface(i + 1).X And MyWall.RightSurface(i).X = x AndAlso MyWall.RightSurface(i).Y <> MyWall.RightSurface(i + 1).X Then
                    Y = Math.Max(MyWall.RightSurface(i).Y, MyWall.RightSurface(i + 1).Y)
                    Return Y
                End If
            Next
            Y = MyWall.RightSurface(It0).Y
            If Math.Round(x, 2) = Math.Round(MyWall.RightSurface(0).X, 2) Then Y = MyWall.RightSurface(0).Y
            Return Y
        Else
            ' Here the two end DataPoints are passed whole, unlike the inclined-wall case, which
            ' passes coordinates and a computed face end.
            Return GeometryHelpers.Find_VALinBetweenX(x, MyWall.LeftSurface(MyWall.LeftSurface.GetUpperBound(0)), MyWall.RightSurface(0))
        End If
    End Function

    ''' <summary>
    ''' Interpolates on LeftSurface only. With half-open segments (X(i), X(i+1)], an x at or left of
    ''' the first point, or inside no segment, returns the first point's elevation. A vertical
    ''' segment is reached only through the ElseIf, which gives its higher end when x equals its X.
    ''' </summary>
    Public Function Y_SurfaceNoWalls(it As Integer, x As Double, ByRef MyWall As StageListHelpers.StageSettings) As Double
        Dim NN1 As Integer, Y1 As Double, ITn As Integer

        NN1 = MyWall.LeftSurface.GetUpperBound(0)
        Y1 = MyWall.LeftSurface(0).Y
        For ITn = 0 To NN1 - 1
            If x > MyWall.LeftSurface(ITn).X And x <= MyWall.LeftSurface(ITn + 1).X Then
                Dim dXdY = (MyWall.LeftSurface(ITn + 1).Y - MyWall.LeftSurface(ITn).Y) / (MyWall.LeftSurface(ITn + 1).X - MyWall.LeftSurface(ITn).X)
                Y1 = MyWall.LeftSurface(ITn).Y + dXdY * (x - MyWall.LeftSurface(ITn).X)
                Return Y1
            ElseIf MyWall.LeftSurface(ITn).X = MyWall.LeftSurface(ITn + 1).X And MyWall.LeftSurface(ITn).X = x AndAlso MyWall.LeftSurface(ITn).Y <> MyWall.LeftSurface(ITn + 1).X Then
                Y1 = Math.Max(MyWall.LeftSurface(ITn).Y, MyWall.LeftSurface(ITn + 1).Y)
                Return Y1
            End If
        Next
        Return Y1
    End Function
    ''' <summary>
    ''' Same lookup as the overload above, for callers that have no stage index.
    ''' </summary>
    Public Function Y_SurfaceNoWalls(x As Double, ByRef MyWall As StageListHelpers.StageSettings) As Double
        Dim NN1 As Integer, Y1 As Double, ITn As Integer

        NN1 = MyWall.LeftSurface.GetUpperBound(0)
        Y1 = MyWall.LeftSurface(0).Y
        For ITn = 0 To NN1 - 1
            If x > MyWall.LeftSurface(ITn).X And x <= MyWall.LeftSurface(ITn + 1).X Then
                Dim dXdY = (MyWall.LeftSurface(ITn + 1).Y - MyWall.LeftSurface(ITn).Y) / (MyWall.LeftSurface(ITn + 1).X - MyWall.LeftSurface(ITn).X)
                Y1 = MyWall.LeftSurface(ITn).Y + dXdY * (x - MyWall.LeftSurface(ITn).X)
                Return Y1
            ElseIf MyWall.LeftSurface(ITn).X = MyWall.LeftSurface(ITn + 1).X And MyWall.LeftSurface(ITn).X = x AndAlso MyWall.LeftSurface(ITn).Y <> MyWall.LeftSurface(ITn + 1).X Then
                Y1 = Math.Max(MyWall.LeftSurface(ITn).Y, MyWall.LeftSurface(ITn + 1).Y)
                Return Y1
            End If
        Next
        Return Y1
    End Function

    '
    ' ── Y_Surface with the section data of the wall (RT_Wall + bedrock interpolation) ────────
    '
    Public Function Y_Surface(it As Integer, x As Double, MyWall As StageListHelpers.StageSettings, ByRef MywAL As WallAnalysis.RetainingWall, ByRef ds As WallStressCalculator.WallData, ByRef th1 As CountryLookup.ProjectModel) As Double
        If MyWall.RightSurface Is Nothing Then Return Y_SurfaceNoWalls(it, x, MyWall)

        Dim Y As Double
        Dim i As Integer, It0 As Integer, dXdY1 As Double
        If MywAL.UseRT_Wall = False Then
            Dim wwx = th1.Walls(MywAL.MyWallIndex).GetSectionWidth
            If x <= MywAL.X Then
                It0 = MyWall.LeftSurface.GetUpperBound(0)
                Y = MyWall.LeftSurface(0).Y
                For i = 0 To It0 - 1
                    If x > MyWall.LeftSurface(i).X And x <= MyWall.LeftSurface(i + 1).X Then
                        dXdY1 = (MyWall.LeftSurface(i + 1).Y - MyWall.LeftSurface(i).Y) / (MyWall.LeftSurface(i + 1).X - MyWall.LeftSurface(i).X)
                        Y = MyWall.LeftSurface(i).Y + dXdY1 * (x - MyWall.LeftSurface(i).X)
                        Return Y
                    End If
                Next i
            End If

            ' The footprint (X, X+wwx) is open: x equal to X has already read LeftSurface, and x
            ' equal to X+wwx reads RightSurface.
            If x > MywAL.X And x < MywAL.X + wwx Then
                Y = MywAL.Top
            ElseIf x >= MywAL.X + wwx Then
                It0 = MyWall.RightSurface.GetUpperBound(0)
                For i = 0 To It0 - 1
                    If x >= MyWall.RightSurface(i).X And x <= MyWall.RightSurface(i + 1).X Then
                        dXdY1 = (MyWall.RightSurface(i + 1).Y - MyWall.RightSurface(i).Y) / (MyWall.RightSurface(i + 1).X - MyWall.RightSurface(i).X)
                        Y = MyWall.RightSurface(i).Y + dXdY1 * (x - MyWall.RightSurface(i).X)
                        Return Y
                    End If
                Next i
                ' x past the last right point takes that point's elevation.
                Y = MyWall.RightSurface(It0).Y
            End If
            Return Y
        Else
            '
            ' With RT_Wall and geometry
            '
            Dim Ys() As Double
            Dim It01 As Integer, itn2 As Integer, ixn As Integer
            Dim ITn1 As Integer, isw As Boolean, dx1 As Double
            Try

                It0 = MyWall.LeftSurface.GetUpperBound(0)
                It01 = MyWall.RightSurface.GetUpperBound(0)

                ' Outside the joined range the end elevations are returned directly, before any
                ' array is built.
                If x >= MyWall.RightSurface(It01).X Then Return MyWall.RightSurface(It01).Y

                If x <= MyWall.LeftSurface(0).X Then Return MyWall.LeftSurface(0).Y

                'collect the left surface
                Dim mylweX(It0) As GraphDrawing2.DataPoint
                For ITn1 = 0 To It0
                    mylweX(ITn1) = MyWall.LeftSurface(ITn1)
                Next ITn1

                'add the top points of the superstructure
                If ds.Type <> BinaryResources.GetInt(25) Then
                    ' For section types other than the one read from BinaryResources, nodes 2 and
                    ' 3 are added as the top of the section. This happens when nodes 1 and 3 share
                    ' an elevation and node 3 lies right of the wall's X. Node 2 is added first,
                    ' and only if it is not above the last left ground point.
                    If ds.NodeY(1) = ds.NodeY(3) And ds.NodeX(3) > MywAL.X Then
                        If ds.NodeY(2) <= mylweX(It0).Y Then
                            It0 += 1
                            ReDim Preserve mylweX(It0)
                            mylweX(It0).X = ds.NodeX(2)
                            mylweX(It0).Y = ds.NodeY(2)
                        End If
                        It0 += 1
                        ReDim Preserve mylweX(It0)
                        mylweX(It0).X = ds.NodeX(3)
                        mylweX(It0).Y = ds.NodeY(3)
                    End If
                Else
                    ' For that section type a single point is appended: the right edge from
                    ' Return_RightSideXminBlocks, at the elevation of the second-to-last node.
                    Dim xRight As Double = ds.Return_RightSideXminBlocks()
                    It0 += 1
                    ReDim Preserve mylweX(It0)
                    mylweX(It0).X = xRight
                    mylweX(It0).Y = ds.NodeY(ds.NodeY.GetUpperBound(0) - 1)
                End If

                ' Every section node strictly between the last left point and the first right
                ' point (compared to two decimals) is appended in NodeX order. It is lowered by
                ' 0.01 and, when more than 0.01 right of WallMaxX, shifted right by 0.0001.
                ' Example: WallMaxX=2, node (2.5, 6) becomes (2.5001, 5.99).
                Dim WallMaxX = MyWall.LeftSurface(MyWall.LeftSurface.GetUpperBound(0)).X
                Dim BedrockX = MyWall.RightSurface(0).X

                It0 = mylweX.GetUpperBound(0)
                For ITn1 = 0 To ds.NodeX.GetUpperBound(0)
                    dx1 = ds.NodeX(ITn1)
                    If Math.Round(dx1, 2) > Math.Round(WallMaxX, 2) And Math.Round(dx1, 2) < Math.Round(BedrockX, 2) Then
                        It0 += 1
                        ReDim Preserve mylweX(It0)
                        mylweX(It0).X = dx1

                        If dx1 - 0.01 > WallMaxX Then mylweX(It0).X += 0.0001
                        mylweX(It0).Y = ds.NodeY(ITn1) - 0.01
                    End If
                Next

                'combine these values with the right surface
                iT01 = mylweX.GetUpperBound(0)
                ' iT01 is the same variable as It01, since Visual Basic names ignore case. It now
                ' holds the last index of the combined left part, and the right surface is
                ' appended after it as in the earlier RT_Wall branch.
                itn2 = iT01 + 1 + MyWall.RightSurface.GetUpperBound(0)
                ReDim Preserve mylweX(itn2)
                For ITn1 = iT01 + 1 To itn2
                    mylweX(ITn1) = MyWall.RightSurface(ITn1 - 1 - iT01)
                Next

                isw = False

                'interpolate

                ixn = -1
                Y = mylweX(0).Y
                For ITn1 = 0 To itn2 - 1
                    ' Again only forward pairs X(i) < x <= X(i+1) match, so appended nodes that
                    ' step back in X add no candidate, and the highest candidate elevation is
                    ' returned.
                    If x > mylweX(ITn1).X And x <= mylweX(ITn1 + 1).X Then
                        If mylweX(ITn1 + 1).X = mylweX(ITn1).X Then
                            Y = Math.Max(mylweX(ITn1).Y, mylweX(ITn1 + 1).Y) : isw = True
                        Else
                            dXdY1 = (mylweX(ITn1 + 1).Y - mylweX(ITn1).Y) / (mylweX(ITn1 + 1).X - mylweX(ITn1).X)
                            Y = mylweX(ITn1).Y + dXdY1 * (x - mylweX(ITn1).X) : isw = True
                        End If
                        ixn += 1
                        ReDim Preserve Ys(ixn)
                        Ys(ixn) = Y
                    End If
                Next ITn1

                If isw = True Then

                    Y = Ys(0)
                    For ITn1 = 0 To Ys.GetUpperBound(0)
                        Y = Math.Max(Y, Ys(ITn1))
                    Next
                End If

            Catch ex As Exception
                ' On failure the message is shown and Y is returned as far as it was computed.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(171))
            End Try

            Return Y

        End If

    End Function

    ''' <summary>
    ''' Uses the shared CountryLookup.Project3D model as ElementsX.
    ''' </summary>
    Public Function Y_SurfaceGeneral(ByRef it As Integer, ByRef x As Double, ByRef designSection As SummaryTableBuilder.DesignSection) As Double
        Return Y_SurfaceGeneral(it, x, designSection, CountryLookup.Project3D)
    End Function

    Public Function Y_SurfaceGeneral(ByRef it As Integer, ByRef x As Double, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ElementsX As CountryLookup.ProjectModel) As Double
        ' Wall choice: the first wall whose stage-it right X limit is at or beyond x. An x past
        ' the limit of wall nWalls selects wall nWalls, and with a count of zero or less index 0
        ' is used.
        Dim nWalls As Integer = designSection.GetNumberOfWalls()
        Dim iw As Integer
        If nWalls > 0 Then
            For i = 0 To nWalls
                If x <= designSection.Walls(i).Stages(it).GetRightXLimit() Then
                    iw = i
                    Exit For
                End If
            Next
            If x > designSection.Walls(nWalls).Stages(it).GetRightXLimit() Then iw = nWalls
        End If

        ' Non-RT walls use the footprint overload with ClearOutWalls False. RT walls use the
        ' overload that merges the wall's TieRods section nodes into the surface.
        If Not designSection.Walls(iw).MyWall.UseRT_Wall Then
            Return Y_Surface(it, x, designSection.Walls(iw).Stages(it), designSection.Walls(iw).MyWall, ElementsX, False)
        Else
            Return Y_Surface(it, x, designSection.Walls(iw).Stages(it), designSection.Walls(iw).MyWall, designSection.Walls(iw).TieRods, ElementsX)
        End If
    End Function

    Public Function Y_Surface(ByRef it As Integer, ByRef x As Double, ByRef designSection As SummaryTableBuilder.DesignSection) As Double
        ' Ignores walls and reads only the stage's LeftSurface.
        Return Y_SurfaceNoWalls(it, x, designSection.Stages(it))
    End Function

    '
    ' ── SurfaceAngle at a point ────────────────────────
    '
    Public Function SurfaceAngle_AtX_NoWalls(ByRef it As Integer, ByRef MyWall As StageListHelpers.StageSettings, ByRef ClearOutWalls As Boolean, ByRef xx As Double) As Double
        ' Angle in radians of the chord from the left end of the LeftSurface segment holding xx to
        ' the surface point at xx. It is positive when that left end is higher. Example: left end
        ' (0,5), xx=2, surface 4: atan(1/2) ≈ 0.464. No matching segment, or any exception, leaves
        ' 0.
        Dim Alpha As Double = 0.0#

        Dim YCEN As Double
        Dim yh As Double
        Dim xh As Double
        Try
            YCEN = Y_SurfaceNoWalls(it, xx, MyWall)

            For i = 0 To MyWall.LeftSurface.GetUpperBound(0) - 1

                If MyWall.LeftSurface(i).X < xx And MyWall.LeftSurface(i + 1).X >= xx Then
                    xh = MyWall.LeftSurface(i).X
                    yh = MyWall.LeftSurface(i).Y
                    Alpha = Math.Atan((yh - YCEN) / Math.Abs(xh - xx))
                    Exit For
                End If
            Next
        Catch
        End Try
        Return Alpha
    End Function

    Public Function SurfaceAngle_AtX(ByRef it As Integer, ByRef MywAL As WallAnalysis.RetainingWall, ByRef MyWall As StageListHelpers.StageSettings, ByRef ClearOutWalls As Boolean, ByRef xx As Double, ByRef ielements As CountryLookup.ProjectModel) As Double
        ' The elevation at xx comes from the RetainingWall overload of Y_Surface with its
        ' ClearOutWalls left False, while this method's own ClearOutWalls flag only chooses the
        ' reference vertex.
        Dim Alpha As Double = 0.0#

        If MyWall.RightSurface Is Nothing Then
            Return SurfaceAngle_AtX_NoWalls(it, MyWall, True, xx)
        End If

        Dim YCEN As Double
        Dim yh As Double
        Dim xh As Double
        Dim bFound As Boolean
        Try
            YCEN = Y_Surface(it, xx, MyWall, MywAL, ielements)

            ' ClearOutWalls True: the reference is the left end of the segment with X(i) < xx <=
            ' X(i+1), searched on LeftSurface and then RightSurface, so the angle is positive when
            ' ground falls toward xx.
            If ClearOutWalls = True Then
                If Not MyWall.LeftSurface Is Nothing Then
                    For i = 0 To MyWall.LeftSurface.GetUpperBound(0) - 1
                        If MyWall.LeftSurface(i).X < xx And MyWall.LeftSurface(i + 1).X >= xx Then
                            xh = MyWall.LeftSurface(i).X
                            yh = MyWall.LeftSurface(i).Y
                            bFound = True
                            Exit For
                        End If
                    Next
                End If
                If Not bFound Then
                    For i = 0 To MyWall.RightSurface.GetUpperBound(0) - 1
                        If MyWall.RightSurface(i).X < xx And MyWall.RightSurface(i + 1).X >= xx Then
                            xh = MyWall.RightSurface(i).X
                            yh = MyWall.RightSurface(i).Y
                            bFound = True
                            Exit For
                        End If
                    Next
                End If
            Else
                ' ClearOutWalls False: the reference is the segment's right end, searched first on
                ' RightSurface with [X(i), X(i+1)), then on LeftSurface. Example: segment
                ' (0,0)-(4,2), xx=2, surface 1: True gives atan(−1/2) ≈ −0.464, False gives
                ' atan(1/2) ≈ +0.464.
                For i = 0 To MyWall.RightSurface.GetUpperBound(0) - 1
                    If MyWall.RightSurface(i).X <= xx And MyWall.RightSurface(i + 1).X > xx Then
                        'find the y point of i+1
                        xh = MyWall.RightSurface(i + 1).X
                        yh = MyWall.RightSurface(i + 1).Y
                        bFound = True
                        Exit For
                    End If
                Next
                If Not bFound Then
                    For i = 0 To MyWall.LeftSurface.GetUpperBound(0) - 1
                        If MyWall.LeftSurface(i).X < xx And MyWall.LeftSurface(i + 1).X >= xx Then
                            'find the y point of i+1
                            xh = MyWall.LeftSurface(i + 1).X
                            yh = MyWall.LeftSurface(i + 1).Y
                            bFound = True
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Without a reference vertex the angle stays 0, and swallowed exceptions give the same
            ' result.
            If bFound Then Alpha = Math.Atan((yh - YCEN) / Math.Abs(xh - xx))
        Catch
        End Try
        Return Alpha

    End Function
    Public Function SurfaceAngle_AtX(ByRef it As Integer, ByRef MyWall As StageListHelpers.StageSettings, ByRef ClearOutWalls As Boolean, ByRef xx As Double, ByRef ielements As CountryLookup.ProjectModel) As Double
        ' Same vertex rules as the overload above, but the elevation at xx comes from the
        ' stage-only Y_Surface(x, MyWall), which needs no wall object.
        Dim Alpha As Double = 0.0#

        If MyWall.RightSurface Is Nothing Then
            Return SurfaceAngle_AtX_NoWalls(it, MyWall, True, xx)
        End If

        Dim YCEN As Double
        Dim yh As Double
        Dim xh As Double
        Dim bFound As Boolean
        Try
            YCEN = Y_Surface(xx, MyWall)

            If ClearOutWalls = True Then
                For i = 0 To MyWall.LeftSurface.GetUpperBound(0) - 1
                    If MyWall.LeftSurface(i).X < xx And MyWall.LeftSurface(i + 1).X >= xx Then
                        xh = MyWall.LeftSurface(i).X
                        yh = MyWall.LeftSurface(i).Y
                        bFound = True
                        Exit For
                    End If
                Next
                If Not bFound Then
                    For i = 0 To MyWall.RightSurface.GetUpperBound(0) - 1
                        If MyWall.RightSurface(i).X < xx And MyWall.RightSurface(i + 1).X >= xx Then
                            xh = MyWall.RightSurface(i).X
                            yh = MyWall.RightSurface(i).Y
                            bFound = True
                            Exit For
                        End If
                    Next
                End If
            Else
                For i = 0 To MyWall.RightSurface.GetUpperBound(0) - 1
                    If MyWall.RightSurface(i).X <= xx And MyWall.RightSurface(i + 1).X > xx Then
                        'find the y point of i+1
                        xh = MyWall.RightSurface(i + 1).X
                        yh = MyWall.RightSurface(i + 1).Y
                        bFound = True
                        Exit For
                    End If
                Next
                If Not bFound Then
                    For i = 0 To MyWall.LeftSurface.GetUpperBound(0) - 1
                        If MyWall.LeftSurface(i).X < xx And MyWall.LeftSurface(i + 1).X >= xx Then
                            'find the y point of i+1
                            xh = MyWall.LeftSurface(i + 1).X
                            yh = MyWall.LeftSurface(i + 1).Y
                            bFound = True
                            Exit For
                        End If
                    Next
                End If
            End If
            If bFound Then Alpha = Math.Atan((yh - YCEN) / Math.Abs(xh - xx))
        Catch
        End Try
        Return Alpha

    End Function
End Module
