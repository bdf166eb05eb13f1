Partial Module SupportDrawingModule
    Partial Public Class BoringSectionRenderer
        ''' <summary>
        ''' Draws finite-element results for a support at stage y. Stations are taken from
        ''' FemResults(y).ArcLength and projected along the support angle into section coordinates.
        ''' getQ and getReactionY are queried at each station. drawQ draws a blue polyline labelled
        ''' "t=", and drawN draws a green one labelled "N=" with Nmin and Nmax. Values are divided
        ''' by Spacing, and labels need UnitConversions.ShowMeshLines.
        ''' </summary>
        Public Shared Sub DrawsupportMNQFEM(ByRef g As Graphics, ByRef dgv As SectionModule.ConcreteSection, ByRef AnalysisSA2D As SoilReinforcement.Support, ByRef y As Integer, ByVal x_tr As Integer, ByVal y_tr As Integer, ByRef DrawingArea As GraphDrawing2.GraphSettings, Usys As ProjectInfoHelper.ProjectInfo2, ByVal ts As Double, ByRef pan As Boolean, ByRef tran As Integer, ByRef drawMoment As Boolean, ByRef tranMoment As Integer, ByRef Pfont As Font, ByRef drawQ As Boolean, ByRef drawN As Boolean, ByRef FSCq As Double)
            Dim b As New SolidBrush(Color.Black)
            Dim myPen2 As New Pen(Color.DarkGreen), myPen3 As New Pen(Color.DarkBlue)
            Dim Xsc As Double = DrawingArea.XScale, Ysc As Double = DrawingArea.YScale
            Dim tr1 As Integer, tr2 As Integer, tr4 As Integer, tr6 As Integer
            Dim ss As Integer = Usys.UnitSystem
            Dim i As Integer
            ' nLi is the upper bound of ArcLength, so there are nLi + 1 stations and nLi segments.
            ' Every array below is sized to match.
            Dim nLi As Integer = AnalysisSA2D.FemResults(y).ArcLength.GetUpperBound(0)
            Dim Xbegin As Double = AnalysisSA2D.BaseOffset, Ybegin As Double = AnalysisSA2D.Elevation
            Dim coorXNotRotate(nLi) As Double, coorYNotRotate(nLi) As Double, N1(nLi) As Double, VF(nLi) As Double, M1(nLi) As Double, M2(nLi) As Double, Temp(nLi) As Double, VC(nLi) As Double
            Dim PrestressW As Double = -AnalysisSA2D.Lfree * Math.Cos(AnalysisSA2D.Angle * Math.PI / 180) / nLi
            Dim MinM1 As Double, MaxM2 As Double, IndexminM1 As Integer = -1, IndexmaxM2 As Integer = -1
            For i = 0 To nLi
                ' Each station goes back from the support point along the angle: x = BaseOffset -
                ' s·cos and y = Elevation - s·sin. For example, Angle 0 and s = 2 give x =
                ' BaseOffset - 2 with y unchanged.
                coorXNotRotate(i) = AnalysisSA2D.BaseOffset - AnalysisSA2D.FemResults(y).ArcLength(i) * Math.Cos(GeometryHelpers.ToRadians(AnalysisSA2D.Angle))
                coorYNotRotate(i) = AnalysisSA2D.Elevation - AnalysisSA2D.FemResults(y).ArcLength(i) * Math.Sin(GeometryHelpers.ToRadians(AnalysisSA2D.Angle))
                ' getQ receives M1(i) and M2(i) with the station point, and getReactionY receives
                ' Temp(i) and VC(i). The lines after them divide whatever M1 and M2 then hold by
                ' Spacing.
                AnalysisSA2D.FemResults(y).getQ(M1(i), M2(i), coorXNotRotate(i), coorYNotRotate(i))
                AnalysisSA2D.FemResults(y).getReactionY(Temp(i), VC(i), coorXNotRotate(i), coorYNotRotate(i))
                M1(i) = M1(i) / AnalysisSA2D.Spacing
                M2(i) = M2(i) / AnalysisSA2D.Spacing
            Next
            ' N1 is TopMoment per Spacing, and the loop tracks its extremes with their indices.
            ' The extremes start at zero and the indices at -1, so a minimum is recorded only
            ' below zero and a maximum only above zero. The strict comparisons keep the first of
            ' equal values.
            For i = 0 To AnalysisSA2D.FemResults(y).ArcLength.GetUpperBound(0)
                N1(i) = AnalysisSA2D.FemResults(y).TopMoment(i) / AnalysisSA2D.Spacing
                VF(i) = AnalysisSA2D.FemResults(y).TopMoment(i) / AnalysisSA2D.Spacing
                M1(i) = M1(i) / AnalysisSA2D.Spacing
                If N1(i) < MinM1 Then
                    IndexminM1 = i
                    MinM1 = N1(i)
                End If
                If N1(i) > MaxM2 Then
                    IndexmaxM2 = i
                    MaxM2 = N1(i)
                End If
            Next
            ' The baseline is the support elevation for every station, and only x follows the
            ' projected stations. Values are plotted upward at FSCq. Double expressions assigned
            ' to Integer variables are rounded by the implicit conversion.
            If drawQ Then
                Try
                    tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc
                    tr1 = x_tr + (coorXNotRotate(0) - DrawingArea.Xmin) * Xsc
                    tr2 = tr1
                    tr6 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc - M2(0) * FSCq
                    g.DrawLine(myPen3, tr1, tr4, tr2, tr6)
                    For i = 1 To nLi
                        tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc - M2(i - 1) * FSCq
                        tr1 = x_tr + (coorXNotRotate(i - 1) - DrawingArea.Xmin) * Xsc
                        tr6 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc - M1(i) * FSCq
                        tr2 = x_tr + (coorXNotRotate(i) - DrawingArea.Xmin) * Xsc
                        g.DrawLine(myPen3, tr1, tr4, tr2, tr6)
                    Next
                    tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc - M1(nLi) * FSCq
                    tr1 = x_tr + (coorXNotRotate(nLi) - DrawingArea.Xmin) * Xsc
                    tr6 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc
                    tr2 = x_tr + (coorXNotRotate(nLi) - DrawingArea.Xmin) * Xsc
                    ' A vertical line at the last station closes the diagram back to the baseline.
                    g.DrawLine(myPen2, tr1, tr4, tr2, tr6)
                Catch ex As Exception
                End Try
                If UnitConversions.ShowMeshLines = True Then
                    Try
                        ' The start value is labelled above its point and the end value below its
                        ' point, and the end label is right-aligned by its measured width. Zero
                        ' values get no label, and rounding uses Usys.Flags digits.
                        Dim udm As String = " " & Usys.Material & "/" & Usys.Panel
                        If M2(0) <> 0 Then
                            tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc - M2(0) * FSCq - BinaryResources.GetDouble(97)
                            tr1 = x_tr + (coorXNotRotate(0) - DrawingArea.Xmin) * Xsc
                            g.DrawString("t=" & Math.Round(M2(0), Usys.Flags) & udm, Pfont, b, tr1, tr4)
                        End If
                        If M1(nLi) <> 0 Then
                            tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc - M1(nLi) * FSCq + BinaryResources.GetDouble(97)
                            tr1 = x_tr + (coorXNotRotate(nLi) - DrawingArea.Xmin) * Xsc
                            Dim sstr As String = "t=" & Math.Round(M1(nLi), Usys.Flags) & udm
                            tr1 = tr1 - (g.MeasureString(sstr, Pfont, BinaryResources.GetInt(45)).ToSize.Width)
                            g.DrawString(sstr, Pfont, b, tr1, tr4)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If

            ' The axial diagram is plotted downward (added) at scale ts, with the same open-close
            ' polyline shape as the Q diagram.
            If drawN Then
                Try
                    tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc
                    tr1 = x_tr + (coorXNotRotate(0) - DrawingArea.Xmin) * Xsc
                    tr2 = tr1
                    tr6 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc + VF(0) * ts
                    g.DrawLine(myPen2, tr1, tr4, tr2, tr6)
                    For i = 1 To nLi
                        tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc + VF(i - 1) * ts
                        tr1 = x_tr + (coorXNotRotate(i - 1) - DrawingArea.Xmin) * Xsc
                        tr6 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc + N1(i) * ts
                        tr2 = x_tr + (coorXNotRotate(i) - DrawingArea.Xmin) * Xsc
                        g.DrawLine(myPen2, tr1, tr4, tr2, tr6)
                    Next
                    tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc + N1(nLi) * ts
                    tr1 = x_tr + (coorXNotRotate(nLi) - DrawingArea.Xmin) * Xsc
                    tr6 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc
                    tr2 = x_tr + (coorXNotRotate(nLi) - DrawingArea.Xmin) * Xsc
                    g.DrawLine(myPen2, tr1, tr4, tr2, tr6)
                Catch ex As Exception
                End Try
                If UnitConversions.ShowMeshLines = True Then
                    Try
                        Dim udm As String = " " & Usys.Packaging & "/" & Usys.Panel
                        If VF(0) <> 0 Then
                            tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc + VF(0) * ts - BinaryResources.GetDouble(85)
                            tr1 = x_tr + (coorXNotRotate(0) - DrawingArea.Xmin) * Xsc
                            g.DrawString("N=" & Math.Round(VF(0), Usys.Flags) & udm, Pfont, b, tr1, tr4)
                        End If
                        If N1(nLi) <> 0 Then
                            tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc + N1(nLi) * ts - BinaryResources.GetDouble(85)
                            tr1 = x_tr + (coorXNotRotate(nLi) - DrawingArea.Xmin) * Xsc
                            Dim sstr As String = "N=" & Math.Round(N1(nLi), Usys.Flags) & udm
                            tr1 = tr1 - (g.MeasureString(sstr, Pfont, BinaryResources.GetInt(45)).ToSize.Width)
                            g.DrawString(sstr, Pfont, b, tr1, tr4)
                        End If
                        ' The test uses the rounded value, so an extreme that rounds to zero is
                        ' skipped. For example, with Flags = 1, -0.04 rounds to 0 and is not below
                        ' 0. End-station extremes are left to the N labels above.
                        If Math.Round(MinM1, Usys.Flags) < 0 And IndexminM1 > 0 And IndexminM1 < nLi Then
                            tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc + MinM1 * ts - BinaryResources.GetDouble(85)
                            tr1 = x_tr + (coorXNotRotate(IndexminM1) - DrawingArea.Xmin) * Xsc
                            g.DrawString("Nmin=" & Math.Round(MinM1, Usys.Flags) & udm, Pfont, b, tr1, tr4)
                        End If
                        If Math.Round(MaxM2, Usys.Flags) > 0 And IndexmaxM2 > 0 And IndexmaxM2 < nLi Then
                            tr4 = y_tr + (DrawingArea.Ymax - Ybegin) * Ysc + MaxM2 * ts - BinaryResources.GetDouble(85)
                            tr1 = x_tr + (coorXNotRotate(IndexmaxM2) - DrawingArea.Xmin) * Xsc
                            g.DrawString("Nmax=" & Math.Round(MaxM2, Usys.Flags) & udm, Pfont, b, tr1, tr4)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        End Sub
        ''' <summary>
        ''' Draws a fixed-support symbol at the support point: a circle of diameter BASE with a
        ''' small filled rectangle on each side. It is grey when the support is inactive for stage
        ''' i, and semiLevel alpha applies when semitrasparent is set.
        ''' </summary>
        Public Shared Sub DrawFixedSupport(ByRef g As Graphics, ByRef AnalysisSA2D As SoilReinforcement.Support, ByVal i As Integer, ByVal x_tr As Integer, ByVal y_tr As Integer, ByRef DrawingArea As GraphDrawing2.GraphSettings, Usys As ProjectInfoHelper.ProjectInfo2, ByRef semitrasparent As Boolean, ByRef semiLevel As Integer)
            Dim BASE As Integer = BinaryResources.GetInt(19)
            Dim ts As Integer = BinaryResources.GetInt(14)
            Dim LR As Integer = 4
            Dim myPen As Pen = New Pen(Color.DimGray)
            Dim myBrush As SolidBrush = New SolidBrush(Color.Red)
            Dim Xsc As Double = DrawingArea.XScale
            Dim Ysc As Double = DrawingArea.YScale
            Dim tr1 As Integer, tr4 As Integer, tr2 As Integer, tr5 As Integer, RectWidth As Integer, RectHeight As Integer
            Dim Xori As Double, Yori As Double, Xscdir As Integer, Yscdir As Integer
            If DrawingArea.ReverseXAxis = False Then
                Xscdir = 1
                Xori = DrawingArea.Xmin
            Else
                Xscdir = -1
                Xori = DrawingArea.Xmax
            End If
            If DrawingArea.DrawCurve = False Then Yscdir = 1 : Yori = DrawingArea.Ymin Else Yscdir = -1 : Yori = DrawingArea.Ymax
            myPen.Width = BinaryResources.GetFloat(0)
            ' The support point is mapped with the same reverse-axis and DrawCurve direction rules
            ' as DrawFloorSlab. The Double result is rounded into Integer pixels.
            tr1 = x_tr + (AnalysisSA2D.BaseOffset - Xori) * Xscdir * Xsc
            tr4 = y_tr + (AnalysisSA2D.Elevation - Yori) * Yscdir * Ysc
            myPen.Color = Color.DarkBlue
            ' Inactive colours are set before the alpha step, so the alpha is applied to the grey.
            If AnalysisSA2D.IsActive(i) = False Then myPen.Color = Color.DimGray : myBrush.Color = Color.DimGray
            If semitrasparent = True Then
                myPen.Color = Color.FromArgb(semiLevel, myPen.Color.R, myPen.Color.G, myPen.Color.B)
                myBrush.Color = Color.FromArgb(semiLevel, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
            End If
            ' The left rectangle ends a gap short of the circle's left edge. With LR = 4, tr5 =
            ' tr4 - 2, so the rectangle spans 2 pixels above and below the elevation.
            tr2 = tr1 - ts / 2 - BASE / 2 - BinaryResources.GetDouble(9)
            tr5 = tr4 - LR / 2
            RectWidth = ts / 2
            RectHeight = LR
            g.FillRectangle(myBrush, tr2, tr5, RectWidth, RectHeight)
            g.DrawRectangle(myPen, tr2, tr5, RectWidth, RectHeight)
            ' The right rectangle starts the same gap beyond the circle's right edge.
            tr2 = tr1 + BASE / 2 + BinaryResources.GetDouble(9)
            tr5 = tr4 - LR / 2
            g.FillRectangle(myBrush, tr2, tr5, RectWidth, RectHeight)
            g.DrawRectangle(myPen, tr2, tr5, RectWidth, RectHeight)
            ' Shifting by half of BASE turns the centre into the circle's top-left corner, which
            ' centres the circle on the support point.
            tr1 = tr1 - BASE / 2
            tr4 = tr4 - BASE / 2
            ' The brush is reset to white for an active circle, and that white is not given alpha.
            ' The inactive branch restores grey and applies the alpha again because the brush was
            ' just overwritten.
            myBrush.Color = Color.White
            If AnalysisSA2D.IsActive(i) = False Then
                myPen.Color = Color.DimGray
                myBrush.Color = Color.DimGray
                If semitrasparent = True Then
                    myPen.Color = Color.FromArgb(semiLevel, myPen.Color.R, myPen.Color.G, myPen.Color.B)
                    myBrush.Color = Color.FromArgb(semiLevel, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
                End If
            End If
            g.FillEllipse(myBrush, tr1, tr4, BASE, BASE)
            g.DrawEllipse(myPen, tr1, tr4, BASE, BASE)
        End Sub
        ' A wale support (Support.Type 6) in the section: the wale beam drawn as a square at the
        ' support's offset and elevation (placed as DrawFixedSupport places its symbol), grey while
        ' inactive, with its stress check written beside it when stresses are shown.
        Public Shared Sub DrawWaleSupport(ByRef g As Graphics, ByRef AnalysisSA2D As SoilReinforcement.Support, ByVal i As Integer, ByVal x_tr As Integer, ByVal y_tr As Integer, ByRef DrawingArea As GraphDrawing2.GraphSettings, Usys As ProjectInfoHelper.ProjectInfo2, ByRef semitrasparent As Boolean, ByRef semiLevel As Integer,
                                          ByRef section As SummaryTableBuilder.DesignSection, ByRef showStress As Boolean, ByVal isMetric As Boolean, ByVal isSolving As Boolean, ByRef highlight As Boolean, ByRef project As CountryLookup.ProjectModel)
            ' With BASE = 8 and integer division, the square spans tr1 - 4 to tr1 + 4, centred on
            ' the support point.
            Dim BASE As Integer = 8
            Dim myPen As Pen = New Pen(Color.DarkBlue)
            Dim myBrush As SolidBrush = New SolidBrush(Color.DarkOrange)
            Dim Xori As Double, Yori As Double, Xscdir As Integer, Yscdir As Integer
            If DrawingArea.ReverseXAxis = False Then
                Xscdir = 1
                Xori = DrawingArea.Xmin
            Else
                Xscdir = -1
                Xori = DrawingArea.Xmax
            End If
            If DrawingArea.DrawCurve = False Then Yscdir = 1 : Yori = DrawingArea.Ymin Else Yscdir = -1 : Yori = DrawingArea.Ymax
            Dim tr1 As Integer = CInt(x_tr + (AnalysisSA2D.BaseOffset - Xori) * Xscdir * DrawingArea.XScale)
            Dim tr4 As Integer = CInt(y_tr + (AnalysisSA2D.Elevation - Yori) * Yscdir * DrawingArea.YScale)
            Dim active As Boolean = True
            ' A missing IsActive array, or an index outside it, leaves the support treated as
            ' active. DrawFixedSupport and DrawSpringSupport index IsActive directly.
            If AnalysisSA2D.IsActive IsNot Nothing AndAlso i >= 0 AndAlso i <= AnalysisSA2D.IsActive.GetUpperBound(0) Then active = AnalysisSA2D.IsActive(i)
            If Not active Then myPen.Color = Color.DimGray : myBrush.Color = Color.DimGray
            ' A highlighted support gets a 2-pixel outline instead of the default 1-pixel pen.
            If highlight Then myPen.Width = 2
            If semitrasparent = True Then
                myPen.Color = Color.FromArgb(semiLevel, myPen.Color.R, myPen.Color.G, myPen.Color.B)
                myBrush.Color = Color.FromArgb(semiLevel, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
            End If
            g.FillRectangle(myBrush, tr1 - BASE \ 2, tr4 - BASE \ 2, BASE, BASE)
            g.DrawRectangle(myPen, tr1 - BASE \ 2, tr4 - BASE \ 2, BASE, BASE)
            ' The stress label needs showStress, an active support and a StressCheck entry at i.
            ' It is rounded to 2 decimals and offset up and right by BASE, and it is drawn in
            ' opaque black whatever the transparency.
            If showStress AndAlso active AndAlso AnalysisSA2D.StressCheck IsNot Nothing AndAlso i <= AnalysisSA2D.StressCheck.GetUpperBound(0) Then
                g.DrawString(CStr(Math.Round(AnalysisSA2D.StressCheck(i), 2)), UnitConversions.LabelFont, Brushes.Black, tr1 + BASE, tr4 - BASE)
            End If
        End Sub
        ''' <summary>
        ''' Draws a spring support as a six-segment zigzag rotated to the support angle about the
        ''' support point, then a circle centred on that point. An inactive spring is dashed grey. A
        ''' prestressed support also gets a force label per unit spacing.
        ''' </summary>
        Public Shared Sub DrawSpringSupport(ByRef g As Graphics, AnalysisSA2D As SoilReinforcement.Support, ByVal i As Integer, ByVal x_tr As Integer, ByVal y_tr As Integer, ByRef DrawingArea As GraphDrawing2.GraphSettings, Usys As ProjectInfoHelper.ProjectInfo2, ByRef semitrasparent As Boolean, ByRef semiLevel As Integer)
            Dim BASE As Integer = BinaryResources.GetInt(19)
            Dim LR As Integer = 4
            Dim myPen As Pen = New Pen(Color.DimGray)
            Dim myBrush As SolidBrush = New SolidBrush(Color.Red)
            Dim Xsc As Double = DrawingArea.XScale
            Dim Ysc As Double = DrawingArea.YScale
            Dim tr1 As Integer, tr4 As Integer, tr2 As Integer, tr5 As Integer, tr3 As Integer, tr6 As Integer
            Dim Xscdir As Integer, Yscdir As Integer
            Dim Xori As Double, Yori As Double
            Dim f As String, fx As Single, fy As Single
            Dim eje As New Drawing2D.GraphicsPath
            If DrawingArea.ReverseXAxis = False Then
                Xscdir = 1
                Xori = DrawingArea.Xmin
            Else
                Xscdir = -1
                Xori = DrawingArea.Xmax
            End If
            If DrawingArea.DrawCurve = False Then
                Yscdir = 1
                Yori = DrawingArea.Ymin
            Else
                Yscdir = -1
                Yori = DrawingArea.Ymax
            End If
            myPen.Width = BinaryResources.GetFloat(0)
            tr1 = x_tr + (AnalysisSA2D.BaseOffset - Xori) * Xscdir * Xsc
            tr4 = y_tr + (AnalysisSA2D.Elevation - Yori) * Yscdir * Ysc
            myPen.Color = Color.DarkBlue
            ' An inactive spring is dashed, and the dash is reset to solid before the circle is
            ' drawn.
            If AnalysisSA2D.IsActive(i) = False Then myPen.Color = Color.DimGray : myBrush.Color = Color.DimGray : myPen.DashStyle = Drawing2D.DashStyle.Dash
            If semitrasparent = True Then
                myPen.Color = Color.FromArgb(semiLevel, myPen.Color.R, myPen.Color.G, myPen.Color.B)
                myBrush.Color = Color.FromArgb(semiLevel, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
            End If
            Dim Tang As Double
            Dim Xplot(6) As Double, Yplot(6) As Double
            Dim j As Integer, k As Integer
            ' The zigzag is first built pointing right in pixels. With the point at (100, 50) and
            ' LR = 4, the points are (100,50), (104,54), (108,46), (112,54), (116,46), (120,54)
            ' and (120,46).
            Xplot(0) = tr1
            Yplot(0) = tr4
            Xplot(1) = Xplot(0) + LR
            Yplot(1) = Yplot(0) + LR
            j = 2
            Xplot(j) = Xplot(j - 1) + LR
            Yplot(j) = Yplot(j - 1) - LR * 2
            j = 3
            Xplot(j) = Xplot(j - 1) + LR
            Yplot(j) = Yplot(j - 1) + LR * 2
            j = 4
            Xplot(j) = Xplot(j - 1) + LR
            Yplot(j) = Yplot(j - 1) - LR * 2
            j = 5
            Xplot(j) = Xplot(j - 1) + LR
            Yplot(j) = Yplot(j - 1) + LR * 2
            j = 6
            Xplot(j) = Xplot(j - 1)
            Yplot(j) = Yplot(j - 1) - LR * 2
            ' Tang is π minus the angle in radians. An angle of 180° gives 0, which skips the
            ' rotation, while 0° gives a half turn about the first point.
            Tang = Math.PI - AnalysisSA2D.Angle * Math.PI / 180
            If Tang <> 0 Then
                GeometryHelpers.Rotate_CoordinatesMult(Xplot, Yplot, Xplot(0), Yplot(0), Tang)
            End If
            ' The seven points are joined as six segments in one path, with each Double coordinate
            ' rounded to an Integer.
            For k = 0 To 5
                tr3 = Xplot(k)
                tr2 = Xplot(k + 1)
                tr6 = Yplot(k)
                tr5 = Yplot(k + 1)
                eje.AddLine(tr3, tr6, tr2, tr5)
            Next
            g.DrawPath(myPen, eje)
            ' The circle is drawn after the spring, so it covers the spring's first point.
            tr1 = tr1 - BASE / 2
            tr4 = tr4 - BASE / 2
            myBrush.Color = Color.White
            myPen.DashStyle = Drawing2D.DashStyle.Solid
            If AnalysisSA2D.IsActive(i) = False Then
                myPen.Color = Color.DimGray
                myBrush.Color = Color.DimGray
                If semitrasparent = True Then
                    myPen.Color = Color.FromArgb(semiLevel, myPen.Color.R, myPen.Color.G, myPen.Color.B)
                    myBrush.Color = Color.FromArgb(semiLevel, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
                End If
            End If
            g.FillEllipse(myBrush, tr1, tr4, BASE, BASE)
            g.DrawEllipse(myPen, tr1, tr4, BASE, BASE)
            If AnalysisSA2D.IsPrestressed(i) Then
                Dim pFont As New Font(TextDecoder.Decode("", 61808), BinaryResources.GetFloat(8), FontStyle.Bold)
                ' The prestress is shown per unit spacing, rounded to 2 decimals, with a
                ' TextDecoder string between the Material and Panel unit parts.
                f = "F=" & Math.Round(AnalysisSA2D.Prestress(i) / AnalysisSA2D.Spacing, 2) & Usys.Material & TextDecoder.Decode("", 63098) & Usys.Panel
                ' The label is placed right of the larger of the first two zigzag x values and
                ' above the support point.
                fx = Math.Max(Xplot(0), Xplot(1)) + BinaryResources.GetDouble(97)
                fy = Yplot(0) - BinaryResources.GetDouble(85)
                myBrush.Color = Color.Black
                If semitrasparent = True Then myBrush.Color = Color.FromArgb(semiLevel, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
                g.DrawString(f, pFont, myBrush, fx, fy)
            End If
        End Sub
    End Class
End Module
