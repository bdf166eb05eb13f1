' Draws a load versus settlement (P-y) chart for one design stage of the pile onto a Graphics
' surface, and sizes the result panels. DrawSettlementPY_Graph places the chart beside the pile
' drawing so settlement shares the pile's depth scale, while DrawSettlementPY_GraphOnly draws it
' at a given origin inside a given box. Both fill a local GraphSettings with an x range from the
' stage's loads and capacities and a y range from SettlementPY_ReturnYmax. They then draw the
' axes, the optional load-test curve, each visible settlement-criterion curve with its ultimate
' marker, the design capacity marker and finally the computed response curve.
' SetGraphPositionsFromRight computes panel widths from the space right of the first anchor.
Option Strict Off
Option Explicit On

Partial Module MOD_PileClass
    Partial Public Class Pile


        ''' <summary>
        ''' Draws stage MyN's chart with its right edge 30 px left of the project's right border and
        ''' its origin at the pile head depth. MyHeight is ByRef: it is first raised to at least the
        ''' pile length times MyGS.YScale to set the y scale, then overwritten with the pile length
        ''' times SCLy, and the caller sees that value.
        ''' </summary>
        Public Sub DrawSettlementPY_Graph(ByRef MyN As Integer, ByRef g As Graphics, MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyHeight As Integer, ByVal AddYtitle As Integer)
            ' Any runtime error, such as an index past the end of a stage, result or criteria
            ' array, jumps to L0, leaving a partly drawn chart and no message.
            On Error GoTo L0
            'This routine draws p-y curve
            'Y ymax is also adjusted based on the PY curve
            Dim P         As GraphDrawing2.GraphSettings
            Dim Xmin      As Double
            Dim SR        As GraphDrawing2.SeriesStyle
            Dim MyScale   As Double
            Dim myXMAX    As Double
            Dim MyString  As String
            Dim MyYmax    As Double
            Dim ShowComp  As Boolean
            Dim MyPMAX    As Double
            Dim MyXo, MyYo As Integer
            'SettlementPY_ReturnYmax function will have to check the P-y curve as well
            MyYmax = DS.Stages(MyN).GeneralInfo.Settlement_Ymax
            ' The settlement limit is the smaller of the stage's stored limit and the value
            ' SettlementPY_ReturnYmax computes from the criteria curves.
            MyYmax = Math.Min(SettlementPY_ReturnYmax(MyN, DS), MyYmax)  'THIS WILL CHECK P-Y

            '1. results first
            MyString = "Compression P"
            ' myXMAX starts at the peak computed response load, and MyPMAX, 25% above it, later
            ' caps capacity-driven ranges; a peak of 80 gives a cap of 100.
            MyPMAX = Array_FindMax(MyRes.PYresponse(MyN).P)
            myXMAX = MyPMAX
            MyPMAX = 1.25 * MyPMAX
            ShowComp = False

            'check to make sure if tension then do not draw compressin P

            If MyRes.Fx(MyN) >= 0 Then
                ' ShowComp true means the chart is drawn for tension and uplift: either Fx is
                ' negative, or Fx is not negative but the tension load is larger in size, e.g. Fx
                ' 50 with FxTension -70.
                If Math.Abs(MyRes.FxTension(MyN)) > Math.Abs(MyRes.Fx(MyN)) Then ShowComp = True
            Else
                'sign flipped, only tension
                ShowComp = True
            End If

            ' Compression range: the larger of the peak depth capacity and PultGEO, capped at
            ' MyPMAX, then widened for the ultimate depth curve when flags 41 and 28 are both set
            ' and always widened to include the applied load Fx.
            If ShowComp = False Then
                myXMAX = Array_FindMax(MyRes.FdepthCOMP)
                'the largest capacity in the depth or geosolve
                myXMAX = System.Math.Max(myXMAX, MyRes.PultGEO(MyN))
                myXMAX = System.Math.Min(myXMAX, MyPMAX)
                If DrawMyResults(41) And DrawMyResults(28) Then myXMAX = System.Math.Max(myXMAX, Array_FindMax(MyRes.FdepthCOMP_ULT))
                myXMAX = System.Math.Max(myXMAX, MyRes.Fx(MyN))
            Else
                ' Tension range: peak tension depth capacity capped at MyPMAX, then widened to the
                ' magnitude of Fx.
                MyString = "Tension T"
                myXMAX = Array_FindMax(MyRes.FdepthTEN)
                myXMAX = System.Math.Min(myXMAX, MyPMAX)
                myXMAX = System.Math.Max(myXMAX, System.Math.Abs(MyRes.Fx(MyN)))
            End If

            ' MyPmin keeps the lowest load-test settlement value, which later lets the uplift axis
            ' extend below -MyYmax.
            Dim MyPmin As Double = 0.0#
            ' Only a stage linked to a load test, with at least one load-test record, widens the
            ' range to that test's peak load.
            If DS.Stages(MyN).LoadTestIndex >= 0 Then
                If MOD_LoadTest.LoadTestRecords.Length > 0 Then
                    Dim R As Double
                    R = Array_FindMax(MOD_LoadTest.LoadTestRecords(DS.Stages(MyN).LoadTestIndex).PY.P)
                    myXMAX = System.Math.Max(myXMAX, R)
                    MyPmin = Array_FindMin(MOD_LoadTest.LoadTestRecords(DS.Stages(MyN).LoadTestIndex).PY.y)
                End If
            End If

            ' The range always covers the whole computed response curve, and covers the allowable
            ' and ultimate structural loads when their flags 37 and 38 are set.
            myXMAX = System.Math.Max(myXMAX, Array_FindMax(MyRes.PYresponse(MyN).P))
            If DrawMyResults(37) Then myXMAX = System.Math.Max(myXMAX, MyRes.PallSTR(MyN))
            If DrawMyResults(38) Then myXMAX = System.Math.Max(myXMAX, MyRes.PultSTR(MyN))

            P.Xmax = myXMAX
            P.Xmin = 0.0#
            P.MinValue = 10.0#
            P.MaxValue = 5.0#
            Xmin = 0.0#

            ' MinValue is the major tick step and MaxValue the step Xmax is rounded up to; unit
            ' system 1 starts at 10 and 5, system 2 and above at 50 and 10.
            Select Case MyInfo.UnitSystem
                Case 1
                    Xmin = 0.0#
                    P.MinValue = 10.0#
                    P.MaxValue = 5.0#
                    P.Spacing = 0.25
                    P.Offset = 1.0#
                Case Is >= 2
                    Xmin = 0.0#
                    P.MinValue = 50.0#
                    P.MaxValue = 10.0#
                    MyScale = UnitConvert(1).Dx / (UnitConvert(MyInfo.UnitSystem - 1).Dx)
                    P.Offset = 2.5 * MyScale
                    P.Visible = Not (0.5 * MyScale = 0#)
                    P.Spacing = 0.5
                    P.Offset = 1.0#
            End Select
            ' Rounds Xmax up to a multiple of MaxValue: myXMAX 83 with step 5 gives Int(16.6)*5 =
            ' 80, which is below 83, so Xmax becomes 85.
            P.Xmax = Int(myXMAX / P.MaxValue) * P.MaxValue
            If P.Xmax < myXMAX Then P.Xmax += P.MaxValue
            MyHeight = System.Math.Max(MyHeight, (MyPile.Lfree + MyPile.Lfix) * MyGS.YScale)
            ' Doubles both steps until at most five major steps cover the range, rounding myXMAX
            ' up to each new step. With myXMAX 300 and step 10: step 20 keeps 300, step 40 rounds
            ' it to 320 (8 steps), step 80 leaves 4 steps and stops.
            If (myXMAX - Xmin) / P.MinValue > 5 Then
                While (myXMAX - Xmin) / P.MinValue > 5
                    P.MinValue *= 2
                    P.MaxValue *= 2
                    ' Xmin is 0 here, so it stays 0; a negative Xmin would move down to the next
                    ' multiple of the step, since -Int(Abs(...)) never gives a positive value.
                    If (-Int(Math.Abs(Xmin / P.MinValue))) * P.MinValue <> Xmin Then
                        Xmin = ((-Int(Math.Abs(Xmin / P.MinValue))) * P.MinValue) - P.MinValue
                    Else
                        Xmin = (-Int(Math.Abs(Xmin / P.MinValue))) * P.MinValue
                    End If
                    If Int(myXMAX / P.MinValue) * P.MinValue <> myXMAX Then
                        myXMAX = (Int(myXMAX / P.MinValue) * P.MinValue) + P.MinValue
                    Else
                        myXMAX = Int(myXMAX / P.MinValue) * P.MinValue
                    End If
                End While
            End If
            ' Adds the fractional part of (Xmax - Xmin)/MinValue, times MinValue, to Xmax; when
            ' the span is a whole number of steps Xmax stays unchanged.
            P.Xmax = ((Math.Abs((P.Xmax - P.Xmin) / P.MinValue) - Int((P.Xmax - P.Xmin) / P.MinValue)) * P.MinValue) + P.Xmax
            ' Fixed style for the chart: thin frame, tick and grid pens, no grid, points and
            ' legend shown, autoscale off, axis names shown.
            P.FramePen = New Pen(Color.Black)
            P.FramePen.Width = 1
            P.ShowGrid = False
            P.MinorGridPen = New Pen(Color.DarkGray)
            P.MinorGridPen.Width = 1
            P.ZeroLinePen = New Pen(Color.LightGray)
            P.ZeroLinePen.Width = 1
            P.MajorGridPen = New Pen(Color.LightGray)
            P.MajorGridPen.Width = 1
            P.TickPen = New Pen(Color.DarkGray)
            P.TickPen.Width = 1
            P.SelectedIndex = 3
            P.ShowLegend = True
            P.PlotWidth = 8
            P.PlotHeight = 10
            P.ShowPoints = True
            P.Enabled = True
            P.ShowFill = True
            P.ShowBorder = True
            P.AutoScale = False
            P.Visible = False
            P.AbsoluteLabels = True
            P.ShowAxisNames = True
            P.DrawCurve = True

            P.XLabel = MyString & " (" & MyInfo.UnitF & ")"

            'added to draw results from top, scale Y refers to screen not value
            'Used to be (MyGS.Ymax - MyGS.Ymin) in denominator
            MyScale = MyHeight / MyYmax
            ' Pixels per unit of settlement, so the full MyHeight spans 0 to MyYmax.
            P.YScale = MyScale


            P.ShowGrid = False

            P.ReverseXAxis = False
            P.Ymax = MyYmax

            ' Uplift runs downward from 0 to Ymin, the lower of the load test's minimum and
            ' -MyYmax, floored to a multiple of Offset. With MyPmin -3.4, MyYmax 2 and Offset 1,
            ' Ymin is -4 because Int floors, and the scale is recomputed over that span.
            If ShowComp Then
                P.Ymax = 0.0#
                P.Ymin = System.Math.Min(MyPmin, -MyYmax)
                P.Ymin = P.Offset * Int(P.Ymin / P.Offset)

                MyScale = MyHeight / (P.Ymax - P.Ymin)
                P.YScale = MyScale

            Else
                P.Ymin = 0.0#
            End If
            P.HasCustomPosition = True
            P.YLabel = "Settlement" & " (" & MyInfo.UnitD & ")"

            'Convert current location of screen to Pile's x-y

            With DS.ProjectInfo
                ' Screen x of the project's right border converted with the section graph's scale,
                ' less a 30 px margin; subtracting MyWidth below gives the chart's left edge.
                MyXo = Xo + (.Right - MyGS.Xmin) * MyGS.XScale - 30
            End With

            ' This replaces MyHeight after the y scale has already been derived from its earlier
            ' value, so the new value only reaches the caller.
            MyHeight = (MyPile.Lfix + MyPile.Lfree) * SCLy

            MyXo = MyXo - MyWidth
            P.CustomPosition.X = MyXo    'location of drawing (0,0)
            With MyInfo

                ' Screen y of the pile head: the project top minus the pile's Z, scaled by SCLy
                ' and offset from Yo.
                MyYo = Yo + (.Top - MyPile.Z) * SCLy

                P.CustomPosition.Y = MyYo    'location of drawing (0,0)
                P.DrawCurve = False
                If ShowComp Then
                    ' For uplift the drawing origin moves up by the pixel height of the whole y
                    ' span, YScale times (Ymax - Ymin).
                    P.CustomPosition.Y = MyYo - (P.YScale * (P.Ymax - P.Ymin))
                End If


                ' Pixels per load unit, so Xmin to Xmax fills MyWidth.
                P.XScale = MyWidth / (P.Xmax - P.Xmin)
                If ShowComp = False Then
                    ' The x axis sits 20 px plus AddYtitle above the origin; the two branches
                    ' differ only in the y label.
                    DrawXAxis(g, MyXo, (MyYo - 20 - AddYtitle), P, MyFontTitle, MyFont)
                    DrawYAxis(g, MyXo, MyYo, P, MyFontTitle, MyFont, 2)
                Else
                    P.YLabel = "Uplift" & " (" & MyInfo.UnitD & ")"
                    DrawXAxis(g, MyXo, (MyYo - 20 - AddYtitle), P, MyFontTitle, MyFont)
                    DrawYAxis(g, MyXo, MyYo, P, MyFontTitle, MyFont, 2)

                End If
            End With

            ' The load-test curve is drawn only when flag 36 is set, records exist and the stage's
            ' index lies within the record array.
            If DrawMyResults(36) Then
                If IsNothing(MOD_LoadTest.LoadTestRecords) = False Then
                    Dim MyIndex As Integer = DS.Stages(MyN).LoadTestIndex

                    If MyIndex >= 0 And MyIndex <= MOD_LoadTest.LoadTestRecords.GetUpperBound(0) Then
                        Draw_NewSingleArrayGraph(g, MOD_LoadTest.LoadTestRecords(MyIndex).PY.P, MOD_LoadTest.LoadTestRecords(MyIndex).PY.y, 1.0#, P, DrawResultsSettings(36), P.XScale, MyXo, Xo, MyYo, False, "", 0, Brushes.LightBlue, False, P, 2, MyFont)
                    End If
                End If
            End If
            Dim I As Integer
            ' One curve per criterion index; PileSettlementCriteria must have an entry for every
            ' index of PY, otherwise the error handler ends the drawing.
            If IsNothing(MyRes.PYcriteria) = False Then
                If IsNothing(MyRes.PYcriteria(MyN).PY) = False Then
                    SR.LineWidth = 0
                    SR.ShowSymbols = True
                    For I = 0 To MyRes.PYcriteria(MyN).PY.GetUpperBound(0)
                        If PileSettlementCriteria(I).IsVisible And PileSettlementCriteria(I).IsActive Then
                            DefaultSingleDataSeriesSettings(SR, PileSettlementCriteria(I).MyColor)
                            ' LineWidth goes back to 0 here because the marker step below sets it
                            ' to 3 on the shared SR for the previous criterion.
                            SR.LineWidth = 0
                            SR.LineColor = PileSettlementCriteria(I).MyColor
                            SR.LinePen.Color = PileSettlementCriteria(I).MyColor
                            SR.FillArea = False
                            SR.Priority = 0
                            Draw_NewSingleArrayGraph(g, MyRes.PYcriteria(MyN).PY(I).P, MyRes.PYcriteria(MyN).PY(I).y, 1.0#, P, SR, P.XScale, MyXo, Xo, MyYo, False, "", 2, Brushes.LightBlue, False, P, 2, MyFont)
                            If MyRes.PYcriteria(MyN).HasPult(I) Then
                                SR.LineWidth = 3
                                SR.MarkerSize = 5
                                ' The marker label is the criterion name between line breaks,
                                ' drawn with the force and displacement units.
                                MyString = vbCrLf & PileSettlementCriteria(I).Name & vbCrLf


                                Draw_NewSingleMarker(g, MyRes.PYcriteria(MyN).Pult(I), MyRes.PYcriteria(MyN).yUlt(I), 1.0#, P, SR, P.XScale, MyXo, Xo, MyYo, False, MyInfo.UnitF, 0, MyInfo.UnitD, P, 2, MyFont, True, MyString)
                            End If
                        End If
                    Next
                    ' The design capacity marker reuses SR as the last visible criterion left it,
                    ' or its initial state when none were drawn.
                    If MyRes.PYcriteria(MyN).PallGEO > 0 Then
                        MyString = vbCrLf & "      Design capacity"
                        Draw_NewSingleMarker(g, MyRes.PYcriteria(MyN).PallGEO, MyRes.PYcriteria(MyN).yALLGEO, 1.0#, P, SR, P.XScale, MyXo, Xo, MyYo, False, MyInfo.UnitF, 0, MyInfo.UnitD, P, 2, MyFont, True, MyString)

                    End If
                End If
            End If
            ' The computed response curve is drawn last, over the criteria and load-test curves.
            Draw_NewSingleArrayGraph(g, MyRes.PYresponse(MyN).P, MyRes.PYresponse(MyN).y, 1.0#, P, DrawResultsSettings(24), P.XScale, MyXo, Xo, MyYo, False, "", 2, Brushes.LightBlue, False, P, 2, MyFont)


            Dim YYmin As Integer
            ' Screen y of the top of the y range, given to the results tracker together with the
            ' chart settings and origins.
            YYmin = MyYo - P.YScale * P.Ymax


            MOD_PileResultsTracker.PileResultsTracking.SetFromDY(MyN, Me, P, MyXo, Xo, YYmin, P)

            Dim MyX(1) As Double, Myy(1) As Double
            If DrawMyResults(37) Then
                ' Vertical line at the structural allowable load: Myy(0) keeps its initial 0 and
                ' Myy(1) is the response curve's last settlement, and Abs keeps a negative value
                ' on the positive x axis.
                MyX(0) = Math.Abs(MyRes.PallSTR(MyN))
                MyX(1) = MyX(0)
                Myy(1) = MyRes.PYresponse(MyN).y(MyRes.PYresponse(MyN).y.GetUpperBound(0))
                Draw_NewSingleArrayGraph(g, MyX, Myy, 1.0#, P, DrawResultsSettings(37), P.XScale, MyXo, Xo, MyYo, False, "", 0, Brushes.LightBlue, False, P, 2, MyFont)
            End If

            If DrawMyResults(38) Then
                ' Same vertical line for the ultimate structural load, reusing the two arrays.
                MyX(0) = Math.Abs(MyRes.PultSTR(MyN))
                MyX(1) = MyX(0)
                Myy(1) = MyRes.PYresponse(MyN).y(MyRes.PYresponse(MyN).y.GetUpperBound(0))
                Draw_NewSingleArrayGraph(g, MyX, Myy, 1.0#, P, DrawResultsSettings(38), P.XScale, MyXo, Xo, MyYo, False, "", 0, Brushes.LightBlue, False, P, 2, MyFont)
            End If

            Exit Sub
L0:
        End Sub

        ''' <summary>
        ''' Draws the chart alone with its origin at (Xo, Yo), treating MyWidth and MyHeight as
        ''' right and bottom pixel coordinates: the x scale spans MyWidth - Xo and the y scale
        ''' MyHeight - Yo. It never flips to an uplift axis, hides axis names and draws the
        ''' load-test curve whenever a linked record exists.
        ''' </summary>
        Public Sub DrawSettlementPY_GraphOnly(ByRef MyN As Integer, ByRef g As Graphics, MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByVal AddYtitle As Integer)
            On Error GoTo L0
            Dim P         As GraphDrawing2.GraphSettings
            Dim Xmin      As Double
            Dim Ymax      As Double
            Dim SR        As GraphDrawing2.SeriesStyle
            Dim MyScale   As Double
            Dim myXMAX    As Double
            Dim MyString  As String
            Dim MyXo, MyYo As Integer

            Ymax = DS.Stages(MyN).GeneralInfo.Settlement_Ymax

            ' Ymax comes straight from SettlementPY_ReturnYmax, which is never below the stored
            ' limit, so the tallest criterion curve fits.
            Ymax = SettlementPY_ReturnYmax(MyN, DS)  'THIS WILL CHECK P-Y


            myXMAX = Array_FindMax(MyRes.PYresponse(MyN).P)
            'the largest capacity in the depth or geosolve
            If MyRes.Fx(MyN) >= 0 Then
                ' Unlike DrawSettlementPY_Graph there is no 1.25 cap: compression uses the depth
                ' capacity, PultGEO and Fx, and tension uses the tension depth capacity,
                ' PultGEOtension and the size of Fx.
                myXMAX = Array_FindMax(MyRes.FdepthCOMP)
                myXMAX = System.Math.Max(myXMAX, MyRes.PultGEO(MyN))
                myXMAX = System.Math.Max(myXMAX, MyRes.Fx(MyN))
            Else
                myXMAX = Array_FindMax(MyRes.FdepthTEN)
                myXMAX = System.Math.Max(myXMAX, MyRes.PultGEOtension(MyN))

                myXMAX = System.Math.Max(myXMAX, Math.Abs(MyRes.Fx(MyN)))
            End If

            If DS.Stages(MyN).LoadTestIndex >= 0 Then
                Dim R As Double
                ' A linked load test widens the range to its peak load.
                R = Array_FindMax(MOD_LoadTest.LoadTestRecords(DS.Stages(MyN).LoadTestIndex).PY.P)
                myXMAX = System.Math.Max(myXMAX, R)
            End If


            P.Xmax = myXMAX
            P.Xmin = 0.0#
            P.MinValue = 10.0#
            P.MaxValue = 5.0#
            Xmin = 0.0#

            Select Case MyInfo.UnitSystem
                Case 1
                    Xmin = 0.0#
                    P.MinValue = 10.0#
                    P.MaxValue = 5.0#
                    P.Spacing = 0.25
                    P.Offset = 1.0#
                Case Is >= 2
                    Xmin = 0.0#
                    P.MinValue = 50.0#
                    P.MaxValue = 10.0#
                    MyScale = UnitConvert(1).Dx / (UnitConvert(MyInfo.UnitSystem - 1).Dx)
                    P.Offset = 2.5 * MyScale
                    P.Visible = Not (0.5 * MyScale = 0#)
            End Select
            ' Same rounding of Xmax and step doubling as in DrawSettlementPY_Graph.
            P.Xmax = Int(myXMAX / P.MaxValue) * P.MaxValue
            If P.Xmax < myXMAX Then P.Xmax += P.MaxValue


            If (myXMAX - Xmin) / P.MinValue > 5 Then
                While (myXMAX - Xmin) / P.MinValue > 5
                    P.MinValue *= 2
                    P.MaxValue *= 2
                    If (-Int(Math.Abs(Xmin / P.MinValue))) * P.MinValue <> Xmin Then
                        Xmin = ((-Int(Math.Abs(Xmin / P.MinValue))) * P.MinValue) - P.MinValue
                    Else
                        Xmin = (-Int(Math.Abs(Xmin / P.MinValue))) * P.MinValue
                    End If
                    If Int(myXMAX / P.MinValue) * P.MinValue <> myXMAX Then
                        myXMAX = (Int(myXMAX / P.MinValue) * P.MinValue) + P.MinValue
                    Else
                        myXMAX = Int(myXMAX / P.MinValue) * P.MinValue
                    End If
                End While
            End If

            P.FramePen = New Pen(Color.Black)
            P.FramePen.Width = 1
            P.ShowGrid = False
            P.MinorGridPen = New Pen(Color.DarkGray)
            P.MinorGridPen.Width = 1
            P.ZeroLinePen = New Pen(Color.LightGray)
            P.ZeroLinePen.Width = 1
            P.MajorGridPen = New Pen(Color.LightGray)
            P.MajorGridPen.Width = 1
            P.TickPen = New Pen(Color.DarkGray)
            P.TickPen.Width = 1
            P.SelectedIndex = 3
            P.ShowLegend = True
            P.PlotWidth = 8
            P.PlotHeight = 10
            P.ShowPoints = True
            P.Enabled = True
            P.ShowFill = True
            P.ShowBorder = True
            P.AutoScale = False
            P.Visible = False
            P.AbsoluteLabels = True
            P.ShowAxisNames = False
            P.DrawCurve = True

            P.XLabel = "Compression load P" & " (" & MyInfo.UnitF & ")"

            'added to draw results from top, scale Y refers to screen not value
            'Used to be (MyGS.Ymax - MyGS.Ymin) in denominator
            MyScale = (MyHeight - Yo) / Ymax
            ' Pixels per unit of settlement over the box height MyHeight - Yo; settlement runs
            ' from 0 down to Ymax.
            P.YScale = MyScale


            P.ShowGrid = False

            P.ReverseXAxis = False
            P.Ymax = Ymax
            P.Ymin = 0.0#
            P.HasCustomPosition = True
            P.YLabel = "Settlement" & " (" & MyInfo.UnitD & ")"

            'Convert current location of screen to Pile's x-y

            MyXo = Xo

            P.CustomPosition.X = MyXo    'location of drawing (0,0)
            MyYo = Yo
            P.CustomPosition.Y = MyYo    'location of drawing (0,0)
            P.DrawCurve = False

            ' Pixels per load unit over the box width MyWidth - Xo.
            P.XScale = (MyWidth - Xo) / (P.Xmax - P.Xmin)
            ' The x axis is raised AddYtitle px above the origin, with no extra 20 px gap.
            DrawXAxis(g, MyXo, MyYo - AddYtitle, P, MyFontTitle, MyFont)
            DrawYAxis(g, MyXo, MyYo, P, MyFontTitle, MyFont, 2)


            If IsNothing(MOD_LoadTest.LoadTestRecords) = False Then
                Dim MyIndex As Integer = DS.Stages(MyN).LoadTestIndex

                If MyIndex >= 0 And MyIndex <= MOD_LoadTest.LoadTestRecords.GetUpperBound(0) Then
                    Draw_NewSingleArrayGraph(g, MOD_LoadTest.LoadTestRecords(MyIndex).PY.P, MOD_LoadTest.LoadTestRecords(MyIndex).PY.y, 1.0#, P, DrawResultsSettings(36), P.XScale, MyXo, Xo, MyYo, False, "", 0, Brushes.LightBlue, False, P, 2, MyFont)
                End If
            End If
            Dim I As Integer
            If IsNothing(MyRes.PYcriteria) = False Then
                If IsNothing(MyRes.PYcriteria(MyN).PY) = False Then
                    SR.LineWidth = 0
                    SR.ShowSymbols = True
                    For I = 0 To MyRes.PYcriteria(MyN).PY.GetUpperBound(0)
                        If PileSettlementCriteria(I).IsVisible And PileSettlementCriteria(I).IsActive Then
                            DefaultSingleDataSeriesSettings(SR, PileSettlementCriteria(I).MyColor)
                            SR.LineWidth = 0
                            SR.LineColor = PileSettlementCriteria(I).MyColor
                            SR.LinePen.Color = PileSettlementCriteria(I).MyColor
                            SR.FillArea = False
                            SR.Priority = 0
                            Draw_NewSingleArrayGraph(g, MyRes.PYcriteria(MyN).PY(I).P, MyRes.PYcriteria(MyN).PY(I).y, 1.0#, P, SR, P.XScale, MyXo, Xo, MyYo, False, "", 2, Brushes.LightBlue, False, P, 2, MyFont)
                            If MyRes.PYcriteria(MyN).HasPult(I) Then
                                SR.LineWidth = 3
                                SR.MarkerSize = 5
                                ' This label has no trailing line break, unlike the one in
                                ' DrawSettlementPY_Graph.
                                MyString = vbCrLf & PileSettlementCriteria(I).Name

                                Draw_NewSingleMarker(g, MyRes.PYcriteria(MyN).Pult(I), MyRes.PYcriteria(MyN).yUlt(I), 1.0#, P, SR, P.XScale, MyXo, Xo, MyYo, False, MyInfo.UnitF, 0, MyInfo.UnitD, P, 2, MyFont, True, MyString)
                            End If
                        End If
                    Next
                    If MyRes.PYcriteria(MyN).PallGEO > 0 Then

                        MyString = vbCrLf & "Design capacity"
                        Draw_NewSingleMarker(g, MyRes.PYcriteria(MyN).PallGEO, MyRes.PYcriteria(MyN).yALLGEO, 1.0#, P, SR, P.XScale, MyXo, Xo, MyYo, False, MyInfo.UnitF, 0, MyInfo.UnitD, P, 2, MyFont, True, MyString)

                    End If
                End If
            End If
            ' The response curve is drawn last, on top of the other curves.
            Draw_NewSingleArrayGraph(g, MyRes.PYresponse(MyN).P, MyRes.PYresponse(MyN).y, 1.0#, P, DrawResultsSettings(24), P.XScale, MyXo, Xo, MyYo, False, "", 2, Brushes.LightBlue, False, P, 2, MyFont)


            Exit Sub
L0:
        End Sub

        ''' <summary>
        ''' Sets panel widths from the pixel distance between the first anchor's X and the project's
        ''' right border. With a 500 px distance, SplitWidth is 380 and Width1 340; when flag 39 is
        ''' set, the section is calculated and the first anchor is helical with torque calculated,
        ''' Width1 becomes 165 and Width2 89, with minimums of 70 and 50. Otherwise Width2 is left
        ''' as passed.
        ''' </summary>
        Public Sub SetGraphPositionsFromRight(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef Width1 As Integer, ByRef Width2 As Integer, ByRef MyDR() As Boolean)

            ' The Double product is converted to Integer by rounding, and 120 px are reserved
            ' outside the panels.
            Dim SplitWidth As Integer = (DS.ProjectInfo.Right - DS.Anchors3(0).MyPile.X) * MyGS.XScale
            SplitWidth = SplitWidth - 120

            Width1 = SplitWidth - 40
            Width1 = System.Math.Max(Width1, 70)

            If MyDR(39) And DS.IsCalculated AndAlso DS.Anchors3(0).IsHelical Then
                If DS.Anchors3(0).MyRes.TorqueIsCalculated Then
                    Width1 = 0.5 * SplitWidth - 25
                    Width2 = 0.3 * SplitWidth - 25
                    Width1 = System.Math.Max(Width1, 70)
                    Width2 = System.Math.Max(Width2, 50)
                End If
            End If


        End Sub


        ''' <summary>
        ''' Returns the stored settlement limit raised to the largest second y value, y(1), among
        ''' the stage's criteria curves, e.g. limit 1.0 with y(1) values 0.5 and 1.5 gives 1.5. Each
        ''' criterion's y array needs at least two entries, and with no criteria the stored limit is
        ''' returned.
        ''' </summary>
        Public Function SettlementPY_ReturnYmax(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection) As Double
            'April 3rd, 2013
            Dim Ymax  As Double
            Dim I     As Integer
            Ymax = DS.Stages(MyN).GeneralInfo.Settlement_Ymax
            If IsNothing(MyRes.PYcriteria) = False AndAlso IsNothing(MyRes.PYcriteria(MyN).PY) = False Then
                For I = 0 To MyRes.PYcriteria(MyN).PY.GetUpperBound(0)
                    If IsNothing(MyRes.PYcriteria(MyN).PY) = False Then
                        Ymax = System.Math.Max(Ymax, MyRes.PYcriteria(MyN).PY(I).y(1))
                    End If
                Next
            End If
            SettlementPY_ReturnYmax = Ymax
        End Function
    End Class
End Module
