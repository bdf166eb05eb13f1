' Renders a footing in elevation, in a rotated wall view and in plan. Draw cuts the footing at the
' middle of the plotted Y range and builds one outline per pair of X intersections, with optional
' side walls, plus a narrow bar of height L standing on the footing top; it then adds piles, the
' name, load text and area loads. DrawOnRotatedAxis draws the same schematic along a wall's axis
' by first rotating the corners by the footing's own angle and then into the wall frame. DrawPlan
' draws the outline, piles, springs, labels and loads, and adds mesh, reactions, strips,
' reinforcement and punching lines as results and options allow. At an inactive stage, outlines
' are gray and dashed and nothing is filled.
Partial Module MOD_Footings
    Partial Public Class Footing
        ''' <summary>
        ''' Every screen point is Xo/Yo plus the model offset from (Xmin, Ymax) times MyG's scales.
        ''' The Y term uses Ymax − value, so higher elevations land higher on screen.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyN As Integer, ByVal Xo As Double, ByVal Yo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptConsiderYlims As Boolean, ByRef y1Min As Double, ByRef y1Max As Double, ByVal OptShowPileNames As Boolean, ByRef DS As MOD_DesignSection.DesignSection)
            'JUST DRAW 3D SCHEMATIC
            Dim MyPen1 As Pen
            Dim MyFont1 As Font
            Dim MyBrush As SolidBrush
            Dim MyBrushText As SolidBrush
            Dim y11, y12, x1, x2 As Integer
            Dim PileY1, PileY2 As Integer
            Dim PileX1, PileX2 As Integer
            Dim m As Integer
            Dim PileL As Integer
            Dim ScaleX As Double
            Dim ScaleY As Double
            Dim Ymean As Double
            Dim txt As String
            Dim DeductH As Double
            Dim TXT1 As Integer
            Dim MyIntersects As New List(Of Double)
            Dim path As GraphicsPath
            Dim FillFootingOptionModify As Boolean
            MyPen1 = New Pen(Color.Black)
            MyPen1.Width = 1
            MyFont1 = New Font("Arial", 8, FontStyle.Regular)
            MyBrushText = New SolidBrush(Color.Black)
            MyBrush = New SolidBrush(Color.Black)
            ScaleX = MyG.XScale
            ScaleY = MyG.YScale
            Ymean = 0.5 * (y1Max + y1Min)
            ' ReturnListOfIntersectsAtY gives the X values where the horizontal cut at Ymean
            ' crosses the footing outline; if there are none, nothing is drawn.
            MyIntersects = ReturnListOfIntersectsAtY(Ymean)
            If MyIntersects.Count = 0 Then Exit Sub
            ' y11 is the footing top (z+T) and y12 its base (z); on screen y11 sits above y12.
            y11 = Yo + (MyG.Ymax - (Me.z + Me.T)) * ScaleY
            y12 = Yo + (MyG.Ymax - Me.z) * ScaleY
            x1 = Xo + (Me.x - 0.5 * Me.Bx - MyG.Xmin) * ScaleX
            x2 = Xo + (Me.x + 0.5 * Me.Bx - MyG.Xmin) * ScaleX
            m = Math.Max(CInt(Me.Bx * ScaleX), 5)
            PileL = Math.Max(PileL, 5)
            ' This is the footing width seen across the cut for angle THETA: Bx 4, By 2 and THETA
            ' 90° give 2. It sets the bar width at 20 % of that on screen, never below 4 px; with
            ' a scale of 20 that is 8 px.
            Dim side As Double = Math.Abs(Me.Bx * Math.Cos(Me.THETA * Math.PI / 180) + Me.By * Math.Sin(Me.THETA * Math.PI / 180))
            TXT1 = 4
            TXT1 = Math.Max(TXT1, 0.2 * side * ScaleX)
            ' The bar's top is at z+T+L and its height is L·ScaleY, so it reaches down exactly to
            ' the footing top; PileX1 centres it on the footing x.
            PileY1 = Yo + (MyG.Ymax - (Me.z + Me.T + Me.L)) * ScaleY
            PileX1 = Xo + (Me.x - MyG.Xmin) * ScaleX - TXT1 / 2
            PileY2 = Me.L * ScaleY
            MyBrush.Color = Color.LightGray
            MyPen1.DashStyle = Drawing2D.DashStyle.Dash
            MyPen1.Color = Color.Gray
            MyBrushText.Color = Color.LightGray
            path = New GraphicsPath
            FillFootingOptionModify = False
            ' Side walls are drawn only when they are enabled and have a nonzero height; the sign
            ' of Hwalls then chooses up-standing or down-standing walls.
            If UseSideWalls And (Me.Hwalls <> 0) Then
                FillFootingOptionModify = True
            End If
            If Not FillFootingOptionModify Then
                ' The intersections are read in pairs (i, i+1) as the left and right edges of each
                ' solid span, so the list must hold an even count.
                For i = 0 To MyIntersects.Count - 1 Step 2
                    Dim aPath As New GraphicsPath
                    Dim x11 As Integer = Xo + ((MyIntersects.Item(i) - MyG.Xmin) * ScaleX)
                    Dim x22 As Integer = Xo + ((MyIntersects.Item(i + 1) - MyG.Xmin) * ScaleX)
                    aPath.AddLine(x11, y11, x22, y11)
                    aPath.AddLine(x22, y11, x22, y12)
                    aPath.AddLine(x22, y12, x11, y12)
                    aPath.CloseFigure()
                    path.AddPath(aPath, False)
                Next
            Else
                ' Walls stand up from the top: each span becomes a U whose outer edges rise to
                ' z+T+Hwalls, with the slab between the inner edges Twalls thick. For a span from
                ' 0 to 10 with Twalls 1, the walls are 0–1 and 9–10.
                If Me.Hwalls >= 0 Then
                    Dim EX As Integer = Yo + (MyG.Ymax - (Me.z + Me.T + Me.Hwalls)) * ScaleY
                    For i = 0 To MyIntersects.Count - 1 Step 2
                        Dim aPath As New GraphicsPath
                        Dim x11 As Integer = Xo + ((MyIntersects.Item(i) - MyG.Xmin) * ScaleX)
                        Dim x22 As Integer = Xo + ((MyIntersects.Item(i) + Me.Twalls - MyG.Xmin) * ScaleX)
                        Dim x22B As Integer = Xo + ((MyIntersects.Item(i + 1) - Me.Twalls - MyG.Xmin) * ScaleX)
                        Dim x23 As Integer = Xo + ((MyIntersects.Item(i + 1) - MyG.Xmin) * ScaleX)
                        aPath.AddLine(x11, y12, x11, EX)
                        aPath.AddLine(x11, EX, x22, EX)
                        aPath.AddLine(x22, EX, x22, y11)
                        aPath.AddLine(x22, y11, x22B, y11)
                        aPath.AddLine(x22B, y11, x22B, EX)
                        aPath.AddLine(x22B, EX, x23, EX)
                        aPath.AddLine(x23, EX, x23, y12)
                        aPath.AddLine(x23, y12, x11, y12)
                        aPath.CloseFigure()
                        path.AddPath(aPath, False)
                    Next
                Else
                    ' With a negative height the walls hang from the base down to z+Hwalls. The
                    ' full-thickness slab stays on top, giving an inverted U across the span.
                    Dim EX As Integer = Yo + (MyG.Ymax - (Me.z + Me.Hwalls)) * ScaleY
                    For i = 0 To MyIntersects.Count - 1 Step 2
                        Dim aPath As New GraphicsPath
                        Dim x11 As Integer = Xo + ((MyIntersects.Item(i) - MyG.Xmin) * ScaleX)
                        Dim x22 As Integer = Xo + ((MyIntersects.Item(i) + Me.Twalls - MyG.Xmin) * ScaleX)
                        Dim x22B As Integer = Xo + ((MyIntersects.Item(i + 1) - Me.Twalls - MyG.Xmin) * ScaleX)
                        Dim x23 As Integer = Xo + ((MyIntersects.Item(i + 1) - MyG.Xmin) * ScaleX)
                        aPath.AddLine(x11, y11, x11, EX)
                        aPath.AddLine(x11, EX, x22, EX)
                        aPath.AddLine(x22, EX, x22, y12)
                        aPath.AddLine(x22, y12, x22B, y12)
                        aPath.AddLine(x22B, y12, x22B, EX)
                        aPath.AddLine(x22B, EX, x23, EX)
                        aPath.AddLine(x23, EX, x23, y11)
                        aPath.AddLine(x23, y11, x11, y11)
                        aPath.CloseFigure()
                        path.AddPath(aPath, False)
                    Next
                End If
            End If
            ' Only an active footing is filled, draws its piles and switches to a solid black
            ' outline and red text. The fills come first, so the outline drawn afterwards sits on
            ' top. Errors from pile drawing are ignored.
            If Me.IsActive(MyN) Then
                g.FillPath(MyBrush, path)
                g.FillRectangle(MyBrush, PileX1, PileY1, TXT1, PileY2)
                MyPen1.DashStyle = Drawing2D.DashStyle.Solid
                MyPen1.Color = Color.Black
                MyBrushText.Color = Color.Red
                Try
                    DrawSideViewPiles(g, MyG, MyN, Xo, Yo, MyI, ModMain.NonHelicalSections, ModMain.HelicalAnchors, ShowTransparentModel, ShowTransparentLevel, MyFontSmall, 0, OptConsiderYlims, y1Min, y1Max, OptShowPileNames)
                Catch ex As Exception

                End Try
            End If
            g.DrawPath(MyPen1, path)
            g.DrawRectangle(MyPen1, PileX1, PileY1, TXT1, PileY2)
            ' PileX1 is reset without the half-bar shift, so the name and load text centre on the
            ' footing x instead of the bar's left edge.
            PileX1 = Xo + (Me.x - MyG.Xmin) * ScaleX
            Try
                txt = Me.Name & " (3D)"
                Dim sz As SizeF = g.MeasureString(txt, MyFont1)
                g.DrawString(txt, MyFont1, MyBrushText, PileX1 - sz.Width * 0.5, PileY1 - 22)
            Catch ex As Exception
            End Try
            ' In loading mode 0 only the nonzero components are listed. Because the single-line If
            ' covers both statements after the colon, the "P= " prefix appears only when P is
            ' nonzero. A line break is inserted only when My or Vy follows.
            If Me.LoadingMode = 0 Then
                txt = ""
                Try
                    If Me.P(MyN) <> 0 Then txt = Math.Round(Me.P(MyN), MyI.RoundF) : txt = "P= " + txt + MOD_3D_Project.GeneralInfo().UnitF
                    If Me.Mx(MyN) <> 0 Then txt += " Mx= " & Math.Round(Me.Mx(MyN), MyI.RoundM) & MOD_3D_Project.GeneralInfo().UnitM
                    If Me.Vx(MyN) <> 0 Then txt += " Vx= " & Math.Round(Me.Vx(MyN), MyI.RoundM) & MOD_3D_Project.GeneralInfo().UnitF
                    If Me.Myy(MyN) <> 0 Or Me.Vy(MyN) <> 0 Then txt += vbNewLine
                    If Me.Myy(MyN) <> 0 Then txt += " My= " & Math.Round(Me.Myy(MyN), MyI.RoundM) & MOD_3D_Project.GeneralInfo().UnitM
                    If Me.Vy(MyN) <> 0 Then txt += " Vy= " & Math.Round(Me.Vy(MyN), MyI.RoundM) & MOD_3D_Project.GeneralInfo().UnitF
                Catch ex As Exception
                End Try
                Dim sz As SizeF = g.MeasureString(txt, MyFont1)
                g.DrawString(txt, MyFont1, MyBrushText, PileX1 - sz.Width * 0.5, PileY1 - 12)
            End If
            ' Area loads are drawn at every stage, active or not.
            DrawFullAreaLoads(g, MyN, Xo, Yo, MyG, MyI, False, ShowTransparentLevel, MyFont1, DS, True, y1Max, y1Min)
        End Sub

        ''' <summary>
        ''' A simpler schematic with no side walls and no intersection cut. The footing corners are
        ''' turned about its centre by its own THETA and then moved into the wall frame by THETAdeg
        ''' about (xWall, yWall). The drawn width is the X extent of those corners, so Bx 4 and By 2
        ''' at 90° draw 2 wide. Scales come from SCLx and SCLy, not MyG.
        ''' </summary>
        Public Sub DrawOnRotatedAxis(ByRef g As Graphics, ByRef SCLx As Double, ByRef SCLy As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyN As Integer, ByVal Xo As Double, ByVal Yo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DRAW_NAME As Boolean, ByRef DRAW_LOAD As Boolean, ByRef THETAdeg As Double, ByRef xWall As Double, ByRef yWall As Double)
            'JUST DRAW 3D SCHEMATIC
            Dim MyPen1 As Pen
            Dim MyFont1 As Font
            Dim MyBrush As SolidBrush
            Dim MyBrushText As SolidBrush
            Dim y11, y12, x1, x2 As Integer
            Dim PileY1, PileY2 As Integer
            Dim PileX1, PileX2 As Integer
            Dim m As Integer
            Dim PileL As Integer
            Dim txt As String
            Dim DeductH As Double
            Dim TXT1 As Integer
            ' The corners run +x−y, −x−y, −x+y, +x+y around the footing centre.
            Dim xrot() As Double = {Me.x + Me.Bx / 2, Me.x - Me.Bx / 2, Me.x - Me.Bx / 2, Me.x + Me.Bx / 2}
            Dim yrot() As Double = {Me.y - Me.By / 2, Me.y - Me.By / 2, Me.y + Me.By / 2, Me.y + Me.By / 2}
            Dim xmin, xmax, Bxx As Double
            Dim path As GraphicsPath
            Dim v As New List(Of Double)

            MyPen1 = New Pen(Color.Black)
            MyPen1.Width = 1
            MyFont1 = New Font("Arial", 8, FontStyle.Regular)
            MyBrushText = New SolidBrush(Color.Black)
            MyBrush = New SolidBrush(Color.Black)

            If THETA <> 0 Then Rotate_CoordinatesMult(xrot, yrot, Me.x, Me.y, ToRadians(THETA))  ' ROTATION with corresponca to ACAD pile
            If THETAdeg <> 0 Then TransformCoordinatesXref(xrot, yrot, xWall, yWall, THETAdeg, False)  '<- APPLY WITH CORRESPONDANCE TO WALL

            xmin = Array_FindMin(xrot)
            xmax = Array_FindMax(xrot)
            Bxx = xmax - xmin

            y11 = Yo + (MyG.Ymax - (Me.z + Me.T)) * SCLy
            x1 = Xo + (xmin - MyG.Xmin) * SCLx

            y12 = Yo + (MyG.Ymax - Me.z) * SCLy
            x2 = Xo + (xmax - MyG.Xmin) * SCLx
            m = Math.Max(CInt(Me.Bx * SCLx), 5)
            PileL = Math.Max(PileL, 5)

            TXT1 = 4

            PileY1 = Yo + (MyG.Ymax - (Me.z + Me.T + Me.L)) * SCLy
            ' The bar is a fixed 4 px wide and centred on the middle of the rotated extent, not on
            ' Me.x.
            PileX1 = Xo + (xmin + Bxx / 2 - MyG.Xmin) * SCLx - TXT1 / 2
            PileY2 = Me.L * SCLy

            MyBrush.Color = Color.LightGray
            MyPen1.DashStyle = Drawing2D.DashStyle.Dash
            MyPen1.Color = Color.Gray

            MyBrushText.Color = Color.LightGray

            path = New GraphicsPath

            path.AddLine(x1, y11, x2, y11)
            path.AddLine(x2, y11, x2, y12)
            path.AddLine(x2, y12, x1, y12)
            path.CloseFigure()

            If Me.IsActive(MyN) Then

                g.FillPath(MyBrush, path)
                g.FillRectangle(MyBrush, PileX1, PileY1, TXT1, PileY2)
                MyPen1.DashStyle = Drawing2D.DashStyle.Solid
                MyPen1.Color = Color.Black
                MyBrushText.Color = Color.Red

            End If
            g.DrawPath(MyPen1, path)
            g.DrawRectangle(MyPen1, PileX1, PileY1, TXT1, PileY2)

            If DRAW_NAME Then
                Try
                    txt = Me.Name & " (3D)"
                    ' The text is not measured; it is moved left by 2 px per character as an
                    ' approximate centring.
                    g.DrawString(txt, MyFont1, MyBrushText, PileX1 - CSng(txt.Length * 2), PileY1 - 22)
                Catch ex As Exception
                End Try
            End If

            If DRAW_LOAD Then
                Try
                    txt = Math.Round(Me.P(MyN), 2)
                    ' Unit system 1 adds " k" and 2 adds " kN"; any other value leaves the load
                    ' without a unit.
                    If MyI.UnitSystem = 1 Then txt += " k" Else If MyI.UnitSystem = 2 Then txt += " kN"
                    g.DrawString(txt, MyFont1, MyBrushText, PileX1 - CSng(txt.Length * 2), PileY1 - 12)
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Draws the shape from GeneratePathPTS, then the footing rectangle and the piles, springs
        ''' and labels, then the optional layers, each drawn on top of the last.
        ''' </summary>
        Public Sub DrawPlan(ByRef g As Graphics, ByRef Fcolor As Color, ByRef MyN As Integer,
                    ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXo As Integer, ByRef MyYo As Integer,
                            ByRef SCLP As Double, ByRef ShowLoads As Boolean, ByRef ShowName As Boolean,
                            ByRef MyI As ProjectInfoHelper.ProjectInfo2, OptDrawMesh As Boolean, ByRef MySlabFEMresults As Integer, ByRef DS As MOD_DesignSection.DesignSection, ByRef LAT_RES As Integer, OptShowStrips As Boolean, OptShowBotReinf As Boolean, OptShowTopReinf As Boolean, ByRef MyStripResultVisible As Integer, OptShowReinfNames As Boolean, Optional OptShowLoadReactions As Boolean = False)
            'a pile size is x,y and defined by NEW SWvarious
            'DRAWS THE PILE ON A PLAN IN GENERIC FORM
            Dim IndexStage As Integer
            Dim xP() As Integer
            Dim yP() As Integer
            Dim N As Integer
            Dim MyCoordsX() As Double
            Dim MyCoordsY() As Double
            Dim MyBrush As New SolidBrush((Fcolor))
            Dim mypen As New System.Drawing.Pen(Color.Black)
            Dim ForTestOnly As Double = 10
            Dim MyGraphPath As GraphicsPath
            Dim k As Integer
            Dim TXT As String
            Dim SZ As SizeF
            Dim F As Font
            Dim xText, yText As Integer

            ' The stage is clamped to the last entry of IsActive: MyN 7 with a bound of 4 uses
            ' stage 4 for activity, piles and the P label.
            IndexStage = Math.Min(MyN, Me.IsActive.GetUpperBound(0))
            If Me.IsActive(IndexStage) = False Then
                mypen.Color = Color.Gray
                mypen.DashStyle = Drawing2D.DashStyle.Dash
            End If
            ' The shape is closed by joining each point to the next and then the last back to the
            ' first. Model-to-screen uses the single scale SCLP on both axes, so the plan keeps
            ' its proportions.
            GeneratePathPTS(MyCoordsX, MyCoordsY, True, False)
            ReDim xP(MyCoordsX.GetUpperBound(0))     'set the nodes
            ReDim yP(MyCoordsX.GetUpperBound(0))
            MyGraphPath = New GraphicsPath
            For k = 0 To MyCoordsX.GetUpperBound(0)
                xP(k) = MyXo + (MyCoordsX(k) - MyG.Xmin) * SCLP
                yP(k) = MyYo + (MyG.Ymax - MyCoordsY(k)) * SCLP
            Next
            For i = 1 To xP.GetUpperBound(0)
                MyGraphPath.AddLine(xP(i - 1), yP(i - 1), xP(i), yP(i))
            Next
            k = xP.GetUpperBound(0)
            MyGraphPath.AddLine(xP(k), yP(k), xP(0), yP(0))
            If IsActive(IndexStage) Then g.FillPath(MyBrush, MyGraphPath)
            g.DrawPath(mypen, MyGraphPath)

            'Draw footing plan
            ReDim MyCoordsX(3)
            ReDim MyCoordsY(3)
            ReDim yP(3)
            ReDim xP(3)
            MyGraphPath.Reset()
            MyCoordsX(0) = Me.x + Me.Bx / (ForTestOnly * 2)
            MyCoordsX(1) = Me.x - Me.Bx / (ForTestOnly * 2)
            MyCoordsX(2) = MyCoordsX(1)
            MyCoordsX(3) = MyCoordsX(0)
            MyCoordsY(0) = Me.y - Me.By / (ForTestOnly * 2)
            MyCoordsY(1) = MyCoordsY(0)
            MyCoordsY(2) = Me.y + Me.By / (ForTestOnly * 2)
            MyCoordsY(3) = MyCoordsY(2)
            ' THETA is in degrees and is converted here; the corners turn about the footing
            ' centre.
            If Me.THETA <> 0 Then Rotate_CoordinatesMult(MyCoordsX, MyCoordsY, Me.x, Me.y, Me.THETA * Math.PI / 180)
            k = 0
            xP(k) = MyXo + (MyCoordsX(k) - MyG.Xmin) * SCLP
            yP(k) = MyYo + (MyG.Ymax - MyCoordsY(k)) * SCLP
            ' Point 0 is converted before the loop because each pass draws a segment from the
            ' previous point. The segment after the loop closes the rectangle back to point 0.
            For k = 1 To 3
                xP(k) = MyXo + (MyCoordsX(k) - MyG.Xmin) * SCLP
                yP(k) = MyYo + (MyG.Ymax - MyCoordsY(k)) * SCLP
                MyGraphPath.AddLine(xP(k - 1), yP(k - 1), xP(k), yP(k))
            Next
            k = 3
            xP(k) = MyXo + (MyCoordsX(k) - MyG.Xmin) * SCLP
            yP(k) = MyYo + (MyG.Ymax - MyCoordsY(k)) * SCLP
            MyGraphPath.AddLine(xP(k), yP(k), xP(0), yP(0))
            g.DrawPath(mypen, MyGraphPath)
            ' Piles are drawn only at an active stage and receive the footing angle. Restraint
            ' springs below are drawn at every stage.
            If Me.Piles.Count > 0 And IsActive(IndexStage) Then
                For i = 0 To Me.Piles.Count - 1
                    Me.Piles(i).Draw(g, MyG, IndexStage, MyXo, MyYo, MyI, Me.THETA)
                Next
            End If

            For i = 0 To Me.RestrainSlabSprings.Count - 1
                Me.RestrainSlabSprings(i).Draw(g, MyG, IndexStage, MyXo, MyYo, MyI, Me.THETA)
            Next

            MyBrush.Color = Color.Red
            F = New Font("Verdana", 10)
            If ShowName Then
                xText = MyXo + (Me.x - MyG.Xmin) * SCLP
                yText = MyYo + (MyG.Ymax - Me.y) * SCLP - 25
                If IsActive(IndexStage) = False Then MyBrush.Color = Color.Gray
                TXT = Me.Name
                SZ = g.MeasureString(TXT, F)
                ' k is half the measured text width, so the name is centred on the footing x, 25
                ' px above its centre.
                k = SZ.Width / 2
                If TXT = "" Then TXT = " "
                g.DrawString(TXT, F, MyBrush, xText - k, yText)
            End If

            If ShowLoads And IsActive(IndexStage) Then
                If LoadingMode = 0 Then
                    xText = MyXo + (Me.x - MyG.Xmin) * SCLP + 5
                    yText = MyYo + (MyG.Ymax - Me.y) * SCLP + 15
                    If IsActive(IndexStage) = False Then MyBrush.Color = Color.Gray
                    TXT = "P= " & Math.Round(Me.P(IndexStage), 2) & " " + MyI.UnitF
                    SZ = g.MeasureString(TXT, F)
                    k = SZ.Width / 2
                    g.DrawString(TXT, F, MyBrush, xText - k, yText)
                Else
                    ' For each load group, the leader starts at the group's plan point. On each
                    ' axis, the larger of the primary and secondary magnitudes sets its length.
                    ' Primary points at 0 (or π/2 for Y), secondary at π (or 3π/2).
                    Dim MyLoad As LoadGroup, XX As SlabReinforcement.SlabPoint, dist As Double
                    Dim angle As Double
                    For Each MyLoad In Me.MyLoads
                        XX = New SlabReinforcement.SlabPoint
                        XX = GetLoadGroupPlanCoordianate(MyLoad)
                        xText = MyXo + (XX.X - MyG.Xmin) * SCLP
                        yText = MyYo + (MyG.Ymax - XX.Y) * SCLP
                        If MyLoad.HorizontalXPrimary IsNot Nothing Then
                            ' Example: primary 3 and secondary −5 give dist 5 and angle π. On a
                            ' tie, the sign of the secondary decides the direction. "If dist"
                            ' treats a nonzero Double as True, so a zero load draws no leader.
                            If Math.Abs(MyLoad.HorizontalXPrimary(MyN)) > Math.Abs(MyLoad.HorizontalXSecondary(MyN)) Then
                                dist = Math.Abs(MyLoad.HorizontalXPrimary(MyN)) : angle = 0
                            ElseIf Math.Abs(MyLoad.HorizontalXPrimary(MyN)) < Math.Abs(MyLoad.HorizontalXSecondary(MyN)) Then
                                dist = Math.Abs(MyLoad.HorizontalXSecondary(MyN)) : angle = Math.PI
                            Else
                                dist = Math.Abs(MyLoad.HorizontalXPrimary(MyN))
                                If MyLoad.HorizontalXSecondary(MyN) < 0 Then angle = Math.PI Else angle = 0
                            End If
                            If dist Then DrawLeaderFrom(g, xText, yText, 25, angle, 5, 0, Math.Round(dist, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo().UnitF, System.Drawing.Pens.Red, MyFontMedium, 0)
                        End If
                        If MyLoad.HorizontalYPrimary IsNot Nothing Then
                            If Math.Abs(MyLoad.HorizontalYPrimary(MyN)) > Math.Abs(MyLoad.HorizontalYSecondary(MyN)) Then
                                dist = Math.Abs(MyLoad.HorizontalYPrimary(MyN)) : angle = Math.PI / 2
                            ElseIf Math.Abs(MyLoad.HorizontalYPrimary(MyN)) < Math.Abs(MyLoad.HorizontalYSecondary(MyN)) Then
                                dist = Math.Abs(MyLoad.HorizontalYSecondary(MyN)) : angle = Math.PI + Math.PI / 2
                            Else
                                dist = Math.Abs(MyLoad.HorizontalYPrimary(MyN))
                                If MyLoad.HorizontalYSecondary(MyN) < 0 Then angle = Math.PI + Math.PI / 2 Else angle = Math.PI / 2
                            End If
                            If dist Then DrawLeaderFrom(g, xText, yText, 25, angle, 5, 0, Math.Round(dist, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo().UnitF, System.Drawing.Pens.Red, MyFontMedium, 0)
                        End If
                    Next
                End If
                'LIKE SLAB 
                DrawAreaLoads(g, Color.OrangeRed, MyN, MyG, MyXo, MyYo, SCLP)
                DrawLinearLoads(g, Color.DarkGreen, MyN, MyG, MyXo, MyYo, SCLP)
            End If
            ' The mesh is shown only after the design section is calculated. ModelType 0 uses the
            ' basic mesh drawer; any other type uses the FEM one with DS.
            If OptDrawMesh Or MySlabFEMresults > 0 Then
                If DS.IsCalculated Then
                    If DS.ModelType = 0 Then
                        DrawMesh(g, Fcolor, MyN, MyG, MyXo, MyYo, SCLP, ShowLoads, ShowName, MyI, MySlabFEMresults)
                    Else
                        DrawMeshFEM(g, Fcolor, MyN, MyG, MyXo, MyYo, SCLP, ShowLoads, ShowName, MyI, DS, MySlabFEMresults)
                    End If
                End If
            End If

            If DS.IsCalculated Then
                ' The reaction symbols are scaled per stage from ReturnPlanReactScale, so arrow
                ' sizes can differ between stages.
                Dim ReactionSCale As Double = ReturnPlanReactScale(MyN)
                Dim Cpen As New Pen(Brushes.Black, 2)
                DrawAllPlanReactions(g, MyN, MyG, MyXo, MyYo, LAT_RES, Cpen, ReactionSCale, MyI, LateralPileDrawing.DrawingSettings.UseMetricUnits)
            End If

            If OptShowStrips Then
                DrawSlabStipsBasic(g, MyG, MyXo, MyYo)
                ' Strip results are added only when a result type above 0 is selected.
                If MyStripResultVisible > 0 Then
                    DrawSlabStripResults(MyN, MyStripResultVisible, g, MyG, MyXo, MyYo, DS)
                End If
            End If


            ' Bottom bars are drawn dark green and top bars black, each with optional names.
            If OptShowBotReinf Then
                DrawBotRebars3D(g, MyG, MyXo, MyYo, Color.DarkGreen)
                If ShowReinforcementNames Then DrawBotRebars3Dname(g, MyG, MyXo, MyYo, Brushes.DarkGreen)
            End If
            If OptShowTopReinf Then
                DrawTopRebars3D(g, MyG, MyXo, MyYo, Color.Black)
                If OptShowReinfNames Then DrawTopRebars3Dname(g, MyG, MyXo, MyYo, Brushes.Black)
            End If
            ' Punching-shear lines depend on the footing's own flags rather than on parameters,
            ' and can be limited to tension cases.
            If ShowPunchingChecks Then
                DrawPunchingShearLines(g, MyG, MyXo, MyYo, Color.Red, MyN, ShowPunchingChecksTensionOnly)
            End If
        End Sub

    End Class
End Module
