' Draws the 2D result diagrams and value labels along a pile with GDI+, fills sample results, and
' rebuilds and renders the pile and soil 3D objects with OpenGL. Draw_Along_Points and both label
' routines map stations to pixels in the same way. Each point is the station position plus a value
' term and an Offset term. In Draw_Along_Points and PlotValuesLocalMaximaMin both terms are turned
' perpendicular to the line between the end stations. Draw_Along_Points strokes or fills the
' diagram path and then calls PlotValuesLocalMaximaMin when Show_MinMaxB is set. On the 3D side,
' updateGraphics3D and updateGraphics3Ddeformed clear and rebuild graphicObjects, and
' renderGraphics3D draws that list.
Imports System.Drawing
Imports DeepExLink.MODgraphs
Imports CROSS_CORRELATION_CORE
Imports CROSS_CORRELATION_CORE.MOD_HelicalPileResults
Imports CROSS_CORRELATION_CORE.MOD_HelicalPileResults.StressPoint
Imports CROSS_CORRELATION_CORE.MOD_HelicalPileResults.StressPointRES
Imports HelixPile.MODgraphs
Imports OpenTK
Imports OpenTK.Graphics.OpenGL
Imports CROSS_CORRELATION_CORE.MODgraphs

Partial Module MOD_PileClass

    Partial Public Class Pile

        Sub Draw_Along_Points(ByRef g As Graphics, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, MyPen As Pen, ByRef Offset As Double, ByRef VALI() As Double, ByRef VALJ() As Double, ByVal iR As Integer, MyUnit As String, ByRef OptTypeValSwitch As Boolean, ByRef Show_MinMaxB As Boolean, OptFill As Boolean)
            Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
            '................disegna i diagrammi
            Dim i As Integer, Nsteps As Integer
            Dim X2 As Integer, Y2 As Integer, X1 As Integer, Y1 As Integer, X3 As Integer, Y3 As Integer

            Dim MyFillBrushTr As New SolidBrush(Color.Black)
            Dim myFillNoBrush As New SolidBrush(Color.Black)
            ' Model to pixels: a station maps to Xo + (X - Xmin)*ScaleX and Yo + (Ymax -
            ' Z)*ScaleY, so a larger Z draws higher on screen. For example, Xo = 50, Xmin = 0, X =
            ' 2 and ScaleX = 10 give 70. Values go to pixels through SCLDraw alone, while Offset
            ' is in model units and goes through ScaleX and ScaleY.
            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale

            Dim gpBody As New Drawing2D.GraphicsPath
            Try
                'ora disegna i punti superiori e inferiori
                Nsteps = VALI.GetUpperBound(0)
                ' The angle FindAnglefromX returns for the last and first stations is turned by a
                ' quarter turn. Every point below is the base point plus (value*SCLDraw +
                ' Offset*scale) times (-cos, +sin) of that angle. If the result is π, a positive
                ' value moves the point right by value*SCLDraw pixels and leaves Y unchanged.
                Dim StartingAngle As Double = FindAnglefromX(W.X(Nsteps), W.Z(Nsteps), W.X(0), W.Z(0))
                StartingAngle += Math.PI / 2

                If OptFill Then
                    i = 0
                    Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                    X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - Offset * Math.Cos(StartingAngle) * ScaleX)
                Else
                    i = 1
                    Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALI(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                    X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALI(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                End If
                For i = 0 To Nsteps
                    Y1 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALI(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                    X1 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALI(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                    gpBody.AddLine(X2, Y2, X1, Y1)

                    Y3 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALJ(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                    X3 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                    gpBody.AddLine(X1, Y1, X3, Y3)

                    ' The J point is carried forward, so the next station's first segment starts
                    ' from it.
                    X2 = X3
                    Y2 = Y3
                Next i
                ' Dropping back to the baseline at the last station, followed by CloseFigure
                ' returning to the starting baseline point, gives the closed polygon that FillPath
                ' needs.
                If OptFill Then
                    i = Nsteps
                    Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                    X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - Offset * Math.Cos(StartingAngle) * ScaleX)
                    gpBody.AddLine(X1, Y1, X2, Y2)
                End If
                If OptFill Then gpBody.CloseFigure()

                If OptFill Then
                    ' Alpha has a floor of 25: a transparency level of 10 becomes 25, while 120
                    ' stays 120.
                    Dim alpha As Integer = CInt(Math.Max(ShowTransparentLevel, 25))
                    MyFillBrushTr.Color = ReturnColor(ShowTransparentModel, alpha, MyFillBrush.Color)
                    g.FillPath(MyFillBrushTr, gpBody)
                End If
                ' The outline is drawn in both modes, after the fill, so it stays on top of it.
                g.DrawPath(MyPen, gpBody)


            Catch ex As Exception

            Finally
                ' Finally releases the GDI objects created here. Any exception, such as a CInt
                ' overflow from an extreme value, is swallowed by the empty Catch, and since the
                ' path is only filled and drawn at the end, such a failure leaves no diagram.
                gpBody.Dispose()
                MyFillBrushTr.Dispose()
                myFillNoBrush.Dispose()
                MyFont.Dispose()
            End Try
            '-------------------------------------

            If Show_MinMaxB Then
                ' Labels are drawn after the diagram and outside the Try. PlotValuesLocalMaximaMin
                ' traps its own exceptions.
                PlotValuesLocalMaximaMin(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, MyPen, Offset, VALI, VALJ, iR, MyUnit, OptTypeValSwitch)

            End If


        End Sub
        ''' <summary>
        ''' Labels values with the same peak or discontinuity rules as PlotValuesLocalMaximaMin.
        ''' Here the value displacement of a label is applied along X only, without rotation, and
        ''' only the Offset term follows StartingAngle. Being Shared, it reads no instance members
        ''' and draws with MyFontSmall.
        ''' </summary>
        Public Shared Sub PlotValuesLocalMaximaMin_Perp(ByRef g As Graphics, ByRef W As MOD_HelicalPileResults.StressPoint, MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, MyPen As Pen, ByRef Offset As Double, ByRef VALI() As Double, ByRef VALJ() As Double, ByVal iR As Integer, ByRef MyUnit As String, ByRef OptTypeValSwitch As Boolean)

            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale
            Dim i As Integer, X2 As Integer, Y2 As Integer
            Dim MyStringTMP As String, Nsteps As Integer
            Dim OptVisible As Boolean
            Try
                ' Nsteps comes from W.Z here, so VALI and VALJ need at least as many entries as
                ' W.Z. Otherwise an index error is caught silently and the remaining labels are
                ' skipped.
                Nsteps = W.Z.GetUpperBound(0)
                Dim StartingAngle As Double = FindAnglefromX(W.X(Nsteps), W.Z(Nsteps), W.X(0), W.Z(0))
                StartingAngle += Math.PI / 2
                If Not OptTypeValSwitch Then
                    For i = 1 To Nsteps - 1
                        ' A station is labeled only when |VALI| is strictly greater than both
                        ' neighbours, so plateaus and the two end stations never qualify. For
                        ' example, VALI = 1, 4, 4, 2 has no peak because 4 is not greater than 4.
                        If Math.Abs(VALI(i)) > Math.Abs(VALI(i - 1)) And Math.Abs(VALI(i)) > Math.Abs(VALI(i + 1)) Then
                            ' At station 1 the peak must also exceed the magnitude of the J value
                            ' at station 0, matching the end-value test below.
                            If i <> 1 Or Math.Abs(VALI(i)) > Math.Abs(VALJ(i - 1)) Then

                                Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                                X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALI(i) * SCLDraw - Offset * ScaleX * Math.Cos(StartingAngle))
                                MyStringTMP = Math.Round(VALI(i), iR) & MyUnit
                                g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)

                            End If
                        End If
                    Next
                    If Not OptVisible Then
                        i = 0
                        Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                        X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw - Offset * ScaleX * Math.Cos(StartingAngle))
                        ' The start label appears only when VALJ(0) is nonzero and at least as
                        ' large in magnitude as VALI(1).
                        If VALJ(i) <> 0 And Math.Abs(VALJ(0)) >= Math.Abs(VALI(1)) Then
                            MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                        End If
                        i = Nsteps
                        Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                        X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw - Offset * ScaleX * Math.Cos(StartingAngle))
                        If VALJ(i) <> 0 Then
                            MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                        End If
                    Else
                        If VALI(0) <> 0 Then
                            i = 0
                            Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                            X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw - Offset * ScaleX * Math.Cos(StartingAngle))
                            MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                        End If
                        i = Nsteps
                        Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                        X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw - Offset * ScaleX * Math.Cos(StartingAngle))
                        If VALJ(i) <> 0 Then
                            MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                        End If

                    End If
                Else
                    i = 0

                    Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                    X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw - Offset * ScaleX * Math.Cos(StartingAngle))
                    MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                    g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)

                    For i = 1 To Nsteps - 1
                        ' This is an exact Double comparison, so values that differ only by
                        ' rounding noise still get two labels, each rounded to iR decimals.
                        If VALI(i) <> VALJ(i) Then
                            Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                            X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALI(i) * SCLDraw - Offset * ScaleX * Math.Cos(StartingAngle))
                            MyStringTMP = Math.Round(VALI(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                            Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                            X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw - Offset * ScaleX * Math.Cos(StartingAngle))
                            MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                        End If
                    Next
                    i = Nsteps
                    Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + Offset * Math.Sin(StartingAngle) * ScaleY)
                    X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALI(i) * SCLDraw - Offset * ScaleX * Math.Cos(StartingAngle))
                    MyStringTMP = Math.Round(VALI(i), iR) & MyUnit
                    g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                End If

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Places value labels at the same rotated positions the diagram uses, so each label sits
        ''' at its curve point. OptTypeValSwitch False selects peak labels and True selects
        ''' discontinuity labels. Exceptions are caught and dropped, keeping whatever labels were
        ''' drawn before the failure.
        ''' </summary>
        Sub PlotValuesLocalMaximaMin(ByRef g As Graphics, ByRef W As MOD_HelicalPileResults.StressPoint, MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, MyPen As Pen, ByRef Offset As Double, ByRef VALI() As Double, ByRef VALJ() As Double, ByVal iR As Integer, ByRef MyUnit As String, ByRef OptTypeValSwitch As Boolean)

            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale
            Dim i As Integer, X2 As Integer, Y2 As Integer
            Dim MyStringTMP As String, Nsteps As Integer
            Dim ValMinIN As Boolean

            Try
                Dim RelOffset As Integer
                Dim posYvalmax As Double
                Nsteps = W.Z.GetUpperBound(0)
                Dim StartingAngle As Double = FindAnglefromX(W.X(Nsteps), W.Z(Nsteps), W.X(0), W.Z(0))
                StartingAngle += Math.PI / 2
                Dim VALmin As Double

                If Not OptTypeValSwitch Then
                    For i = 1 To Nsteps - 1
                        ' The peak test is the same as in the Perp variant: the magnitude must be
                        ' strictly above both neighbours.
                        If Math.Abs(VALI(i)) > Math.Abs(VALI(i - 1)) And Math.Abs(VALI(i)) > Math.Abs(VALI(i + 1)) Then
                            RelOffset = 0
                            VALmin = VALI(i)
                            posYvalmax = W.Z(i)
                            ' At station 1, VALJ(0) replaces the peak when it is larger in
                            ' magnitude. It is then labeled at station 0's depth and raised 20
                            ' pixels, because RelOffset is subtracted from Y, while X still comes
                            ' from station 1. For example, VALJ(0) = -9 and VALI(1) = 6 give the
                            ' label -9 at Z(0).
                            If i = 1 Then
                                If Math.Abs(VALJ(0)) > Math.Abs(VALmin) Then
                                    VALmin = VALJ(0)
                                    posYvalmax = W.Z(0)
                                    RelOffset = 20
                                End If
                            End If
                            Y2 = CInt(Yo + (MyG.Ymax - posYvalmax) * ScaleY - RelOffset + VALmin * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                            X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALmin * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)

                            MyStringTMP = Math.Round(VALmin, iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                            ' Records that at least one peak was labeled, which selects between
                            ' the two end-label branches below.
                            ValMinIN = True
                        End If
                    Next
                    ' No strict interior peak was found, for example with a monotonic VALI = 1, 2,
                    ' 3, 4. The nonzero end J values are labeled, then the interior J value with
                    ' the largest magnitude, if it exceeds both ends.
                    If Not ValMinIN Then
                        i = 0

                        Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALJ(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                        X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                        If VALJ(i) <> 0 Then

                            MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                        End If

                        VALmin = Math.Abs(VALJ(i))
                        i = Nsteps


                        Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALJ(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                        X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                        If VALJ(i) <> 0 Then

                            MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)

                        End If
                        ' VALmin now holds the larger end magnitude, which is the threshold the
                        ' interior search must beat.
                        VALmin = Math.Max(Math.Abs(VALJ(i)), VALmin)

                        Dim idmax As Integer = -1
                        ' The strict > keeps the first station holding the maximum. For example,
                        ' VALJ = 2, -5, 3, 1 starts the threshold at 2, picks k = 1 at 5, and
                        ' rejects k = 2 at 3, so -5 is labeled at station 1.
                        For k As Integer = 1 To Nsteps - 1
                            If Math.Abs(VALJ(k)) > VALmin Then
                                idmax = k
                                VALmin = Math.Abs(VALJ(k))
                            End If
                        Next
                        ' idmax stays -1 when no interior magnitude exceeds both ends. Because k
                        ' starts at 1, a value greater than 0 means one was found.
                        If idmax > 0 Then
                            i = idmax

                            Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALJ(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                            X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                            If VALJ(i) <> 0 Then

                                MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                                g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)

                            End If
                        End If


                    Else
                        ' After peaks were labeled, the end labels are still drawn. The start
                        ' label is gated on VALI(0) being nonzero but prints VALJ(0).
                        If VALI(0) <> 0 Then

                            i = 0
                            Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALJ(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                            X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                            MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)

                        End If
                        i = Nsteps
                        Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALJ(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                        X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                        If VALJ(i) <> 0 Then

                            MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)

                        End If
                    End If
                Else
                    i = 0

                    Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALJ(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                    X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                    MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                    g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)

                    For i = 1 To Nsteps - 1
                        If VALI(i) <> VALJ(i) Then
                            Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALI(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                            X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALI(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                            MyStringTMP = Math.Round(VALI(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                            Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALJ(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                            X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALJ(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                            MyStringTMP = Math.Round(VALJ(i), iR) & MyUnit
                            g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                        End If
                    Next
                    i = Nsteps
                    Y2 = CInt(Yo + (MyG.Ymax - W.Z(i)) * ScaleY + VALI(i) * SCLDraw * Math.Sin(StartingAngle) + Offset * Math.Sin(StartingAngle) * ScaleY)
                    X2 = CInt(Xo + (W.X(i) - MyG.Xmin) * ScaleX - VALI(i) * SCLDraw * Math.Cos(StartingAngle) - Offset * Math.Cos(StartingAngle) * ScaleX)
                    MyStringTMP = Math.Round(VALI(i), iR) & MyUnit
                    g.DrawString(MyStringTMP, MyFontSmall, Brushes.Black, X2, Y2)
                End If

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Overwrites every element of W.PYpileRES with synthetic results. Moment follows one full
        ''' sine period of amplitude 40, shear falls linearly from nmemb/2 to -nmemb/2, and DX falls
        ''' from 2 to 0. Top and bottom ends get equal values, so no jumps appear. For example,
        ''' upper bound 4 and element 1 give moment 40, shear 1 and DX 1.5. With upper bound 0 the
        ''' divisions become 0/0 and yield NaN.
        ''' </summary>
        Public Sub PassSampleDataToMomentShearDX(ByRef W As MOD_HelicalPileResults.StressPoint)
            Dim i As Integer
            Dim nmemb As Integer = W.PYpileRES.GetUpperBound(0)
            For i = 0 To nmemb

                W.PYpileRES(i).MTOP_XX = 40 * Math.Sin(i / nmemb * 2 * Math.PI)
                W.PYpileRES(i).MBOT_XX = W.PYpileRES(i).MTOP_XX

                W.PYpileRES(i).VTOP_XX = nmemb / 2 - i
                W.PYpileRES(i).VBOT_XX = W.PYpileRES(i).VTOP_XX
                W.PYpileRES(i).DX = 2 - 2 * i / nmemb
            Next
        End Sub

        ''' <summary>
        ''' Draws each soil object's wire and then its surface. The surface is textured when design
        ''' section currentDS is calculated and the object has texture coordinates, and drawn with
        ''' opacity otherwise. The texture coordinate array client state is enabled only around the
        ''' textured call, so it is not left on for later draws.
        ''' </summary>
        Public Sub renderSoilFemGraphics(currentDS)
            If Me.graphicObjects3dSoil.Count = 0 Then Return
            For in_gr As Integer = 0 To Me.graphicObjects3dSoil.Count - 1
                Me.graphicObjects3dSoil(in_gr).drawWire()

                If MOD_3D_Project.DesignSections(currentDS).IsCalculated And Not IsNothing(Me.graphicObjects3dSoil(in_gr).texcoords) Then
                    GL.EnableClientState(ArrayCap.TextureCoordArray)
                    Me.graphicObjects3dSoil(in_gr).drawGraphicsTexture(1)
                    GL.DisableClientState(ArrayCap.TextureCoordArray)
                Else
                    Me.graphicObjects3dSoil(in_gr).drawGraphicsOpacity(1)
                End If

            Next


        End Sub

        ''' <summary>
        ''' Returns the reciprocal of the largest absolute DX, DY or DZ over all points of stage
        ''' stg, so multiplying by it brings the largest displacement to magnitude 1. For example, a
        ''' largest |DZ| of 0.04 gives 25. When every displacement is zero it returns 0 instead of
        ''' dividing.
        ''' </summary>
        Public Function getDispScale(stg)
            Dim dispSc As Double = 0
            For pt = 0 To Me.MyRes.StressPoints(stg).PYpileRES.GetUpperBound(0)
                dispSc = Math.Max(dispSc, (Math.Abs(Me.MyRes.StressPoints(stg).PYpileRES(pt).DX)))
                dispSc = Math.Max(dispSc, (Math.Abs(Me.MyRes.StressPoints(stg).PYpileRES(pt).DY)))
                dispSc = Math.Max(dispSc, (Math.Abs(Me.MyRes.StressPoints(stg).PYpileRES(pt).DZ)))
            Next

            If dispSc = 0 Then Return 0 Else Return 1 / dispSc
        End Function

        ''' <summary>
        ''' Draws each object in graphicObjects as wire and then surface. The two update methods
        ''' below clear and rebuild this list.
        ''' </summary>
        Public Sub renderGraphics3D()
            For in_gr As Integer = 0 To Me.graphicObjects.Count - 1
                Me.graphicObjects(in_gr).drawWire()
                Me.graphicObjects(in_gr).drawGraphics()

            Next

        End Sub

        ''' <summary>
        ''' Clears graphicObjects first, so repeated updates do not stack old objects. It then hands
        ''' the centre, scale and stage to the helical or non-helical deformed builder.
        ''' </summary>
        Public Sub updateGraphics3Ddeformed(xc, yc, zc, scale, istg)

            Me.graphicObjects.Clear()
            If IsHelical() Then
                update3DhelicalDeformed(xc, yc, zc, scale, istg)
            Else
                update3dnonhelicaldeformed(xc, yc, zc, scale, istg)
            End If
        End Sub
        ''' <summary>
        ''' Uses the same clear-then-rebuild sequence as the deformed version, passing wireOffset to
        ''' the undeformed builder.
        ''' </summary>
        Public Sub updateGraphics3D(xc, yc, zc, wireOffset)
            Me.graphicObjects.Clear()
            If IsHelical() Then
                update3Dhelical(xc, yc, zc, wireOffset)
            Else
                update3dNonhelical(xc, yc, zc, wireOffset)
            End If
        End Sub
    End Class

End Module
