Partial Module SlopeStability2

    ''' <summary>
    ''' Draws the center search region. It draws either the search grid, rotated by SSS.Rotation,
    ''' or, when a user surface or bSingleRadius is set, a plus-shaped marker at the first corner.
    ''' World coordinates become pixels via X_PicBox + (x - Geom.Xmin) * XScale and Y_PicBox +
    ''' (Geom.Ymax - y) * YScale. As a result y grows upward in the model and downward on screen.
    ''' </summary>
    Public Sub DrawSlopeGrid(ByRef g As Graphics, ByRef SSS As SlopeSearchSettings, ByRef Geom As GraphDrawing2.GraphSettings, LocalOrigin As ProjectInfoHelper.ProjectInfo2, ByVal X_PicBox As Integer, ByVal Y_PicBox As Integer, ByRef Soils As SummaryTableBuilder.DesignSection, ByRef iLayer As Integer, ByRef DrawLabels As Boolean, _
                                  ByRef fnt As Font, ByRef bDrawSupSlope As Boolean, ByRef NumDec As Integer)

        ' x and Y hold the four grid corners in world units, and xp and Yp hold the same corners
        ' in pixels. The corners are (x1, Y1), (x1 + h, Y1), (x1 + h, Y1 + v) and (x1, Y1 + v).
        Dim x(BinaryResources.GetInt(15) - 1) As Double, Y(BinaryResources.GetInt(15) - 1) As Double
        Dim xp(BinaryResources.GetInt(15) - 1) As Integer, Yp(BinaryResources.GetInt(15) - 1) As Integer
        Dim xx1 As Integer, yy1 As Integer
        Dim GridPen = New Pen(Color.DarkBlue, BinaryResources.GetFloat(0))
        Dim x1 As Double, Y1 As Double, x2 As Double, Y2 As Double, h As Double, v As Double
        Dim DXX As Double = Geom.XScale, DZZ As Double = Geom.YScale
        Dim i As Integer, n As Integer, R As Integer, dSpacing As Double
        ' bExtCoord decides where the grid sits. It is either relative to the wall's X and Top
        ' through LeftX, RightX, TopY and BottomY, or at CenterX, CenterY with extents DeltaX and
        ' DeltaZ.
        Dim bExtCoord As Boolean = SlopeReturnUseExactCoord(SSS.CenterSearchMethod, CBool(BinaryResources.GetInt(0)))
        Dim bSingleRadius As Boolean = SlopeReturnUseSingleCenterRad(SSS.CenterSearchMethod, CBool(BinaryResources.GetInt(1)))
        ' In the wall-relative case the grid is set by its diagonal from (x1, Y1) to (x2, Y2). The
        ' diagonal's angle, shifted by a resource constant and by the scaled Rotation, goes to
        ' Math.Sin and Math.Cos, which take radians. That splits the diagonal length dSpacing into
        ' the horizontal side h and the vertical side v.
        If bExtCoord = False Then
            x1 = Soils.Walls(iLayer).MyWall.X + SSS.LeftX
            x2 = Soils.Walls(iLayer).MyWall.X + SSS.RightX
            Y1 = Soils.Walls(iLayer).MyWall.Top + SSS.TopY
            Y2 = Soils.Walls(iLayer).MyWall.Top + SSS.BottomY
            Dim mySlopeAngle As Double
            mySlopeAngle = GeometryHelpers.FindAnglefromX(x2, Y2, x1, Y1)
            mySlopeAngle = mySlopeAngle - BinaryResources.GetDouble(14) + SSS.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            dSpacing = Math.Sqrt((x2 - x1) ^ BinaryResources.GetDouble(11) + (Y2 - Y1) ^ BinaryResources.GetDouble(11))
            h = dSpacing * Math.Sin(mySlopeAngle)
            v = -dSpacing * Math.Cos(mySlopeAngle)
        Else
            ' In the absolute case the sides are just the deltas. Example: CenterX 10, DeltaX 20,
            ' CenterY 30 and DeltaZ -15 give corners spanning x 10–30 and y 15–30.
            x1 = SSS.CenterX
            x2 = x1 + SSS.DeltaX
            Y1 = SSS.CenterY
            Y2 = Y1 + SSS.DeltaZ
            v = Y2 - Y1
            h = x2 - x1
        End If
        x(BinaryResources.GetInt(1)) = x1
        Y(BinaryResources.GetInt(1)) = Y1
        x(BinaryResources.GetInt(0)) = x1 + h
        Y(BinaryResources.GetInt(0)) = Y(BinaryResources.GetInt(1))
        x(BinaryResources.GetInt(3)) = x(BinaryResources.GetInt(0))
        Y(BinaryResources.GetInt(3)) = Y1 + v
        x(BinaryResources.GetInt(2)) = x(BinaryResources.GetInt(1))
        Y(BinaryResources.GetInt(2)) = Y1 + v
        ' All four corners are rotated by minus the scaled Rotation about (x1, Y1), so that corner
        ' stays fixed. x1 and Y1 still mark it afterwards.
        Dim myrotatAngle As Double = -SSS.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

        GeometryHelpers.Rotate_CoordinatesMult(x, Y, x(BinaryResources.GetInt(1)), Y(BinaryResources.GetInt(1)), myrotatAngle)

        Dim j As Integer = BinaryResources.GetInt(1)
        Dim gp As New Drawing2D.GraphicsPath
        ' The grid outline and its interior lines are drawn only when neither a user surface nor a
        ' single radius is selected. Otherwise the Else branch draws a marker at the first corner.
        If SSS.UseUserSurface = False AndAlso bSingleRadius = False Then
            ' Example: with Xmin 0, XScale 10 and X_PicBox 20, x = 5 maps to pixel 70. With Ymax
            ' 10, YScale 10 and Y_PicBox 20, Y = 4 maps to pixel 80. Assigning to Integer rounds
            ' the result.
            xp(j) = X_PicBox + (x(j) - Geom.Xmin) * DXX
            Yp(j) = Y_PicBox + (Geom.Ymax - Y(j)) * DZZ
            ' Each pass converts one more corner and adds the edge from the previous corner to the
            ' path. The closing edge comes from CloseAllFigures at the end.
            For j = BinaryResources.GetInt(0) To BinaryResources.GetInt(2) Step BinaryResources.GetInt(0)
                xp(j) = X_PicBox + (x(j) - Geom.Xmin) * DXX
                Yp(j) = Y_PicBox + (Geom.Ymax - Y(j)) * DZZ
                gp.AddLine(xp(j - BinaryResources.GetInt(0)), Yp(j - BinaryResources.GetInt(0)), xp(j), Yp(j))
            Next j
            ' x1 and x2 are reused here as the pixel step vector: one side divided into XSteps
            ' parts. dSpacing is that step's length in pixels. Interior lines are drawn only when
            ' the step exceeds the GetDouble(15) threshold, so a grid too dense on screen keeps
            ' only its outline. Example: a 200-pixel side with XSteps 10 gives 20-pixel steps.
            x1 = (xp(BinaryResources.GetInt(0)) - xp(BinaryResources.GetInt(1))) / SSS.XSteps
            x2 = (Yp(BinaryResources.GetInt(0)) - Yp(BinaryResources.GetInt(1))) / SSS.XSteps
            dSpacing = Math.Sqrt((x1) ^ BinaryResources.GetDouble(11) + (x2) ^ BinaryResources.GetDouble(11))
            If dSpacing > BinaryResources.GetDouble(15) Then
                n = SSS.XSteps - BinaryResources.GetInt(0)
                ' Each line joins the j-th step point on one side to the matching point on the
                ' opposite side. Both ends are shifted by the same step vector, so the lines are
                ' parallel to the other pair of sides.
                For j = BinaryResources.GetInt(0) To n Step BinaryResources.GetInt(0)
                    xx1 = xp(BinaryResources.GetInt(1)) + x1 * j
                    yy1 = Yp(BinaryResources.GetInt(1)) + x2 * j
                    R = xp(BinaryResources.GetInt(2)) + x1 * j
                    i = Yp(BinaryResources.GetInt(2)) + x2 * j
                    g.DrawLine(System.Drawing.Pens.LightGray, xx1, yy1, R, i)
                Next
            End If
            ' The same procedure runs across the other pair of sides, using YSteps.
            x1 = (xp(BinaryResources.GetInt(2)) - xp(BinaryResources.GetInt(1))) / SSS.YSteps
            x2 = (Yp(BinaryResources.GetInt(2)) - Yp(BinaryResources.GetInt(1))) / SSS.YSteps
            dSpacing = Math.Sqrt((x1) ^ BinaryResources.GetDouble(11) + (x2) ^ BinaryResources.GetDouble(11))
            If dSpacing > BinaryResources.GetDouble(15) Then
                n = SSS.YSteps - BinaryResources.GetInt(0)
                For j = BinaryResources.GetInt(0) To n Step BinaryResources.GetInt(0)
                    xx1 = xp(BinaryResources.GetInt(1)) + x1 * j
                    yy1 = Yp(BinaryResources.GetInt(1)) + x2 * j
                    R = xp(BinaryResources.GetInt(0)) + x1 * j
                    i = Yp(BinaryResources.GetInt(0)) + x2 * j
                    g.DrawLine(System.Drawing.Pens.LightGray, xx1, yy1, R, i)
                Next
            End If
            ' Labels with rounded world coordinates are placed at two of the corners. The first is
            ' measured with MeasureString and shifted left by its width plus a gap, so it ends
            ' before its corner. The second starts a gap to the right of its corner.
            If DrawLabels = True Then
                j = BinaryResources.GetInt(1)
                Dim label As String = TextDecoder.Decode("2\p7-28", 63365) & Math.Round(x(j), BinaryResources.GetInt(2)) & TextDecoder.Decode("3(p-2=(", 63622) & Math.Round(Y(j), BinaryResources.GetInt(2)) & TextDecoder.Decode("1\6z", 63190)
                Dim si As Integer = g.MeasureString(label, fnt, BinaryResources.GetInt(45)).ToSize.Width
                si = si + BinaryResources.GetInt(21)
                g.DrawString(label, fnt, System.Drawing.Brushes.Black, xp(j) - si, Yp(j) - BinaryResources.GetInt(16))
                j = BinaryResources.GetInt(3)
                label = TextDecoder.Decode("2\p7-28", 63365) & Math.Round(x(j), BinaryResources.GetInt(2)) & TextDecoder.Decode("3(p-2=(", 63622) & Math.Round(Y(j), BinaryResources.GetInt(2)) & TextDecoder.Decode("1\6z", 63190)
                g.DrawString(label, fnt, System.Drawing.Brushes.Black, xp(j) + BinaryResources.GetInt(21), Yp(j) - BinaryResources.GetInt(16))
            End If
        Else
            ' Builds the outline of a plus-shaped marker around the pixel (xx1, yy1). Each arm
            ' spans the GetInt(0) offset on either side of the center and reaches np pixels out.
            Dim np As Integer = BinaryResources.GetInt(16)
            Dim pp(BinaryResources.GetInt(23) - 1) As Point
            xx1 = X_PicBox + (x(j) - Geom.Xmin) * DXX
            yy1 = Y_PicBox + (Geom.Ymax - Y(j)) * DZZ
            pp(BinaryResources.GetInt(1)).X = xx1 - BinaryResources.GetInt(0)
            pp(BinaryResources.GetInt(1)).Y = yy1 - BinaryResources.GetInt(0)
            pp(BinaryResources.GetInt(0)).X = xx1 - BinaryResources.GetInt(0)
            pp(BinaryResources.GetInt(0)).Y = yy1 - np
            pp(BinaryResources.GetInt(3)).X = xx1 + BinaryResources.GetInt(0)
            pp(BinaryResources.GetInt(3)).Y = pp(BinaryResources.GetInt(0)).Y
            pp(BinaryResources.GetInt(2)).X = pp(BinaryResources.GetInt(3)).X
            pp(BinaryResources.GetInt(2)).Y = pp(BinaryResources.GetInt(1)).Y
            pp(BinaryResources.GetInt(15)).X = xx1 + np
            pp(BinaryResources.GetInt(15)).Y = pp(BinaryResources.GetInt(2)).Y
            pp(BinaryResources.GetInt(16)).X = pp(BinaryResources.GetInt(15)).X
            pp(BinaryResources.GetInt(16)).Y = yy1 + BinaryResources.GetInt(0)
            pp(BinaryResources.GetInt(17)).X = pp(BinaryResources.GetInt(3)).X
            pp(BinaryResources.GetInt(17)).Y = pp(BinaryResources.GetInt(16)).Y
            pp(BinaryResources.GetInt(18)).X = pp(BinaryResources.GetInt(3)).X
            pp(BinaryResources.GetInt(18)).Y = yy1 + np
            pp(BinaryResources.GetInt(19)).X = pp(BinaryResources.GetInt(1)).X
            pp(BinaryResources.GetInt(19)).Y = pp(BinaryResources.GetInt(18)).Y
            pp(BinaryResources.GetInt(20)).X = pp(BinaryResources.GetInt(1)).X
            pp(BinaryResources.GetInt(20)).Y = yy1 + BinaryResources.GetInt(0)
            pp(BinaryResources.GetInt(21)).X = xx1 - np
            pp(BinaryResources.GetInt(21)).Y = pp(BinaryResources.GetInt(20)).Y
            pp(BinaryResources.GetInt(22)).X = pp(BinaryResources.GetInt(21)).X
            pp(BinaryResources.GetInt(22)).Y = pp(BinaryResources.GetInt(1)).Y
            gp.AddLines(pp)
            ' = binds tighter than And, so this tests DrawLabels together with bDrawSupSlope being
            ' equal to CBool(GetInt(1)). The ElseIf branch instead draws the general assumptions
            ' text beside the marker, offset by GetInt(42) pixels right and up.
            If DrawLabels And bDrawSupSlope = CBool(BinaryResources.GetInt(1)) Then
                j = BinaryResources.GetInt(1)
                Dim label As String = TextDecoder.Decode("2\p7-28", 63365) & Math.Round(x(j), BinaryResources.GetInt(2)) & TextDecoder.Decode("3(p-2=(", 63622) & Math.Round(Y(j), BinaryResources.GetInt(2)) & TextDecoder.Decode("1\6z", 63190)
                Dim si As Integer = g.MeasureString(label, fnt, BinaryResources.GetInt(45)).ToSize.Width
                si = si + BinaryResources.GetInt(21)
                g.DrawString(label, fnt, System.Drawing.Brushes.Black, xx1 - si, yy1)
            ElseIf bDrawSupSlope = True Then
                Dim Center As SlipPoint
                Center.X = x1
                Center.Y = Y1
                xx1 = xx1 + BinaryResources.GetInt(42)
                yy1 = yy1 - BinaryResources.GetInt(42)
                ' Center is passed in world coordinates (x1, Y1), which is the unrotated first
                ' corner.
                DrawSlopeGeneralAssumptionsBase(g, Center, SSS, Geom, fnt, xx1, yy1, Soils, NumDec)
            End If
        End If
        ' CloseAllFigures closes the grid outline, or the marker outline, back to its start. The
        ' whole path is then stroked once with GridPen.
        gp.CloseAllFigures()
        g.DrawPath(GridPen, gp)
    End Sub
    ''' <summary>
    ''' Draws the range of trial radii as a dimension line between its first and last radius points.
    ''' A small circle marks each step along the line, and coordinate labels are optional. The
    ''' circle center matches the first grid corner in DrawSlopeGrid: either (wall X + LeftX, wall
    ''' Top + TopY) or (CenterX, CenterY).
    ''' </summary>
    Public Sub DrawSlopeCircleRegion(ByRef g As Graphics, ByRef SSS As SlopeSearchSettings, ByRef iRadius As Integer, ByRef Geom As GraphDrawing2.GraphSettings, LocalOrigin As ProjectInfoHelper.ProjectInfo2, ByVal X_PicBox As Integer, ByVal Y_PicBox As Integer, ByRef Soils As SummaryTableBuilder.DesignSection, ByRef iLayer As Integer, ByRef fnt As Font, ByRef DrawLabels As Boolean)
        Dim R As Double, BotR As Double
        Dim R_Start As Double, R_Fin As Double, dSpace As Double
        Dim x1 As Double, Y1 As Double, x2 As Double, y2 As Double
        Dim bExtCoord As Boolean = SlopeReturnUseExactCoord(SSS.CenterSearchMethod, CBool(BinaryResources.GetInt(0)))

        If bExtCoord = False Then
            x1 = Soils.Walls(iLayer).MyWall.X + SSS.LeftX
            Y1 = Soils.Walls(iLayer).MyWall.Top + SSS.TopY
        Else
            x1 = SSS.CenterX
            Y1 = SSS.CenterY
        End If

        ' Despite their names, R and BotR hold the center's x and y. Every radius below is
        ' measured as a distance from this point.
        R = x1
        BotR = Y1

        Dim xp As Integer, yp As Integer
        Dim i As Integer
        Dim dX As Double, dY As Double
        ' With radii points, the start and finish radii are the distances from the center to
        ' RPstart and RPfinish. The dimension runs between those two points.
        If SSS.UseRadiiPoints = True Then
            R_Start = Math.Sqrt((SSS.RPstart.X - R) ^ BinaryResources.GetDouble(11) + (SSS.RPstart.Y - BotR) ^ BinaryResources.GetDouble(11))
            R_Fin = Math.Sqrt((SSS.RPfinish.X - R) ^ BinaryResources.GetDouble(11) + (SSS.RPfinish.Y - BotR) ^ BinaryResources.GetDouble(11))
            dSpace = (R_Fin - R_Start) / SSS.RadiusCount
            dX = SSS.RPstart.X
            dY = SSS.RPstart.Y
            x2 = SSS.RPfinish.X
            y2 = SSS.RPfinish.Y
        ElseIf SSS.UseSingleRadius = CBool(BinaryResources.GetInt(1)) And SSS.UseExactRadius = CBool(BinaryResources.GetInt(1)) Then
            Select Case SSS.R_StartType
                Case 0
                    R_Start = Math.Sqrt((R - Soils.Walls(iLayer).MyWall.X) ^ BinaryResources.GetDouble(11) + (BotR - (Soils.Walls(iLayer).MyWall.Top - Soils.Walls(iLayer).MyWall.L - SSS.Rs_FromBot)) ^ BinaryResources.GetDouble(11))
                    dX = Soils.Walls(iLayer).MyWall.X
                    dY = Soils.Walls(iLayer).MyWall.Top - Soils.Walls(iLayer).MyWall.L - SSS.Rs_FromBot
                Case BinaryResources.GetInt(0)
                    R_Start = Math.Sqrt((R - Soils.Walls(iLayer).MyWall.X) ^ BinaryResources.GetDouble(11) + (BotR - (Soils.Walls(iLayer).Settings.RES.EL(Soils.Walls(iLayer).Settings.RES.bb(iRadius)) - SSS.Rs_FromSub)) ^ BinaryResources.GetDouble(11))
                    dX = Soils.Walls(iLayer).MyWall.X
                    dY = Soils.Walls(iLayer).Settings.RES.EL(Soils.Walls(iLayer).Settings.RES.bb(iRadius)) - SSS.Rs_FromSub
            End Select
            Select Case SSS.R_FinType
                Case 0
                    R_Fin = Math.Sqrt((R - Soils.Walls(iLayer).MyWall.X) ^ BinaryResources.GetDouble(11) + (BotR - Soils.ProjectInfo.Bottom) ^ BinaryResources.GetDouble(11))
                    y2 = Soils.ProjectInfo.Bottom
                Case 1
                    R_Fin = R_Start + SSS.Rf_StrP
                    y2 = dY - SSS.Rf_StrP
                Case 2
                    R_Fin = Math.Sqrt((R - Soils.Walls(iLayer).MyWall.X) ^ BinaryResources.GetDouble(11) + (BotR - SSS.FinishRadiusEL) ^ BinaryResources.GetDouble(11))
                    y2 = SSS.FinishRadiusEL
            End Select
            dSpace = (R_Fin - R_Start) / SSS.RadiusCount
            x2 = dX
        ElseIf SSS.UseExactRadius = True Then
            R_Start = SSS.R_Start
            R_Fin = SSS.FinishRadius
            dX = x1
            dY = Y1 - R_Start
            x2 = x1
            y2 = Y1 - R_Fin
            dSpace = (R_Fin - R_Start) / SSS.RadiusCount
        Else
            R_Start = SSS.rSingle
        End If

        Dim RegionPen As System.Drawing.Pen
        RegionPen = New Pen(System.Drawing.Color.DarkGreen, BinaryResources.GetFloat(0))

        ' The labels are built from world coordinates, so they must stay ahead of the lines below
        ' that overwrite dX, dY, x2 and y2 with pixel positions.
        Dim ds As String = TextDecoder.Decode("2rw30", 61885) & Math.Round(dX, BinaryResources.GetInt(2)) & TextDecoder.Decode("4", 62138) & Math.Round(dY, BinaryResources.GetInt(2)) & TextDecoder.Decode("p-1@I", 58690)
        Dim dw As String = TextDecoder.Decode("2rw30", 61885) & Math.Round(x2, BinaryResources.GetInt(2)) & TextDecoder.Decode("4", 62138) & Math.Round(y2, BinaryResources.GetInt(2)) & TextDecoder.Decode("p-1@I", 58690)

        dX = X_PicBox + (dX - Geom.Xmin) * Geom.XScale
        x2 = X_PicBox + (x2 - Geom.Xmin) * Geom.XScale
        dY = Y_PicBox + (Geom.Ymax - dY) * Geom.YScale
        y2 = Y_PicBox + (Geom.Ymax - y2) * Geom.YScale
        GraphDrawing2.DrawDimension(g, dX, dY, x2, y2, BinaryResources.GetInt(21), BinaryResources.GetInt(1), TextDecoder.Decode("2a}", 57569), System.Drawing.Color.DarkGreen, UnitConversions.TitleFont)
        Dim dRx As Double = (x2 - dX)
        Dim dRy As Double = (y2 - dY)
        ' Each marker sits at fraction i / RadiusCount of the pixel segment, shifted by
        ' GetDouble(9) to give the ellipse's bounding-box corner. Example: dRx 100 with
        ' RadiusCount 4 puts the i = 2 marker 50 pixels from the start.
        For i = BinaryResources.GetInt(1) To SSS.RadiusCount Step BinaryResources.GetInt(0)
            xp = dX + ((i * dRx) / SSS.RadiusCount) - BinaryResources.GetDouble(9)
            yp = dY + ((i * dRy) / SSS.RadiusCount) - BinaryResources.GetDouble(9)
            g.DrawEllipse(RegionPen, xp, yp, BinaryResources.GetInt(3), BinaryResources.GetInt(3))
        Next
        If DrawLabels Then
            g.DrawString(ds, fnt, System.Drawing.Brushes.Black, dX + BinaryResources.GetDouble(60), dY)
            g.DrawString(dw, fnt, System.Drawing.Brushes.Black, x2 + BinaryResources.GetDouble(60), y2)
        End If
    End Sub
    ''' <summary>
    ''' Draws the block-analysis line between BlockPointStart and BlockPointEnd as a dimension. It
    ''' adds markers at BL_Ndiv equal divisions and optional coordinate labels.
    ''' </summary>
    Public Sub DrawSlopeBlockRegion(ByRef g As Graphics, ByRef SSS As SlopeSearchSettings, ByRef iRadius As Integer, ByRef Geom As GraphDrawing2.GraphSettings, LocalOrigin As ProjectInfoHelper.ProjectInfo2, ByVal X_PicBox As Integer, ByVal Y_PicBox As Integer, ByRef Soils As SummaryTableBuilder.DesignSection, ByRef iLayer As Integer, ByRef fnt As Font, ByRef DrawLabels As Boolean)
        Dim x1 As Double = SSS.BlockPointStart.X, y1 As Double = SSS.BlockPointStart.Y, x2 As Double = SSS.BlockPointEnd.X, y2 As Double = SSS.BlockPointEnd.Y
        Dim RegionPen As System.Drawing.Pen
        RegionPen = New Pen(System.Drawing.Color.DarkGreen, BinaryResources.GetFloat(0))

        x1 = X_PicBox + (x1 - Geom.Xmin) * Geom.XScale
        x2 = X_PicBox + (x2 - Geom.Xmin) * Geom.XScale
        y1 = Y_PicBox + (Geom.Ymax - y1) * Geom.YScale
        y2 = Y_PicBox + (Geom.Ymax - y2) * Geom.YScale

        GraphDrawing2.DrawDimension(g, x1, y1, x2, y2, BinaryResources.GetInt(21), BinaryResources.GetInt(1), TextDecoder.Decode("2;g", 60405), System.Drawing.Color.DarkGreen, UnitConversions.TitleFont)

        Dim dRx As Double = (x2 - x1)
        Dim dRy As Double = (y2 - y1)
        Dim i As Integer
        ' Markers are placed only when BL_Ndiv exceeds the GetInt(0) threshold. Each one sits at
        ' fraction i / BL_Ndiv along the pixel segment.
        If SSS.BL_Ndiv > BinaryResources.GetInt(0) Then
            Dim xp As Integer, yp As Integer
            For i = BinaryResources.GetInt(0) To (SSS.BL_Ndiv - BinaryResources.GetInt(0)) Step BinaryResources.GetInt(0)
                xp = x1 + ((i * dRx) / SSS.BL_Ndiv) - BinaryResources.GetDouble(9)
                yp = y1 + ((i * dRy) / SSS.BL_Ndiv) - BinaryResources.GetDouble(9)
                g.DrawEllipse(RegionPen, xp, yp, BinaryResources.GetInt(3), BinaryResources.GetInt(3))
            Next i
        End If
        ' Labels take the world values from SSS, because x1 through y2 now hold pixels. The start
        ' label is right-aligned before the start point, and the end label starts just right of
        ' the end point.
        If DrawLabels Then
            Dim ds As String = TextDecoder.Decode("2<s", 62077) & Math.Round(SSS.BlockPointStart.X, BinaryResources.GetInt(2)) & TextDecoder.Decode("5b", 59480) & Math.Round(SSS.BlockPointStart.Y, BinaryResources.GetInt(2)) & TextDecoder.Decode("6V", 63412)
            Dim sl As Integer = g.MeasureString(ds, fnt, BinaryResources.GetInt(45)).ToSize.Width
            sl = sl + BinaryResources.GetInt(21)
            g.DrawString(ds, fnt, System.Drawing.Brushes.Black, x1 - sl, y1 + BinaryResources.GetDouble(60))
            ds = TextDecoder.Decode("2<s", 62077) & Math.Round(SSS.BlockPointEnd.X, BinaryResources.GetInt(2)) & TextDecoder.Decode("5b", 59480) & Math.Round(SSS.BlockPointEnd.Y, BinaryResources.GetInt(2)) & TextDecoder.Decode("6V", 63412)
            g.DrawString(ds, fnt, System.Drawing.Brushes.Black, x2 + BinaryResources.GetDouble(60), y2 + BinaryResources.GetDouble(60))
        End If
    End Sub
#Region " circle regime informaion "

    ''' <summary>
    ''' Builds and draws one text block about the critical surface. It contains the method name with
    ''' the suggested minimum factor, then the force and tension-crack lines, then the surface
    ''' geometry and active/passive settings, then the first slice's left end and the last slice's
    ''' right end. NumDec is used here as the index into Stages.
    ''' </summary>
    Public Sub DrawSlopeCriticalAssumptionsBase(ByRef g As Graphics, ByRef CircCent As SlipPoint, ByRef SSS As SlopeSearchSettings, ByRef ThisRadius As SlopeAnalysis, ByVal Geom As GraphDrawing2.GraphSettings, ByRef fnt As Font, ByRef X_Text As Integer, ByRef Y_Text As Integer, ByRef Soils As SummaryTableBuilder.DesignSection, ByRef NumDec As Integer)
        Dim ss As String
        ' SSS.Type values other than 0, 1 and 3 leave ss as Nothing, which & treats as an empty
        ' string.
        Select Case SSS.Type
            Case 0 : ss = TextDecoder.Decode("2%<t", 62421)
            Case 1 : ss = TextDecoder.Decode("2%8S", 62237)
            Case 3 : ss = TextDecoder.Decode("1=}8", 57688)
        End Select
        ' The suggested minimum is appended only when it exceeds the GetDouble(8) threshold.
        If Soils.Walls(BinaryResources.GetInt(1)).Stages(NumDec).FSslopeMinSuggested > BinaryResources.GetDouble(8) Then
            ss = ss & TextDecoder.Decode("!s=", 60236) & Math.Round(Soils.Walls(BinaryResources.GetInt(1)).Stages(NumDec).FSslopeMinSuggested, BinaryResources.GetInt(2))
        End If
        Dim s1 As String
        ' s1 starts as Nothing, so the first concatenation yields just the header text.
        s1 = s1 & ss & TextDecoder.Decode("2\", 58235)
        ss = ""
        ' The surface description is built in ss but joins s1 only later, after the force and
        ' crack lines, so it appears below them. Soils.ProjectInfo.Panel follows each rounded
        ' value.
        If SSS.UseUserSurface = True Then
            ss = TextDecoder.Decode("1:\8", 57400)
        ElseIf SSS.UseBlockAnalysis = True Then
            ss = TextDecoder.Decode("2cC2", 63358)
        Else
            ss = TextDecoder.Decode("!P", 63170) & Math.Round(CircCent.X, BinaryResources.GetInt(2)) & Soils.ProjectInfo.Panel & TextDecoder.Decode("!r\", 58888) & Math.Round(CircCent.Y, BinaryResources.GetInt(2)) & Soils.ProjectInfo.Panel & TextDecoder.Decode("0}Q", 61690) & Math.Round(ThisRadius.Radius, BinaryResources.GetInt(2)) & Soils.ProjectInfo.Panel
        End If
        ss = ss & TextDecoder.Decode("2\", 58235)
        Dim ss2 As String
        ss2 = ""
        ' The force and crack lines are skipped for a user surface. When both sides are included,
        ' a decoded joiner goes between the active and passive text.
        If SSS.UseUserSurface = False Then
            If SSS.IncludeAct = True Then
                If SSS.Sweep_ActUse Then ss2 = TextDecoder.Decode("Fe2@J[!]  from ", 59072) & Math.Round(ThisRadius.LeftForce, BinaryResources.GetInt(2)) & TextDecoder.Decode(" to ", 61669)
            End If
            If SSS.IncludePas = True Then
                If SSS.IncludeAct = True Then
                    ss2 = ss2 & TextDecoder.Decode("2[", 59169)
                End If
                ss2 = ss2 & TextDecoder.Decode("2{3J[!]  from ", 59335) & Math.Round(ThisRadius.Bias, BinaryResources.GetInt(2)) & TextDecoder.Decode(" to ", 61669)
            End If
            If ss2 <> "" Then
                s1 = s1 & ss2 & TextDecoder.Decode("2\", 58235)
            End If
            ss2 = ""
            ' With a tension crack, the line shows either the automatic-depth text or Crack_Depth.
            ' A further note is added when Crack_FillWithWater is set.
            If SSS.UseTensionCrack = True Then
                If SSS.Crack_Auto = True Then
                    ss2 = TextDecoder.Decode("3T{a", 59547)
                Else
                    ss2 = TextDecoder.Decode("1<M!s", 61485) & Math.Round(SSS.Crack_Depth, BinaryResources.GetInt(2)) & Soils.ProjectInfo.Panel
                End If
                If SSS.Crack_FillWithWater = True Then
                    ss2 = ss2 & TextDecoder.Decode("3Ex", 60592)
                End If
                s1 = s1 & TextDecoder.Decode("1C", 60467) & ss2 & TextDecoder.Decode("2\", 58235)
            End If
        End If
        ' The active and passive area names, each optionally followed by its sweep value, are
        ' appended to ss rather than s1. They therefore end up after the surface geometry line.
        If SSS.UseUserSurface = False Then
            If SSS.IncludeAct = True Then
                ss2 = ""
                If SSS.Sweep_ActUse Then ss2 = TextDecoder.Decode("$ofrom  ", 61748) & CStr(SSS.Sweep_Act) & TextDecoder.Decode("uv", 58668)
                ss = ss & TextDecoder.Decode("2b", 58121) & SSS.A_act & TextDecoder.Decode("!r-", 61669) & ss2 & TextDecoder.Decode("2\", 58235)
            End If
            If SSS.IncludePas = True Then
                ss2 = ""
                If SSS.Sweep_PasUse Then ss2 = TextDecoder.Decode("$ofrom  ", 61748) & CStr(SSS.Sweep_Pas) & TextDecoder.Decode("uv", 58668)
                ss = ss & TextDecoder.Decode("3#b", 59193) & SSS.PassiveArea & TextDecoder.Decode("!r-", 61669) & ss2 & TextDecoder.Decode("2\", 58235)
            End If
        End If
        s1 = s1 & ss
        ss = TextDecoder.Decode("#0", 63591) & Math.Round(ThisRadius.Slices(BinaryResources.GetInt(1)).LeftX, BinaryResources.GetInt(2)) & Soils.ProjectInfo.Panel & TextDecoder.Decode("5~", 59169) & Math.Round(ThisRadius.Slices(BinaryResources.GetInt(1)).LeftHead, BinaryResources.GetInt(2)) & Soils.ProjectInfo.Panel & TextDecoder.Decode("1>Dz", 62270)
        s1 = s1 & ss
        ' i is the upper bound of Slices, so the last slice supplies RightX and RightHead while
        ' the first slice supplies LeftX and LeftHead.
        Dim i As Integer = ThisRadius.Slices.GetUpperBound(BinaryResources.GetInt(1))
        ss = TextDecoder.Decode("19z", 62209) & Math.Round(ThisRadius.Slices(i).RightX, BinaryResources.GetInt(2)) & Soils.ProjectInfo.Panel & TextDecoder.Decode("5~", 59169) & Math.Round(ThisRadius.Slices(i).RightHead, BinaryResources.GetInt(2)) & Soils.ProjectInfo.Panel & TextDecoder.Decode("1>Dz", 62270)
        s1 = s1 & ss
        ' The whole block is drawn with a single DrawString call at (X_Text, Y_Text).
        g.DrawString(s1, fnt, System.Drawing.Brushes.Black, X_Text, Y_Text)
    End Sub

#End Region
End Module
