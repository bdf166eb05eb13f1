' Renders a design section's load arrows, boring logs, ground surface and soil layer fills onto a
' GDI+ Graphics. The load and layer routines share one world-to-screen mapping: screen = origin +
' (value − base) × sign × scale, where ReverseXAxis makes Xmax the base with sign −1 for x, and
' DrawCurve does the same with Ymax for y. Load magnitudes become pixel lengths through the
' separate SCLLOAD factor, not the axis scales. Inactive stages are drawn gray and dashed, and
' ShowTransparentB swaps the alpha of pen and brush colours for TranLevel while keeping RGB.
' DrawLineLoads loops over DrawLineLoad, while DrawMyBorings and DrawSurface hand their data to
' other drawing routines.
Imports System.Drawing.Drawing2D

Partial Module MOD_DesignSection
    ''' <summary>
    ''' Draws a linear surcharge between (X1, Z1) and (X2, Z2) of the chosen stage as two labelled
    ''' load arrows joined at their bases and at their tails. Surface and on-wall surcharges draw
    ''' nothing here; on-wall ones are drawn by DrawWallSurcharge. MyStage must be a valid index
    ''' into MySU.Stages.
    ''' </summary>
    Public Sub DrawSurcharge(ByRef g As Graphics, MySU As SurchargeCalculations.Surcharge, MyStage As Integer, Xo As Integer, Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, SCLLoad As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font, MyColor As Color)
        Dim i As Integer
        Dim x2 As Integer
        Dim y2 As Integer
        Dim x1 As Integer
        Dim y1 As Integer
        Dim y10 As Integer
        Dim x10 As Integer
        Dim y0 As Integer
        Dim x0 As Integer
        Dim SCLLOAD1 As Double = SCLLoad
        Dim ArrowsHeadLength As Integer = 8
        Dim MyP As New Pen(Color.DimGray)
        Dim MySB As New SolidBrush(MyColor)
        Dim ScaleX As Double = MyG.XScale
        Dim ScaleY As Double = MyG.YScale
        Dim xSign As Integer
        Dim ySign As Integer
        Dim Xmin As Double
        Dim Ymin As Double
        ' Example: Xmin 0, Xmax 10, ScaleX 20, Xo 100. Normal: x = 0 maps to 100 and x = 10 to
        ' 300. Reversed: the base is Xmax and the sign −1, so x = 10 maps to 100 and x = 0 to 100
        ' + (0 − 10)(−1)(20) = 300.
        If MyG.ReverseXAxis = False Then xSign = 1 : Xmin = MyG.Xmin Else xSign = -1 : Xmin = MyG.Xmax
        ' With DrawCurve set, Ymax becomes the base and the sign −1, so higher elevations get a
        ' smaller screen y and are drawn higher up. Otherwise higher values go down the screen.
        If MyG.DrawCurve = False Then ySign = 1 : Ymin = MyG.Ymin Else ySign = -1 : Ymin = MyG.Ymax

        Dim Alfa As Double
        Dim H As Double
        MyP.Width = 1

        x0 = CInt(Xo + (MySU.X1 - Xmin) * xSign * ScaleX)
        y0 = CInt(Yo + (MySU.Stages(0).Z1 - Ymin) * ySign * ScaleY)

        MyP.Color = MyColor
        ' An inactive stage overrides the caller's colour with gray for both the pen and the
        ' brush.
        If MySU.Stages(MyStage).IsActive = False Then MyP.Color = Color.DimGray : MySB.Color = Color.DimGray
        If ShowTransparentB = True Then
            ' Only the alpha channel is replaced, so TranLevel 128 gives a half-transparent
            ' version of the same colour.
            MyP.Color = Color.FromArgb(TranLevel, MyP.Color.R, MyP.Color.G, MyP.Color.B)
            MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
        End If
        If MySU.IsSurface = False And MySU.IsOnWall = False Then
            ' Index 0 holds the start point and its load components, and index 1 the end point.
            ' Each point carries its own horizontal (qX) and vertical (qZ) component from the
            ' stage.
            Dim MyDX(1) As Double
            Dim MyDy(1) As Double
            Dim MyDqX(1) As Double
            Dim MyDQZ(1) As Double


            MyDX(0) = MySU.X1
            MyDy(0) = MySU.Stages(MyStage).Z1
            MyDqX(0) = MySU.Stages(MyStage).qX1
            MyDQZ(0) = MySU.Stages(MyStage).qZ1


            MyDX(1) = MySU.X2
            MyDy(1) = MySU.Stages(MyStage).Z2
            MyDQZ(1) = MySU.Stages(MyStage).qZ2
            MyDqX(1) = MySU.Stages(MyStage).qX2

            ' x10/y10 track the previous arrow's base and x2/y2 its tail. Seeding both with the
            ' first base makes the first pass draw one line along the first arrow plus a
            ' zero-length base line, so the joining lines only appear on the second pass.
            x10 = CInt(Xo + (MyDX(0) - Xmin) * xSign * ScaleX)
            y10 = CInt(Yo + (MyDy(0) - Ymin) * ySign * ScaleY)

            x2 = x10
            y2 = y10


            ' The pen is set again because it decides weight and dashing for both the arrows and
            ' the joining lines. Resetting the colour drops any alpha set above, which is why
            ' transparency is applied a second time.
            If MySU.Stages(MyStage).IsActive = True Then
                MyP.Color = MyColor
                MyP.Width = 2
                MyP.DashStyle = Drawing2D.DashStyle.Solid
            Else
                MyP.Color = Color.DimGray
                MyP.Width = 1
                MyP.DashStyle = Drawing2D.DashStyle.Dash
            End If
            If ShowTransparentB = True Then
                MyP.Color = Color.FromArgb(TranLevel, MyP.Color.R, MyP.Color.G, MyP.Color.B)
            End If
            For i = 0 To 1
                x0 = CInt(Xo + (MyDX(i) - Xmin) * xSign * ScaleX)
                y0 = CInt(Yo + (MyDy(i) - Ymin) * ySign * ScaleY)
                ' The tail sits opposite the load direction, offset in pixels by load × SCLLOAD1.
                ' For example, qZ = 10 and SCLLOAD1 = 2 put the tail 20 px above the base in
                ' screen y.
                x1 = CInt(x0 - MyDqX(i) * SCLLOAD1)
                y1 = CInt(y0 - MyDQZ(i) * SCLLOAD1)

                ' Alfa is the load's angle taken from the vertical component. With qZ = 0 and qX ≠
                ' 0, the double division yields ±infinity and Atan returns ±π/2, so ANGLE2 becomes
                ' 0 or π.
                Alfa = Math.Atan(MyDqX(i) / MyDQZ(i))
                ' H is the resultant magnitude rounded to 3 decimals. It serves as both the leader
                ' length (times SCLLOAD1) and the text label; qX = 3 and qZ = 4 give H = 5.
                H = Math.Round((MyDqX(i) ^ 2 + MyDQZ(i) ^ 2) ^ 0.5, 3)
                Dim ANGLE2 As Double = Math.PI / 2 - Alfa
                ' For qX = 0, Atan gives 0 (or −0) whether qZ is positive or negative, so ANGLE2
                ' is π/2 either way. Negating it to −π/2 separates a negative vertical load from a
                ' positive one.
                If MyDqX(i) = 0 And MyDQZ(i) < 0 Then ANGLE2 *= -1
                DrawLeader(g, x0, y0, H * SCLLOAD1, ANGLE2, ArrowsHeadLength, 0, CStr(H), MyP, MyFont)
                ' Joins this tail to the previous tail, then this base to the previous base,
                ' closing the outline of the load diagram between the two arrows.
                g.DrawLine(MyP, x1, y1, x2, y2)
                g.DrawLine(MyP, x0, y0, x10, y10)

                ' This arrow's tail and base become the previous points for the next pass.
                x2 = x1
                y2 = y1
                x10 = x0
                y10 = y0
            Next
            ' A purely vertical, uniform load on a level segment also gets unlabelled intermediate
            ' arrows between the two labelled ends.
            If MyDqX(0) = 0 And MyDqX(1) = 0 Then
                If MyDy(0) = MyDy(1) And MyDQZ(0) = MyDQZ(1) Then
                    i = 0
                    x1 = CInt(Xo + (MyDX(i) - Xmin) * xSign * ScaleX)
                    y1 = CInt(Yo + (MyDy(i) - Ymin) * ySign * ScaleY)
                    Alfa = Math.Atan(MyDqX(i) / MyDQZ(i))
                    x2 = CInt(Xo + (MyDX(1) - Xmin) * xSign * ScaleX)
                    ' Both ends share one elevation, so every intermediate arrow uses the start's
                    ' screen y.
                    y0 = y1
                    H = Math.Round((MyDqX(0) ^ 2 + MyDQZ(0) ^ 2) ^ 0.5, 3)
                    ' Arrows are placed every 50 px and at least 50 px inside each end: ends at
                    ' 100 and 320 give arrows at 150, 200 and 250. The loop only steps rightward,
                    ' so it draws nothing unless the end maps at least 100 px to the right of the
                    ' start.
                    For x0 = x1 + 50 To x2 - 50 Step 50
                        DrawLeader(g, x0, y0, H * SCLLOAD1, Math.PI / 2 - Alfa, ArrowsHeadLength, 0, "", MyP, MyFont)
                    Next

                End If
            End If


        End If


    End Sub
    ''' <summary>
    ''' Draws a surcharge flagged IsOnWall as two red, labelled arrows at its start and end points,
    ''' joined by base and tail lines. It uses the same mapping, tail offset and previous-point
    ''' scheme as DrawSurcharge, but draws no intermediate arrows and passes the angle as π/2 − Alfa
    ''' directly. Other surcharges draw nothing here.
    ''' </summary>
    Public Sub DrawWallSurcharge(ByRef g As Graphics, ByRef MySU As SurchargeCalculations.Surcharge, MyStage As Integer, Xo As Integer, Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, SCLLOAD As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font)
        Dim x2 As Integer
        Dim y2 As Integer
        Dim x1 As Integer
        Dim y1 As Integer
        Dim y10 As Integer
        Dim x10 As Integer
        Dim y0 As Integer
        Dim x0 As Integer
        Dim SCLLOAD1 As Double = SCLLOAD
        Dim ArrowsHeadLength As Integer = 8
        Dim MyP As New Pen(Color.DimGray)
        Dim MySB As New SolidBrush(Color.Red)
        Dim ScaleX As Double = MyG.XScale
        Dim ScaleY As Double = MyG.YScale
        Dim xSign As Integer
        Dim ySign As Integer
        Dim Xmin As Double
        Dim Ymin As Double
        Dim Alfa As Double
        Dim H As Double
        Dim PATTERN_COUNTER As Integer = 0

        If MyG.ReverseXAxis = False Then xSign = 1 : Xmin = MyG.Xmin Else xSign = -1 : Xmin = MyG.Xmax
        If MyG.DrawCurve = False Then ySign = 1 : Ymin = MyG.Ymin Else ySign = -1 : Ymin = MyG.Ymax

        MyP.Width = 1

        x0 = CInt(Xo + (MySU.X1 - Xmin) * xSign * ScaleX)
        y0 = CInt(Yo + (MySU.Stages(0).Z1 - Ymin) * ySign * ScaleY)

        MyP.Color = Color.Red
        ' Gray overrides the fixed red for an inactive stage.
        If MySU.Stages(MyStage).IsActive = False Then MyP.Color = Color.DimGray : MySB.Color = Color.DimGray
        If ShowTransparentB = True Then
            MyP.Color = Color.FromArgb(TranLevel, MyP.Color.R, MyP.Color.G, MyP.Color.B)
            MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
        End If


        If MySU.IsOnWall = True Then
            Dim MyDX(0) As Double
            Dim MyDy(0) As Double
            Dim MyDqX(0) As Double
            Dim MyDQZ(0) As Double


            MyDX(0) = MySU.X1
            MyDy(0) = MySU.Stages(MyStage).Z1
            MyDqX(0) = MySU.Stages(MyStage).qX1
            MyDQZ(0) = MySU.Stages(MyStage).qZ1


            ' ReDim Preserve grows each array from one slot to two while keeping the start point
            ' in slot 0. PATTERN_COUNTER then marks the last slot and bounds the drawing loop.
            PATTERN_COUNTER = 1
            ReDim Preserve MyDX(PATTERN_COUNTER)
            ReDim Preserve MyDy(PATTERN_COUNTER)
            ReDim Preserve MyDqX(PATTERN_COUNTER)
            ReDim Preserve MyDQZ(PATTERN_COUNTER)

            MyDX(PATTERN_COUNTER) = MySU.X2
            MyDy(PATTERN_COUNTER) = MySU.Stages(MyStage).Z2
            MyDQZ(PATTERN_COUNTER) = MySU.Stages(MyStage).qZ2
            MyDqX(PATTERN_COUNTER) = MySU.Stages(MyStage).qX2

            x10 = CInt(Xo + (MyDX(0) - Xmin) * xSign * ScaleX)
            y10 = CInt(Yo + (MyDy(0) - Ymin) * ySign * ScaleY)

            x2 = x10
            y2 = y10

            ' An active stage gets solid red at width 2, and an inactive one dashed gray at width
            ' 1. The colour reset clears alpha, so transparency is applied again below.
            If MySU.Stages(MyStage).IsActive = True Then
                MyP.Color = Color.Red
                MyP.Width = 2
                MyP.DashStyle = Drawing2D.DashStyle.Solid
            Else
                MyP.Color = Color.DimGray
                MyP.Width = 1
                MyP.DashStyle = Drawing2D.DashStyle.Dash
            End If

            If ShowTransparentB = True Then
                MyP.Color = Color.FromArgb(TranLevel, MyP.Color.R, MyP.Color.G, MyP.Color.B)
            End If
            For i = 0 To PATTERN_COUNTER
                x0 = CInt(Xo + (MyDX(i) - Xmin) * xSign * ScaleX)
                y0 = CInt(Yo + (MyDy(i) - Ymin) * ySign * ScaleY)

                x1 = CInt(x0 - MyDqX(i) * SCLLOAD1)
                y1 = CInt(y0 - MyDQZ(i) * SCLLOAD1)

                Alfa = Math.Atan(MyDqX(i) / MyDQZ(i))
                H = Math.Round((MyDqX(i) ^ 2 + MyDQZ(i) ^ 2) ^ 0.5, 3)

                ' The label is the rounded resultant H, and the leader is H × SCLLOAD1 pixels
                ' long, as in DrawSurcharge.
                DrawLeader(g, x0, y0, H * SCLLOAD1, Math.PI / 2 - Alfa, ArrowsHeadLength, 0, CStr(H), MyP, MyFont)

                ' Joins the tails and the bases of consecutive arrows. On the first pass both
                ' lines start from the seeded first base, so the outline is completed on the
                ' second pass.
                g.DrawLine(MyP, x1, y1, x2, y2)
                g.DrawLine(MyP, x0, y0, x10, y10)

                x2 = x1
                y2 = y1
                x10 = x0
                y10 = y0
            Next

        End If


    End Sub
    ''' <summary>
    ''' Draws every line load in the list for one stage. Each load has its own Try, so a load that
    ''' fails (for example, one whose per-stage arrays lack an entry for MyStage) is skipped and the
    ''' rest are still drawn. An empty list draws nothing, but MyL itself must not be Nothing
    ''' because Count is read outside the Try.
    ''' </summary>
    Public Sub DrawLineLoads(ByRef g As Graphics, MyL As List(Of LineLoads.LineLoad), MyStage As Integer, Xo As Integer, Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, SCLLOAD As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font)
        Dim i As Integer

        For i = 0 To MyL.Count - 1
            Try
                DrawLineLoad(g, MyL(i), MyStage, Xo, Yo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, MyFont)
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Draws one line load for the given stage as a labelled leader from (XPosition,
    ''' ZPositions(MyStage)), with a marker at that point. The stage-indexed arrays must hold an
    ''' entry for MyStage; an out-of-range index throws to the caller.
    ''' </summary>
    Public Sub DrawLineLoad(ByRef g As Graphics, MyL As LineLoads.LineLoad, MyStage As Integer, Xo As Integer, Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, SCLLOAD As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font)
        Dim x0 As Integer
        Dim y0 As Integer
        Dim SCLLOAD1 As Double = SCLLOAD
        Dim ArrowsHeadLength As Integer = 8
        Dim MyP As New Pen(Color.DimGray)
        Dim MySB As New SolidBrush(Color.Red)
        Dim ScaleX As Double = MyG.XScale
        Dim ScaleY As Double = MyG.YScale
        Dim xSign As Integer
        Dim ySign As Integer
        Dim Xmin As Double
        Dim Ymin As Double
        If MyG.ReverseXAxis = False Then xSign = 1 : Xmin = MyG.Xmin Else xSign = -1 : Xmin = MyG.Xmax
        If MyG.DrawCurve = False Then ySign = 1 : Ymin = MyG.Ymin Else ySign = -1 : Ymin = MyG.Ymax

        Dim H As Double
        MyP.Width = 1

        x0 = CInt(Xo + (MyL.XPosition - Xmin) * xSign * ScaleX)
        y0 = CInt(Yo + (MyL.ZPositions(MyStage) - Ymin) * ySign * ScaleY)

        MyP.Color = Color.Red
        Dim Alfa As Double
        Dim MarkerDs As GraphDrawing2.SeriesStyle
        Try
            ' The angle comes from the helper applied to the stage's Px and Pz components and goes
            ' to DrawLeader unchanged. If the helper throws, Alfa keeps its default of 0.
            Alfa = GeometryHelpers.FindAnglefromX(MyL.PxLoads(MyStage), MyL.PzLoads(MyStage), 0, 0)
        Catch ex As Exception

        End Try

        MarkerDs.MarkerSize = 3


        ' An active load gets a solid red width-2 leader and a marker with a white back fill. An
        ' inactive one gets a dashed gray width-1 leader and a gray marker with no back fill.
        If MyL.IsActive(MyStage) = True Then

            MyP.Width = 2
            MyP.Color = Color.Red
            MyP.DashStyle = Drawing2D.DashStyle.Solid
            MarkerDs.LineColor = Color.Red
            MarkerDs.BackColor = Color.White
            MarkerDs.UseBackColor = True
            MarkerDs.MarkerSize = 4
            MarkerDs.LineWidth = 4
        Else
            MyP.Width = 1
            MyP.Color = Color.DimGray
            MyP.DashStyle = Drawing2D.DashStyle.Dash
            MarkerDs.LineColor = Color.DimGray
            MarkerDs.BackColor = Color.White
            MarkerDs.UseBackColor = False
            MarkerDs.MarkerSize = 4
            MarkerDs.LineWidth = 4
        End If

        ' Only the pen and brush take the transparency; the marker style colours keep full
        ' opacity.
        If ShowTransparentB = True Then
            MyP.Color = Color.FromArgb(TranLevel, MyP.Color.R, MyP.Color.G, MyP.Color.B)
            MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
        End If

        ' This is the resultant rounded to 3 decimals. For example, Px 6 and Pz 8 give 10, drawn
        ' as a leader 10 × SCLLOAD1 px long and labelled 10.
        H = Math.Round((MyL.PxLoads(MyStage) ^ 2 + MyL.PzLoads(MyStage) ^ 2) ^ 0.5, 3)

        DrawLeader(g, x0, y0, H * SCLLOAD1, Alfa, ArrowsHeadLength, 0, CStr(H), MyP, MyFont)
        ' The marker is drawn after the leader so that it sits on top of the leader's base point.
        DrawMark(g, x0, y0, MarkerDs)

    End Sub


    ''' <summary>
    ''' Draws the boring selected by DS.BoringIndex either as a table beside the section or as a
    ''' column at the boring's own x, and then the DrawSuGraphs output when Show_Soil_CF is set.
    ''' Failures in either boring mode are swallowed, so the rest of the section still renders.
    ''' </summary>
    Public Sub DrawMyBorings(ByRef g As Graphics,
    ByRef MyWidth As Integer, ByRef MyHeight As Integer,
    MyB As List(Of BoringHelpers.Boring),
    ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2,
    MyXo As Integer,
    MyYo As Integer, MyNst As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef ShowTransparentB As Boolean, ByRef TransLevel As Integer, ByRef MyFont As Font, ByRef MyFontC As Font, ByRef DrawOnSideB As Boolean, ByRef BoringIsDrawnOnRightB As Boolean, ByRef Soils As List(Of EarthPressure.SoilLayer2))
        Dim NB As Integer = MyB.Count - 1
        Dim xo As Integer
        Dim BoringIsDrawnOnRight As Boolean = False
        Dim MyBoringIndex As Integer = DS.BoringIndex
        ' Side mode anchors the table at the first point of stage 0's left surface. The x uses
        ' Xmin and XScale directly, with no reversal sign.
        If DrawOnSideB = True Then
            Try
                Dim sx As Double
                sx = DS.Stages(0).LeftSurface(0).X
                xo = CInt(MyXo + (sx - MyG.Xmin) * MyG.XScale)
                SurfaceLineModule.DrawBoringSectionTableFormat(g, MyB(MyBoringIndex), MyG, xo, MyYo, MyNst, DS, ShowTransparentB, TransLevel, MyFont, MyFontC, BoringIsDrawnOnRight, Soils)
            Catch ex As Exception

            End Try
        Else
            Try
                ' Column mode draws only when the boring's x lies within [Xmin, Xmax], and Exit
                ' Try skips the draw otherwise. The −5 shifts the column 5 px left of the boring's
                ' mapped position.
                If MyB(MyBoringIndex).X >= MyG.Xmin And MyB(MyBoringIndex).X <= MyG.Xmax Then
                    xo = CInt(MyXo + (MyB(MyBoringIndex).X - MyG.Xmin) * MyG.XScale - 5)
                Else
                    Exit Try
                End If
                SurfaceLineModule.DrawBoringSection(g, MyB(MyBoringIndex), MyG, xo, MyYo, MyNst, DS, ShowTransparentB, TransLevel, MyFont, MyFontC, Soils)
            Catch ex As Exception

            End Try
        End If


        ' This call sits outside any Try, so a failure here reaches the caller. It starts from the
        ' elevation of the boring's Layers(1) and uses the module-level MyFontMedium and
        ' MyFontSmall rather than the fonts passed in.
        If Show_Soil_CF = True Then
            SupportDrawingModule.BoringSectionRenderer.DrawSuGraphs(g, MyI, MyG.YScale, MyB(DS.BoringIndex).Layers(1).EL, MyXo, MyYo, MyFontMedium, MyFontSmall, 100, MyG, DS, 40, MOD_3D_Project.Project3D)
        End If
        ' The local flag is copied to the caller's ByRef argument after drawing; in column mode it
        ' is still False.
        BoringIsDrawnOnRightB = BoringIsDrawnOnRight
    End Sub
    ''' <summary>
    ''' Copies the surface point coordinates into plain arrays and draws them as a data series,
    ''' together with the section's first soil layer and ground profile. IPmax is the last index
    ''' rather than a count, and it is passed on as such.
    ''' </summary>
    Public Sub DrawSurface(ByRef target As Object, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, MyXo As Integer, MyYo As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyFont As Font)
        Dim i As Integer
        Dim MyPx() As Double
        Dim MyPz() As Double
        Dim MyStage As Integer = DS.CurrentStage
        Dim IPmax As Integer = DS.Surfaces(MyStage).ValuesX.GetUpperBound(0)
        ReDim MyPx(IPmax)
        ReDim MyPz(IPmax)
        For i = 0 To IPmax
            MyPx(i) = DS.Surfaces(0).ValuesX(i)
            MyPz(i) = DS.Surfaces(0).ValuesZ(i)
        Next
        ' target is cast to Graphics for drawing and then assigned back to the ByRef parameter.
        Dim g As Graphics = CType(target, Graphics)
        DrawDataSeries(g, MyXo, MyYo, DS.SoilLayers(0), DS.GroundProfile, MyPx, MyPz, IPmax, MyFont)
        target = g
    End Sub
    ''' <summary>
    ''' Fills the soil layers of boring MyBindex in P3 with their colours, beneath the stage's left
    ''' ground surface and down to BotEL. Each surface segment is handled separately. With one
    ''' layer, the whole strip from the surface to BotEL is filled; with several, each layer band is
    ''' clipped against the segment's sloping surface by the case tests below. Colours come from
    ''' P3.Sleeves, indexed by each layer's SoilTypeIndex.
    ''' </summary>
    Public Sub DrawLayers(ByRef g As Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef MyST As StageListHelpers.StageSettings, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, myXo As Integer, MyYo As Integer, ByRef MyBindex As Integer, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef DoNotDrawRightSideB As Boolean, ByRef BotEL As Double, ByRef P3 As CountryLookup.ProjectModel)

        Dim i As Integer, ii As Integer
        Dim Ltot As Integer

        Dim MyBoringIndex As Integer = MyBindex
        Dim BelowGradeElevation As Double = BotEL

        ' One path is reused for every polygon. It is reset after each fill so the next polygon
        ' does not include earlier figures.
        Dim MyGpath As New Drawing2D.GraphicsPath

        Dim ScaleX As Double = MyG.XScale
        Dim ScaleY As Double = MyG.YScale
        Dim xSign As Integer
        Dim ySign As Integer
        Dim Xmin As Double
        Dim Ymin As Double
        Dim MySB As New SolidBrush(Color.Black)

        Dim MyP As New Pen(Color.Red)
        MyP.Width = 3

        If MyG.ReverseXAxis = False Then xSign = 1 : Xmin = MyG.Xmin Else xSign = -1 : Xmin = MyG.Xmax
        If MyG.DrawCurve = False Then ySign = 1 : Ymin = MyG.Ymin Else ySign = -1 : Ymin = MyG.Ymax

        Dim ISUPb As Integer
        ISUPb = MyST.LeftSurface.GetUpperBound(0)

        Dim XP(ISUPb) As GraphDrawing2.DataPoint


        Dim Xa0 As Integer
        Dim Ya0 As Integer
        Dim Xa1 As Integer
        Dim Ya1 As Integer
        Dim Xb0 As Integer
        Dim Xb1 As Integer
        Dim x0 As Double
        Dim x1 As Double
        Dim y0 As Double
        Dim y1 As Double
        Dim sa0 As Double
        Dim sa1 As Double
        Dim Xbottom As Integer
        Dim XP0 As Integer
        Dim xB1m As Double
        For i = 0 To ISUPb
            XP(i) = MyST.LeftSurface(i)
        Next
        ' Xb1 (and Xb0 below) hold screen y values. Here Xb1 is the screen y of BotEL, the bottom
        ' of every fill in the single-layer case.
        Xb1 = CInt(MyYo + (BelowGradeElevation - Ymin) * ySign * ScaleY)
        ' Layers and EL are used from index 1 to Nlayers.
        Ltot = P3.Borings(MyBoringIndex).Nlayers

        ' With a single layer, each segment becomes a quadrilateral: along the surface from point
        ' i to i+1, down to BotEL, back left and up again.
        If Ltot = 1 Then


            For i = 0 To ISUPb - 1

                Ltot = P3.Borings(MyBoringIndex).Nlayers
                If Ltot = 1 Then
                    Xa0 = CInt(myXo + (XP(i).X - Xmin) * xSign * ScaleX)
                    Ya0 = CInt(MyYo + (XP(i).Y - Ymin) * ySign * ScaleY)
                    Xa1 = CInt(myXo + (XP(i + 1).X - Xmin) * xSign * ScaleX)
                    Ya1 = CInt(MyYo + (XP(i + 1).Y - Ymin) * ySign * ScaleY)


                    MyGpath.AddLine(Xa0, Ya0, Xa1, Ya1)
                    MyGpath.AddLine(Xa1, Ya1, Xa1, Xb1)
                    MyGpath.AddLine(Xa1, Xb1, Xa0, Xb1)
                    MyGpath.AddLine(Xa0, Xb1, Xa0, Ya0)


                    ' Layers(Ltot) is layer 1 here, and its SoilTypeIndex picks the colour entry
                    ' in Sleeves.
                    MySB.Color = P3.Sleeves(P3.Borings(MyBoringIndex).Layers(Ltot).SoilTypeIndex).Color

                    If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                    g.FillPath(MySB, MyGpath)

                    MyGpath.Reset()

                End If
            Next
        End If

        MyGpath.Reset()


        ' With one layer everything has been drawn, so the clipping pass is skipped.
        If Ltot = 1 Then Exit Sub
        Dim xT0m As Double
        '#######################################################################
        '############################# INCLINED RETAINING LINES ################

        ISUPb = XP.GetUpperBound(0)

        ' In the multi-layer pass, each segment from surface point i to i+1 is tested against
        ' every layer band.
        For i = 0 To ISUPb - 1


            x0 = XP(i).X
            x1 = XP(i + 1).X
            y0 = XP(i).Y
            y1 = XP(i + 1).Y



            Xa0 = CInt(myXo + (x0 - Xmin) * xSign * ScaleX)
            Ya0 = CInt(MyYo + (y0 - Ymin) * ySign * ScaleY)
            Xa1 = CInt(myXo + (x1 - Xmin) * xSign * ScaleX)
            Ya1 = CInt(MyYo + (y1 - Ymin) * ySign * ScaleY)

            ' Only segments whose x increases are filled; vertical or backward steps in the
            ' surface are skipped.
            If x0 < x1 Then


                For ii = 1 To Ltot


                    ' sa0 is the band top and sa1 its bottom (the next layer's EL, or BotEL for
                    ' the last layer). Both are raised to at least BotEL, so nothing is filled
                    ' below it.
                    sa0 = P3.Borings(MyBoringIndex).EL(ii)
                    sa0 = Math.Max(sa0, BelowGradeElevation)

                    If (ii + 1) <= Ltot Then
                        sa1 = P3.Borings(MyBoringIndex).EL(ii + 1)
                        sa1 = Math.Max(sa1, BelowGradeElevation)
                    Else
                        sa1 = BelowGradeElevation
                    End If


                    ' Screen y of the band's top and bottom.
                    Xb0 = CInt(MyYo + (sa0 - Ymin) * ySign * ScaleY)
                    Xb1 = CInt(MyYo + (sa1 - Ymin) * ySign * ScaleY)


                    '#############################################################################

                    ' IF XB0 AND XB1 ARE BOTH ABOVE THE TWO POINTS OF THE WALL SECTION ( IF NOT DRAW 2 POINTS)

                    If sa0 <= y0 And sa0 <= y1 Then

                        ' The band top is at or below both surface points, so the band is a full
                        ' rectangle across the segment.
                        MyGpath.AddLine(Xa0, Xb0, Xa1, Xb0)
                        MyGpath.AddLine(Xa1, Xb0, Xa1, Xb1)
                        MyGpath.AddLine(Xa1, Xb1, Xa0, Xb1)
                        MyGpath.AddLine(Xa0, Xb1, Xa0, Xb0)

                        MySB.Color = P3.Sleeves(P3.Borings(MyBoringIndex).Layers(ii).SoilTypeIndex).Color
                        If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                        g.FillPath(MySB, MyGpath)

                        MyGpath.Reset()

                    End If
                    ' Here the surface rises from left to right. The band limits may cut the
                    ' slope, and the cut x comes from Find_VALinBetweenX on this segment.
                    If y1 > y0 Then
                        '#############################################################################

                        ' IF XB0 IS BETWEEN THE TWO POINTS OF THE WALL AND XB1 IS BOTH OUTSIDE

                        If sa0 <= y1 And sa0 > y0 And sa1 < y0 Then


                            ' The top cuts the slope and the bottom lies below the left point,
                            ' giving a pentagon whose upper-left edge follows the surface up to
                            ' the cut. Example: segment (0, 10)–(10, 20) with sa0 = 15 and sa1 = 5
                            ' matches here, and on a straight segment the cut is at x = 5.
                            xT0m = GeometryHelpers.Find_VALinBetweenX(sa0, y0, x0, y1, x1)

                            XP0 = CInt(myXo + (xT0m - Xmin) * xSign * ScaleX)

                            MyGpath.AddLine(Xa0, Ya0, XP0, Xb0)
                            MyGpath.AddLine(XP0, Xb0, Xa1, Xb0)
                            MyGpath.AddLine(Xa1, Xb0, Xa1, Xb1)
                            MyGpath.AddLine(Xa1, Xb1, Xa0, Xb1)
                            MyGpath.AddLine(Xa0, Xb1, Xa0, Xb0)

                            MySB.Color = P3.Sleeves(P3.Borings(MyBoringIndex).Layers(ii).SoilTypeIndex).Color
                            If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                            g.FillPath(MySB, MyGpath)

                            MyGpath.Reset()

                        End If

                        ' IF XB0 IS BETWEEN THE TWO POINTS OF THE WALL AND XB1 IS ALSO BETWEEN THE TWO POINTS AND IT LIES BELOW

                        If sa0 < y1 And sa0 > y0 And sa1 >= y0 And sa1 <= y1 Then

                            ' Both band limits cut the slope, giving a quadrilateral whose left
                            ' edge runs along the surface between the two cuts.
                            xT0m = GeometryHelpers.Find_VALinBetweenX(sa0, y0, x0, y1, x1)
                            XP0 = CInt(myXo + (xT0m - Xmin) * xSign * ScaleX)
                            xB1m = GeometryHelpers.Find_VALinBetweenX(sa1, y0, x0, y1, x1)
                            Xbottom = CInt(myXo + (xB1m - Xmin) * xSign * ScaleX)


                            MyGpath.AddLine(Xbottom, Xb1, XP0, Xb0)
                            MyGpath.AddLine(XP0, Xb0, Xa1, Xb0)
                            MyGpath.AddLine(Xa1, Xb0, Xa1, Xb1)
                            MyGpath.AddLine(Xa1, Xb1, Xbottom, Xb1)

                            MySB.Color = P3.Sleeves(P3.Borings(MyBoringIndex).Layers(ii).SoilTypeIndex).Color
                            If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                            g.FillPath(MySB, MyGpath)

                            MyGpath.Reset()
                        End If

                        If sa0 >= y1 And sa1 >= y0 And sa1 < y1 Then ' ###### ELEV B IS ABOVE THE BOTTOM SECTION ONLY

                            ' The band top is above the whole segment and only its bottom cuts the
                            ' slope, giving a triangle at the right end between the cut, the right
                            ' surface point and the bottom.
                            xB1m = GeometryHelpers.Find_VALinBetweenX(sa1, y0, x0, y1, x1)
                            Xbottom = CInt(myXo + (xB1m - Xmin) * xSign * ScaleX)


                            MyGpath.AddLine(Xbottom, Xb1, Xa1, Ya1)
                            MyGpath.AddLine(Xa1, Ya1, Xa1, Xb1)
                            MyGpath.AddLine(Xa1, Xb1, Xbottom, Xb1)

                            MySB.Color = P3.Sleeves(P3.Borings(MyBoringIndex).Layers(ii).SoilTypeIndex).Color
                            If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                            g.FillPath(MySB, MyGpath)

                            MyGpath.Reset()
                        End If

                        If ii = 1 Then   ' ######## ELEVA-A lies between the two points below
                            If sa0 >= y0 And sa0 < y1 Then

                                ' For the first layer, the wedge between the surface and the layer
                                ' top, right of the cut, is filled with Sleeves(0) instead of a
                                ' layer colour. In the example above, this is the area from x = 5
                                ' to 10 between elevations 15 and 20.
                                xT0m = GeometryHelpers.Find_VALinBetweenX(sa0, y0, x0, y1, x1)

                                XP0 = CInt(myXo + (xT0m - Xmin) * xSign * ScaleX)

                                MyGpath.AddLine(XP0, Xb0, Xa1, Ya1)
                                MyGpath.AddLine(Xa1, Ya1, Xa1, Xb0)
                                MyGpath.AddLine(Xa1, Xb0, XP0, Xb0)


                                MySB.Color = P3.Sleeves(0).Color
                                If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                                g.FillPath(MySB, MyGpath)

                                MyGpath.Reset()

                            End If

                        End If
                    End If

                    '############################################################################
                    ' IF XB0 AND XB1 ARE BOTH BLOW THE TWO POINTS OF THE WALL

                    If sa0 > y0 And sa0 > y1 And sa1 <= y1 And sa1 <= y0 Then

                        ' The band top is above both points and its bottom at or below both, so
                        ' the band is the whole strip from the surface down to its bottom.
                        MyGpath.AddLine(Xa0, Ya0, Xa1, Ya1)
                        MyGpath.AddLine(Xa1, Ya1, Xa1, Xb1)
                        MyGpath.AddLine(Xa1, Xb1, Xa0, Xb1)
                        MyGpath.AddLine(Xa0, Xb1, Xa0, Ya0)

                        MySB.Color = P3.Sleeves(P3.Borings(MyBoringIndex).Layers(ii).SoilTypeIndex).Color
                        If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                        g.FillPath(MySB, MyGpath)

                        MyGpath.Reset()

                    End If
                    ' Here the surface falls from left to right. The cases below mirror the rising
                    ' ones, with the sloped edges now on the left side.
                    If y1 < y0 Then
                        If sa0 <= y0 And sa0 > y1 And sa1 < y1 Then
                            ' The top cuts the slope and the bottom lies below the right point,
                            ' giving a pentagon whose upper-right edge follows the surface down to
                            ' the right point.
                            xT0m = GeometryHelpers.Find_VALinBetweenX(sa0, y0, x0, y1, x1)

                            XP0 = CInt(myXo + (xT0m - Xmin) * xSign * ScaleX)

                            MyGpath.AddLine(Xa0, Xb0, XP0, Xb0)
                            MyGpath.AddLine(XP0, Xb0, Xa1, Ya1)
                            MyGpath.AddLine(Xa1, Ya1, Xa1, Xb1)
                            MyGpath.AddLine(Xa1, Xb1, Xa0, Xb1)
                            MyGpath.AddLine(Xa0, Xb1, Xa0, Xb0)


                            MySB.Color = P3.Sleeves(P3.Borings(MyBoringIndex).Layers(ii).SoilTypeIndex).Color
                            If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                            g.FillPath(MySB, MyGpath)

                            MyGpath.Reset()
                        End If
                        '#############################################################################
                        ' IF XB0 IS BETWEEN THE TWO POINTS OF THE WALL AND XB1 IS BELOW

                        If sa0 < y0 And sa0 > y1 And sa1 >= y1 And sa1 <= y0 Then
                            ' Both limits cut the slope, giving a quadrilateral with its right
                            ' edge along the surface.
                            xT0m = GeometryHelpers.Find_VALinBetweenX(sa0, y0, x0, y1, x1)
                            XP0 = CInt(myXo + (xT0m - Xmin) * xSign * ScaleX)
                            xB1m = GeometryHelpers.Find_VALinBetweenX(sa1, y0, x0, y1, x1)
                            Xbottom = CInt(myXo + (xB1m - Xmin) * xSign * ScaleX)

                            MyGpath.AddLine(Xa0, Xb0, XP0, Xb0)
                            MyGpath.AddLine(XP0, Xb0, Xbottom, Xb1)
                            MyGpath.AddLine(Xbottom, Xb1, Xa0, Xb1)
                            MyGpath.AddLine(Xa0, Xb1, Xa0, Xb0)

                            MySB.Color = P3.Sleeves(P3.Borings(MyBoringIndex).Layers(ii).SoilTypeIndex).Color
                            If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                            g.FillPath(MySB, MyGpath)

                            MyGpath.Reset()
                        End If

                        If sa0 >= y0 And sa1 >= y1 And sa1 < y0 Then

                            ' Only the bottom cuts the slope, giving a triangle at the left end.
                            xB1m = GeometryHelpers.Find_VALinBetweenX(sa1, y0, x0, y1, x1)
                            Xbottom = CInt(myXo + (xB1m - Xmin) * xSign * ScaleX)

                            MyGpath.AddLine(Xa0, Ya0, Xbottom, Xb1)
                            MyGpath.AddLine(Xbottom, Xb1, Xa0, Xb1)
                            MyGpath.AddLine(Xa0, Xb1, Xa0, Ya0)

                            MySB.Color = P3.Sleeves(P3.Borings(MyBoringIndex).Layers(ii).SoilTypeIndex).Color
                            If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                            g.FillPath(MySB, MyGpath)

                            MyGpath.Reset()
                        End If

                        If ii = 1 Then ' EL1-A is between the two points above
                            If sa0 >= y1 And sa0 < y0 Then

                                ' For the first layer, the wedge above its top and left of the cut
                                ' is filled with Sleeves(0).
                                xT0m = GeometryHelpers.Find_VALinBetweenX(sa0, y0, x0, y1, x1)

                                XP0 = CInt(myXo + (xT0m - Xmin) * xSign * ScaleX)

                                MyGpath.AddLine(Xa0, Ya0, XP0, Xb0)
                                MyGpath.AddLine(XP0, Xb0, Xa0, Xb0)
                                MyGpath.AddLine(Xa0, Xb0, Xa0, Ya0)

                                MySB.Color = P3.Sleeves(0).Color
                                If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                                g.FillPath(MySB, MyGpath)

                                MyGpath.Reset()

                            End If
                        End If
                    End If
                    '###################### ANOTHER TRIANGLE SPECIAL CASE
                    If sa0 < y0 And sa0 < y1 And ii = 1 Then
                        ' When the first layer's top is below both surface points, the whole strip
                        ' between the surface and that top is filled with Sleeves(0).
                        MyGpath.AddLine(Xa0, Ya0, Xa1, Ya1)
                        MyGpath.AddLine(Xa1, Ya1, Xa1, Xb0)
                        MyGpath.AddLine(Xa1, Xb0, Xa0, Xb0)
                        MyGpath.AddLine(Xa0, Xb0, Xa0, Ya0)

                        MySB.Color = P3.Sleeves(0).Color
                        If ShowTransparentB = True Then MySB.Color = Color.FromArgb(TranLevel, MySB.Color.R, MySB.Color.G, MySB.Color.B)
                        g.FillPath(MySB, MyGpath)

                        MyGpath.Reset()
                    End If
                Next
            End If


        Next


    End Sub

End Module
