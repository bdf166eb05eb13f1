Partial Module BasalFootingCalculator

    ''' <summary>
    ''' Plots the Clough results of every qualifying stage, with stiffness on a log X axis. The Y
    ''' axis shows either the basal value or the displacement, depending on BasalFS. Three reference
    ''' curves from DrawCloughFS are drawn with end labels, plus a red data series whose points are
    ''' labeled "Z = " with each stage's Clough_xear. gw is ByRef, and its limits, labels and pens
    ''' are rewritten here when GWinUse is set, so the caller sees the changed settings.
    ''' </summary>
    Public Sub Draw_Clough(ByRef g As Graphics, ByVal x0 As Integer, ByVal y0 As Integer, ByRef Xn As Integer, ByRef Yn As Integer,
                              ByRef xsList As List(Of StageListHelpers.StageSettings), ByRef ULen As ProjectInfoHelper.ProjectInfo2, ByRef BasalFS As Boolean,
                              ByRef gw As GraphDrawing2.GraphSettings, ByRef GWinUse As Boolean, ByRef col As Color, ByRef ulf As ProjectInfoHelper.ProjectInfo2,
                              lfnt As Font, sfnt As Font)

        Dim n, ie As Integer
        Dim gp As GraphDrawing2.SeriesStyle

        Dim RHxClough As Double
        Dim tb As Double
        Dim sk As Double = gw.XScale
        Dim k As Double = gw.YScale

        Dim da, db, dc, dd As Double()
        Dim bt As Double
        Dim Count As Integer

        'find range of El-curve

        For n = BinaryResources.GetInt(1) To xsList.Count - BinaryResources.GetInt(0)

            ie = xsList(n).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            bt = Math.Max(bt, Math.Abs(xsList(n).LeftSurface(ie).Y - xsList(n).RightSurface(BinaryResources.GetInt(1)).Y))

        Next

        ' Count starts at -1 and becomes the last index used, growing by one ReDim Preserve per
        ' stage. A stage qualifies only when both Clough flags are set and its stiffness exceeds
        ' the threshold. If none qualify, the arrays stay Nothing and the guard below skips all
        ' drawing.
        Count = -1
        For n = BinaryResources.GetInt(1) To xsList.Count - BinaryResources.GetInt(0)

            If xsList(n).Clough_Calculate AndAlso xsList(n).Clough_Computed Then
                If xsList(n).Clough_Stiffness > BinaryResources.GetDouble(8) Then

                    Count += BinaryResources.GetInt(0)
                    ReDim Preserve da(Count), db(Count), dc(Count), dd(Count)

                    da(Count) = xsList(n).Clough_xext
                    db(Count) = xsList(n).Clough_xped
                    dc(Count) = xsList(n).Clough_Stiffness
                    dd(Count) = xsList(n).Clough_xear

                End If
            End If
        Next

        If Count >= BinaryResources.GetInt(1) Then

            ' Series style shared by the data plot below; its LinePen colour is changed to red
            ' just before use.
            gp.Title = TextDecoder.Decode("", 62232)
            GraphDrawing2.DefaultSingleDataSeriesSettings(gp, Color.Black)

            gp.ShowSymbols = CBool(BinaryResources.GetInt(1))
            gp.LineColor = Color.Black
            gp.BackColor = col
            gp.ShowCaption = CBool(BinaryResources.GetInt(0))
            gp.ShowDataLabels = CBool(BinaryResources.GetInt(0))
            gp.UseBackColor = CBool(BinaryResources.GetInt(0))
            gp.MarkerSize = BinaryResources.GetInt(21)

            If GWinUse Then

                ' Axis settings are rebuilt here only when GWinUse is set; otherwise gw is drawn
                ' as the caller configured it.
                GraphDrawing2.DefaultSlurryFSGraphSettings(gw, BinaryResources.GetInt(1), Count)

                gw.XLabel = TextDecoder.Decode("", 62679)
                gw.LogXAxis = CBool(BinaryResources.GetInt(0))
                gw.DrawCurve = CBool(BinaryResources.GetInt(0))
                gw.Visible = CBool(BinaryResources.GetInt(1))

                ' Both running maxima are seeded from the first entry before the loop, so
                ' all-negative values still produce a real maximum rather than a zero. tb tracks
                ' whichever Y series will be plotted.
                RHxClough = dc(BinaryResources.GetInt(1))
                If BasalFS Then
                    tb = db(BinaryResources.GetInt(1))
                Else
                    tb = da(BinaryResources.GetInt(1))
                End If

                For n = BinaryResources.GetInt(1) To Count

                    RHxClough = Math.Max(RHxClough, dc(n))
                    If BasalFS Then
                        tb = Math.Max(tb, db(n))
                    Else
                        tb = Math.Max(da(n), tb)
                    End If

                Next

                gw.Xmax = RHxClough

                gw.Xmin = BinaryResources.GetDouble(8)
                gw.Ymin = BinaryResources.GetDouble(8)

                ' round to next number
                If BasalFS Then


                    ' Rounds tb up to the next whole step, and an exact multiple still moves up a
                    ' step. If the step were 5 and tb 12.3, Int(2.46) gives 2, so the result is
                    ' 2·5+5 = 15; tb of 10 also gives 15. The following line keeps at least one
                    ' step.
                    gw.Ymax = Int(tb / BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(9) + BinaryResources.GetDouble(9)
                    gw.Ymax = Math.Max(gw.Ymax, BinaryResources.GetDouble(9))
                    gw.YLabel = TextDecoder.Decode("", 63054)
                    gw.Offset = BinaryResources.GetDouble(16)
                    gw.Spacing = BinaryResources.GetDouble(69)

                    ' Offset and Spacing are picked by Ymax band. Both comparisons are strict, so
                    ' a Ymax exactly equal to a band edge keeps the settings chosen before it.
                    If gw.Ymax > BinaryResources.GetDouble(60) Then
                        gw.Offset = BinaryResources.GetDouble(9)
                        gw.Spacing = BinaryResources.GetDouble(17)
                    End If
                    If gw.Ymax < BinaryResources.GetDouble(60) And gw.Ymax > BinaryResources.GetDouble(11) Then
                        gw.Offset = BinaryResources.GetDouble(9)
                        gw.Spacing = BinaryResources.GetDouble(82)
                    End If


                Else

                    ' In displacement mode the label and tick settings depend on the unit system,
                    ' and the imperial-or-scaled branch puts ULen.Finish into the label. A code
                    ' matching neither case keeps gw.Offset from earlier, and that value is the
                    ' step Ymax is rounded to below.
                    Select Case ulf.UnitSystem
                        Case BinaryResources.GetInt(0)
                            gw.YLabel = TextDecoder.Decode("", 61250)
                            gw.Offset = BinaryResources.GetDouble(9)
                            gw.Spacing = BinaryResources.GetDouble(1)
                            If tb > BinaryResources.GetDouble(85) Then
                                gw.MinValue = BinaryResources.GetDouble(60)
                                gw.MaxValue = BinaryResources.GetDouble(9)
                            End If

                        Case Is >= BinaryResources.GetInt(3)
                            gw.YLabel = "Basal Friction [" & ULen.Finish & TextDecoder.Decode("", 62061)
                            gw.MinValue = BinaryResources.GetDouble(11)
                            gw.MaxValue = BinaryResources.GetDouble(17)
                            If tb > BinaryResources.GetDouble(97) Then
                                gw.Offset = BinaryResources.GetDouble(85)
                                gw.Spacing = BinaryResources.GetDouble(11)
                            End If
                    End Select

                    ' Same round-up-to-next-step rule as the basal case, but using whatever
                    ' gw.Offset holds at this point as the step.
                    gw.Ymax = Int(tb / gw.Offset) * gw.Offset + gw.Offset

                End If

                ' Ymin is forced again after the branches so neither mode can leave a different
                ' lower limit.
                gw.Ymin = BinaryResources.GetDouble(8)

                gw.MinorGridPen = Pens.Black
                gw.MajorGridPen = Pens.Gray
                gw.TickPen = Pens.Gray
                gw.ZeroLinePen = Pens.Black

                gw.ShowPoints = CBool(BinaryResources.GetInt(0))
                gw.AutoScale = CBool(BinaryResources.GetInt(0))
                gw.Enabled = CBool(BinaryResources.GetInt(0))
                gw.Visible = CBool(BinaryResources.GetInt(1))

                gw.ShowLegend = CBool(BinaryResources.GetInt(0))
                gw.ShowTicks = CBool(BinaryResources.GetInt(0))
                gw.DrawCurve = CBool(BinaryResources.GetInt(0))

                gw.AxisPen = Pens.Black
                gw.FramePen = Pens.Black

                ' Visible is reset here in non-basal mode after being set above, so the final
                ' value depends on BasalFS.
                If Not BasalFS Then gw.Visible = CBool(BinaryResources.GetInt(0))

                ' The X range must be final before the axes are drawn, because DrawCloughFS and
                ' every label position below read gw.Xmin and gw.Xmax. Xmax is kept at least at a
                ' resource floor.
                gw.Xmax = Math.Max(gw.Xmax, BinaryResources.GetDouble(236))
                gw.Xmin = BinaryResources.GetDouble(85)
                DrawAxes_Xlog(g, sk, k, x0, y0, gw, Xn, Yn, BinaryResources.GetInt(37), BinaryResources.GetInt(38))

            End If

            Dim sb As Brush = New SolidBrush(Color.Black)
            Dim p As Pen = New Pen(Color.Black)

            Dim st As String = "Clough, et.al."
            Dim xp, yp As Integer
            ' Draws the heading text across the plot width, from x0 to Xn minus a margin.
            DrawStringRectangle(g, st, x0, BinaryResources.GetInt(1), BinaryResources.GetInt(71), Xn - x0 - BinaryResources.GetInt(37),
                                BinaryResources.GetInt(1), BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(1)), lfnt, sb, p)

            If GWinUse Then

                Try
                    ' Each reference curve sits in its own Try, so a failure on one factor does
                    ' not stop the other two or the data series.
                    DrawCloughFS(g, Xn, Yn, gw, BinaryResources.GetDouble(102), ULen, bt, BasalFS, x0, y0,
                                 BinaryResources.GetInt(37), BinaryResources.GetInt(38), sfnt)
                    st = "0.52"
                    ' The label's x is the log distance from Xmin to Xmax times the X scale,
                    ' pulled back by a fixed margin so the text sits at the curve's right end.
                    xp = CInt(x0 + (Math.Log(gw.Xmax, BinaryResources.GetDouble(85)) - Math.Log(gw.Xmin, BinaryResources.GetDouble(85))) * sk - BinaryResources.GetDouble(98))
                    ' The label height uses the curve value at Xmax, converted the same way
                    ' DrawCloughFS converts its points. That way the label lands on its own curve.
                    RHxClough = CloughEQ(gw.Xmax, BinaryResources.GetDouble(102))

                    If Not BasalFS Then
                        RHxClough *= bt / BinaryResources.GetDouble(88)
                        Select Case ULen.UnitSystem
                            Case BinaryResources.GetInt(0)
                                RHxClough *= BinaryResources.GetDouble(95)
                            Case Is >= BinaryResources.GetInt(3)
                                RHxClough *= ULen.Scale

                        End Select
                    End If
                    ' The pixel y maps the value from the top of the axis, (Ymax − value)·YScale.
                    ' Each of the three labels uses a different vertical nudge.
                    yp = CInt(y0 + (gw.Ymax - RHxClough) * k - BinaryResources.GetDouble(367))
                    ' The label is drawn only when both paired range tests of RHxClough against
                    ' gw.Ymax and gw.Ymin match, which keeps off-axis text from being drawn.
                    If If(RHxClough <= gw.Ymax, 0, 1) = BinaryResources.GetInt(1) And If(RHxClough >= gw.Ymin, 0, 1) = BinaryResources.GetInt(1) Then g.DrawString(st, sfnt, sb, CSng(xp), CSng(yp))
                Catch ex As Exception
                End Try

                Try
                    DrawCloughFS(g, Xn, Yn, gw, BinaryResources.GetDouble(52), ULen, bt, BasalFS, x0, y0,
                                 BinaryResources.GetInt(37), BinaryResources.GetInt(38), sfnt)
                    st = "0.74"
                    xp = CInt(x0 + (Math.Log(gw.Xmax, BinaryResources.GetDouble(85)) - Math.Log(gw.Xmin, BinaryResources.GetDouble(85))) * sk - BinaryResources.GetDouble(98))
                    RHxClough = CloughEQ(gw.Xmax, BinaryResources.GetDouble(52))

                    If Not BasalFS Then
                        RHxClough *= bt / BinaryResources.GetDouble(88)
                        Select Case ULen.UnitSystem
                            Case BinaryResources.GetInt(0)
                                RHxClough *= BinaryResources.GetDouble(95)
                            Case Is >= BinaryResources.GetInt(3)
                                RHxClough *= ULen.Scale

                        End Select
                    End If
                    yp = CInt(y0 + (gw.Ymax - RHxClough) * k - BinaryResources.GetDouble(97))
                    If If(RHxClough <= gw.Ymax, 0, 1) = BinaryResources.GetInt(1) And If(RHxClough >= gw.Ymin, 0, 1) = BinaryResources.GetInt(1) Then g.DrawString(st, sfnt, sb, CSng(xp), CSng(yp))
                Catch ex As Exception

                End Try

                Try
                    DrawCloughFS(g, Xn, Yn, gw, BinaryResources.GetDouble(11), ULen, bt, BasalFS, x0, y0,
                                 BinaryResources.GetInt(37), BinaryResources.GetInt(38), sfnt)
                    st = "0.12"
                    xp = CInt(x0 + (Math.Log(gw.Xmax, BinaryResources.GetDouble(85)) - Math.Log(gw.Xmin, BinaryResources.GetDouble(85))) * sk - BinaryResources.GetDouble(98))
                    RHxClough = CloughEQ(gw.Xmax, BinaryResources.GetDouble(11))

                    If Not BasalFS Then
                        RHxClough *= bt / BinaryResources.GetDouble(88)
                        Select Case ULen.UnitSystem
                            Case BinaryResources.GetInt(0)
                                RHxClough *= BinaryResources.GetDouble(95)
                            Case Is >= BinaryResources.GetInt(3)
                                RHxClough *= ULen.Scale

                        End Select
                    End If
                    yp = CInt(y0 + (gw.Ymax - RHxClough) * k - BinaryResources.GetDouble(318))
                    If If(RHxClough <= gw.Ymax, 0, 1) = BinaryResources.GetInt(1) And If(RHxClough >= gw.Ymin, 0, 1) = BinaryResources.GetInt(1) Then g.DrawString(st, sfnt, sb, CSng(xp), CSng(yp))
                Catch ex As Exception

                End Try

            End If
            Try

                ' The red series plots stiffness against db in basal mode or da otherwise, with
                ' Count passed as the last index.
                gp.LinePen.Color = Color.Red

                If BasalFS Then
                    DrawDataSeriesGR(g, Xn, Yn, x0, y0, gp, gw, dc, db, Count, BinaryResources.GetInt(37), BinaryResources.GetInt(38), sfnt)
                Else
                    DrawDataSeriesGR(g, Xn, Yn, x0, y0, gp, gw, dc, da, Count, BinaryResources.GetInt(37), BinaryResources.GetInt(38), sfnt)
                End If

            Catch ex As Exception

            End Try

            Try

                ' sfnt is a ByVal parameter, so replacing it only changes the font used by the
                ' labels below, not the caller's font.
                sfnt = New Font("ariel", BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(0), FontStyle))

                For n = BinaryResources.GetInt(1) To Count


                    st = "0.12"
                    ' Each "Z" label is placed at the log position of that point's stiffness,
                    ' offset left by a fixed margin.
                    xp = CInt(x0 + (Math.Log(dc(n), BinaryResources.GetDouble(85)) - Math.Log(gw.Xmin, BinaryResources.GetDouble(85))) * sk - BinaryResources.GetDouble(324))

                    If Not BasalFS Then
                        RHxClough = da(n)
                    Else
                        RHxClough = db(n)
                    End If

                    st = "Z = " & Math.Round(dd(n), BinaryResources.GetInt(2))
                    sb = New SolidBrush(Color.Red)

                    ' Uses the same top-down pixel mapping as the curve labels, so a label sits
                    ' beside its plotted point. Labels outside the Y range are skipped by the test
                    ' below.
                    yp = CInt(y0 + (gw.Ymax - RHxClough) * k - BinaryResources.GetDouble(85))

                    If If(RHxClough <= gw.Ymax, 0, 1) = BinaryResources.GetInt(1) And If(RHxClough >= gw.Ymin, 0, 1) = BinaryResources.GetInt(1) Then g.DrawString(st, sfnt, sb, CSng(xp), CSng(yp))
                Next
            Catch ex As Exception
            End Try

        End If

        Return

    End Sub

    ''' <summary>
    ''' Samples CloughEQ(D0, Angle) along the X axis and draws the points inside the Y range as one
    ''' black series. Angle is passed to CloughEQ as the factor, and FS arrives as the surface
    ''' height bt. Draw_Clough passes its Xn and Yn as x0 and y0, and its own x0 and y0 as dx0 and
    ''' dy0.
    ''' </summary>
    Public Sub DrawCloughFS(ByRef g As Graphics, ByRef x0 As Integer, ByRef y0 As Integer, ByRef gw As GraphDrawing2.GraphSettings,
                            ByRef Angle As Double, ByRef ULF As ProjectInfoHelper.ProjectInfo2, ByRef FS As Double, ByRef BasalFS As Boolean,
                            ByRef dx0 As Integer, ByRef dy0 As Integer,
                            ByRef particle_per_inch_x As Integer, ByRef particle_per_inch_y As Integer, ByRef gfnt As Font)

        Dim xx(), yy() As Double
        Dim dp As GraphDrawing2.SeriesStyle
        Dim yr As Double

        Dim conv As Double = BinaryResources.GetDouble(9)

        Dim k As Integer

        Dim D0 As Double
        Dim Df As Double = BinaryResources.GetDouble(85)
        Dim ii As Integer
        Dim X00 As Integer

        If Not BasalFS Then
            ' In displacement mode every sampled value is converted with the same height and unit
            ' rule as the labels in Draw_Clough, so curve and label agree.
            conv = FS / BinaryResources.GetDouble(88)
            Select Case ULF.UnitSystem
                Case BinaryResources.GetInt(0)
                    conv *= BinaryResources.GetDouble(95)
                Case Is >= BinaryResources.GetInt(3)
                    conv *= ULF.Scale

            End Select
        End If

        ' k starts at -1 and ends as the last filled index; the arrays grow one slot per accepted
        ' point.
        k = -1
        D0 = BinaryResources.GetDouble(85)
        Df = BinaryResources.GetDouble(85)
        X00 = BinaryResources.GetInt(0)

        ' In basal mode, when Ymax equals a specific value and Angle exactly matches one of two
        ' factors, one point is added without a range test. Sampling then restarts with a
        ' different start, step and inner starting count. Select Case on Double uses exact
        ' equality, so only exact matches take these paths.
        If BasalFS Then
            Select Case Angle
                Case BinaryResources.GetDouble(52)

                    If gw.Ymax = BinaryResources.GetDouble(9) Then
                        k = k + BinaryResources.GetInt(0)
                        D0 = BinaryResources.GetDouble(866)
                        yr = CloughEQ(D0, Angle) * conv
                        ReDim Preserve xx(k), yy(k)
                        xx(k) = D0
                        yy(k) = yr
                        D0 = BinaryResources.GetDouble(87)
                        Df = BinaryResources.GetDouble(85)
                        X00 = BinaryResources.GetInt(16)
                    End If

                Case BinaryResources.GetDouble(102)

                    If gw.Ymax = BinaryResources.GetDouble(9) Then
                        k = k + BinaryResources.GetInt(0)
                        D0 = BinaryResources.GetDouble(867)
                        yr = CloughEQ(D0, Angle) * conv
                        ReDim Preserve xx(k), yy(k)
                        xx(k) = D0
                        yy(k) = yr
                        D0 = BinaryResources.GetDouble(443)
                        Df = BinaryResources.GetDouble(88)
                        X00 = BinaryResources.GetInt(2)
                    End If

            End Select
        End If

        ' Each outer pass steps D0 by Df for a fixed count, then multiplies Df by a fixed factor
        ' and resets the start count. This spaces samples roughly evenly per decade on the log
        ' axis. Exit Do leaves both loops once D0 passes Xmax, and termination relies on Df being
        ' positive.
        Do While D0 <= gw.Xmax

            For ii = X00 To BinaryResources.GetInt(20)

                If D0 > gw.Xmax Then Exit Do

                yr = CloughEQ(D0, Angle) * conv
                ' Points outside the Y range are dropped rather than clipped, so a curve leaving
                ' the plot simply ends at its last in-range sample.
                If If(yr <= gw.Ymax, 0, 1) = BinaryResources.GetInt(1) And If(yr >= gw.Ymin, 0, 1) = BinaryResources.GetInt(1) Then
                    k = k + BinaryResources.GetInt(0)
                    ReDim Preserve xx(k), yy(k)
                    xx(k) = D0
                    yy(k) = yr
                End If

                D0 = D0 + Df

            Next

            Df = Df * BinaryResources.GetDouble(85)
            X00 = BinaryResources.GetInt(0)

        Loop

        Try ' to draw Clough % FS
            ' Draws only when k has reached the resource threshold; the title shows the factor
            ' rounded.
            If k >= BinaryResources.GetInt(0) Then
                GraphDrawing2.DefaultSingleDataSeriesSettings(dp, Color.Black)
                dp.Title = "FS= " & Math.Round(Angle, BinaryResources.GetInt(3))
                dp.LineWidth = BinaryResources.GetInt(1)
                dp.LineColor = Color.Black
                dp.UseBackColor = CBool(BinaryResources.GetInt(1))
                DrawDataSeriesGR(g, x0, y0, dx0, dy0, dp, gw, xx, yy, k, particle_per_inch_x, particle_per_inch_y, gfnt)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds and draws a summary table for one case. Over all stages it finds the lowest
    ''' FS_BasalStability among those with cpExists, the largest Clough_xext and the largest
    ''' Clough_xped among computed stages. Each maximum carries the stiffness and Clough_xear of the
    ''' stage it came from. Comparisons are strict, so on ties the earlier stage wins.
    ''' </summary>
    Public Sub DrawBasalFSsummary(ByRef g As Graphics, ByRef x0 As Integer, ByRef y0 As Integer, ByRef xsList As List(Of StageListHelpers.StageSettings), ByRef ulf As ProjectInfoHelper.ProjectInfo2,
                                  Case_name As String, Profile_font As Font, Table_font As Font)

        Dim n As Integer
        ' The minimum search is seeded with a resource value, so only stages below it are ever
        ' recorded. Each index starts at -1 to mark "not found".
        Dim Minval As Double = BinaryResources.GetDouble(252)
        Dim Muhv As Integer = -1
        Dim MuvVal As Double = BinaryResources.GetDouble(8)
        Dim Mv As Integer = -1
        Dim muhVal As Double = BinaryResources.GetDouble(3)
        Dim hci As Integer = -1

        Dim Rsxext As Double = BinaryResources.GetDouble(3)
        Dim Rsxped As Double = BinaryResources.GetDouble(3)
        Dim Rxear As Double = BinaryResources.GetDouble(3)
        Dim Rhcn As Double = BinaryResources.GetDouble(3)

        Dim sT(,) As String

        For n = BinaryResources.GetInt(1) To xsList.Count - BinaryResources.GetInt(0)


            If xsList(n).cpExists Then
                If xsList(n).FS_BasalStability < Minval Then
                    Muhv = n
                    Minval = xsList(n).FS_BasalStability
                End If
            End If

            If xsList(n).Clough_Computed Then

                If xsList(n).Clough_xext > MuvVal Then
                    Mv = n
                    MuvVal = xsList(n).Clough_xext
                    Rsxext = xsList(n).Clough_Stiffness
                    Rxear = xsList(n).Clough_xear
                End If

                If xsList(n).Clough_xped > muhVal Then
                    hci = n
                    muhVal = xsList(n).Clough_xped
                    Rsxped = xsList(n).Clough_Stiffness
                    Rhcn = xsList(n).Clough_xear
                End If

            End If
        Next

        ' format table
        ReDim sT(BinaryResources.GetInt(18) - 1, BinaryResources.GetInt(2) - 1)

        ' Each row holds a label, a unit or "@" stage tag, and a value column. Value cells are
        ' first filled with dashes so that any result not found still shows as dashes.
        sT(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "Minimum Friction Angle"

        sT(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61649) & ulf.Finish & ")"
        sT(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "Slope Height"
        sT(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = "Slope Angle"
        sT(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = "Safety Factor"
        sT(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = "Friction Angle"
        sT(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = "Average Heave"

        sT(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = "@"
        sT(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = "cm"
        sT(BinaryResources.GetInt(2), BinaryResources.GetInt(0)) = "cm"
        sT(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = "@"
        sT(BinaryResources.GetInt(16), BinaryResources.GetInt(0)) = "Deg"
        sT(BinaryResources.GetInt(17), BinaryResources.GetInt(0)) = "Deg"

        For n = BinaryResources.GetInt(1) To sT.GetUpperBound(BinaryResources.GetInt(1))
            sT(n, BinaryResources.GetInt(3)) = "--------"
        Next

        sT(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = "@"
        ' The stage index is appended after "@" so each row names the stage its extreme came from;
        ' values are rounded for display.
        If Muhv >= BinaryResources.GetInt(1) Then
            sT(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = sT(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) & Muhv
            sT(BinaryResources.GetInt(1), BinaryResources.GetInt(3)) = Math.Round(Minval, BinaryResources.GetInt(2))
        End If

        ' The xext row's companions come from the same stage as the maximum, not from separate
        ' searches.
        If Mv >= BinaryResources.GetInt(1) Then
            sT(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = sT(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) & Mv
            sT(BinaryResources.GetInt(0), BinaryResources.GetInt(3)) = Math.Round(MuvVal, BinaryResources.GetInt(2))
            sT(BinaryResources.GetInt(3), BinaryResources.GetInt(3)) = Math.Round(Rsxext, BinaryResources.GetInt(0))
            sT(BinaryResources.GetInt(2), BinaryResources.GetInt(3)) = Math.Round(Rxear, BinaryResources.GetInt(2))
        End If

        If hci >= BinaryResources.GetInt(1) Then
            sT(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) = sT(BinaryResources.GetInt(15), BinaryResources.GetInt(0)) & hci
            sT(BinaryResources.GetInt(15), BinaryResources.GetInt(3)) = Math.Round(muhVal, BinaryResources.GetInt(2))
            sT(BinaryResources.GetInt(16), BinaryResources.GetInt(3)) = Math.Round(Rsxped, BinaryResources.GetInt(2))
            sT(BinaryResources.GetInt(17), BinaryResources.GetInt(3)) = Math.Round(Rhcn, BinaryResources.GetInt(2))

        End If

        ' Table drawing failures are swallowed, so a bad table leaves the rest of the page intact.
        Try

            Call DrawTableGR(g, CBool(BinaryResources.GetInt(0)), BinaryResources.GetInt(3), BinaryResources.GetInt(3), BinaryResources.GetInt(0),
                             x0, y0, sT, CBool(BinaryResources.GetInt(0)), TextDecoder.Decode("", 61110) & Case_name,
                             BinaryResources.GetInt(21), BinaryResources.GetInt(2103), Profile_font, Table_font, CBool(BinaryResources.GetInt(1)))
        Catch ex As Exception

        End Try

    End Sub

End Module
