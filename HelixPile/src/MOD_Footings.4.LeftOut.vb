' Draws further footing views: pressure bands in section, pile and spring reactions on plan, slab
' strips with their moment and shear diagrams, placed reinforcement bars and their labels, and
' punching shear paths. It also renders the slab and soil meshes through OpenGL. The plan routines
' share one mapping, X = Xo + (x − Xmin)·XScale and Y = Yo + (Ymax − y)·YScale, from the
' GraphSettings passed in. ReturnPlanReactScale fits the largest reaction to 50 drawing units, and
' DrawAllPlanReactions takes its load scale as SCLLOAD. GenerateSlabStripGlobalCoordinates
' refreshes strip segment positions from the footing's x, y and THETA.
Partial Module MOD_Footings
    Partial Public Class Footing

        ''' <summary>
        ''' Draws one uniform pressure band over x1..x2 at level z1. Each end gets a vertical arrow
        ''' labelled with the magnitude of q, lines join the arrow tails and the bases, and
        ''' unlabelled arrows fill the span every 50 pixels. Arrows are ForceS·|q| pixels long.
        ''' Inactive loads use thin dashed grey, active ones a 2-pixel solid pen in MyC; with
        ''' ShowTransparentB the alpha becomes TranLevel. Example: q=100, SCLLoad=0.6 gives 60-pixel
        ''' arrows with tails 60 pixels above each base on screen.
        ''' </summary>
        Public Sub DrawFullAreaLoadSide(ByRef g As System.Drawing.Graphics, ByRef q As Double, Xo As Integer, Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, SCLLoad As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As System.Drawing.Font, MyC As System.Drawing.Color, ByRef x1 As Double, ByRef x2 As Double, ByRef z1 As Double, ByRef IsActiveB As Boolean)
            Dim i1 As Integer

            Dim i2 As Integer
            Dim x3 As Integer
            Dim y3 As Integer
            Dim ThisY As Integer

            Dim ForceS As Double

            Dim ARROW_LENGTH As Integer


            ForceS = SCLLoad

            ARROW_LENGTH = 8

            Dim MyPEN As Pen

            MyPEN = New Pen(Color.DimGray)

            Dim MyBRUSH As SolidBrush
            MyBRUSH = New SolidBrush(MyC)

            Dim Edge1x As Integer
            Dim edge1y As Integer
            Dim Edge2x As Integer
            Dim edge2y As Integer

            Dim Angle As Double

            Dim SCALEX As Double

            Dim SCALEY As Double

            SCALEX = MyG.XScale
            SCALEY = MyG.YScale

            Dim XsignD, YsignD As Integer
            Dim xS, yS As Double

            ' A reversed x axis measures from Xmax with the sign flipped, so the plot mirrors
            ' horizontally.
            If MyG.ReverseXAxis = False Then
                XsignD = 1
                xS = MyG.Xmin
            Else
                XsignD = -1
                xS = MyG.Xmax
            End If
            ' DrawCurve decides whether larger y is drawn lower on screen (False, measured from
            ' Ymin) or higher (True, measured from Ymax).
            If MyG.DrawCurve = False Then
                YsignD = 1
                yS = MyG.Ymin
            Else
                YsignD = -1
                yS = MyG.Ymax
            End If

            MyPEN.Width = 1.0F

            i2 = Xo + (x1 - xS) * XsignD * SCALEX
            y3 = Yo + (z1 - yS) * YsignD * SCALEY


            MyPEN.Color = MyC

            'IF THE FOOTING IS NOT ACTIVE
            If IsActiveB = False Then
                MyPEN.Color = Color.DimGray
                MyBRUSH.Color = Color.DimGray
            End If

            If ShowTransparentB = True Then
                MyPEN.Color = Color.FromArgb(TranLevel, MyPEN.Color.R, MyPEN.Color.G, MyPEN.Color.B)
                MyBRUSH.Color = Color.FromArgb(TranLevel, MyBRUSH.Color.R, MyBRUSH.Color.G, MyBRUSH.Color.B)
            End If

            Dim DIST As Double
            Dim XX(1), YY(1), ARR(1), AAAA(1) As Double

            'xx,y,z,arr positions and areal tenstion

            XX(0) = x1
            ' Two load points, one per end, both at level z1 and loaded purely vertically: ARR
            ' holds the horizontal component (zero) and AAAA the vertical one, q.
            YY(0) = z1
            ARR(0) = 0
            AAAA(0) = q

            XX(1) = x2
            YY(1) = z1
            ARR(1) = 0
            AAAA(1) = q

            Edge1x = Xo + (XX(0) - xS) * XsignD * SCALEX
            edge1y = Yo + (YY(0) - yS) * YsignD * SCALEY

            ' Both edges start at the first base, so the first pass draws the tail-to-base side at
            ' x1 plus a zero-length base line.
            Edge2x = Edge1x
            edge2y = edge1y

            If IsActiveB = True Then

                MyPEN.Color = MyC
                MyPEN.Width = 2.0F
                MyPEN.DashStyle = DashStyle.Solid

            Else

                MyPEN.Color = Color.DimGray
                MyPEN.Width = 1.0F
                MyPEN.DashStyle = DashStyle.Dash

            End If

            If ShowTransparentB = True Then
                MyPEN.Color = Color.FromArgb(TranLevel, MyPEN.Color.R, MyPEN.Color.G, MyPEN.Color.B)
            End If

            For i1 = 0 To 1

                i2 = Xo + (XX(i1) - xS) * XsignD * SCALEX
                y3 = Yo + (YY(i1) - yS) * YsignD * SCALEY


                ' Arrow tail, offset from the base by the load components times ForceS; a positive
                ' q puts the tail above the base on screen.
                x3 = i2 - ARR(i1) * ForceS
                ThisY = y3 - AAAA(i1) * ForceS


                ' With no horizontal part the angle is 0, switched to π for negative q so
                ' DrawLeader points the arrow the other way.
                Angle = Atan(ARR(i1) / AAAA(i1))

                ' Arrow label value: load magnitude rounded to 3 decimals.
                DIST = Round((ARR(i1) ^ 2 + AAAA(i1) ^ 2) ^ 0.5, 3)

                If Angle = 0 And AAAA(i1) < 0 Then Angle = PI

                DrawLeader(g, i2, y3, DIST * ForceS, PI / 2 - Angle, ARROW_LENGTH, 0, CStr(DIST), MyPEN, MyFont)

                'DRAW LINE

                g.DrawLine(MyPEN, x3, ThisY, Edge1x, edge1y)
                g.DrawLine(MyPEN, i2, y3, Edge2x, edge2y)

                ' Remembers this end so the next pass joins tail to tail and base to base.
                Edge1x = x3
                edge1y = ThisY
                Edge2x = i2
                edge2y = y3

            Next

            ' A uniform vertical band gets extra unlabelled arrows between its two ends.
            If (ARR(0) = 0) And (ARR(1) = 0) Then

                If (YY(0) = YY(1)) And (AAAA(0) = AAAA(1)) Then

                    i1 = 0

                    x3 = Xo + (XX(i1) - xS) * XsignD * SCALEX
                    ThisY = Yo + (YY(i1) - yS) * YsignD * SCALEY

                    Angle = Atan(ARR(i1) / AAAA(i1))

                    If Angle = 0 And AAAA(i1) < 0 Then Angle = PI

                    'DIMENSION

                    Edge1x = Xo + (XX(1) - xS) * XsignD * SCALEX
                    y3 = ThisY

                    DIST = Round((ARR(0) ^ 2 + AAAA(0) ^ 2) ^ 0.5, 3)

                    ' Arrows at 50-pixel steps, stopping 50 pixels short of each end. Example:
                    ' ends at pixels 100 and 300 give arrows at 150, 200 and 250. When the second
                    ' end lies left of the first, as with a reversed x axis, the loop runs no
                    ' times.
                    For i2 = x3 + 50 To Edge1x - 50 Step 50
                        DrawLeader(g, i2, y3, DIST * ForceS, PI / 2 - Angle, ARROW_LENGTH, 0, "", MyPEN, MyFont)
                    Next

                End If

            End If

        End Sub
        ''' <summary>
        ''' Passes the reactions of case MyN to the shared plan drawing routines. Each pile goes
        ''' with its stress points, and each restrained slab spring goes with its Rx, Ry and Rz at
        ''' its (xc, yc).
        ''' </summary>
        Public Sub DrawAllPlanReactions(ByRef g As System.Drawing.Graphics, MyN As Integer, ByRef MyG As GraphDrawing2.GraphSettings, Xo As Double, Yo As Double, ByRef LAT_RES As Integer, ByRef MyPEN As Pen, ByRef SCLLOAD As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, OptShowLocalReactions As Boolean)
            For Each FP In Piles
                LateralPileDrawing.DrawingSettings.DrawShearsOnPlan(g, MyN, FP.MyPile.MyRes.StressPoints(MyN), MyG, Xo, Yo, FP, LAT_RES, MyPEN, SCLLOAD, MyI, OptShowLocalReactions)
            Next

            'for restrained springs
            For Each SprRest In RestrainSlabSprings
                LateralPileDrawing.DrawingSettings.DrawSpringReactionsOnPlan(g, MyN, SprRest.xc, SprRest.yc, SprRest.Rx(MyN), SprRest.Ry(MyN), SprRest.Rz(MyN), MyG, Xo, Yo, LAT_RES, MyPEN, SCLLOAD, MyI)
            Next

        End Sub
        ''' <summary>
        ''' Scale that maps the largest plan reaction to 50 drawing units. For a pile the size is
        ''' the horizontal bottom shear from the first PYpileRES entry plus
        ''' 0.25·|cos(angle)·Paxial|; for a spring it is the horizontal resultant. Example:
        ''' VBOT_XX=3, VBOT_YY=4, Paxial=20, angle 0 gives 5 + 5 = 10, so the scale is 5.
        ''' </summary>
        Public Function ReturnPlanReactScale(ByRef MyN As Integer) As Double

            Dim maxVbot As Double = 0
            For Each FP In Piles
                maxVbot = Max(maxVbot, Sqrt((FP.MyPile.MyRes.StressPoints(MyN).PYpileRES(0).VBOT_XX ^ 2) + (FP.MyPile.MyRes.StressPoints(MyN).PYpileRES(0).VBOT_YY ^ 2)) + 0.25 * Abs(Cos(ToRadians(FP.MyPile.MyPile.Angle)) * FP.MyPile.MyRes.StressPoints(MyN).PYpileRES(0).Paxial))
            Next

            For Each SprRest In RestrainSlabSprings
                maxVbot = Max(maxVbot, Sqrt(SprRest.Rx(MyN) ^ 2 + SprRest.Ry(MyN) ^ 2))
            Next

            ' Prevent division by zero
            If maxVbot > 0 Then
                ' The largest value becomes 50. With no piles or springs, or all-zero reactions,
                ' 10 is returned instead.
                Return 50 / maxVbot
            Else
                Return 10 ' Return a default value if maxVbot is zero
            End If

        End Function

        ''' <summary>
        ''' Outlines every slab strip in red through DrawSlabStrip.
        ''' </summary>
        Public Sub DrawSlabStipsBasic(ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByVal Xo As Integer, ByRef Yo As Integer)
            For Each SlStr In SlabStrips
                DrawSlabStrip(SlStr, g, MyG, Xo, Yo, Pens.Red)
            Next
        End Sub

        ''' <summary>
        ''' Draws one strip as a rectangle spanning nodes N1 to N2 at the strip's width. It is built
        ''' centred at the origin along x, rotated to the N1→N2 direction, then moved to the nodes'
        ''' midpoint. It is filled light orange, outlined with MyPen, and crossed by a dashed
        ''' 2-pixel line along the node axis. Example: N1=(0,0), N2=(4,0), Width=1 gives corners
        ''' (0,−0.5), (0,0.5), (4,0.5), (4,−0.5).
        ''' </summary>
        Public Sub DrawSlabStrip(ByRef o As SlabStrip, ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByVal Xo As Integer, ByRef Yo As Integer, ByRef MyPen As Pen)
            Dim Xl As Double
            Xl = Node_DistancePlan(o.N1global, o.N2global)

            Dim MPX() As Double = New Double(3) {}
            Dim MPY() As Double = New Double(3) {}

            ' The corner order walks around the rectangle's boundary so the fill path does not
            ' cross itself.
            MPX(0) = -Xl / 2
            MPX(1) = MPX(0)
            MPX(2) = Xl / 2
            MPX(3) = MPX(2)

            MPY(0) = -o.Width / 2
            MPY(1) = o.Width / 2
            MPY(2) = MPY(1)
            MPY(3) = MPY(0)

            Dim PileSouthAngle As Double
            PileSouthAngle = FindAnglefromX(o.N1global, o.N2global)

            If MPX Is Nothing = False Then
                If PileSouthAngle <> 0 Then Rotate_CoordinatesMult(MPX, MPY, 0, 0, PileSouthAngle)
                Move_Coordinates(MPX, MPY, 0.5 * (o.N1global.X + o.N2global.X), 0.5 * (o.N1global.Y + o.N2global.Y))

                ' Alpha 25 keeps the fill faint enough for items beneath to show through.
                Dim brush As SolidBrush = New SolidBrush(Color.FromArgb(25, Color.Orange))
                DrawFillPath(g, MPX, MPY, MyG, Xo, Yo, brush, MyPen)


                Dim x1 As Integer = Xo + (o.N1global.X - MyG.Xmin) * MyG.XScale
                Dim y1 As Integer = Yo + (MyG.Ymax - o.N1global.Y) * MyG.YScale
                Dim x2 As Integer = Xo + (o.N2global.X - MyG.Xmin) * MyG.XScale
                Dim y2 As Integer = Yo + (MyG.Ymax - o.N2global.Y) * MyG.YScale

                Dim PenDash As Pen = New Pen(MyPen.Color, 2)
                PenDash.DashStyle = DashStyle.Dash

                g.DrawLine(PenDash, x1, y1, x2, y2)

            End If


        End Sub
        ''' <summary>
        ''' Recomputes each strip's segment positions from the footing's current x, y and rotation
        ''' THETA, so strip geometry follows a moved or rotated footing.
        ''' </summary>
        Public Sub GenerateSlabStripGlobalCoordinates()
            For i = 0 To SlabStrips.Count - 1
                SlabStrips(i).RegenerateSegmentPositions(x, y, THETA)
            Next
        End Sub
        ''' <summary>
        ''' Draws slab strip result diagrams for case MyN: ResToView 1 draws bending moments, 2
        ''' draws shear forces, and any other value draws nothing. The diagram scale comes from the
        ''' design section's pile-cap scale helper and is applied divided by 10. It is negated for
        ''' moments, so moment and shear diagrams extend to opposite sides. Segments with no result
        ''' stored for MyN are skipped.
        ''' </summary>
        Public Sub DrawSlabStripResults(ByRef MyN As Integer, ByRef ResToView As Integer, ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DS As MOD_DesignSection.DesignSection)

            Dim blfIND_Others As Double = 0.1

            Dim LastZ As Integer = 0
            Select Case ResToView
                Case 1
                    'bending moment zz
                    Dim ZPosMax As Double = 100
                    ' Target diagram extent is 1.5·XScale, never below 5; shear uses twice this,
                    ' 3·XScale.
                    ZPosMax = 3 * MyG.XScale * 0.5
                    ZPosMax = Max(ZPosMax, 5)
                    Dim SCLF = DS.ReturnResultDrawScalePileCaps(6, ZPosMax, 0, 0)

                    blfIND_Others = -SCLF / 10

                    For Each SS In SlabStrips
                        For Each SlStSeg In SS.Strips
                            ' Entries 8 and 9 of DrawResultsSettings supply the fill and line
                            ' styles for moment and shear respectively.
                            If SlStSeg.RES.Count - 1 >= MyN Then LateralPileDrawing.DrawingSettings.Draw_SlabStripResultsMoment(g, SlStSeg.RES(MyN), MyG, blfIND_Others, Xo, Yo, DrawResultsSettings(8).FillBrush, DrawResultsSettings(8).LinePen, LastZ, 1, MOD_3D_Project.Project3D.GeneralInfo.UnitM, False, True)
                        Next
                    Next

                Case 2
                    'shear force VY
                    Dim ZPosMaxV As Double = 100
                    ZPosMaxV = 3 * MyG.XScale
                    ZPosMaxV = Max(ZPosMaxV, 5)
                    Dim SCLF1 = DS.ReturnResultDrawScalePileCaps(4, ZPosMaxV, 0, 0)

                    blfIND_Others = SCLF1 / 10

                    For Each SS In SlabStrips
                        For Each ComSeg In SS.Strips
                            If ComSeg.RES.Count - 1 >= MyN Then LateralPileDrawing.DrawingSettings.Draw_SlabStripResultsShear(g, ComSeg.RES(MyN), MyG, blfIND_Others, Xo, Yo, DrawResultsSettings(9).FillBrush, DrawResultsSettings(9).LinePen, LastZ, 1, MOD_3D_Project.Project3D.GeneralInfo.UnitF, False, True)
                        Next
                    Next

            End Select

        End Sub

        ''' <summary>
        ''' Draws every bottom bar placed in every strip segment.
        ''' </summary>
        Public Sub DrawBotRebars3D(ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyColor As System.Drawing.Color)
            For Each SL In SlabStrips
                For Each SLS In SL.Strips
                    For Each R3 In SLS.PlacedBottom
                        DrawRebar3D(R3, g, MyG, Xo, Yo, MyColor)
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        ''' Top-bar counterpart of DrawBotRebars3D.
        ''' </summary>
        Public Sub DrawTopRebars3D(ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyColor As System.Drawing.Color)
            For Each SL In SlabStrips
                For Each SLS In SL.Strips
                    For Each R3 In SLS.PlacedTop
                        DrawRebar3D(R3, g, MyG, Xo, Yo, MyColor)
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        ''' Draws one placed bar as an open polyline through its points. The pen is as wide as the
        ''' bar's diameter converted by ConvDX and scaled to pixels, with a minimum of 1. Example:
        ''' Diameter·ConvDX=0.02 and XScale=50 give a 1-pixel pen. Bars with no points are skipped.
        ''' </summary>
        Public Sub DrawRebar3D(ByRef R3 As StripModel.PlacedRebar, ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyColor As System.Drawing.Color)
            If R3.Points.Count < 1 Then Exit Sub

            ' Assigning to Integer rounds the width, which can give 0 for thin bars, hence the
            ' minimum of 1 below.
            Dim PenWidth As Integer = R3.Rebar.Diameter * MOD_3D_Project.GeneralInfo().ConvDX * MyG.XScale
            PenWidth = Max(PenWidth, 1)
            Dim MyPEN As Pen = New Pen(MyColor, PenWidth)

            Dim PNT(R3.Points.Count - 1) As PointF
            For i = 0 To R3.Points.Count - 1
                PNT(i).X = Xo + (R3.Points(i).X - MyG.Xmin) * MyG.XScale
                PNT(i).Y = Yo + (MyG.Ymax - R3.Points(i).Y) * MyG.YScale
            Next

            Dim MyPATH As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
            MyPATH.AddLines(PNT)
            g.DrawPath(MyPEN, MyPATH)

        End Sub
        ''' <summary>
        ''' Needs at least two nodes, because the label is placed on the first segment N(0)-N(1). A
        ''' one-node bar gets no label.
        ''' </summary>
        Public Sub DrawRebar3Dname(ByRef R3 As StripModel.PlacedRebar, ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyBrush As System.Drawing.Brush, offset As Integer)
            If R3.Points.Count < 2 Then Exit Sub

            Dim PNT(R3.Points.Count - 1) As PointF
            For i = 0 To R3.Points.Count - 1
                PNT(i).X = Xo + (R3.Points(i).X - MyG.Xmin) * MyG.XScale
                PNT(i).Y = Yo + (MyG.Ymax - R3.Points(i).Y) * MyG.YScale
            Next

            ' The first segment's angle is taken in world coordinates. Angle1 is turned a quarter
            ' turn to point across the bar, and Angle3 is the same direction in degrees for
            ' rotating the text.
            Dim Angle1, Angle2, Angle3 As Double
            Dim Xpix, Ypix As Single
            Angle1 = GeometryHelpers.FindAnglefromX(R3.Points(0), R3.Points(1))
            Angle2 = Angle1
            Angle3 = Angle1 * 180 / PI
            Angle1 += PI / 2
            ' Label centre: the screen midpoint of the first segment, moved offset pixels across
            ' the bar and 20 pixels back along it.
            Xpix = 0.5 * (PNT(0).X + PNT(1).X) + offset * Cos(Angle1) - 20 * Cos(Angle2)
            Ypix = 0.5 * (PNT(0).Y + PNT(1).Y) + offset * Sin(Angle1) - 20 * Sin(Angle2)
            RotateStringCentered(g, R3.Rebar.Name, Angle3, Xpix, Ypix, MyFontMedium)
        End Sub

        ''' <summary>
        ''' Labels only the first bottom bar of each strip segment, since Exit For leaves after one
        ''' bar. The −10 offset puts bottom labels on the opposite side from top labels, which use
        ''' +10.
        ''' </summary>
        Public Sub DrawBotRebars3Dname(ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyBrush As System.Drawing.Brush)
            For Each SL In SlabStrips
                For Each SLS In SL.Strips
                    For Each R3 In SLS.PlacedBottom
                        DrawRebar3Dname(R3, g, MyG, Xo, Yo, MyBrush, -10)
                        Exit For
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        ''' Top-bar counterpart, labelling the first top bar of each segment with offset +10.
        ''' </summary>
        Public Sub DrawTopRebars3Dname(ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyBrush As System.Drawing.Brush)
            For Each SL In SlabStrips
                For Each SLS In SL.Strips
                    For Each R3 In SLS.PlacedTop
                        DrawRebar3Dname(R3, g, MyG, Xo, Yo, MyBrush, 10)
                        Exit For
                    Next
                Next
            Next
        End Sub

        ''' <summary>
        ''' Draws the punching shear paths of case MyN as dashed lines: top results in red when
        ''' OptTensionOnly is false, bottom results in orange-red when it is true. Cases without
        ''' path segments are passed over. Any exception, such as a missing entry for MyN, ends the
        ''' drawing quietly.
        ''' </summary>
        Public Sub DrawPunchingShearLines(ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyColor As System.Drawing.Color, ByRef MyN As Integer, OptTensionOnly As Boolean)
            If OptTensionOnly = False Then
                Dim MyPen As Pen = New Pen(Color.Red)
                MyPen.DashStyle = DashStyle.Dash

                Dim Res As StripModel.ResultGroup
                Try
                    Res = PunchingResults.TopResults(MyN)
                    For Each RC In Res.Cases
                        If RC.PathSegments Is Nothing = False Then
                            If RC.PathSegments.Count > 0 Then
                                For Each LP In RC.PathSegments
                                    DrawLinePath(LP, g, MyG, Xo, Yo, MyPen)
                                Next
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
            Else
                Dim MyPen As Pen = New Pen(Color.OrangeRed)
                MyPen.DashStyle = DashStyle.Dash

                Dim Res As StripModel.ResultGroup
                Try
                    Res = PunchingResults.BottomResults(MyN)
                    For Each RC In Res.Cases
                        If RC.PathSegments Is Nothing = False Then
                            If RC.PathSegments.Count > 0 Then
                                For Each LP In RC.PathSegments
                                    DrawLinePath(LP, g, MyG, Xo, Yo, MyPen)
                                Next
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Draws one point path as an open polyline with the shared mapping; an empty path draws
        ''' nothing.
        ''' </summary>
        Public Sub DrawLinePath(ByRef R3 As StripModel.PointPath, ByRef g As System.Drawing.Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyPEN As Pen)
            If R3.Points.Count < 1 Then Exit Sub

            Dim PNT(R3.Points.Count - 1) As PointF
            For i = 0 To R3.Points.Count - 1
                PNT(i).X = Xo + (R3.Points(i).X - MyG.Xmin) * MyG.XScale
                PNT(i).Y = Yo + (MyG.Ymax - R3.Points(i).Y) * MyG.YScale
            Next

            Dim MyPATH As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
            MyPATH.AddLines(PNT)
            g.DrawPath(MyPEN, MyPATH)

        End Sub

        ''' <summary>
        ''' Renders the slab's OpenGL objects when any slab object exists. Reinforcement objects are
        ''' drawn first, as wireframe and fully opaque. Each slab object then gets its wireframe and
        ''' one of three fills. It is textured when the design section is calculated and the object
        ''' has texture coordinates. It is drawn at 0.2 opacity when top or bottom bars are shown,
        ''' so the bars stay visible through the slab. Otherwise it is drawn opaque.
        ''' </summary>
        Public Sub renderSlabGraphics(ByVal currentDS As Object)
            If graphicObjectsSlab.Count > 0 Then
                For j = 0 To graphicsObjectsSlabReinf.Count - 1
                    graphicsObjectsSlabReinf(j).drawWire()
                    graphicsObjectsSlabReinf(j).drawGraphicsOpacity(1)
                Next


                For j = 0 To graphicObjectsSlab.Count - 1
                    graphicObjectsSlab(j).drawWire()
                    If MOD_3D_Project.DesignSections(currentDS).IsCalculated And IsNothing(graphicObjectsSlab(j).texcoords) = False Then
                        ' The texture coordinate array is enabled only around the textured draw
                        ' and disabled again right after, so later untextured draws do not read
                        ' texture coordinates.
                        GL.EnableClientState(ArrayCap.TextureCoordArray)
                        graphicObjectsSlab(j).drawGraphicsTexture(1)
                        GL.DisableClientState(ArrayCap.TextureCoordArray)
                    ElseIf ShowTopReinforcementBars Or ShowBottomReinforcementBars Then
                        graphicObjectsSlab(j).drawGraphicsOpacity(0.2)
                    Else
                        graphicObjectsSlab(j).drawGraphicsOpacity(1)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Renders the soil FEM objects as a wireframe followed by an opaque fill. The texture
        ''' coordinate array is enabled around the fill only when the design section is calculated
        ''' and the object has texture coordinates.
        ''' </summary>
        Public Sub renderSoilFemGraphics(ByVal currentDS As Object)
            If graphicObjects3dSoil.Count > 0 Then
                For j = 0 To graphicObjects3dSoil.Count - 1
                    graphicObjects3dSoil(j).drawWire()
                    If MOD_3D_Project.DesignSections(currentDS).IsCalculated And IsNothing(graphicObjects3dSoil(j).texcoords) = False Then
                        GL.EnableClientState(ArrayCap.TextureCoordArray)
                        graphicObjects3dSoil(j).drawGraphicsOpacity(1)
                        GL.DisableClientState(ArrayCap.TextureCoordArray)
                    Else
                        graphicObjects3dSoil(j).drawGraphicsOpacity(1)
                    End If
                Next
            End If
        End Sub

    End Class 'end footing
End Module
