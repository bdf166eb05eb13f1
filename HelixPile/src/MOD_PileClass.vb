' Draws the geotechnical result annotations for a pile onto a GDI+ Graphics surface: a shaded
' cylinder between the plates with rows of small leaders, "Fshaft" labels, a red outline of the
' corrosion-loss zone, and per-plate, tip-plate and side-friction results. The
' ControlResultDrawings routines decide for each stage whether tension or compression governs and
' whether cylinder or individual-plate results are shown. They then call DrawCylinder, the
' shaft-note routines and the plates' DrawResult methods. Every routine reads the shared MyPile
' and MyRes state, and maps world coordinates to pixels through the Xo/Yo offsets and the
' GraphSettings scales and axis flips.
Partial Module MOD_PileClass
    Partial Public Class Pile

        ''' <summary>
        ''' Builds a closed polygon from the two draw points of each plate and fills it in
        ''' translucent orange with a dashed OrangeRed outline. It then draws short leaders along
        ''' both long sides and writes the cylinder force beside the p2 side. Tension mode flips the
        ''' leader direction and switches which side's leaders are shown.
        ''' </summary>
        Public Sub DrawCylinder(ByRef g As Graphics, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer,
               ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyFont As Font, ByRef SCLdraw As Double,
               ByVal TranLevel As Integer, ByRef OptShowInTension As Boolean)
            'DOES THE ACTUAL CALCULATIONS SCALING, ETC
            Dim I As Integer, p1() As PointF, p2() As PointF
            Dim MyB As SolidBrush, Pen1 As Pen, Xcyl As Double, Ycyl As Double, Xcylout As Double, Ycylout As Double
            Dim AngleY As Double
            Dim AngleFL As Double, DxFL As Double, DyFL As Double
            Dim AngleY2 As Double
            Dim PlateLen As Double, Spacing As Integer, Dx As Double, Dy As Double, StringToWrite As String
            Dim AngleFL2 As Double

            ' Any failing statement, such as a bad plate index or an out-of-range alpha, is
            ' skipped and drawing continues with whatever has already been computed.
            On Error Resume Next
            If MyPile.IsActive(MyStage) = False Then Exit Sub
            ' An upper bound of 0 means a single plate, which gives no span to shade, so nothing
            ' is drawn.
            If MyRes.MyPlates.GetUpperBound(0) = 0 Then Exit Sub
            Dim Num As Integer = MyRes.MyPlates.GetUpperBound(0)
            Dim MyP As New Drawing2D.GraphicsPath
            ' A last plate flagged DoNotConsiderInCylinder is left out of the shape. For example,
            ' 4 plates (Num=3) with the last one flagged gives Num=2, so the polygon spans plates
            ' 0 to 2.
            If Num > 0 Then If MyRes.MyPlates(Num).DoNotConsiderInCylinder = True Then Num = Num - 1
            ReDim p1(Num), p2(Num)
            For I = 0 To Num
                ' p1(I) and p2(I) are used as filled by this call, giving the pixel points on the
                ' two edges of plate I.
                MyRes.MyPlates(I).ReturnDrawCoordinates(MyStage, MyPile, Xo, Yo, MyG, MyI, Pens.Black, p1(I), p2(I))
            Next I
            ' The outline runs down the p1 side from plate 0 to plate Num, crosses to p2(Num), and
            ' comes back up the p2 side. This keeps the path from crossing itself, and CloseFigure
            ' then joins p2(0) back to p1(0).
            MyP.AddLines(p1)
            MyP.AddLine(p1(Num), p2(Num))
            For I = Num - 1 To 0 Step -1
                MyP.AddLine(p2(I + 1), p2(I))
            Next I

            MyP.CloseFigure()
            MyB = New SolidBrush(Color.Orange)
            MyB.Color = Color.Orange
            ' TranLevel becomes the alpha channel, so it must lie between 0 and 255. An opaque
            ' orange is kept if FromArgb rejects the value.
            MyB.Color = Color.FromArgb(TranLevel, MyB.Color.R, MyB.Color.G, MyB.Color.B)
            g.FillPath(MyB, MyP)
            Pen1 = New Pen(Color.OrangeRed, 2)
            Pen1.DashStyle = Drawing2D.DashStyle.Dash
            g.DrawPath(Pen1, MyP)


            'now draw a leader
            Xcyl = Xo + (MyPile.X - (MyPile.Lfree + MyPile.Lfix) * Math.Cos(MyPile.Angle * Math.PI / 180) - MyG.Xmin) * MyG.XScale
            ' The Lfree and Lfree+Lfix points along the pile axis are projected with the pile
            ' angle in degrees. Y is measured down from Ymax because screen Y grows downward.
            Xcylout = Xo + (MyPile.X - (MyPile.Lfree) * Math.Cos(MyPile.Angle * Math.PI / 180) - MyG.Xmin) * MyG.XScale
            Ycyl = Yo + (MyG.Ymax - (MyPile.Z - (MyPile.Lfree + MyPile.Lfix) * Math.Sin(MyPile.Angle * Math.PI / 180))) * MyG.YScale 'Ymax used since reversed
            Ycylout = Yo + (MyG.Ymax - (MyPile.Z - (MyPile.Lfree) * Math.Sin(MyPile.Angle * Math.PI / 180))) * MyG.YScale 'Ymax used since reversed
            ' The angle of the line between the two axis points is turned by half a turn, so it
            ' points back the other way.
            AngleY = FindAnglefromX(Xcyl, Ycyl, Xcylout, Ycylout)
            AngleY += Math.PI
            AngleY2 = AngleY
            If OptShowInTension = True Then AngleY2 += Math.PI
            ' About one leader is placed per 20 pixels of span. For example, 130 px gives
            ' CInt(6.5)=6 (VB rounds half to even), and DxFL = 0.5*130/6 ≈ 10.8 px. A 4 px span
            ' gives Spacing 1 and DxFL 2, which is raised to the 5 px minimum.
            PlateLen = Math.Sqrt((p1(Num).X - p1(0).X) ^ 2 + (p1(Num).Y - p1(0).Y) ^ 2)
            Spacing = CInt(PlateLen / 20) 'plate length in pix divided by 20
            Spacing = Math.Max(Spacing, 1)
            DxFL = 0.5 * PlateLen / Spacing 'plate length in pix / how much we want to spread it out
            DxFL = Math.Max(DxFL, 5)
            Xcylout = p1(Num).X + (DxFL) * Math.Cos(AngleY)
            Ycylout += (DxFL) * Math.Sin(AngleY)
            ' The leaders are moved 5 px off the plate edge, perpendicular to it, so the two
            ' sides' leaders do not overlap the outline.
            DyFL = 5 'how much to stagger the 2 leaders
            Pen1.DashStyle = Drawing2D.DashStyle.Solid
            'draw the leader
            Dim Show1B As Boolean, Show2B As Boolean
            Show1B = True
            Show2B = False
            ' Exactly one of the two leader rows is enabled: the p1 side in compression, the p2
            ' side in tension.
            If OptShowInTension = True Then Show1B = False : Show2B = True
            ' Each pass handles the segment between plate I-1 and plate I, working from the
            ' deepest plate upward. Spacing is recomputed from that segment's own length.
            For I = Num To 1 Step -1
                PlateLen = Math.Sqrt((p1(I).X - p1(I - 1).X) ^ 2 + (p1(I).Y - p1(I - 1).Y) ^ 2)
                Spacing = CInt(PlateLen / 20)
                Spacing = Math.Max(Spacing, 1)
                AngleY = FindAnglefromX(p1(I - 1), p1(I))
                AngleY += Math.PI
                ' AngleY2 is AngleY plus 2π in compression, which gives the same direction, and
                ' plus 3π in tension, which reverses the leaders.
                AngleY2 = AngleY
                AngleY2 += Math.PI
                If OptShowInTension = True Then AngleY2 += Math.PI
                AngleFL = FindAnglefromX(p2(I - 1), p2(I))
                AngleFL += Math.PI
                AngleFL2 = AngleFL
                AngleFL2 += Math.PI
                If OptShowInTension = True Then AngleFL2 += Math.PI
                ' Leaders sit at the fractions J/Spacing of the segment measured from plate I. For
                ' example, Spacing 3 gives 0, 1/3 and 2/3, so the far end of the segment gets no
                ' leader.
                For J As Integer = 0 To Spacing - 1
                    Dx = p1(I).X + PlateLen * Math.Cos(AngleY) * J / Spacing - DyFL * Math.Sin(AngleY)
                    Dy = p1(I).Y + PlateLen * Math.Sin(AngleY) * J / Spacing - DyFL * Math.Cos(AngleY)

                    DrawHalfLeader(g, Dx, Dy, DxFL, AngleY2, 5, 0, " ", Pen1, MyFont, Show1B)

                    ' The p2-side leaders use the opposite sign of the DyFL offset from the p1
                    ' side.
                    Dx = p2(I).X + PlateLen * Math.Cos(AngleFL) * J / Spacing + DyFL * Math.Sin(AngleFL)
                    Dy = p2(I).Y + PlateLen * Math.Sin(AngleFL) * J / Spacing + DyFL * Math.Cos(AngleFL)

                    DrawHalfLeader(g, Dx, Dy, DxFL, AngleFL2, 5, 0, " ", Pen1, MyFont, Show2B)

                Next J
            Next I
            ' The label shows the compression cylinder force unless tension mode replaces it with
            ' the tension value.
            StringToWrite = "Fcylinder = " & Math.Round(MyRes.FXcylinderGEO(MyStage), 2) & " " & MOD_3D_Project.GeneralInfo.UnitF
            If OptShowInTension = True Then StringToWrite = "Fcylinder = " & Math.Round(MyRes.FXcylinderGEO_Tension(MyStage), 2) & " " & MOD_3D_Project.GeneralInfo.UnitF
            ' The label goes at the midpoint of the p2 side, 10 px right and 5 px up.
            Dx = (p2(Num).X + p2(0).X) / 2 + 10
            Dy = (p2(Num).Y + p2(0).Y) / 2 - 5
            g.DrawString(StringToWrite, MyFont, Brushes.Black, CSng(Dx), CSng(Dy))
            ' Only the objects created here are disposed. The shared Pens.Black and Brushes.Black
            ' are not.
            Pen1.Dispose()
            MyB.Dispose()
            MyP.Dispose()

        End Sub

        ''' <summary>
        ''' Writes the "Fshaft" label for non-helical piles midway along the free length. It shifts
        ''' the label right past the widest non-helical section so the text clears the drawn shaft.
        ''' </summary>
        Public Sub DrawShaftCapNoteGEOnh(ByRef g As Graphics, ByVal MyN As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyFont As Font, ByRef SCLdraw As Double, ByVal TranLevel As Integer, ByRef OptShowInTension As Boolean, ByRef MyTB As Helical_Anchor, ByVal OptShowCylinderB As Boolean)

            Dim Scx As Double, Scy As Double, DX1 As Integer, DX2 As Integer, DY1 As Integer, DY2 As Integer
            Dim J1 As Integer, J2 As Integer, Xmin As Double, Ymin As Double
            Dim Pen1 As Pen, SolidBrush1 As SolidBrush
            Dim Num As Integer
            Dim MyForce As Double
            Dim StringToWrite As String
            Dim DcylMax As Double
            Dim DcylMaxPix As Integer

            MyForce = MyRes.FXshaftGEO(MyN)
            If OptShowInTension = True Then MyForce = MyRes.FXshaftGEO(MyN)

            ' A force that rounds to zero or less at 3 decimals is not labelled. For example,
            ' 0.0004 rounds to 0 and draws nothing.
            If Math.Round(MyForce, 3) <= 0 Then Exit Sub

            Pen1 = New Pen(Color.DimGray)
            SolidBrush1 = New SolidBrush(Color.Black)

            Scx = MyG.XScale
            Scy = MyG.YScale
            ' When an axis is reversed, distances are measured from the opposite limit and
            ' multiplied by -1. J1 does this for X, and J2 does it for Y when DrawCurve is set.
            If MyG.ReverseXAxis = False Then J1 = 1 : Xmin = MyG.Xmin Else J1 = -1 : Xmin = MyG.Xmax
            If MyG.DrawCurve = False Then J2 = 1 : Ymin = MyG.Ymin Else J2 = -1 : Ymin = MyG.Ymax

            ' Point 1 is the pile axis at depth Lfree and point 2 is the pile head. They are then
            ' averaged. For example, DX1=100 and DX2=160 give 130, and the Y value is lifted 5 px.
            DX1 = CInt(Xo + (MyPile.X - MyPile.Lfree * Math.Cos(MyPile.Angle * Math.PI / 180) - Xmin) * J1 * Scx)
            DY1 = CInt(Yo + (MyPile.Z - MyPile.Lfree * Math.Sin(MyPile.Angle * Math.PI / 180) - Ymin) * J2 * Scy)
            DX2 = CInt(Xo + (MyPile.X - Xmin) * J1 * Scx)
            DY2 = CInt(Yo + (MyPile.Z - Ymin) * J2 * Scy)
            DX2 = CInt((DX2 + DX1) / 2)
            DY2 = CInt((DY2 + DY1) / 2 - 5)
            DcylMax = 0
            ' Takes the largest side dimension over every non-helical section the pile uses. With
            ' no sections DcylMax stays 0 and the pixel width falls back to 2.
            For Num = 1 To MyPile.Li.Count
                DcylMax = Math.Max(DcylMax, CDbl(ModMain.NonHelicalSections(MyPile.Li(Num - 1).NonHelicalIndex).getDside()))
            Next
            DcylMaxPix = Math.Max(DcylMax * MyI.ConvDX * Scx, 2)
            ' The text starts 10 px beyond half the widest shaft width, measured from the
            ' midpoint.
            DX2 = CInt(DX2 + (DcylMaxPix / 2 + 10))
            Pen1.Dispose()
            SolidBrush1.Dispose()


            ' RoundF sets the number of decimals, and the force unit is appended with no space.
            StringToWrite = "Fshaft= " & Math.Round(MyForce, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF
            g.DrawString(StringToWrite, MyFont, Brushes.Black, CSng(DX2), CSng(DY2))

        End Sub

        ''' <summary>
        ''' Writes the "Fshaft" label for helical piles. It takes the cylinder-shaft force when
        ''' OptShowCylinderB is set and the plain shaft force otherwise, then places the label
        ''' midway between the Lfree point and the last plate counted in the cylinder.
        ''' </summary>
        Public Sub DrawShaftCapNoteGEO(ByRef g As Graphics, ByVal MyN As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyFont As Font, ByRef SCLdraw As Double, ByVal TranLevel As Integer, ByRef OptShowInTension As Boolean, ByRef MyTB As Helical_Anchor, ByVal OptShowCylinderB As Boolean)

            Dim Scx As Double, Scy As Double, DX1 As Integer, DX2 As Integer, DY1 As Integer, DY2 As Integer
            Dim J1 As Integer, J2 As Integer, Xmin As Double, Ymin As Double
            Dim Pen1 As Pen, SolidBrush1 As SolidBrush
            Dim Num As Integer
            Dim MyForce As Double
            Dim StringToWrite As String
            Dim DcylMaxPix As Integer

            If OptShowCylinderB = True Then
                MyForce = MyRes.FXshaftCylinderGEO(MyN)
                If OptShowInTension = True Then MyForce = MyRes.FXshaftCylinderGEOtension(MyN)
            Else
                MyForce = MyRes.FXshaftGEO(MyN)
                If OptShowInTension = True Then MyForce = MyRes.FXshaftGEO(MyN)
            End If

            If Math.Round(MyForce, 3) <= 0 Then Exit Sub

            Pen1 = New Pen(Color.DimGray)
            SolidBrush1 = New SolidBrush(Color.Black)

            Scx = MyG.XScale
            Scy = MyG.YScale
            If MyG.ReverseXAxis = False Then J1 = 1 : Xmin = MyG.Xmin Else J1 = -1 : Xmin = MyG.Xmax
            If MyG.DrawCurve = False Then J2 = 1 : Ymin = MyG.Ymin Else J2 = -1 : Ymin = MyG.Ymax

            DX1 = CInt(Xo + (MyPile.X - MyPile.Lfree * Math.Cos(MyPile.Angle * Math.PI / 180) - Xmin) * J1 * Scx)
            DY1 = CInt(Yo + (MyPile.Z - MyPile.Lfree * Math.Sin(MyPile.Angle * Math.PI / 180) - Ymin) * J2 * Scy)
            ' Uses the same last-plate exclusion as DrawCylinder, but it only steps back when a
            ' plate remains.
            Num = MyRes.MyPlates.GetUpperBound(0)
            If MyRes.MyPlates(Num).DoNotConsiderInCylinder = True Then
                If Num > 0 Then Num = Num - 1
            End If
            DX2 = CInt(Xo + (MyRes.MyPlates(Num).X - Xmin) * J1 * Scx)
            DY2 = CInt(Yo + (MyRes.MyPlates(Num).Z - Ymin) * J2 * Scy)

            DX2 = CInt((DX2 + DX1) / 2)
            DY2 = CInt((DY2 + DY1) / 2 - 5)


            ' The label shift uses the larger of the helix diameter and the grout diameter in
            ' pixels. For example, 40 px and 60 px give a shift of 60/2+10 = 40 px.
            DcylMaxPix = Math.Max(MyTB.Dp * MyI.ConvDX * Scx, 2)

            Dim DgroutPix As Integer = MyPile.ShaftGroutDiameter * MyI.ConvDX * Scx
            DX2 = CInt(DX2 + (Math.Max(DcylMaxPix, DgroutPix) / 2 + 10))
            Pen1.Dispose()
            SolidBrush1.Dispose()

            StringToWrite = "Fshaft= " & Math.Round(MyForce, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF
            g.DrawString(StringToWrite, MyFont, Brushes.Black, CSng(DX2), CSng(DY2))

        End Sub

        ''' <summary>
        ''' Outlines in red dash-dot the steel section from the pile head to depth Lfree+Lfix. This
        ''' is drawn only when the stage is active, results exist and the stage has a positive steel
        ''' thickness loss.
        ''' </summary>
        Public Sub DrawCorrosion(ByRef g As Graphics, ByVal MyTB As Helical_Anchor, ByVal MyStage As Integer,
                                ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2,
                                ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean,
                                ByRef ResultOptionB As Integer, ByRef MyFont As Font)
            Dim Scx As Double, Scy As Double, DX1 As Integer, DX2 As Integer, DY1 As Integer, DY2 As Integer
            Dim J1 As Integer, J2 As Integer, Xmin As Double, Ymin As Double
            Dim Pen1 As Pen, SolidBrush1 As SolidBrush
            Dim Dshaft As Double, DcylMax As Double
            Dim MyShape As Drawing2D.GraphicsPath
            Dim DX3 As Integer, DY3 As Double
            Dim NumX(1) As PointF, Xt(1) As PointF, Xb(1) As PointF

            'this sub draws the corrosion loss section of the pile
            If MyPile.IsActive(MyStage) = True Then
                If MyRes.ResultsExist(MyStage) = True Then
                    If MyRes.TlossSteel(MyStage) > 0 Then
                        Pen1 = New Pen(Color.DimGray)
                        SolidBrush1 = New SolidBrush(Color.Black)
                        Scx = MyG.XScale
                        Scy = MyG.YScale
                        If MyG.ReverseXAxis = False Then J1 = 1 : Xmin = MyG.Xmin Else J1 = -1 : Xmin = MyG.Xmax
                        If MyG.DrawCurve = False Then J2 = 1 : Ymin = MyG.Ymin Else J2 = -1 : Ymin = MyG.Ymax
                        DX1 = CInt(Xo + (MyPile.X - Xmin) * J1 * Scx)
                        DY1 = CInt(Yo + (MyPile.Z - Ymin) * J2 * Scy)
                        DX2 = CInt(Xo + (MyPile.X - MyPile.Lfree * Math.Cos(MyPile.Angle * Math.PI / 180) - Xmin) * J1 * Scx)
                        DY2 = CInt(Yo + (MyPile.Z - MyPile.Lfree * Math.Sin(MyPile.Angle * Math.PI / 180) - Ymin) * J2 * Scy)
                        DX3 = CInt(Xo + (MyPile.X - (MyPile.Lfree + MyPile.Lfix) * Math.Cos(MyPile.Angle * Math.PI / 180) - Xmin) * J1 * Scx)
                        DY3 = CInt(Yo + (MyPile.Z - (MyPile.Lfree + MyPile.Lfix) * Math.Sin(MyPile.Angle * Math.PI / 180) - Ymin) * J2 * Scy)
                        ' The shaft width is converted from project units to pixels, rounded, and
                        ' kept at 2 px or more.
                        Dshaft = CInt(Math.Max(MyTB.Dp * MyI.ConvDX * Scx, 2))
                        DcylMax = CInt(MyPile.ShaftGroutDiameter * MyI.ConvDX * Scx)

                        MyShape = New Drawing2D.GraphicsPath

                        Pen1.DashStyle = Drawing2D.DashStyle.DashDot
                        Pen1.Color = Color.Red
                        Pen1.Width = 1
                        ' Only the pen takes the transparency, and only when ShowTransparentB is
                        ' set.
                        If ShowTransparentB = True Then Pen1.Color = Color.FromArgb(TranLevel, Pen1.Color.R, Pen1.Color.G, Pen1.Color.B)
                        ' Each edge point lies half a shaft width to either side of the axis along
                        ' (sin, cos) of the pile angle. For example, an angle of 90° gives purely
                        ' horizontal offsets of ±Dshaft/2.
                        Xt(0).X = CSng(DX1 - Dshaft * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                        Xt(0).Y = CSng(DY1 - Dshaft * Math.Cos(MyPile.Angle * Math.PI / 180) / 2)
                        Xt(1).X = CSng(DX1 + Dshaft * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                        Xt(1).Y = CSng(DY1 + Dshaft * Math.Cos(MyPile.Angle * Math.PI / 180) / 2)

                        NumX(0).X = CSng(DX2 - Dshaft * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                        NumX(0).Y = CSng(DY2 - Dshaft * Math.Cos(MyPile.Angle * Math.PI / 180) / 2)
                        NumX(1).X = CSng(DX2 + Dshaft * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                        NumX(1).Y = CSng(DY2 + Dshaft * Math.Cos(MyPile.Angle * Math.PI / 180) / 2)
                        Xb(0).X = CSng(DX3 - Dshaft * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                        Xb(0).Y = CSng(DY3 - Dshaft * Math.Cos(MyPile.Angle * Math.PI / 180) / 2)
                        Xb(1).X = CSng(DX3 + Dshaft * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                        Xb(1).Y = CSng(DY3 + Dshaft * Math.Cos(MyPile.Angle * Math.PI / 180) / 2)
                        ' The path crosses the head, runs down one side to the Lfree+Lfix level
                        ' and crosses the bottom. CloseFigure then draws the other side back up to
                        ' the head.
                        MyShape.AddLine(Xt(0), Xt(1))
                        MyShape.AddLine(Xt(1), Xb(1))
                        MyShape.AddLine(Xb(1), Xb(0))
                        MyShape.CloseFigure()
                        g.DrawPath(Pen1, MyShape)
                        MyShape.Dispose()
                        Pen1.Dispose()
                        SolidBrush1.Dispose()

                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Result controller used for the cylinder view. It keeps OptShowCylinderB False, so only
        ''' the plain shaft force note is drawn, with the helical or non-helical variant chosen by
        ''' IsHelical.
        ''' </summary>
        Public Sub ControlResultDrawingsCylinderNH(ByRef g As Graphics, ByVal MyTB As Helical_Anchor, ByVal MyStage As Integer,
                                ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2,
                                ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef MyFont As Font, ByRef SCLdraw As Double, ByRef DS As SummaryTableBuilder.DesignSection,
                                ByRef Show_ResultTensionB As Boolean, ByRef Show_ResultCylinderB As Boolean, ByRef Show_ResultPlatesB As Boolean)

            Dim OptShowCylinderB As Boolean


            ' The ResultsExist array must have been allocated, and a stage index beyond its upper
            ' bound ends the call.
            If MyRes.ResultsExist Is Nothing = False Then
                'local ONLY
                'local = Shows tension if higher
                Dim LOCAL_Show_ResultTensionB As Boolean = Show_ResultTensionB
                Dim OptDrawGeneral As Boolean = True
                If DS.IsCalculated = True Then
                    If MyRes.ResultsExist.GetUpperBound(0) < MyStage Then Exit Sub
                    If MyRes.ResultsExist(MyStage) = True Then
                        'n multiple case this will overwrite the individual plate tension and compression for the individual plates each case
                        OptShowCylinderB = False  'for multiple cases
                        'now we need to see if show tension
                        If Show_ResultControling = True Then
                            'both together
                            If MyRes.StressCheckGEOcomp(MyStage) >= MyRes.StressCheckGEOtension(MyStage) Then
                                ' When Show_ResultControling is set, the case with the higher
                                ' stress check is shown, and ties go to compression. For example,
                                ' comp 0.8 against tension 0.9 shows tension.
                                LOCAL_Show_ResultTensionB = False
                            Else
                                LOCAL_Show_ResultTensionB = True
                            End If
                        End If


                    End If

                    ' The note needs both a calculated design section and results for this stage.
                    If OptDrawGeneral = True Then
                        If DS.IsCalculated = False Then Exit Sub
                        If MyRes.ResultsExist(MyStage) = False Then Exit Sub
                        If IsHelical() Then
                            DrawShaftCapNoteGEO(g, MyStage, Xo, Yo, MyG, MyI, MyFont, SCLdraw, TranLevel, LOCAL_Show_ResultTensionB, MyTB, OptShowCylinderB)
                        Else
                            DrawShaftCapNoteGEOnh(g, MyStage, Xo, Yo, MyG, MyI, MyFont, SCLdraw, TranLevel, LOCAL_Show_ResultTensionB, MyTB, OptShowCylinderB)
                        End If
                    End If
                End If
            End If


        End Sub

        ''' <summary>
        ''' Main result controller. It settles tension versus compression and cylinder versus
        ''' individual plates for the stage. It then draws the cylinder (helical piles only), the
        ''' chosen plate results and the shaft force note.
        ''' </summary>
        Public Sub ControlResultDrawingsCylinder(ByRef g As Graphics, ByVal MyTB As Helical_Anchor, ByVal MyStage As Integer,
                                ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2,
                                ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean,
                                ByRef MyFont As Font, ByRef SCLdraw As Double, ByRef DS As SummaryTableBuilder.DesignSection,
                                ByRef Show_ResultTensionB As Boolean, ByRef Show_ResultCylinderB As Boolean, ByRef Show_ResultPlatesB As Boolean)

            Dim OptDrawGeneral As Boolean = True
            Dim LOCAL_Show_ResultTensionB As Boolean
            Dim LOCAL_Show_ResultCylinderB As Boolean, LOCAL_Show_ResultPlatesB As Boolean


            If MyRes.ResultsExist Is Nothing = False Then
                'This is for the button on the VIEW menu.  It applies to all plates or general results.  Will be overwritten for more
                'detailed view, based on multiple case results for a specific plate
                'local ONLY
                'local = Shows tension if higher
                LOCAL_Show_ResultTensionB = Show_ResultTensionB
                If DS.IsCalculated = True Then
                    If MyRes.ResultsExist.GetUpperBound(0) < MyStage Then Exit Sub
                    If DS.IsCalculated = True And MyRes.ResultsExist(MyStage) = True Then
                        'n multiple case this will overwrite the individual plate tension and compression for the individual plates each case
                        LOCAL_Show_ResultCylinderB = Show_ResultCylinderB
                        LOCAL_Show_ResultPlatesB = Show_ResultPlatesB
                        'now we need to see if show tension
                        If Show_ResultControling = True Then
                            'both together
                            If MyRes.StressCheckGEOcomp(MyStage) >= MyRes.StressCheckGEOtension(MyStage) Then
                                LOCAL_Show_ResultTensionB = False
                            Else
                                LOCAL_Show_ResultTensionB = True
                            End If
                            ' OptDrawGeneral is set True above and never changed, so this inner
                            ' test passes whenever tension governs.
                            If LOCAL_Show_ResultTensionB = True Then
                                'cylinder only or plate only
                                If LOCAL_Show_ResultTensionB = OptDrawGeneral Then
                                    ' The smaller capacity governs. For example, a cylinder
                                    ' tension capacity of 120 against individual plates at 150
                                    ' selects the cylinder view.
                                    If MyRes.FXcylinderMethod_Tension(MyStage) < MyRes.FXindividualPlateTension(MyStage) Then
                                        LOCAL_Show_ResultCylinderB = True
                                        LOCAL_Show_ResultPlatesB = False
                                    Else
                                        LOCAL_Show_ResultCylinderB = False
                                        LOCAL_Show_ResultPlatesB = True
                                    End If

                                End If

                            Else

                                ' The same smaller-capacity rule is applied to the compression
                                ' results.
                                If MyRes.FXcylinderMethod(MyStage) < MyRes.FXindividualPlate(MyStage) Then
                                    LOCAL_Show_ResultCylinderB = True
                                    LOCAL_Show_ResultPlatesB = False
                                Else
                                    LOCAL_Show_ResultCylinderB = False
                                    LOCAL_Show_ResultPlatesB = True
                                End If
                            End If
                        End If

                    End If

                    ' The shaded cylinder is drawn only for helical piles.
                    If (LOCAL_Show_ResultCylinderB = True) AndAlso IsHelical() Then DrawCylinder(g, MyStage, Xo, Yo, MyG, MyI, MyFont, SCLdraw, TranLevel, LOCAL_Show_ResultTensionB)
                    ' In plate mode every plate draws its own result.
                    If LOCAL_Show_ResultPlatesB = True Then
                        Dim NT As Integer = MyRes.MyPlates.GetUpperBound(0)
                        Dim BL As Integer
                        For BL = 0 To NT

                            MyRes.MyPlates(BL).DrawResult(MyStage, g, MyPile, Xo, Yo, MyG, MyI, Pens.Red, SCLdraw, 0, LOCAL_Show_ResultTensionB, False, MyFont)
                        Next BL
                    ElseIf LOCAL_Show_ResultCylinderB = True Then
                        ' In cylinder mode a single plate carries the result: plate 0 in
                        ' compression, or the last counted plate in tension. A flagged last plate
                        ' is drawn as well. For example, 4 plates with the last flagged gives NT=2
                        ' and J1=3, so tension draws plates 2 and 3, and compression draws plates
                        ' 0 and 3.
                        Dim NT As Integer = MyRes.MyPlates.GetUpperBound(0)
                        Dim J1 As Integer = -1
                        If MyRes.MyPlates(NT).DoNotConsiderInCylinder = True AndAlso NT > 0 Then
                            J1 = NT
                            NT = NT - 1
                        End If
                        Dim J2 As Integer
                        If LOCAL_Show_ResultTensionB = False Then
                            J2 = 0
                        Else
                            J2 = NT
                        End If

                        MyRes.MyPlates(J2).DrawResult(MyStage, g, MyPile, Xo, Yo, MyG, MyI, Pens.Red, SCLdraw, 0, LOCAL_Show_ResultTensionB, False, MyFont)
                        If J1 >= 0 Then
                            MyRes.MyPlates(J1).DrawResult(MyStage, g, MyPile, Xo, Yo, MyG, MyI, Pens.Red, SCLdraw, 0, LOCAL_Show_ResultTensionB, False, MyFont)
                        End If

                    End If
                    'curently set for both, highest or tension
                    If OptDrawGeneral = True Then
                        If DS.IsCalculated = False Then Exit Sub
                        If MyRes.ResultsExist(MyStage) = False Then Exit Sub
                        ' The force note is skipped when neither cylinder nor plate results were
                        ' selected.
                        If (LOCAL_Show_ResultCylinderB = False) And (LOCAL_Show_ResultPlatesB = False) Then Exit Sub
                        If IsHelical() Then
                            DrawShaftCapNoteGEO(g, MyStage, Xo, Yo, MyG, MyI, MyFont, SCLdraw, TranLevel, LOCAL_Show_ResultTensionB, MyTB, LOCAL_Show_ResultCylinderB)
                        Else
                            DrawShaftCapNoteGEOnh(g, MyStage, Xo, Yo, MyG, MyI, MyFont, SCLdraw, TranLevel, LOCAL_Show_ResultTensionB, MyTB, LOCAL_Show_ResultCylinderB)
                        End If
                    End If
                End If
            End If


        End Sub

        ''' <summary>
        ''' Draws, for the stage, the tip-plate result and the side friction arrow. Before that it
        ''' chooses tension or compression by the higher stress check when Show_ResultControling is
        ''' set.
        ''' </summary>
        Public Sub ControlResultDrawingsPlatesNH(ByRef g As Graphics, ByVal MyTB As Helical_Anchor, ByVal MyStage As Integer,
                                ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2,
                                    ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef MyFont As Font, ByRef SCLdraw As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Show_ResultTensionB As Boolean, ByRef Show_ResultCylinderB As Boolean, ByRef Show_ResultPlatesB As Boolean)

            Dim OptShowInTension As Boolean = Show_ResultTensionB
            Dim OptFoundSideArrow As Boolean = True


            If DS.IsCalculated = True Then
                If MyRes.ResultsExist.GetUpperBound(0) < MyStage Then Exit Sub
                If DS.IsCalculated = True And MyRes.ResultsExist(MyStage) = True Then
                    'n multiple case this will overwrite the individual plate tension and compression for the individual plates each case
                    If Show_ResultControling = True Then
                        If MyRes.StressCheckGEOcomp(MyStage) >= MyRes.StressCheckGEOtension(MyStage) Then
                            OptShowInTension = False
                        Else
                            OptShowInTension = True
                        End If
                    End If
                End If
                'For non-helicals, the tip plate result present NO load at the tip
                'Not true for tension/compression individual
                If DS.IsCalculated = True And MyRes.ResultsExist(MyStage) = True Then
                    ' The tip plate is drawn only in compression and only when its capacity is
                    ' positive, in OrangeRed.
                    If MyRes.MyTipPlate.CAPGEO(MyStage) > 0 And OptShowInTension = False Then
                        MyRes.MyTipPlate.DrawResult(MyStage, g, MyPile, Xo, Yo, MyG, MyI, Pens.OrangeRed, SCLdraw, 0, False, True, MyFont)
                    End If
                End If


                Dim DrawB As Boolean = False

                ' OptFoundSideArrow starts True and is not changed, so the side arrow is drawn
                ' whenever the section is calculated. Whether shaft friction is included comes
                ' from the stage's own general settings.
                If OptFoundSideArrow = True Then
                    If IsHelical() Then
                        MyPile.DrawSideArrow(g, MyTB, MyStage, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, DrawB, MyFont, DS.Stages(MyStage).GeneralInfo.IncludeShaftFriction, OptShowInTension)
                    Else
                        MyPile.DrawSideArrowNH(g, MyTB, MyStage, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, DrawB, MyFont, DS.Stages(MyStage).GeneralInfo.IncludeShaftFriction, OptShowInTension)
                    End If
                End If
            End If

        End Sub

    End Class

End Module
