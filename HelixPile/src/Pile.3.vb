' Draws a helical pile in elevation and keeps the pile's geometry, its load groups and its
' per-stage results in step. Draw maps model coordinates to screen pixels through the graph
' settings. It then paints, in order, the grout band, the embedded shaft, any casing, the fins,
' the helix plates and an optional header plate. The head segment goes on top of these, followed
' by an optional stress-check label. The stage methods (add, delete, insert, copy) forward each
' edit to the pile and to both load containers so their stage lists stay aligned. Copy,
' ModifyUnits and the results resizing follow the same pattern of delegating to the pile object
' and the load objects.
Partial Module MOD_PileClass


    Partial Public Class Pile

        ''' <summary>
        ''' Geometry source for every drawing and accessor below; Draw reads position, angles,
        ''' lengths and stage activity from it.
        ''' </summary>
        Public MyPile As New Helical_Pile
        ''' <summary>
        ''' Results queried by Draw for the stress colour and label, and resized by
        ''' Redim_ResultsNstages.
        ''' </summary>
        Public MyRes As New HelicalPileResults
        ''' <summary>
        ''' Stage-indexed load groups, kept in step with the pile by the stage methods and by Copy
        ''' and ModifyUnits.
        ''' </summary>
        Public MyLoads As New LoadGroup
        Public myLoadsTrap As New SummaryTableBuilder.LoadCalculator
        Public myLoadsZel As New LoadGroup


        Private graphicObjects As New List(Of GraphicsObjectInt)
        Public graphicObjects3dSoil As New List(Of GraphicsObjectInt)


        ''' <summary>
        ''' These accessors return the wrapped pile's values unchanged, so a Pile can be passed
        ''' where only position, angles or lengths are needed.
        ''' </summary>
        Function Z() As Double
            Return MyPile.Z
        End Function
        Function X() As Double
            Return MyPile.X
        End Function
        Function Y()
            Return MyPile.Y
        End Function

        Function Angle() As Double
            Return MyPile.Angle
        End Function
        Function AnglePlan() As Double
            Return MyPile.AnglePlan
        End Function

        Function Lfix() As Double
            Return MyPile.Lfix
        End Function
        Function Lfree() As Double
            Return MyPile.Lfree
        End Function
        Function Name() As String
            Name = MyPile.Name
        End Function
        Function GetLength() As Double
            GetLength = MyPile.GetLength()
        End Function
        Public Sub Draw(ByRef g As Graphics, MyTB As MOD_Helical.Helical_Anchor, MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As System.Drawing.Font, Optional ByRef HasPlate As Boolean = False, Optional ByRef EmbedDX As Double = 0, Optional ByRef Bplate As Double = 0, Optional ByRef Tplate As Double = 0)

            Dim j As Integer
            Dim p As New Pen(Color.DimGray)
            Dim pWIDTH As Single
            Dim pHEIGHT As Single
            Dim MyBrush As New SolidBrush(Color.Black)
            Dim ScaleX_C As Double = MyG.XScale
            Dim ScaleY_C As Double = MyG.YScale

            Dim Scalex, Scaley As Integer
            Dim X0, Y0 As Double
            ' A reversed X axis flips the sign and measures from Xmax, so larger X lands further
            ' left.
            If Not MyG.ReverseXAxis Then
                Scalex = 1
                X0 = MyG.Xmin
            Else
                Scalex = -1
                X0 = MyG.Xmax
            End If

            ' With DrawCurve set, Z is measured down from Ymax and negated, so a higher Z gives a
            ' smaller screen y and plots higher on screen.
            If Not MyG.DrawCurve Then
                Scaley = 1
                Y0 = MyG.Ymin
            Else
                Scaley = -1
                Y0 = MyG.Ymax
            End If


            ' AnglePlan is in degrees; its cosine shortens the horizontal run projected into this
            ' elevation, e.g. a plan angle of 60 degrees halves it.
            Dim cos_aplan As Double = Math.Cos(AnglePlan() / 360 * 2 * Math.PI)
            ' Screen head point: e.g. Xo=50, X=10, X0=0, Scalex=1, ScaleX_C=20 gives X1 = 50 +
            ' 10*20 = 250 px.
            Dim X1 As Integer = CInt(Xo + (MyPile.X - X0) * Scalex * ScaleX_C)
            Dim Y1 As Integer = CInt(Yo + (MyPile.Z - Y0) * Scaley * ScaleY_C)
            If Not HasPlate Then


            Else
                'modification of this algorithm (due to Helicalpipe introduction) when needed
                Dim EmbedDL As Double = EmbedDX * MyI.ConvDX ' convert to the output units
                ' With a header plate, the head is moved EmbedDL along the pile axis in the
                ' positive direction, opposite to the shaft points below; at Angle 90 only Z grows
                ' by EmbedDL.
                X1 = CInt(Xo + (MyPile.X + EmbedDL * Math.Cos(MyPile.Angle * Math.PI / 180) * cos_aplan - X0) * Scalex * ScaleX_C)
                Y1 = CInt(Yo + (MyPile.Z + EmbedDL * Math.Sin(MyPile.Angle * Math.PI / 180) - Y0) * Scaley * ScaleY_C)

            End If



            ' End of the free length, measured from the pile top down the axis; at Angle 90 the
            ' cosine is zero, so X2 equals the unshifted head x and only y changes.
            Dim X2 As Integer = CInt(Xo + (MyPile.X - MyPile.Lfree * Math.Cos(MyPile.Angle * Math.PI / 180) * cos_aplan - X0) * Scalex * ScaleX_C)
            Dim Y2 As Integer = CInt(Yo + (MyPile.Z - MyPile.Lfree * Math.Sin(MyPile.Angle * Math.PI / 180) - Y0) * Scaley * ScaleY_C)

            ' End of the fixed length, at Lfree + Lfix along the axis; this is the pile tip in the
            ' drawing and anchors the stress label.
            Dim X3 As Integer = CInt(Xo + (MyPile.X - (MyPile.Lfree + MyPile.Lfix) * Math.Cos(MyPile.Angle * Math.PI / 180) * cos_aplan - X0) * Scalex * ScaleX_C)
            Dim Y3 As Integer = CInt(Yo + (MyPile.Z - (MyPile.Lfree + MyPile.Lfix) * Math.Sin(MyPile.Angle * Math.PI / 180) - Y0) * Scaley * ScaleY_C)


            ' Default pen for a pile that is inactive in this stage: a wide dashed grey line used
            ' for the helix plates and header plate.
            p.Color = Color.DimGray
            p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            p.Width = 6

            Dim LinearGrBrush As Drawing2D.LinearGradientBrush
            Dim PointTop As PointF
            Dim PointTop2 As PointF
            Dim PointOUT As PointF
            Dim PointOUT2 As PointF
            Dim PointIN As PointF
            Dim PointIN2 As PointF
            Dim DPIX As Integer

            ' Shaft width in pixels, never below 2; e.g. Dp 0.1, ConvDX 1 and ScaleX_C 50 give 5
            ' px.
            DPIX = CInt(Math.Max(MyTB.Dp * MyI.ConvDX * ScaleX_C, 2))

            Dim DPIX_GROUT_DRAW As Integer = CInt(MyPile.ShaftGroutDiameter * MyI.ConvDX * ScaleX_C)


            Dim gp As New Drawing2D.GraphicsPath
            Dim PointOutEXTERNAL As PointF
            Dim PointOutEXTERNAL2 As PointF
            Dim PointInEXTERNAL As PointF
            Dim PointInEXTERNAL2 As PointF
            Dim CFIG As Boolean = False
            Dim X4 As Integer
            Dim Y4 As Integer
            Dim PointOutRC As PointF
            Dim PointOutRC2 As PointF
            ' Shaft, grout, casing and fins are drawn only for a pile active in MyStage; an
            ' inactive pile shows only its plates.
            If MyPile.IsActive(MyStage) Then
                p.DashStyle = Drawing2D.DashStyle.Solid
                p.Color = Color.Black
                p.Width = 2
                ' Pen width is the largest of 2, the grout diameter in pixels and the shaft width
                ' plus 2, so the later plates are never thinner than the shaft.
                p.Width = Math.Max(Math.Max(CDbl(p.Width), MyPile.ShaftGroutDiameter * MyI.ConvDX * ScaleX_C), DPIX + 2)

                ' Transparency keeps the RGB of the colour and replaces only its alpha with
                ' TranLevel.
                If ShowTransparentB Then p.Color = Color.FromArgb(TranLevel, CType(p.Color.R, Integer), CType(p.Color.G, Integer), CType(p.Color.B, Integer))

                'GROUT
                If MyPile.ShaftIsGrouted Then
                    ' The grout band uses the shaft pen width and is drawn before the shaft so the
                    ' shaft paints over it.
                    Dim pGROUT As New Pen(Color.Gray, p.Width)
                    If ShowTransparentB Then pGROUT.Color = Color.FromArgb(TranLevel, CType(pGROUT.Color.R, Integer), CType(pGROUT.Color.G, Integer), CType(pGROUT.Color.B, Integer))

                    Dim X2_GROUT As Integer = X3
                    Dim Y2_GROUT As Integer = Y3
                    If MyPile.ShaftGroutLimitLength Then
                        ' A limited grout length starts Lfree + Lfix - offset from the top,
                        ' clamped at 0; e.g. 1 + 5 - 2 gives 4. The band then runs up to the end
                        ' of the free length.
                        X2_GROUT = CInt(Xo + (MyPile.X - Math.Max(MyPile.Lfree + MyPile.Lfix - MyPile.ShaftGrout_Offset, 0) * Math.Cos(MyPile.Angle * Math.PI / 180) * cos_aplan - X0) * Scalex * ScaleX_C)
                        Y2_GROUT = CInt(Yo + (MyPile.Z - Math.Max(MyPile.Lfree + MyPile.Lfix - MyPile.ShaftGrout_Offset, 0) * Math.Sin(MyPile.Angle * Math.PI / 180) - Y0) * Scaley * ScaleY_C)

                    End If

                    g.DrawLine(pGROUT, X2_GROUT, Y2_GROUT, X2, Y2)
                    pGROUT.Dispose()
                End If


                'build the drawing path


                PointTop2.X = CSng(X1 - DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                ' Each point pair is offset DPIX/2 to either side of the axis, giving the two
                ' edges of the shaft; at Angle 90 the offset is purely horizontal.
                PointTop2.Y = CSng(Y1 - DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                PointTop.X = CSng(X1 + DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                PointTop.Y = CSng(Y1 + DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                PointIN2.X = CSng(X2 - DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                PointIN2.Y = CSng(Y2 - DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                PointIN.X = CSng(X2 + DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                PointIN.Y = CSng(Y2 + DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                PointOUT2.X = CSng(X3 - DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                PointOUT2.Y = CSng(Y3 - DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                PointOUT.X = CSng(X3 + DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                PointOUT.Y = CSng(Y3 + DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)


                ' A reinforced-concrete casing with a positive LrcONLY records a second axis
                ' point; CFIG then makes the head segment start there instead of at the top.
                If MyTB.HasExternalRC And MyPile.LrcONLY > 0 Then
                    'EXTRA OUTER DIAMETER CONSTRUCTED TO RC
                    CFIG = True 'fig is closed
                    X4 = CInt(Xo + (MyPile.X - MyPile.LrcONLY * Math.Cos(MyPile.Angle * Math.PI / 180) * cos_aplan - X0) * Scalex * ScaleX_C)
                    Y4 = CInt(Yo + (MyPile.Z - MyPile.LrcONLY * Math.Sin(MyPile.Angle * Math.PI / 180) - Y0) * Scaley * ScaleY_C)
                    PointOutRC2.X = CSng(X4 - DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                    PointOutRC2.Y = CSng(Y4 - DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                    PointOutRC.X = CSng(X4 + DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                    PointOutRC.Y = CSng(Y4 + DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                End If

                ' Closed quad from the end of the free length to the tip, i.e. the embedded shaft,
                ' shaded across its width by the gradient between the two IN points.
                gp.AddLine(PointIN2, PointIN)
                gp.AddLine(PointIN, PointOUT)
                gp.AddLine(PointOUT, PointOUT2)
                gp.CloseFigure()
                LinearGrBrush = New Drawing2D.LinearGradientBrush(PointIN2, PointIN, Color.DarkGray, Color.White)
                g.FillPath(LinearGrBrush, gp)
                g.DrawPath(Pens.DarkGray, gp)

                'EXTERNAL PIPES
                If MyTB.HasExternalPipe Or MyTB.HasExternalRC Then
                    ' The casing width comes from the external pipe when present; otherwise it
                    ' comes from the RC section height.
                    If MyTB.HasExternalPipe Then
                        DPIX = CInt(Math.Max(MyTB.ExternalPipe.Dp * MyI.ConvDX * ScaleX_C, 2))
                    Else
                        DPIX = CInt(Math.Max((MyTB.RC.Height) * MyI.ConvDX * ScaleX_C, 2))
                    End If

                    'build the drawing path
                    Dim X2EXT As Integer = CInt(Xo + (MyPile.X - MyPile.Lexternal * Math.Cos(MyPile.Angle * Math.PI / 180) * cos_aplan - X0) * Scalex * ScaleX_C)
                    Dim Y2EXT As Integer = CInt(Yo + (MyPile.Z - MyPile.Lexternal * Math.Sin(MyPile.Angle * Math.PI / 180) - Y0) * Scaley * ScaleY_C)

                    PointInEXTERNAL2.X = CSng(X1 - DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                    PointInEXTERNAL2.Y = CSng(Y1 - DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                    PointInEXTERNAL.X = CSng(X1 + DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                    PointInEXTERNAL.Y = CSng(Y1 + DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                    PointOutEXTERNAL2.X = CSng(X2EXT - DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                    PointOutEXTERNAL2.Y = CSng(Y2EXT - DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                    PointOutEXTERNAL.X = CSng(X2EXT + DPIX * Math.Sin(MyPile.Angle * Math.PI / 180) / 2)
                    PointOutEXTERNAL.Y = CSng(Y2EXT + DPIX * Math.Cos(MyPile.Angle * Math.PI / 180) / 2 * cos_aplan)

                    ' Reset empties the path, so the fill and outline below cover only the casing.
                    gp.Reset()
                    gp.AddLine(PointInEXTERNAL2, PointOutEXTERNAL2)
                    gp.AddLine(PointOutEXTERNAL2, PointOutEXTERNAL)
                    gp.AddLine(PointOutEXTERNAL, PointInEXTERNAL)

                    gp.CloseFigure()


                    ' For a pipe the shaft brush is swapped for a pipe gradient. That brush stays
                    ' alive and is reused for the head segment fill later in Draw, so a pipe also
                    ' changes the head segment's shading.
                    If MyTB.HasExternalPipe Then
                        LinearGrBrush.Dispose()
                        LinearGrBrush = New Drawing2D.LinearGradientBrush(PointOutEXTERNAL2, PointOutEXTERNAL, Color.DarkGray, Color.LightGray)
                        g.FillPath(LinearGrBrush, gp)
                    Else
                        ' RC casing is filled with flat grey, and LinearGrBrush keeps the shaft
                        ' gradient.
                        Using CasingBrush As New SolidBrush(Color.Gray)
                            g.FillPath(CasingBrush, gp)
                        End Using


                    End If



                    g.DrawPath(Pens.DarkGray, gp)

                End If

                'FINS

                If MyTB.HasFins Then
                    'draw the plates

                    'get the plate configuration
                    Dim INDEX_FinConfig As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, MyTB.MyFin.ConfigTag)
                    ' A fin tag with no matching configuration returns a negative index and skips
                    ' fin drawing entirely.
                    If INDEX_FinConfig >= 0 Then
                        Dim MyFinConfig As PileFinModule.PileFinConfiguration = MOD_3D_Project.Project3D.PileFinConfigs(INDEX_FinConfig)
                        Dim pPLATES As New Pen(p.Color)


                        pPLATES.Width = 1
                        ' Plates are spaced evenly around the shaft: e.g. 4 plates give a step of
                        ' pi/2. The start angle, with THETA_DEG 0, makes the first plate sit at
                        ' 2pi + pi/2 + pi/2 = 3pi.
                        Dim TETA_ROT As Double = 2 * Math.PI / MyFinConfig.NPLATES
                        Dim TETA_I As Double = 2 * Math.PI + TETA_ROT + ToRadians(MyTB.MyFin.THETA_DEG)
                        ' Fins start below the casing when one exists and are sized against the
                        ' casing diameter; with both casings the RC height wins because it is
                        ' assigned last.
                        Dim LEMBED_START As Double = 0
                        Dim DPILE As Double = 0
                        If MyTB.HasExternalPipe Or MyTB.HasExternalRC Then
                            LEMBED_START = MyPile.Lexternal
                        End If
                        If MyTB.HasExternalPipe Then
                            DPILE = MyTB.ExternalPipe.Dp
                        End If
                        If MyTB.HasExternalRC Then
                            DPILE = MyTB.RC.Height
                        End If
                        Dim BrushPlate As New SolidBrush(Color.DarkSlateGray)
                        If ShowTransparentB Then BrushPlate.Color = Color.FromArgb(TranLevel, Color.DarkSlateGray)

                        'SS9(88)-a counterclock wising rotation
                        Dim ALFA_B As Double = ToRadians(Angle) 'angolo galleggio
                        ' For an inclined pile with a plan angle, the inclination is replaced by
                        ' its apparent angle in this elevation. E.g. 60 degrees with plan 60 gives
                        ' atan(0.866/0.25), about 73.9 degrees.
                        If Math.Round(Math.Cos(ALFA_B), 4) <> 1 AndAlso AnglePlan() <> 0 Then
                            Dim ALFA_U As Double = Math.Cos(ALFA_B)
                            Dim TETA_C As Double = ToRadians(AnglePlan())
                            Dim ALFA_B_L As Double = ALFA_U * Math.Cos(TETA_C)
                            ALFA_B = Math.Atan(Math.Sin(ALFA_B) / ALFA_B_L)
                        End If


                        For NUMERO_PLATE As Integer = 1 To MyFinConfig.NPLATES
                            ' The angle is advanced before each plate, and the loop stops early
                            ' once the rounded angle falls below pi.
                            TETA_I += TETA_ROT
                            If Math.Round(TETA_I, 3) < Math.PI Then Exit For


                            Dim P_LIST As List(Of SlabReinforcement.SlabPoint) = MyFinConfig.GenerateDrawNodePositionsHelicalFull(LEMBED_START, DPILE, MyI, ALFA_B, Z, X, MyTB.MyFin.Offset, MyTB.Dp, TETA_I, ToRadians(AnglePlan))

                            ' Only node lists with at least two points form a path; each path is
                            ' disposed after drawing.
                            If P_LIST.Count > 1 Then
                                Dim MyGrPATH As Drawing2D.GraphicsPath = GenerateGraphicsPathFromNode3D(P_LIST, Xo, Yo, MyG)
                                'PLATE 
                                g.FillPath(BrushPlate, MyGrPATH)
                                g.DrawPath(pPLATES, MyGrPATH)
                                MyGrPATH.Dispose()
                            End If

                        Next
                        BrushPlate.Dispose()
                        pPLATES.Dispose()
                    End If


                End If
                ' After the active-pile drawing the pen is narrowed by 2 px; its colour is
                ' overwritten again just below.
                p.Color = Color.LightGray
                p.Width = p.Width - 2

            End If
            If ShowTransparentB Then p.Color = Color.FromArgb(TranLevel, CType(p.Color.R, Integer), CType(p.Color.G, Integer), CType(p.Color.B, Integer))

            ' An active pile draws its plates in black unless the stress colour below replaces it.
            If MyPile.IsActive(MyStage) Then p.Color = Color.Black
            ' Any exception while fetching the stress colour is swallowed, leaving the pen black.
            Try
                If ShowStressCheckB And MyPile.IsActive(MyStage) Then
                    p.Color = MyRes.SupportStressColor(MyStage, 2, ResultOptionB)
                End If
            Catch ex As Exception

            End Try
            ' Helix plates are drawn for indexes 0 to Nhelix - 1 of the pile's plate array, using
            ' the count from the anchor MyTB.
            For j = 0 To MyTB.Nhelix - 1
                MyPile.MyPlates(j).Draw(MyStage, g, MyPile, Xo, Yo, MyG, MyI, p)
            Next

            If HasPlate Then
                DrawHeaderPlate(g, MyStage, EmbedDX, Tplate, Bplate, Xo, Yo, MyG, p, MyI, cos_aplan)
            End If
            p.Width = CSng(Math.Max(2, MyTB.Dp * MyI.ConvDX * ScaleX_C))
            p.Color = Color.DimGray
            If MyPile.IsActive(MyStage) Then p.Color = Color.DarkGray
            If ShowTransparentB Then p.Color = Color.FromArgb(TranLevel, CType(p.Color.R, Integer), CType(p.Color.G, Integer), CType(p.Color.B, Integer))

            ' The head segment is drawn last so it covers the plates and header plate. It runs
            ' from the top, or from the LrcONLY point when CFIG is set, to the end of the free
            ' length, and it disposes the gradient brush created above.
            If MyPile.IsActive(MyStage) Then
                gp.Reset()
                If CFIG Then
                    gp.AddLine(PointOutRC2, PointOutRC)
                    gp.AddLine(PointOutRC, PointIN)
                    gp.AddLine(PointIN, PointIN2)
                    gp.CloseFigure()
                Else
                    gp.AddLine(PointTop2, PointTop)
                    gp.AddLine(PointTop, PointIN)
                    gp.AddLine(PointIN, PointIN2)
                    gp.CloseFigure()
                End If
                g.FillPath(LinearGrBrush, gp)
                g.DrawPath(Pens.DarkGray, gp)
                LinearGrBrush.Dispose()

            End If

            ' Label values are per-stage by default; envelope flags replace them with maxima, and
            ' global envelopes take priority because they are checked last. Values are rounded to
            ' 3 decimals.
            If MyPile.IsActive(MyStage) And ShowStressCheckB And Show_MinMax Then
                Dim STR1 As String = Math.Round((MyRes.StressCheckGEO(MyStage)), 3)
                If Show_Envelopes Then STR1 = Math.Round(MyRes.StressCheckMaxGEO, 3)
                If Show_GlobalEnvelopes Then STR1 = Math.Round(MyRes.StressCheckMaxGEOGlobal, 3)
                STR1 = "GEO= " & STR1
                Dim STR2 As String = Math.Round((MyRes.StressCheckSTR(MyStage)), 3)
                If Show_Envelopes Then STR2 = Math.Round(MyRes.StressCheckMaxSTR, 3)

                If Show_GlobalEnvelopes Then STR2 = Math.Round(MyRes.StressCheckMaxSTRGlobal, 3)
                STR2 = "STR= " & STR2

                Dim STRFIN As String = STR1 & vbCrLf & STR2

                Dim DX_ As Double = Math.Cos(MyPile.Angle * Math.PI / 180)
                Dim DX_score As Double = DX_ / Math.Abs(DX_)
                Dim STRING_SIZE As Integer = g.MeasureString(STRFIN, MyFont, 200).ToSize.Width
                ' Text is centred horizontally on the tip and vertically about 60 px below it.
                pWIDTH = CSng(X3 - STRING_SIZE * 0.5)
                pHEIGHT = CSng(Y3 + 60 - 0.5 * g.MeasureString(STRFIN, MyFont, 200).ToSize.Height)
                g.DrawString(STRFIN, MyFont, MyBrush, pWIDTH, pHEIGHT)
            End If
            p.Dispose()
            MyBrush.Dispose()
            gp.Dispose()

        End Sub

        ''' <summary>
        ''' Builds a square rectangular plate of side Bplate and thickness Tplate and draws it with
        ''' the caller's pen. Its centre sits EmbedDL along the axis from the pile top, matching the
        ''' shifted head in Draw, and is raised by half the converted thickness.
        ''' </summary>
        Public Sub DrawHeaderPlate(ByRef g As Graphics, ByRef MyStage As Integer, ByRef EmbedDX As Double, ByRef Tplate As Double, ByRef Bplate As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyPEN As Pen, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef cos_aplan As Double)
            Dim MyHP As New HelicPlatePositioned
            Dim EmbedDL As Double = EmbedDX * MyI.ConvDX
            MyHP.B = Bplate
            MyHP.D = Bplate
            MyHP.T = Tplate
            MyHP.X = MyPile.X + EmbedDL * Math.Cos(MyPile.Angle * Math.PI / 180) * cos_aplan
            MyHP.Z = MyPile.Z + EmbedDL * Math.Sin(MyPile.Angle * Math.PI / 180) + Tplate * MyI.ConvDX / 2
            MyHP.Y = MyPile.Y
            MyHP.IsRectangular = True
            MyHP.Draw(MyStage, g, MyPile, Xo, Yo, MyG, MyI, MyPEN)
        End Sub

        ''' <summary>
        ''' Width to draw at distance MyL from the head: the casing diameter up to and including
        ''' Lexternal, the core Dp beyond it. E.g. Lexternal 1.5 returns the casing diameter for MyL
        ''' 1.5 and Dp for MyL 2. With both casings RC wins; no casing length always returns Dp.
        ''' </summary>
        Public Function GetDrawDiameterHelicalAtLength(ByRef MyL As Double, ByRef tb As Helical_Anchor) As Double


            Dim Lext As Double = 0
            Dim Dext As Double = 0
            If tb.HasExternalPipe Then
                Lext = MyPile.Lexternal
                Dext = tb.ExternalPipe.Dp
            End If
            If tb.HasExternalRC Then
                Lext = MyPile.Lexternal
                Dext = tb.RC.Height
            End If
            If Lext = 0 Then Return tb.Dp
            If MyL <= Lext Then
                Return Dext
            Else
                Return tb.Dp
            End If

        End Function
        ''' <summary>
        ''' Returns the highest index of the activity array, not its element count.
        ''' </summary>
        Function Nstages() As Integer
            Nstages = MyPile.IsActive.GetUpperBound(0)
        End Function
        Function IsActive(ByRef MyN) As Boolean
            IsActive = MyPile.IsActive(MyN)
        End Function
        Function IsHelical() As Boolean
            IsHelical = MyPile.IsHelical
        End Function
        ''' <summary>
        ''' A failure in MyLoads is swallowed, but one from myLoadsTrap propagates to the caller.
        ''' </summary>
        Sub AddStage(ByRef MyN As Integer)
            MyPile.AddStage(MyN)
            Try : MyLoads.AddStage() : Catch ex As Exception : End Try
            myLoadsTrap.AddStage()
        End Sub
        Sub DeleteStage(ByRef MyN As Integer, ByRef nST As Integer)
            ' The pile receives nST as well as the stage index, while the load containers receive
            ' only the index; their failures are swallowed.
            MyPile.DeleteStage(MyN, nST)
            Try : MyLoads.DeleteStage(MyN) : Catch ex As Exception : End Try
            Try : myLoadsTrap.DeleteStage(MyN) : Catch ex As Exception : End Try
        End Sub

        ''' <summary>
        ''' Only the load containers get the inserted stage here; errors in either are swallowed.
        ''' </summary>
        Sub InsertStage(ByRef MyN As Integer)
            Try : MyLoads.InsertStage(MyN) : Catch ex As Exception : End Try
            Try
                If myLoadsTrap IsNot Nothing Then
                    myLoadsTrap.InsertStage(MyN)
                End If
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Copies stage N1 onto N2 in the pile and both load containers; load errors are ignored.
        ''' </summary>
        Sub CopyStage(ByVal N1 As Integer, ByVal N2 As Integer)
            MyPile.CopyStage(N1, N2)
            Try : MyLoads.CopyStage(N1, N2) : Catch ex As Exception : End Try
            Try
                If myLoadsTrap IsNot Nothing Then
                    myLoadsTrap.CopyStage(N1, N2)
                End If
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' A Nothing target is replaced by a new Pile, and the ByRef parameter hands that object
        ''' back to the caller.
        ''' </summary>
        Public Sub Copy(ByRef P2 As Pile, ByRef CheckNmin As Boolean, ByRef CopyStageStatus As Boolean)
            If P2 Is Nothing Then P2 = New Pile
            MyPile.CopySupport(MyPile, P2.MyPile, CheckNmin, CopyStageStatus)
            ' P2 gets a fresh LoadGroup filled from this one, so the two piles do not share a load
            ' group object.
            P2.MyLoads = New LoadGroup : MyLoads.CopyTo(P2.MyLoads)
            ' Clearing first stops P2's own segments from mixing with the copied ones; each entry
            ' is added through copyme.
            P2.myLoadsTrap.Segments.Clear()
            P2.myLoadsTrap.StageSegments.Clear()
            For i = 0 To myLoadsTrap.Segments.Count - 1
                P2.myLoadsTrap.Segments.Add(myLoadsTrap.Segments(i).copyme)
            Next
            For i = 0 To myLoadsTrap.StageSegments.Count - 1
                P2.myLoadsTrap.StageSegments.Add(myLoadsTrap.StageSegments(i).copyme)
            Next


        End Sub

        ''' <summary>
        ''' Forwards the same conversion to pile, load groups and trapezoidal loads so their units
        ''' stay consistent.
        ''' </summary>
        Public Sub ModifyUnits(ByRef Utemp As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByRef DS As SummaryTableBuilder.DesignSection)
            MyPile.ModifyUnits(Utemp, DoRound, DS)
            MyLoads.ModifyUnits(Utemp, DoRound)
            myLoadsTrap.ModifyUnits(Utemp, DoRound)
        End Sub


        ''' <summary>
        ''' Returns -1 for a non-helical pile. Otherwise it returns the upper bound of the anchor's
        ''' plate array, plus one when the anchor has an RC casing; e.g. plates 0..3 give 3, or 4
        ''' with RC.
        ''' </summary>
        Public Function nPlates() As Integer
            If Not MyPile.IsHelical Then
                Return -1
            Else
                If ModMain.HelicalAnchors(MyPile.Index).HasExternalRC Then
                    Return ModMain.HelicalAnchors(MyPile.Index).MyPlates.GetUpperBound(0) + 1
                Else
                    Return ModMain.HelicalAnchors(MyPile.Index).MyPlates.GetUpperBound(0)

                End If
            End If
        End Function

        ''' <summary>
        ''' The result arrays are resized for the stage count and for the plate count from nPlates,
        ''' optionally keeping existing values.
        ''' </summary>
        Public Sub Redim_ResultsNstages(ByRef nStages As Integer, ByRef RedimPreserve As Boolean)
            MyRes.Redim_ResultsNstages(nStages, RedimPreserve, nPlates)
        End Sub

    End Class


End Module
