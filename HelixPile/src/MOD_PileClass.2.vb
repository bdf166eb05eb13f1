' Draws a side graph of geotechnical capacity against elevation for load case MyN, inset at the
' right edge of an existing elevation drawing whose scales come from MyGS. The sign of
' MyRes.Fx(MyN) selects compression or tension data, and that choice sets the axis label, the axis
' maximum and which capacity arrays are plotted. The X range is sized to the largest plotted
' value, snapped to grid spacing chosen by unit system, and then mapped onto MyWidth pixels.
' Distances along the pile are converted to elevations so the curves line up with the main
' drawing. The curves are registered with PileResultsTracking, and vertical reference lines for
' the applied load and structural capacities are drawn last, all controlled by DrawMyResults and
' ModMain.DrawResultsSettings at indexes 26, 28, 37, 38 and 41.
Partial Module MOD_PileClass
    Partial Public Class Pile


        ''' <summary>
        ''' SCLy is pixels per elevation unit shared with the main drawing, Xo and Yo are its pixel
        ''' origin, and MyWidth is the pixel width given to this inset; Ymin and Ymax are copied
        ''' from MyGS so both graphs share one elevation axis.
        ''' </summary>
        Public Sub DrawDepthCapGraph(ByRef MyN As Integer, ByRef g As System.Drawing.Graphics, MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection)
            ' Any runtime error jumps to Err_, skipping the remaining curves but still attempting
            ' the vertical reference lines.
            On Error GoTo Err_
            '************************************************************************************************************
            'Setup new graph for this plot
            '************************************************************************************************************
            Dim GS As New GraphDrawing2.GraphSettings
            Dim Xmax, Xmin As Double
            Dim ResultString As String
            Dim xloc, yloc As Integer
            ResultString = "Comp. GEO Cap."
            'this implies fx is in compression
            If MyRes.Fx(MyN) >= 0 Then
                ' The axis maximum must cover every value that may be drawn: the capacity curve,
                ' the single-value geotechnical capacity, the optional ultimate curve and the
                ' applied load itself.
                Xmax = GeometryHelpers.Array_FindMax(MyRes.FdepthCOMP)
                Xmax = Math.Max(Xmax, MyRes.PultGEO(MyN))
                If DrawMyResults(41) Then Xmax = Math.Max(Xmax, GeometryHelpers.Array_FindMax(MyRes.FdepthCOMP_ULT))
                Xmax = Math.Max(Xmax, MyRes.Fx(MyN))
            Else
                Xmax = GeometryHelpers.Array_FindMax(MyRes.FdepthTEN)
                Xmax = Math.Max(Xmax, MyRes.PultGEOtension(MyN))
                ' Tension loads are negative, so the absolute value keeps the axis on the positive
                ' side.
                Xmax = Math.Max(Xmax, Math.Abs(MyRes.Fx(MyN)))
                ResultString = "Tension GEO Cap."
            End If
            ' Lateral P-Y results widen the axis only when present for this load case.
            If MyRes.PYresponse IsNot Nothing AndAlso MyRes.PYresponse(MyN).P IsNot Nothing Then
                Dim TempMax As Double = GeometryHelpers.Array_FindMax(MyRes.PYresponse(MyN).P)
                Xmax = Math.Max(Xmax, TempMax)
            End If
            If DrawMyResults(37) Then Xmax = Math.Max(Xmax, MyRes.PallSTR(MyN))
            If DrawMyResults(38) Then Xmax = Math.Max(Xmax, MyRes.PultSTR(MyN))
            GS.Xmax = Xmax
            GS.Xmin = 0
            'set up reasonable grid spacing
            GS.MinValue = 10
            GS.MaxValue = 5
            ' Unit systems at or above US get spacing 50/10, Metric gets 10/5, and any other value
            ' keeps the defaults set just above.
            Select Case MyInfo.UnitSystem
                Case SegmentalJointTools.eUnitSystem.Metric
                    Xmin = 0
                    GS.MinValue = 10
                    GS.MaxValue = 5
                Case Is >= SegmentalJointTools.eUnitSystem.US
                    Xmin = 0
                    GS.MinValue = 50
                    GS.MaxValue = 10
            End Select
            'adjust this to the nearest major grid markers
            GS.Xmax = Int(Xmax / GS.MaxValue) * GS.MaxValue
            If GS.Xmax < Xmax Then
                GS.Xmax += GS.MaxValue
            End If
            'make sure we don't have TOO many grid lines in terms of x
            'this loop just double the grid size until we have a manageable number of grid lines
            If (Xmax - Xmin) / GS.MinValue > 5 Then
                ' Continuing the metric 123 case: 123/10 = 12.3, so spacing becomes 20/10 and Xmax
                ' rounds up to 140; 140/20 = 7 gives 40/20 and Xmax 160; 160/40 = 4 ends the loop.
                ' Only the local Xmin and Xmax change here, not GS.Xmax.
                Do While (Xmax - Xmin) / GS.MinValue > 5
                    GS.MinValue *= 2
                    GS.MaxValue *= 2
                    ' Xmin snaps outward to a multiple of MinValue; since Xmin is 0 here it stays
                    ' 0.
                    If -Int(Math.Abs(Xmin / GS.MinValue)) * GS.MinValue <> Xmin Then
                        Xmin = -Int(Math.Abs(Xmin / GS.MinValue)) * GS.MinValue - GS.MinValue
                    Else
                        Xmin = -Int(Math.Abs(Xmin / GS.MinValue)) * GS.MinValue
                    End If
                    If Int(Xmax / GS.MinValue) * GS.MinValue <> Xmax Then
                        Xmax = Int(Xmax / GS.MinValue) * GS.MinValue + GS.MinValue
                    Else
                        Xmax = Int(Xmax / GS.MinValue) * GS.MinValue
                    End If
                Loop
            End If
            'now adjust the xmax because for columns it is nice to put the column  on a grid line
            GS.Xmax = (Math.Abs((GS.Xmax - GS.Xmin) / GS.MinValue) - Int(((GS.Xmax - GS.Xmin) / GS.MinValue))) * GS.MinValue + GS.Xmax
            'set up DRAWING parameters
            GS.FramePen = New Pen(Color.Black)
            GS.FramePen.Width = 1

            GS.ShowGrid = False

            'major grid also represents the axis markers
            GS.MinorGridPen = New Pen(Color.DarkGray)
            GS.MinorGridPen.Width = 1
            GS.ZeroLinePen = New Pen(Color.LightGray)
            GS.ZeroLinePen.Width = 1
            'minor grid will give the vertical light grey lines
            GS.MajorGridPen = New Pen(Color.LightGray)
            GS.MajorGridPen.Width = 1
            GS.TickPen = New Pen(Color.DarkGray)
            GS.TickPen.Width = 1
            GS.SelectedIndex = 3
            GS.ShowLegend = True

            'length of the major tick marks in pixels
            GS.PlotWidth = 8
            GS.PlotHeight = 10

            '************************** Axis and grids ********************
            GS.ShowPoints = True
            GS.Enabled = True
            GS.ShowFill = True
            GS.ShowBorder = True

            GS.AutoScale = False
            GS.Visible = False
            GS.AbsoluteLabels = True
            GS.ShowAxisNames = False

            GS.DrawCurve = True
            GS.XLabel = ResultString & MyInfo.UnitF
            GS.YScale = SCLy
            GS.ShowGrid = False
            GS.ReverseXAxis = False
            GS.Ymax = MyGS.Ymax
            GS.Ymin = MyGS.Ymin
            GS.HasCustomPosition = True
            ' Puts the inset's left edge MyWidth pixels plus a 30 pixel margin left of the
            ' project's right boundary, using the main graph's Xmin and XScale; its top aligns
            ' with elevation MyPile.Z.
            xloc = Xo + (DS.ProjectInfo.Right - MyGS.Xmin) * MyGS.XScale - 30
            xloc = xloc - MyWidth
            yloc = Yo + (MyInfo.Top - MyPile.Z) * SCLy
            GS.CustomPosition.X = xloc
            GS.CustomPosition.Y = yloc
            'find where we keep the x-axis in terms of "depth" which
            'will correspond to where we keep the Z-axis otherwise
            Dim ZdepthOffSet As Double = (MyGS.Xmin + ((xloc - Xo)) / MyGS.XScale)

            'setup the new scale
            GS.XScale = MyWidth / (GS.Xmax - GS.Xmin)
            If MyRes.Fx(MyN) < 0 Then
                GS.XLabel = "Tension GEO Cap." & MyInfo.UnitF
            End If
            ' The axis is drawn 20 pixels above the inset's top.
            Call DrawXAxis(g, xloc, yloc - 20, GS, MyFontTitle, MyFont)

            'setup values in terms of pile depth instead of actual depth.
            Dim UB As Integer = MyRes.Zdepth.GetUpperBound(0)
            Dim ZdepthPile(UB) As Double 'Pile depth, up to 0'
            For i As Integer = 0 To UB
                ' Converts distance along the pile to elevation using the inclination in degrees;
                ' at 90 the drop equals Zdepth, and Z 100, Zdepth 10 at 60 degrees gives 100 -
                ' 8.66 = 91.34.
                ZdepthPile(i) = MyPile.Z - MyRes.Zdepth(i) * Math.Sin(MyPile.Angle * Math.PI / 180)
            Next
            'Draw the GEO cap
            If MyRes.Fx(MyN) >= 0 Then
                ' The ultimate curve (setting 41) is drawn before the allowable curve (setting
                ' 28), so the allowable curve lies over it.
                If DrawMyResults(41) Then
                    Draw_NewSingleArrayGraph(g, MyRes.FdepthCOMP_ULT, ZdepthPile, 1, GS, ModMain.DrawResultsSettings(41), GS.XScale, xloc, Xo, Yo, False, "", 2, DrawResultsSettings(41).FillBrush, False, GS, 2, MyFont)
                    Call MOD_PileResultsTracker.PileResultsTracking.SetFromGEOULT(MyN, Me, MyGS, ZdepthOffSet, Xo, Yo, GS, False)
                End If
                Draw_NewSingleArrayGraph(g, MyRes.FdepthCOMP, ZdepthPile, 1, GS, ModMain.DrawResultsSettings(28), GS.XScale, xloc, Xo, Yo, False, "", 2, DrawResultsSettings(28).FillBrush, False, GS, 2, MyFont)

                ' Each drawn curve is registered with the tracker using the same GS and offset;
                ' the final argument is False in this branch and True in the tension branch.
                Call MOD_PileResultsTracker.PileResultsTracking.SetFromGEOALL(MyN, Me, MyGS, ZdepthOffSet, Xo, Yo, GS, False)
            Else
                'Tension loads
                If DrawMyResults(41) Then
                    Draw_NewSingleArrayGraph(g, MyRes.FdepthTEN_ULT, ZdepthPile, 1, GS, ModMain.DrawResultsSettings(41), GS.XScale, xloc, Xo, Yo, False, "", 2, DrawResultsSettings(41).FillBrush, False, GS, 2, MyFont)
                    Call MOD_PileResultsTracker.PileResultsTracking.SetFromGEOULT(MyN, Me, MyGS, ZdepthOffSet, Xo, Yo, GS, True)
                End If
                Draw_NewSingleArrayGraph(g, MyRes.FdepthTEN, ZdepthPile, 1, GS, ModMain.DrawResultsSettings(28), GS.XScale, xloc, Xo, Yo, False, "", 2, DrawResultsSettings(28).FillBrush, False, GS, 2, MyFont)

                Call MOD_PileResultsTracker.PileResultsTracking.SetFromGEOALL(MyN, Me, MyGS, ZdepthOffSet, Xo, Yo, GS, True)

            End If

' Reached both by normal fall-through and by an error jump, so the reference lines are attempted
' in either case.
Err_:
            Dim Xarr(1) As Double, yarr(1) As Double
            ' Each reference line is a two-point vertical segment from MyPile.Z to the elevation
            ' of the last Zdepth entry at one constant X.
            yarr(0) = MyPile.Z
            yarr(1) = ZdepthPile(UB) 'Pile depth
            If DrawMyResults(26) Then
                ' The absolute value puts a tension load on the same positive axis as the tension
                ' capacities.
                Xarr(0) = Math.Abs(MyRes.Fx(MyN))
                Xarr(1) = Xarr(0)
                Draw_NewSingleArrayGraph(g, Xarr, yarr, 1, GS, ModMain.DrawResultsSettings(26), GS.XScale, xloc, Xo, Yo, True, "", 2, Brushes.LightBlue, False, GS, 2, MyFont)
            End If
            If DrawMyResults(37) Then
                Xarr(0) = Math.Abs(MyRes.PallSTR(MyN))
                Xarr(1) = Xarr(0)
                Draw_NewSingleArrayGraph(g, Xarr, yarr, 1, GS, ModMain.DrawResultsSettings(37), GS.XScale, xloc, Xo, Yo, True, "", 2, Brushes.LightBlue, False, GS, 2, MyFont)
            End If
            If DrawMyResults(38) Then
                Xarr(0) = Math.Abs(MyRes.PultSTR(MyN))
                Xarr(1) = Xarr(0)
                Draw_NewSingleArrayGraph(g, Xarr, yarr, 1, GS, ModMain.DrawResultsSettings(38), GS.XScale, xloc, Xo, Yo, True, "", 2, Brushes.LightBlue, False, GS, 2, MyFont)
            End If

        End Sub

    End Class
End Module
