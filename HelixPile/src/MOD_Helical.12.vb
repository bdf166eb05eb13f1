' Draws a helical pile's overlays and plan section, works out the extra grout area around its
' shaft, and sizes and sets its per-stage arrays. The drawing methods read shared pile state: head
' X, Y, Z, Angle in degrees, Lfree, Lfix, MyPlates, ShaftIsGrouted and the per-stage IsActive
' flags. They map model points to screen as Xo + (x - Xmin) * XScale and Yo + (Ymax - z) * YScale,
' so higher Z draws higher up. IsActive must be sized through the Redim methods before any drawing
' routine indexes it with MyStage.
Imports System.Math

Partial Module MOD_Helical
    Partial Public Class Helical_Pile


        ''' <summary>
        ''' Draws violet side-friction arrows in pairs, one on each side of the shaft, spaced along
        ''' the fixed length between depths Lfree and Lfree + Lfix measured from the head. Nothing
        ''' is drawn when the stage is inactive or shaft friction is excluded. Tension mode reverses
        ''' the arrow angle and swaps which side of each pair gets the True flag.
        ''' </summary>
        Public Sub DrawSideArrow(ByRef g As Graphics, MyTB As Helical_Anchor, MyStage As Integer, Xo As Integer, Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font, OptIncludeShaftFriction As Boolean, ByRef OptShowTension As Boolean)
            Dim DimAx As Double
            Dim LAX As Integer
            Dim i As Integer
            Dim X1 As Double
            Dim Y1 As Double
            Dim X2 As Double
            Dim Y2 As Double
            Dim MyScaX As Double = MyG.XScale
            Dim MyScaY As Double = MyG.YScale
            Dim ARout As Double
            Dim Penarrow As New Pen(Color.Violet, 2)
            Dim ArrowAngle As Double
            Dim dxA As Double
            Dim dyA As Double


            ' Errors in any later step are ignored, and execution moves on to the next statement.
            On Error Resume Next
            If IsActive(MyStage) = False Then Penarrow.Dispose() : Exit Sub
            If OptIncludeShaftFriction = False Then Penarrow.Dispose() : Exit Sub

            ' The start point lies Lfree + Lfix along the pile axis from the head. X falls by the
            ' cosine of Angle and Z by its sine, and Y is flipped on screen.
            X1 = Xo + (X - (Lfree + Lfix) * Cos(Angle * PI / 180.0) - MyG.Xmin) * MyScaX
            Y1 = Yo + (MyG.Ymax - (Z - (Lfree + Lfix) * Sin(Angle * PI / 180.0))) * MyScaY
            ' The end point lies at depth Lfree, where the fixed length begins.
            X2 = Xo + (X - Lfree * Cos(Angle * PI / 180.0) - MyG.Xmin) * MyScaX
            Y2 = Yo + (MyG.Ymax - (Z - Lfree * Sin(Angle * PI / 180.0))) * MyScaY
            DimAx = Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)

            ' Adding PI turns the angle that FindAnglefromX returns by half a turn.
            ArrowAngle = FindAnglefromX(X1, Y1, X2, Y2)
            ArrowAngle += PI

            ' There is one arrow pair per 30 pixels, and CInt rounds the count. For example, DimAx
            ' = 300 gives 10 pairs, while a segment under 15 pixels gives 0 and the loop draws
            ' nothing.
            LAX = CInt(DimAx / 30)
            'Diametro assunto pari a quello della punta
            Dim DiamNominal As Double = System.Math.Max(MyTB.Dp * MyI.ConvDX * MyG.XScale + 6, 4) / 2
            ' With grout, the larger of Dp and ShaftGroutDiameter sets the width, so the arrows
            ' sit outside the grout.
            If ShaftIsGrouted Then
                Dim DgroutScaled As Double = System.Math.Max(MyTB.Dp, ShaftGroutDiameter)
                DgroutScaled *= MyI.ConvDX
                DgroutScaled *= MyG.XScale
                DgroutScaled += 6
                DiamNominal = System.Math.Max(DgroutScaled, 4) / 2
            End If

            ' Arrow length is half the spacing: DimAx = 300 and LAX = 10 give 15 px. It is raised
            ' to at least 5 px further down.
            ARout = 0.5 * DimAx / LAX

            Dim RifAngle As Double = ArrowAngle
            ' Tension turns the angle passed to DrawHalfLeader by PI, so the arrows point the
            ' opposite way.
            If OptShowTension Then
                RifAngle += PI
            End If

            ARout = System.Math.Max(ARout, 5)
            ' Moves the reference end by one arrow length along ArrowAngle. Each pair is then
            ' stepped back from it in DimAx / LAX increments.
            X2 += ARout * Math.Cos(ArrowAngle)
            Y2 += ARout * Math.Sin(ArrowAngle)

            Dim ShowHead As Boolean = True
            Dim head As Boolean

            ' Exactly one arrow of each pair gets True, and tension flips which side that is.
            If OptShowTension Then
                ShowHead = False
                head = True
            Else
                ShowHead = True
                head = False
            End If

            ' This offset is perpendicular to the axis. It is added for one arrow and subtracted
            ' for the other, so each pair straddles the shaft.
            dxA = DiamNominal * Sin(ArrowAngle)
            dyA = DiamNominal * Cos(ArrowAngle)

            ' Pair i sits i / LAX of DimAx back from the shifted end. Both arrows use the same
            ' length ARout and angle RifAngle.
            For i = 1 To LAX

                X1 = X2 - DimAx * Cos(ArrowAngle) * i / LAX + dxA
                Y1 = Y2 - DimAx * Sin(ArrowAngle) * i / LAX - dyA
                DrawHalfLeader(g, X1, Y1, ARout, RifAngle, 5, 0, " ", Penarrow, MyFont, ShowHead)

                X1 = X2 - DimAx * Cos(ArrowAngle) * i / LAX - dxA
                Y1 = Y2 - DimAx * Sin(ArrowAngle) * i / LAX + dyA
                DrawHalfLeader(g, X1, Y1, ARout, RifAngle, 5, 0, " ", Penarrow, MyFont, head)

            Next

            Penarrow.Dispose()

        End Sub


        ''' <summary>
        ''' Draws the same arrows as DrawSideArrow, but over the shaft between the last plate in
        ''' MyPlates (highest index) and the point at depth Lfree from the head.
        ''' </summary>
        Public Sub DrawSideArrowBeyondPlates(ByRef g As Graphics, ByVal MyTB As Helical_Anchor, MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font, OptIncludeShaftFriction As Boolean, ByRef OptShowTension As Boolean)
            Dim DimAx As Double
            Dim LAX As Integer
            Dim i As Integer
            Dim X1 As Double
            Dim Y1 As Double
            Dim X2 As Double
            Dim Y2 As Double
            Dim MyScaX As Double = MyG.XScale
            Dim MyScaY As Double = MyG.YScale
            Dim ARout As Double
            Dim Penarrow As New Pen(Color.Violet, 2)
            Dim ArrowAngle As Double
            Dim dxA As Double
            Dim dyA As Double


            On Error Resume Next
            If IsActive(MyStage) = False Then Penarrow.Dispose() : Exit Sub
            If OptIncludeShaftFriction = False Then Penarrow.Dispose() : Exit Sub

            ' The start point comes from the last plate's own X and Z, not from a length measured
            ' along the axis.
            Dim NR As Integer = MyPlates.GetUpperBound(0)
            X1 = Xo + (MyPlates(NR).X - MyG.Xmin) * MyG.XScale
            Y1 = Yo + (MyG.Ymax - MyPlates(NR).Z) * MyG.YScale
            X2 = Xo + (X - Lfree * Cos(Angle * PI / 180.0) - MyG.Xmin) * MyScaX
            Y2 = Yo + (MyG.Ymax - (Z - Lfree * Sin(Angle * PI / 180.0))) * MyScaY

            DimAx = Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)

            ArrowAngle = FindAnglefromX(X1, Y1, X2, Y2)
            ArrowAngle += PI

            ' Count, width, arrow length, tension handling and pairing all follow the same rules
            ' and numbers as DrawSideArrow.
            LAX = CInt(DimAx / 30)
            'Diametro assunto pari a quello della punta
            Dim DiamNominal As Double = System.Math.Max(MyTB.Dp * MyI.ConvDX * MyG.XScale + 6, 4) / 2
            If ShaftIsGrouted Then
                Dim DgroutScaled As Double = System.Math.Max(MyTB.Dp, ShaftGroutDiameter)
                DgroutScaled *= MyI.ConvDX
                DgroutScaled *= MyG.XScale
                DgroutScaled += 6
                DiamNominal = System.Math.Max(DgroutScaled, 4) / 2
            End If

            ARout = 0.5 * DimAx / LAX

            Dim RifAngle As Double = ArrowAngle
            If OptShowTension Then
                RifAngle += PI
            End If

            ARout = System.Math.Max(ARout, 5)
            X2 += ARout * Math.Cos(ArrowAngle)
            Y2 += ARout * Math.Sin(ArrowAngle)

            Dim ShowHead As Boolean = True
            Dim head As Boolean

            If OptShowTension Then
                ShowHead = False
                head = True
            Else
                ShowHead = True
                head = False
            End If

            dxA = DiamNominal * Sin(ArrowAngle)
            dyA = DiamNominal * Cos(ArrowAngle)

            For i = 1 To LAX

                X1 = X2 - DimAx * Cos(ArrowAngle) * i / LAX + dxA
                Y1 = Y2 - DimAx * Sin(ArrowAngle) * i / LAX - dyA
                DrawHalfLeader(g, X1, Y1, ARout, RifAngle, 5, 0, " ", Penarrow, MyFont, ShowHead)

                X1 = X2 - DimAx * Cos(ArrowAngle) * i / LAX - dxA
                Y1 = Y2 - DimAx * Sin(ArrowAngle) * i / LAX + dyA
                DrawHalfLeader(g, X1, Y1, ARout, RifAngle, 5, 0, " ", Penarrow, MyFont, head)

            Next

            Penarrow.Dispose()

        End Sub


        ''' <summary>
        ''' Draws two filled profiles beside the shaft from the stress points in STRP. tf_cylinder
        ''' is filled orange first, then tf_shaft red over it, and each value is scaled by SCLdraw
        ''' into a sideways pixel offset. If IncludeShaftFriction is False, the first path is built
        ''' but nothing is filled.
        ''' </summary>
        Public Sub DrawDistribution(ByRef g As Graphics, MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyFont As Font, ByRef SCLdraw As Double, TranLevel As Integer, ByRef STRP As MOD_HelicalPileResults.StressPoint)

            Dim i As Integer

            On Error Resume Next
            If IsActive(MyStage) = False Then Exit Sub

            ' TranLevel is overwritten, so both fills use alpha 250 whatever the caller passed.
            TranLevel = 250
            Dim Pen As New Pen(Color.DarkGreen)
            Dim BrushPN As New SolidBrush(Color.Orange)
            Dim CurrX As Integer, CurrY As Integer, X1 As Integer, Y1 As Integer
            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale
            Dim L As Double

            Dim pth1, pth2 As New Drawing2D.GraphicsPath
            Dim LastPz1, LastPy1, LastPz2, LastPy2 As Double
            Dim ZP As Double, YP As Double
            Dim AngP As Double

            ' LastPy1/LastPz1 hold the last stress point and LastPy2/LastPz2 the first. Each
            ' profile starts at the first point on the axis and ends at the last, so the filled
            ' area closes along the shaft.
            i = STRP.X.GetUpperBound(0)
            LastPy1 = STRP.X(i)
            LastPz1 = STRP.Z(i)
            i = 0
            LastPy2 = STRP.X(i)
            LastPz2 = STRP.Z(i)

            'Draw shaft
            AngP = Angle * PI / 180
            ' When the cosine of the angle is negative, it is turned by half a turn, so the
            ' profile always offsets to the same side whatever the pile's direction.
            If Cos(AngP) < 0 Then AngP = AngP - PI
            ' Scaling tan by YScale / XScale gives the apparent on-screen angle when the axes
            ' scale differently, and Atan keeps it in (-PI/2, PI/2). For example, 45° with YScale
            ' twice XScale becomes about 63.4°.
            AngP = Math.Atan(Math.Tan(AngP) * MyG.YScale / MyG.XScale)

            ' The whole band is shifted 30 px off the axis, split into sine and cosine parts of
            ' AngP and subtracted from every point.
            Dim DistOffset As Double = 30
            YP = DistOffset * Sin(AngP)
            ZP = DistOffset * Cos(AngP)

            CurrX = CInt(Xo + (LastPy2 - MyG.Xmin) * ScaleX) - YP
            CurrY = CInt(Yo + (MyG.Ymax - LastPz2) * ScaleY) - ZP

            ' Each point moves L = tf_cylinder(i) * SCLdraw pixels along (sin AngP, cos AngP). A
            ' zero value lies on the shifted axis, and larger values lie further out.
            For i = 0 To STRP.X.GetUpperBound(0)
                L = STRP.tf_cylinder(i) * SCLdraw
                X1 = CInt(Xo + (STRP.X(i) - MyG.Xmin) * ScaleX - L * Math.Sin(AngP)) - YP
                Y1 = CInt(Yo + (MyG.Ymax - STRP.Z(i)) * ScaleY - L * Math.Cos(AngP)) - ZP

                pth1.AddLine(CurrX, CurrY, X1, Y1)
                CurrX = X1
                CurrY = Y1
            Next i
            X1 = CInt(Xo + (LastPy1 - MyG.Xmin) * ScaleX) - YP
            Y1 = CInt(Yo + (MyG.Ymax - LastPz1) * ScaleY) - ZP

            pth1.AddLine(CurrX, CurrY, X1, Y1)
            pth1.CloseFigure()

            ' Disposes every drawing object before leaving, so the first path is never filled in
            ' this case.
            If IncludeShaftFriction = False Then Pen.Dispose() : BrushPN.Dispose() : pth1.Dispose() : pth2.Dispose() : Exit Sub

            BrushPN.Color = Color.Orange
            ' Rebuilds the colour with alpha TranLevel and the same RGB channels.
            BrushPN.Color = Color.FromArgb(TranLevel, CInt(BrushPN.Color.R), CInt(BrushPN.Color.G), CInt(BrushPN.Color.B))
            g.FillPath(BrushPN, pth1)


            ' The second profile restarts from the first point and repeats the same walk using
            ' tf_shaft.
            CurrX = CInt(Xo + (LastPy2 - MyG.Xmin) * ScaleX) - YP
            CurrY = CInt(Yo + (MyG.Ymax - LastPz2) * ScaleY) - ZP
            For i = 0 To STRP.X.GetUpperBound(0)
                L = STRP.tf_shaft(i) * SCLdraw
                X1 = CInt(Xo + (STRP.X(i) - MyG.Xmin) * ScaleX - L * Math.Sin(AngP)) - YP
                Y1 = CInt(Yo + (MyG.Ymax - STRP.Z(i)) * ScaleY - L * Math.Cos(AngP)) - ZP
                pth2.AddLine(CurrX, CurrY, X1, Y1)
                CurrX = X1
                CurrY = Y1
            Next i
            X1 = CInt(Xo + (LastPy1 - MyG.Xmin) * ScaleX) - YP
            Y1 = CInt(Yo + (MyG.Ymax - LastPz1) * ScaleY) - ZP
            pth2.AddLine(CurrX, CurrY, X1, Y1)
            pth2.CloseFigure()

            BrushPN.Color = Color.Red
            BrushPN.Color = Color.FromArgb(TranLevel, CInt(BrushPN.Color.R), CInt(BrushPN.Color.G), CInt(BrushPN.Color.B))
            g.FillPath(BrushPN, pth2)
            Pen.Dispose()
            BrushPN.Dispose()
            pth1.Dispose()
            pth2.Dispose()


        End Sub

        ''' <summary>
        ''' Returns the extra cross-section that grout adds around the shaft: the grout disc minus
        ''' the Dp disc, times ConvDX squared. It returns 0 when the shaft is not grouted, when the
        ''' grout is not wider than Dp, or when a limited grout length does not cover the point
        ''' MyPL.
        ''' </summary>
        Public Function AreaLossDueToShaftGrout(ByRef H As Helical_Anchor, ByRef MyPL As HelicPlateResults, Optional ByVal AddLpos As Double = 0) As Double

            'In cm2 - null not grouted
            If ShaftIsGrouted = False Then Exit Function

            ' For example, Dp = 0.1 and grout 0.2 give A ≈ 0.00785 and AG ≈ 0.0314, so about
            ' 0.0236 × ConvDX² is added.
            Dim A As Double = PI * H.Dp ^ 2 / 4 'PI D2/4
            Dim AG As Double = PI * ShaftGroutDiameter ^ 2 / 4 'PI D2/4

            Dim AddAreaGrouted As Double
            Dim flagApply As Boolean
            If ShaftGroutLimitLength = False Then
                flagApply = True 'Grouted for all the shaft lenght
            Else

                'Lunghezza ancoraggio reale in terreno come pendenza
                Dim dimA As Double = Sqrt((X - MyPL.X) ^ 2 + (Y - MyPL.Y) ^ 2 + (Z - MyPL.Z) ^ 2) + AddLpos 'POSITIVA, riferita al punto assegnato


                ' The limit is Lfix + Lfree minus ShaftGrout_Offset, floored at 0. Grout counts
                ' only where dimA is shorter: Lfix 6, Lfree 2 and offset 3 give 5, so a point at 4
                ' gets the extra area and one at 5 does not.
                Dim ShaftFreeLength As Double = System.Math.Max(Lfix + Lfree - ShaftGrout_Offset, 0)

                If dimA >= ShaftFreeLength Then 'Siamo in testa
                    flagApply = False
                Else 'ShaftFreeLength>dimA
                    flagApply = True
                End If
            End If

            If flagApply Then
                If AG > A Then
                    AddAreaGrouted = AG - A
                    ' The unit factor comes from the project-wide GeneralInfo, not from a
                    ' parameter.
                    AddAreaGrouted *= (MOD_3D_Project.GeneralInfo.ConvDX) ^ 2
                End If
            End If


            Return AddAreaGrouted

        End Function


        ''' <summary>
        ''' Draws the plan view at MyXpile, MyYpile, but only for GeneralType 1. It draws the
        ''' largest plate outline, the grout circle, an optional external pipe, an optional external
        ''' reinforced concrete section rotated by THETA, then the steel shaft section. Outlines for
        ''' hit testing are collected in PlanDetect.Path.
        ''' </summary>
        Public Sub DrawPlanHelicalPile(ByRef g As Graphics, ByRef MyN As Integer, Xo As Integer, Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByRef HA As Helical_Anchor, ByRef MyXpile As Double, ByRef MyYpile As Double, ByRef THETA As Double, _
                                     Optional PlanDetect As PathDetection.PathShape = Nothing)

            Dim BrushWF As Brush

            BrushWF = New SolidBrush(Color.LightGray)

            Dim X2 As Integer = Xo + (MyXpile - MyG.Xmin) * MyG.XScale
            ' Both plan axes use XScale, so shapes keep their proportions.
            Dim Y2 As Integer = Yo + (MyG.Ymax - MyYpile) * MyG.XScale

            ' Passing Nothing gives a local path the caller never sees; Path is replaced on every
            ' call.
            If PlanDetect Is Nothing Then PlanDetect = New PathDetection.PathShape

            'Generates main region for detection
            If PlanDetect IsNot Nothing Then
                PlanDetect.Path = New Drawing2D.GraphicsPath
            End If

            If GeneralType = 1 Then 'Helical

                Dim pth As New Drawing2D.GraphicsPath
                Dim i As Integer
                Dim Lpix As Integer
                Dim L, LB As Double
                Dim DimX As Integer 'Larghezza nella sezione
                Dim DimY As Integer
                Dim Ncy As Integer
                ' Each outline uses the largest dimension over all plates, so plates of different
                ' sizes show as one shape. With no plates, L stays 0 and the shape has zero size.
                Select Case HA.PlateShape
                    Case 0 ' cylinder
                        '=======================================================================
                        Ncy = MyPlates.Count - 1
                        For i = 0 To Ncy
                            L = System.Math.Max(L, MyPlates(i).D)
                        Next i
                        L *= MyI.ConvDX
                        Lpix = CInt(L * MyG.XScale)

                        DimY = CInt(Y2 - Lpix / 2)
                        DimX = CInt(X2 - Lpix / 2)
                        pth.AddEllipse(DimX, DimY, Lpix, Lpix)

                        g.FillPath(Brushes.Crimson, pth)
                        g.DrawPath(Pens.Black, pth)
                    Case 1 'square
                        '=======================================================================
                        Ncy = MyPlates.Count - 1
                        For i = 0 To Ncy
                            L = System.Math.Max(L, MyPlates(i).D)
                        Next i
                        L *= MyI.ConvDX
                        Lpix = CInt(L * MyG.XScale)

                        DimY = CInt(Y2 - Lpix / 2)
                        DimX = CInt(X2 - Lpix / 2)
                        Dim rect As New Rectangle
                        rect.X = DimX
                        rect.Y = DimY
                        rect.Width = Lpix
                        rect.Height = Lpix
                        pth.AddRectangle(rect)

                        g.FillPath(Brushes.Crimson, pth)
                        g.DrawPath(Pens.Black, pth)

                    ' Width is the largest D and height the largest B, centred on the pile.
                    Case 2 'rectangle
                        '=======================================================================
                        Ncy = MyPlates.Count - 1
                        For i = 0 To Ncy
                            L = System.Math.Max(L, MyPlates(i).D)
                            LB = System.Math.Max(LB, MyPlates(i).B)
                        Next i

                        L *= MyI.ConvDX
                        LB *= MyI.ConvDX
                        Dim Lbpix As Integer
                        Lbpix = CInt(LB * MyG.XScale)
                        Lpix = CInt(L * MyG.XScale)

                        DimY = CInt(Y2 - Lbpix / 2)
                        DimX = CInt(X2 - Lpix / 2)
                        Dim rect As New Rectangle
                        rect.X = DimX
                        rect.Y = DimY
                        rect.Width = Lpix
                        rect.Height = Lbpix
                        pth.AddRectangle(rect)

                        g.FillPath(Brushes.Crimson, pth)
                        g.DrawPath(Pens.Black, pth)

                    ' Six-sided outline: the top and bottom edges are Lxpix wide (from Bext), and
                    ' the side points lie at ±Lpix/2 (from B) on the centre line. For example, B =
                    ' 40 px and Bext = 20 px give corners at ±10 px and tips at ±20 px.
                    Case 3 'Romboidal
                        '=======================================================================
                        Ncy = MyPlates.Count - 1
                        Dim Lex As Double

                        For i = 0 To Ncy
                            L = System.Math.Max(L, MyPlates(i).B)
                            Lex = System.Math.Max(Lex, MyPlates(i).Bext)
                        Next i
                        L *= MyI.ConvDX
                        Lex *= MyI.ConvDX
                        Dim Lxpix As Integer
                        Lxpix = CInt(Lex * MyG.XScale)
                        Lpix = CInt(L * MyG.XScale)

                        DimY = CInt(Y2 - Lxpix / 2)
                        DimX = CInt(X2 - Lpix / 2)

                        Dim PTS(6) As Point

                        PTS(0).X = CInt(X2 - Lxpix / 2)
                        PTS(0).Y = CInt(Y2 - Lxpix / 2)

                        PTS(1).X = CInt(X2 + Lxpix / 2)
                        PTS(1).Y = CInt(Y2 - Lxpix / 2)

                        PTS(2).X = CInt(X2 + Lpix / 2)
                        PTS(2).Y = Y2

                        PTS(3).X = CInt(X2 + Lxpix / 2)
                        PTS(3).Y = CInt(Y2 + Lxpix / 2)

                        PTS(4).X = CInt(X2 - Lxpix / 2)
                        PTS(4).Y = CInt(Y2 + Lxpix / 2)

                        PTS(5).X = CInt(X2 - Lpix / 2)
                        PTS(5).Y = Y2

                        ' PTS(6) repeats PTS(0) so AddLines closes the outline.
                        PTS(6).X = PTS(0).X
                        PTS(6).Y = PTS(0).Y

                        pth.AddLines(PTS)
                        g.FillPath(Brushes.Crimson, pth)
                        g.DrawPath(Pens.Black, pth)

                End Select

                ' The grout circle is drawn after the plate and covers it where they overlap. pth
                ' is reset and reused for it.
                If ShaftIsGrouted Then
                    'Draw Circle as external colr
                    Lpix = CInt(ShaftGroutDiameter * MyI.ConvDX * MyG.XScale)
                    DimY = CInt(Y2 - Lpix / 2)
                    DimX = CInt(X2 - Lpix / 2)
                    pth.Reset()
                    pth.AddEllipse(DimX, DimY, Lpix, Lpix)
                    g.FillPath(Brushes.DarkGray, pth)
                End If

                ' SCL converts section dimensions directly to pixels.
                Dim SCL As Double = MyG.XScale * MyI.ConvDX
                Dim ShaftDetect As PathDetection.PathShape = Nothing

                'External Pipe
                If HA.HasExternalPipe Then
                    Dim SBX As SteelBeamXml.SteelBeamSection
                    SBX.D = HA.ExternalPipe.Dp
                    SBX.tP = HA.ExternalPipe.Tp
                    SBX.Type = 1 'Tubolare

                    Draw_SteelBeamSection(SBX, 0, g, SCL, X2, Y2, Color.Red, Color.Empty, False, 0, False, Color.Black, PlanDetect.Path)
                Else
                    ShaftDetect = PlanDetect
                End If

                'Draw Concrete External
                If HA.HasExternalRC Then

                    'Draw as rebars are usually registered (no variables)
                    Dim RC As New ConcreteSection(1)
                    ' The section is drawn from a new ConcreteSection filled by CopySections
                    ' rather than from HA.RC directly.
                    CopySections(HA.RC, RC)

                    'First generates the DEtailed Section
                    Dim MyDS As New SectionAnalysis.SectionState
                    MyDS.Outline = New Drawing2D.GraphicsPath
                    ' Builds the detailed section into MyDS. The draws that follow all rotate by
                    ' THETA: ToRadians(90 - THETA) for the outline equals -THETA * PI / 180 + PI /
                    ' 2 for the rebars, while the steel beams receive THETA in degrees.
                    MyDS.SetFromConcreteSection(RC, 0, True, False, True, 0, RC.IsEnabled, 1, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)

                    'Draw Concrete Section
                    MyDS.DrawRotatedPlan(g, Xo, Yo, MyG.XScale, MyI.ConvDX, ToRadians(90 - THETA), MyG, MyXpile, MyYpile, MyDS.Outline)

                    'Draw Rebars
                    MyDS.DrawPositionedRebarsRotated(g, MyDS.Rebars, False, X2, Y2, MyG.XScale, SCL, -THETA * PI / 180 + PI / 2, Color.Black)

                    'Draw Steel Sections
                    MyDS.DrawPositionedSteelBeamsRotated(g, RC.SteelBeams, False, X2, Y2, MyG.XScale, SCL, THETA, MOD_3D_Project.Project3D.GeneralInfo)


                End If


                'draw Steel
                Select Case HA.SectionType

                    ' SectionType 0 draws a tube of diameter Dp and wall Tp, and 2 draws type 6
                    ' from the same two values. Type 1 draws type 2 with depth and flange width Dp
                    ' and all thicknesses Tp. Any other value draws no shaft.
                    Case 0
                        Dim SBX As SteelBeamXml.SteelBeamSection
                        SBX.D = HA.Dp
                        SBX.tP = HA.Tp
                        SBX.Type = 1 'Tubolare

                        Draw_SteelBeamSection(SBX, 0, g, SCL, X2, Y2, Color.Red, Color.Empty, False, 0, False, Color.Black, If(ShaftDetect IsNot Nothing, ShaftDetect.Path, Nothing))

                    Case 2 'Hea
                        Dim SBX As SteelBeamXml.SteelBeamSection
                        SBX.D = HA.Dp
                        SBX.tP = HA.Tp
                        SBX.Type = 6

                        Draw_SteelBeamSection(SBX, 0.0, g, SCL, X2, Y2, Color.Red, Color.Empty, False, 0, False, Color.Black, If(ShaftDetect IsNot Nothing, ShaftDetect.Path, Nothing))

                    Case 1
                        Dim SBX As SteelBeamXml.SteelBeamSection
                        SBX.D = HA.Dp
                        SBX.bf = HA.Dp
                        SBX.tf = HA.Tp
                        SBX.tw = HA.Tp
                        SBX.tP = HA.Tp
                        SBX.Type = 2

                        Draw_SteelBeamSection(SBX, 0, g, SCL, X2, Y2, Color.Red, Color.Empty, False, 0, False, Color.Black, If(ShaftDetect IsNot Nothing, ShaftDetect.Path, Nothing))

                End Select

                pth.Dispose()

            End If

            BrushWF.Dispose()

        End Sub


        ''' <summary>
        ''' True only for GeneralType 1, the same test that gates the plan drawing.
        ''' </summary>
        Public Function IsHelical() As Boolean
            If GeneralType = 1 Then Return True Else Return False
        End Function

        ''' <summary>
        ''' Resizes every per-stage array to upper bound nST (nST + 1 stages) without keeping
        ''' values, so every stage becomes inactive and unprestressed.
        ''' </summary>
        Public Sub Redim_Support_Nstages(nST As Integer)
            Redim_InputDataNstages(nST, False)
            Redim_InputNstages(nST)
        End Sub

        ''' <summary>
        ''' With PreserveState True, existing IsActive flags are kept and any new entries are False.
        ''' Otherwise all flags are cleared.
        ''' </summary>
        Public Sub Redim_InputDataNstages(nST As Integer, ByRef PreserveState As Boolean)
            If PreserveState = True Then
                ReDim Preserve IsActive(nST)
            Else
                ReDim IsActive(nST)
            End If
        End Sub

        ''' <summary>
        ''' Always cleared, so earlier prestress settings are lost.
        ''' </summary>
        Public Sub Redim_InputNstages(nST As Integer)
            ReDim IsPrestressed(nST)
            ReDim Prestress(nST)
        End Sub


        ''' <summary>
        ''' PY is cleared first, then sized to the upper bound of LateralAssume.DX. When DX is
        ''' Nothing, PY stays Nothing.
        ''' </summary>
        Public Sub Redim_LateralStageResults(ByRef LYres As LateralPileStagePYresults, ByRef ST As StageListHelpers.StageSettings)
            'depends on Type (Seizm o Static)
            LYres.PY = Nothing

            If ST.GeneralInfo.LateralAssume.DX IsNot Nothing Then
                Dim DimLat As Integer
                DimLat = ST.GeneralInfo.LateralAssume.DX.GetUpperBound(0)
                ReDim LYres.PY(DimLat)
            End If

        End Sub


        ''' <summary>
        ''' Sets stages StartStage to EndStage inclusive to State. With ResetAll, every stage is
        ''' first set to False, so with State True only that range ends up active. The range must
        ''' lie within IsActive's bounds, and StartStage above EndStage changes nothing beyond the
        ''' reset.
        ''' </summary>
        Public Sub ActivateSupportForStages(State As Boolean, ResetAll As Boolean, StartStage As Integer, EndStage As Integer, Nst As Integer)

            Dim S As Integer
            Dim I1, I2 As Integer
            If ResetAll Then
                I2 = IsActive.GetUpperBound(0)
                For S = 0 To I2
                    IsActive(S) = False
                Next S
            End If
            I1 = StartStage
            I2 = EndStage
            For S = I1 To I2
                IsActive(S) = State
            Next S

        End Sub

        ''' <summary>
        ''' Hands this pile and SP2 to CopySupport with flags False and True; what moves where is
        ''' decided there.
        ''' </summary>
        Public Sub Copy(ByRef SP2 As Helical_Pile)
            CopySupport(Me, SP2, False, True)
        End Sub

    End Class ' Element Pile


End Module
