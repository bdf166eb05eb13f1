' Draws load diagrams for a retaining wall onto a GDI+ Graphics surface, and computes the scale
' and angle values that go with them. The drawing routines all map model coordinates to pixels the
' same way: px = sfactor + (x - Xmin)·XScale and py = SurHeight + (Ymax - y)·YScale, so a larger
' model y appears higher on screen. Each point is then offset by |load|·yfactor·direction sign.
' Set_RT_Wall_ResultScale computes one scale that fits the largest results into the free space
' around the wall, and returns that maximum through maxQy. B_RT_Wall derives an angle for one line
' segment from its end points and the wall limits found at its position.
Imports System.Drawing.Drawing2D

Partial Module WallStressCalculator
    ''' <summary>
    ''' Draws the vertical load curve of every line segment for load case icase. Each point is
    ''' shifted vertically by |qy|·yfactor·yDir and consecutive shifted points are joined in red.
    ''' Red arrows labelled with the rounded qy run from the curve back to the segment at its first
    ''' point, after every DepthToDraw loaded points, and at its last point. Nothing is drawn unless
    ''' Ds.DrawCurve is set. Points with yDir 0 are skipped, and any exception ends drawing
    ''' silently, leaving what was already drawn on g.
    ''' </summary>
    Public Sub Draw_VerticalQy_RT_Wall(ByRef g As System.Drawing.Graphics, ByVal icase As Integer, ByRef e As WallAnalysis.WallSolver, _
                                ByRef FEs As WallData, ByVal Ds As GraphDrawing2.GraphSettings, _
                                   ByVal yfactor As Double, ByVal sfactor As Double, _
                                       ByVal SurHeight As Double, ByRef BL As WallAnalysis.RetainingWall)

        Dim APen As New System.Drawing.Pen(System.Drawing.Color.Red)
        APen.Width = BinaryResources.GetFloat(0)
        Dim qpx, qpy As Integer, lty, piny As Integer
        Dim AFont As New System.Drawing.Font(TextDecoder.Decode("", 61854), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
        Dim ABrush As New System.Drawing.SolidBrush(System.Drawing.Color.Red)

        Dim ACBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Red)
        Dim pointx, pointy As Integer
        Dim Stepx As Double = Ds.XScale : Dim Stepy As Double = Ds.YScale
        Dim lly, ilevel, DepthToDraw As Integer

        ' Arrow spacing: an intermediate arrow is drawn each time the counter ilevel reaches
        ' DepthToDraw loaded points.
        DepthToDraw = BinaryResources.GetInt(21)

        If Ds.DrawCurve = True Then
            pointy = SurHeight + (Ds.Ymax - BL.Top) * Stepy
            pointx = sfactor + (e.RES.x - Ds.Xmin) * Stepx
            lly = SurHeight + (Ds.Ymax - BL.L) * Stepy
            Try
                Dim n, i As Integer
                piny = pointx : lty = pointy
                ' Each segment is drawn on its own; n runs from the resource start index up to the
                ' upper bound of LineSegments.
                For n = BinaryResources.GetInt(1) To FEs.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    i = BinaryResources.GetInt(1)
                    ' Start point of this segment's curve. Because Option Strict is off, the
                    ' Double result is rounded into the Integer pixel variable.
                    lty = SurHeight + (Ds.Ymax - FEs.LineSegments(n).yp(i)) * Stepy + Math.Abs(FEs.LineSegments(n).qy(i, icase)) * yfactor * FEs.LineSegments(n).yDir(i)
                    piny = sfactor + (FEs.LineSegments(n).xp(i) - Ds.Xmin) * Stepx
                    ilevel = BinaryResources.GetInt(1)
                    ' The first arrow is vertical: same pixel x, running from the shifted curve
                    ' point to the unloaded position of the segment.
                    If FEs.LineSegments(n).yDir(i) <> 0 Then
                        pointx = piny
                        pointy = SurHeight + (Ds.Ymax - FEs.LineSegments(n).yp(i)) * Stepy
                        Call GraphDrawing2.Draw_Arrow_FromTo(g, piny, lty, pointx, pointy,
                                          Math.Round(FEs.LineSegments(n).qy(i, icase), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Drawing.Color.Red, AFont, ACBrush)
                    End If

                    ' Walks the remaining points, drawing each line from the previous curve point
                    ' (piny, lty). A point with zero yDir neither draws nor moves the chain, so
                    ' the next line bridges across it.
                    For i = BinaryResources.GetInt(0) To FEs.LineSegments(n).np Step BinaryResources.GetInt(0)
                        If FEs.LineSegments(n).yDir(i) <> 0 Then
                            ilevel = ilevel + BinaryResources.GetInt(0)
                            qpy = SurHeight + (Ds.Ymax - FEs.LineSegments(n).yp(i)) * Stepy + _
                           Math.Abs(FEs.LineSegments(n).qy(i, icase)) * yfactor * FEs.LineSegments(n).yDir(i)
                            qpx = sfactor + (FEs.LineSegments(n).xp(i) - Ds.Xmin) * Stepx
                            g.DrawLine(APen, piny, lty, qpx, qpy)

                            piny = qpx : lty = qpy
                            ' ilevel counts loaded points and is set back to its start value after
                            ' each arrow, so arrows repeat at a fixed count along the segment.
                            If ilevel = DepthToDraw Then
                                pointx = qpx
                                pointy = SurHeight + (Ds.Ymax - FEs.LineSegments(n).yp(i)) * Stepy
                                Call GraphDrawing2.Draw_Arrow_FromTo(g, piny, lty, pointx, pointy,
                                                  Math.Round(FEs.LineSegments(n).qy(i, icase), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Drawing.Color.Red, AFont, ACBrush)
                                ilevel = BinaryResources.GetInt(1)
                            End If
                        End If
                    Next i

                    ' The end arrow uses qpx, the x of the last curve point reached in the loop,
                    ' together with the segment's own end elevation.
                    i = FEs.LineSegments(n).np
                    If FEs.LineSegments(n).yDir(i) <> 0 Then
                        pointx = qpx
                        pointy = SurHeight + (Ds.Ymax - FEs.LineSegments(n).yp(i)) * Stepy
                        Call GraphDrawing2.Draw_Arrow_FromTo(g, piny, lty, pointx, pointy,
                                              Math.Round(FEs.LineSegments(n).qy(i, icase), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Drawing.Color.Red, AFont, ACBrush)
                    End If
                Next n
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns one scale that makes the largest plotted result fill the free space beside or above
    ''' and below the wall, taking the smaller of the horizontal and vertical fits. maxQy receives
    ''' the larger of the two maxima. Each result pass looks only at the first and last entries of
    ''' each segment, not at interior points.
    ''' </summary>
    Public Function Set_RT_Wall_ResultScale(ByRef icase As Integer, ByRef FEs As WallData, _
                                     ByRef Ds As StageListHelpers.StageSettings, _
                                          ByRef Dsdx As GraphDrawing2.GraphSettings, _
                                           ByRef AGS As ProjectInfoHelper.ProjectInfo2, ByRef maxQy As Double, _
                                 ByVal drawstress As Boolean, _
                                  ByVal drawdy As Boolean, ByVal drawWaveForce As Boolean) As Double

        Dim e, maxy As Integer
        Dim SingleScale As Double
        Dim maxu, MaxUy As Double
        Dim Stepx As Double = Dsdx.XScale : Dim Stepy As Double = Dsdx.YScale
        Dim ylength1, ylength2 As Double
        Dim xMaxGeo, xminGeo, yMaxGeo, yminGeo As Double
        ' Resource multiplier applied to both free-space lengths once they are in pixels.
        Dim epfac As Double = BinaryResources.GetDouble(17)
        Try
            maxy = FEs.LineSegments.GetUpperBound(BinaryResources.GetInt(1))


            ' Bounding box of the wall in model units, built from the first node with BaseWidth as
            ' its width and WallHeight as its height.
            xminGeo = FEs.NodeX(BinaryResources.GetInt(1)) : xMaxGeo = FEs.NodeX(BinaryResources.GetInt(1)) + FEs.BaseWidth
            yminGeo = FEs.NodeY(BinaryResources.GetInt(1)) : yMaxGeo = yminGeo + FEs.WallHeight

            Dim n As Integer
            For e = BinaryResources.GetInt(1) To maxy Step BinaryResources.GetInt(0)
                ' Segments lacking any of the xp, IsAtBot or IsKey arrays are skipped in this and
                ' every later pass.
                If Not (FEs.LineSegments(e).xp Is Nothing) AndAlso Not (FEs.LineSegments(e).IsAtBot Is Nothing) AndAlso Not (FEs.LineSegments(e).IsKey Is Nothing) Then
                    n = FEs.LineSegments(e).xp.GetUpperBound(BinaryResources.GetInt(1))


                    ' Compares the entries at the start index and at n, the upper bound of xp.
                    ' maxu starts at 0 and takes signed values, so results that are all negative
                    ' leave it at 0.
                    maxu = Math.Max(FEs.LineSegments(e).sxi(BinaryResources.GetInt(1), icase), maxu)
                    maxu = Math.Max(maxu, FEs.LineSegments(e).sxi(n, icase))
                    maxu = Math.Max(FEs.LineSegments(e).sxj(BinaryResources.GetInt(1), icase), maxu)
                    maxu = Math.Max(maxu, FEs.LineSegments(e).sxj(n, icase))

                End If

            Next e

            ' Vertical results feed MaxUy only when drawdy is set; otherwise MaxUy stays at its
            ' default of 0 until the sentinel check below.
            If drawdy = True Then
                For e = BinaryResources.GetInt(1) To maxy Step BinaryResources.GetInt(0)
                    If Not (FEs.LineSegments(e).xp Is Nothing) AndAlso Not (FEs.LineSegments(e).IsAtBot Is Nothing) AndAlso Not (FEs.LineSegments(e).IsKey Is Nothing) Then
                        n = FEs.LineSegments(e).xp.GetUpperBound(BinaryResources.GetInt(1))
                        MaxUy = Math.Max(FEs.LineSegments(e).sy(BinaryResources.GetInt(1), icase), MaxUy)
                        MaxUy = Math.Max(MaxUy, FEs.LineSegments(e).sy(n, icase))
                    End If

                Next e
            End If

            ' Stress values up share maxu with the horizontal results, so whichever is larger sets
            ' the horizontal fit.
            If drawstress = True Then
                For e = BinaryResources.GetInt(1) To maxy Step BinaryResources.GetInt(0)
                    If Not (FEs.LineSegments(e).xp Is Nothing) AndAlso Not (FEs.LineSegments(e).IsAtBot Is Nothing) AndAlso Not (FEs.LineSegments(e).IsKey Is Nothing) Then
                        n = FEs.LineSegments(e).xp.GetUpperBound(BinaryResources.GetInt(1))


                        maxu = Math.Max(FEs.LineSegments(e).up(BinaryResources.GetInt(1), icase), maxu)
                        maxu = Math.Max(maxu, FEs.LineSegments(e).up(n, icase))

                    End If
                Next
            End If


            If drawWaveForce = True Then
                For e = BinaryResources.GetInt(1) To maxy Step BinaryResources.GetInt(0)
                    If Not (FEs.LineSegments(e).xp Is Nothing) AndAlso Not (FEs.LineSegments(e).IsAtBot Is Nothing) AndAlso Not (FEs.LineSegments(e).IsKey Is Nothing) Then
                        n = FEs.LineSegments(e).xp.GetUpperBound(BinaryResources.GetInt(1))

                        ' Wave values are compared by magnitude, so a large negative wave force
                        ' also raises maxu.
                        maxu = Math.Max(Math.Abs(FEs.LineSegments(e).uWave(BinaryResources.GetInt(1), icase)), maxu)
                        maxu = Math.Max(maxu, Math.Abs(FEs.LineSegments(e).uWave(n, icase)))

                    End If
                Next
            End If

            ' Horizontal free space is the smaller of two gaps. The left gap runs from the wall to
            ' the lesser of the first left-surface x and AGS.Left; the right gap runs from the
            ' wall to the lesser of the last right-surface x and AGS.Right.
            ylength1 = xminGeo - Math.Min(Ds.LeftSurface(BinaryResources.GetInt(1)).X, AGS.Left)
            ylength1 = Math.Min(ylength1, Math.Min(Ds.RightSurface(Ds.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X, AGS.Right) - xMaxGeo)
            ylength1 = ylength1 * Stepx * epfac

            ' Vertical free space is the smaller of the room from the wall top to AGS.Top and from
            ' its base down to AGS.Bottom.
            ylength2 = Math.Min(AGS.Top - (yMaxGeo), yminGeo - AGS.Bottom)
            ylength2 = ylength2 * Stepy * epfac


            ' A maximum equal to the resource sentinel is replaced before being used as a divisor
            ' below.
            If maxu = BinaryResources.GetDouble(8) Then maxu = BinaryResources.GetDouble(9)

            If MaxUy = BinaryResources.GetDouble(8) Then MaxUy = BinaryResources.GetDouble(9)
            ' Example: 80 px of free room and a maxu of 40 give a fit of 2 pixels per result unit.
            ylength1 = ylength1 / maxu
            ylength2 = ylength2 / MaxUy
            ' When the vertical fit equals the sentinel it takes the horizontal fit, so the Min
            ' below returns ylength1.
            If ylength2 = BinaryResources.GetDouble(8) Then
                ylength2 = ylength1
            End If

            maxQy = Math.Max(MaxUy, maxu)
            ' Taking the smaller fit keeps the diagram within both the horizontal and the vertical
            ' space.
            SingleScale = Math.Min(ylength1, ylength2)
        Catch ex As Exception
            ' Any exception, such as an index outside a surface array, returns the same resource
            ' value used for a sentinel maximum. maxQy is not updated when the failure comes
            ' before it is set.
            SingleScale = BinaryResources.GetDouble(9)
        End Try
        Set_RT_Wall_ResultScale = SingleScale
    End Function

    ''' <summary>
    ''' Returns an angle for segment inode, chosen by where the segment lies against the wall limits
    ''' and by its slope. Several cases jump straight to 300 with a final value. A segment with no
    ''' xp array returns the Double default 0.
    ''' </summary>
    Function B_RT_Wall(ByRef FEs As WallData, ByVal inode As Integer) As Double
        Dim B_Angle As Double
        If Not FEs.LineSegments(inode).xp Is Nothing Then
            Dim B_LeftX, B_LeftY As Double
            Dim B_RightX, B_RightY As Double
            Dim x1, y1, x2, y2 As Double
            Dim ForLoc, ForDire As Double
            Dim nseg As Integer
            nseg = FEs.LineSegments(inode).xp.GetUpperBound(BinaryResources.GetInt(1))
            B_LeftX = FEs.LineSegments(inode).xp(BinaryResources.GetInt(1)) : B_RightX = FEs.LineSegments(inode).xp(nseg)
            B_LeftY = FEs.LineSegments(inode).yp(BinaryResources.GetInt(1)) : B_RightY = FEs.LineSegments(inode).yp(nseg)

            ' ForLoc and ForDire combine the end x values and the end y values (their sum over a
            ' resource divisor). They give the position at which the wall limits are looked up.
            ForLoc = (FEs.LineSegments(inode).xp(BinaryResources.GetInt(1)) + FEs.LineSegments(inode).xp(nseg)) / BinaryResources.GetDouble(11)
            ForDire = (FEs.LineSegments(inode).yp(BinaryResources.GetInt(1)) + FEs.LineSegments(inode).yp(nseg)) / BinaryResources.GetDouble(11)
            ' y1, y2 and x1, x2 are then compared with ForDire and ForLoc to tell which wall
            ' boundary the segment lies on.
            Find_RT_Ylimits_AtX(FEs, ForLoc, y1, y2)
            Find_RT_Xlimits_AtEL(FEs, ForDire, x1, x2)
            ' A horizontal segment lying at the y1 limit takes a fixed angle, and the function
            ' finishes.
            If ForDire = y1 And B_LeftY = B_RightY Then
                B_Angle = BinaryResources.GetDouble(12)
                GoTo 300
            End If
            ' A horizontal segment at the y2 limit gets its angle here, but with no jump to 300
            ' the later checks can still overwrite it.
            If ForDire = y2 And B_LeftY = B_RightY Then
                B_Angle = BinaryResources.GetDouble(14)
            End If

            ' A vertical segment at the x1 or x2 limit takes a fixed angle and finishes; at
            ' neither limit it falls through to the slope checks.
            If B_LeftX = B_RightX Then
                If ForLoc = x1 Then
                    B_Angle = BinaryResources.GetDouble(8)
                    GoTo 300
                ElseIf ForLoc = x2 Then
                    B_Angle = BinaryResources.GetDouble(10)
                    GoTo 300
                End If
            End If

            ' Orders the ends so the Right pair is the upper one (B_RightY >= B_LeftY), keeping
            ' both Atan denominators below non-negative. A zero denominator gives an infinite
            ' ratio, for which Atan returns ±π/2, or NaN for 0/0.
            If B_RightY < B_LeftY Then
                Dim ttem, ytem As Double
                ttem = B_RightX
                ytem = B_RightY
                B_RightX = B_LeftX
                B_RightY = B_LeftY
                B_LeftX = ttem
                B_LeftY = ytem
            End If


            ' Slope measured from the vertical as Atan(dx/dy); for example, ends (0,0) and (1,2)
            ' give Atan(0.5) ≈ 0.4636 rad. The resource offset is added, and the result is final,
            ' only when the upper end lies left of the lower one.
            If ForLoc = x1 Then
                B_Angle = Math.Atan((B_RightX - B_LeftX) / (B_RightY - B_LeftY))
                If B_RightX < B_LeftX Then
                    B_Angle = B_Angle + BinaryResources.GetDouble(397)
                    GoTo 300
                End If
            End If

            ' Same slope with dx reversed for the x2 side. When the upper end lies left, the angle
            ' becomes a resource constant minus this value and is final.
            If ForLoc = x2 Then
                B_Angle = Math.Atan((B_LeftX - B_RightX) / (B_RightY - B_LeftY))
                If B_RightX < B_LeftX Then
                    B_Angle = BinaryResources.GetDouble(10) - B_Angle
                    GoTo 300
                End If
            End If

            ' Reached when no earlier case jumped to 300. If IsAtBot is Nothing, the angle from
            ' the checks above is returned unchanged.
            If Not FEs.LineSegments(inode).IsAtBot Is Nothing Then
                ' For a bottom key segment the ends are ordered so B_RightX >= B_LeftX. The angle
                ' is then a resource constant plus the Atan of the rise over B_LeftX - B_RightX.
                If FEs.LineSegments(inode).IsAtBot(BinaryResources.GetInt(1)) = True And FEs.LineSegments(inode).IsKey(BinaryResources.GetInt(1)) = CBool(BinaryResources.GetInt(1)) Then
                    If B_RightX < B_LeftX Then
                        Call GeometryHelpers.SwapValues(B_RightX, B_LeftX)
                        Call GeometryHelpers.SwapValues(B_RightY, B_LeftY)
                    End If
                    B_Angle = BinaryResources.GetDouble(14) + Math.Atan((B_RightY - B_LeftY) / (B_LeftX - B_RightX))
                Else
                    ' For other segments the angle comes from node inode and the node one resource
                    ' step further on, rather than from the segment's own points.
                    B_LeftX = FEs.NodeX(inode) : B_RightX = FEs.NodeX(inode + BinaryResources.GetInt(0))
                    B_LeftY = FEs.NodeY(inode) : B_RightY = FEs.NodeY(inode + BinaryResources.GetInt(0))
                    B_Angle = BinaryResources.GetDouble(12) - GeometryHelpers.FindAnglefromX(B_RightX, B_RightY, B_LeftX, B_LeftY)
                End If
            End If
        End If
300:    B_RT_Wall = B_Angle
    End Function

    ''' <summary>
    ''' Draws the horizontal surcharge diagram of section icase. A light gray dashed base line joins
    ''' the section's first and last points. A red curve is built from points shifted sideways by
    ''' |qx|·yfactor·xDir, and horizontal arrows labelled with the rounded qx run from the curve
    ''' back to the section. icase chooses the section, while qx is always read from the column
    ''' chosen by the resource index. Nothing is drawn unless Ds.DrawCurve is set, and any exception
    ''' ends drawing silently.
    ''' </summary>
    Public Sub Draw_SurchargeStresses_RT_Wall_Back(ByRef g As System.Drawing.Graphics,
                                    ByVal icase As Integer,
                                    ByRef e As WallAnalysis.WallSolver,
                                    ByRef FEs As WallData,
                                    ByRef Ds As GraphDrawing2.GraphSettings,
                                    ByVal yfactor As Double,
                                    ByVal sfactor As Double,
                                    ByVal SurHeight As Double,
                                    ByRef BL As WallAnalysis.RetainingWall)
        Dim APen As New System.Drawing.Pen(System.Drawing.Color.Red)
        APen.Width = BinaryResources.GetFloat(0)
        Dim i As Integer
        Dim pny, pqy, lty, piny, lpx, lpy, pndyy, lly As Integer
        Dim AFont As New System.Drawing.Font(TextDecoder.Decode("", 57546), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
        Dim ABrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim piBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim stringtodraw As String
        Dim Stepx As Double = Ds.XScale : Dim Stepy As Double = Ds.YScale
        Dim DepthToDraw As Integer
        ' Arrow spacing, counted as in Draw_VerticalQy_RT_Wall.
        DepthToDraw = BinaryResources.GetInt(21)
        If Ds.DrawCurve = True Then
            lpy = SurHeight + (Ds.Ymax - BL.Top) * Stepy
            lpx = sfactor + (e.RES.x - Ds.Xmin) * Stepx
            lty = SurHeight + (Ds.Ymax - BL.L) * Stepy
            Try
                i = BinaryResources.GetInt(1)
                lly = SurHeight + (Ds.Ymax - FEs.Analysis.Sections(icase).yp(i)) * Stepy
                piny = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx
                i = FEs.Analysis.Sections(icase).np
                lpy = SurHeight + (Ds.Ymax - FEs.Analysis.Sections(icase).yp(i)) * Stepy
                lpx = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx
                ' The dashed reference line marks the unloaded position of the section between its
                ' end points.
                Dim APenTem As New System.Drawing.Pen(Color.LightGray, BinaryResources.GetFloat(0))
                APenTem.DashStyle = CType(BinaryResources.GetInt(0), DashStyle)
                g.DrawLine(APenTem, piny, lly, lpx, lpy)
                piny = lpx : lly = lpy
                ' The branch is chosen by comparing the first point's xDir with a resource value.
                ' If they are equal neither branch runs, and only the dashed line is drawn.
                If FEs.Analysis.Sections(icase).xDir(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                    i = BinaryResources.GetInt(1)
                    lly = SurHeight + (Ds.Ymax - FEs.Analysis.Sections(icase).yp(i)) * Stepy
                    ' The curve point moves horizontally: |qx|·yfactor·xDir is subtracted from the
                    ' section's pixel x, while the section's own pixel y is kept.
                    piny = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx - Math.Abs(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1))) * yfactor * FEs.Analysis.Sections(icase).xDir(i)
                    Dim n1 As Integer = BinaryResources.GetInt(1)
                    If FEs.Analysis.Sections(icase).xDir(i) <> 0 Then

                        lpx = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx
                        lpy = lly
                        ' Arrows here are horizontal (lpy = lly), running from the curve point to
                        ' the section line at the same row.
                        Call GraphDrawing2.Draw_Arrow_FromTo(g, piny, lly, lpx, lpy, Math.Round(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1)), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Drawing.Color.Red, AFont, piBrush)
                        If UnitConversions.ShowMeshLines = True Then
                            ' With ShowMeshLines set, a value is written at the curve point; this
                            ' first label reads QLx, while every other label reads qx.
                            stringtodraw = Math.Round(FEs.Analysis.Sections(icase).QLx(i, BinaryResources.GetInt(1)), BinaryResources.GetInt(2))
                            g.DrawString(stringtodraw, AFont, ABrush, piny, lly)
                        End If
                    End If
                    ' Chains lines between successive loaded points and counts them with n1,
                    ' resetting after each arrow, in the same way as the vertical routine.
                    For i = BinaryResources.GetInt(0) To FEs.Analysis.Sections(icase).np Step BinaryResources.GetInt(0)
                        If FEs.Analysis.Sections(icase).xDir(i) <> 0 Then
                            n1 = n1 + BinaryResources.GetInt(0)
                            pqy = SurHeight + (Ds.Ymax - FEs.Analysis.Sections(icase).yp(i)) * Stepy
                            pny = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx - Math.Abs(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1))) * yfactor * FEs.Analysis.Sections(icase).xDir(i)
                            g.DrawLine(APen, piny, lly, pny, pqy)
                            pndyy = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx - Math.Abs(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1))) * yfactor * FEs.Analysis.Sections(icase).xDir(i)
                            g.DrawLine(APen, pny, pqy, pndyy, pqy)
                            piny = pny
                            lly = pqy
                            If n1 = DepthToDraw Then
                                lpx = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx
                                lpy = lly
                                Call GraphDrawing2.Draw_Arrow_FromTo(g, piny, lly, lpx, lpy, Math.Round(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1)), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Drawing.Color.Red, AFont, piBrush)
                                n1 = BinaryResources.GetInt(1)
                            End If
                        End If
                    Next i
                    ' The final arrow starts from the last curve point reached and ends on the
                    ' section at that point's row.
                    i = FEs.Analysis.Sections(icase).np
                    If FEs.Analysis.Sections(icase).xDir(i) <> 0 Then
                        lpx = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx
                        lpy = lly
                        Call GraphDrawing2.Draw_Arrow_FromTo(g, piny, lly, lpx, lpy, Math.Round(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1)), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Drawing.Color.Red, AFont, piBrush)
                        If UnitConversions.ShowMeshLines = True Then
                            stringtodraw = Math.Round(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1)), BinaryResources.GetInt(2))
                            g.DrawString(stringtodraw, AFont, ABrush, piny, lly)
                        End If
                    End If
                ElseIf FEs.Analysis.Sections(icase).xDir(BinaryResources.GetInt(1)) < BinaryResources.GetInt(1) Then
                    i = BinaryResources.GetInt(1)
                    lly = SurHeight + (Ds.Ymax - FEs.Analysis.Sections(icase).yp(i)) * Stepy
                    piny = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx - Math.Abs(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1))) * yfactor * FEs.Analysis.Sections(icase).xDir(i)
                    Dim n1 As Integer = BinaryResources.GetInt(1)
                    If FEs.Analysis.Sections(icase).xDir(i) <> 0 Then
                        lpx = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx
                        lpy = lly
                        Call GraphDrawing2.Draw_Arrow_FromTo(g, piny, lly, lpx, lpy, Math.Round(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1)), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Drawing.Color.Red, AFont, piBrush)
                        If UnitConversions.ShowMeshLines = True Then
                            stringtodraw = Math.Round(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1)), BinaryResources.GetInt(2))
                            g.DrawString(stringtodraw, AFont, ABrush, piny, lly)
                        End If
                    End If
                    For i = BinaryResources.GetInt(0) To FEs.Analysis.Sections(icase).np Step BinaryResources.GetInt(0)
                        If FEs.Analysis.Sections(icase).xDir(i) <> 0 Then
                            n1 = n1 + BinaryResources.GetInt(0)
                            pqy = SurHeight + (Ds.Ymax - FEs.Analysis.Sections(icase).yp(i)) * Stepy
                            pny = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx - Math.Abs(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1))) * yfactor * FEs.Analysis.Sections(icase).xDir(i)
                            g.DrawLine(APen, piny, lly, pny, pqy)
                            pndyy = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx - Math.Abs(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1))) * yfactor * FEs.Analysis.Sections(icase).xDir(i)
                            g.DrawLine(APen, pny, pqy, pndyy, pqy)
                            piny = pny
                            lly = pqy
                            If n1 = DepthToDraw Then
                                lpx = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx
                                lpy = lly
                                Call GraphDrawing2.Draw_Arrow_FromTo(g, piny, lly, lpx, lpy, Math.Round(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1)), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Drawing.Color.Red, AFont, piBrush)
                                n1 = BinaryResources.GetInt(1)
                            End If
                        End If
                    Next i
                    i = FEs.Analysis.Sections(icase).np
                    If FEs.Analysis.Sections(icase).xDir(i) <> 0 Then

                        lpx = sfactor + (FEs.Analysis.Sections(icase).xp(i) - Ds.Xmin) * Stepx
                        lpy = lly
                        Call GraphDrawing2.Draw_Arrow_FromTo(g, piny, lly, lpx, lpy, Math.Round(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1)), BinaryResources.GetInt(2)), CBool(BinaryResources.GetInt(1)), Drawing.Color.Black, AFont, piBrush)
                        If UnitConversions.ShowMeshLines = True Then
                            stringtodraw = Math.Round(FEs.Analysis.Sections(icase).qx(i, BinaryResources.GetInt(1)), BinaryResources.GetInt(2))
                            g.DrawString(stringtodraw, AFont, ABrush, piny, lly)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
End Module
