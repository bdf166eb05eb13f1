Partial Module CostReports


    ''' <summary>
    ''' Turns the city's material figure into a multiplier. The chosen figure is read as a
    ''' percentage (divided by 100), optionally scaled by M_Global, then raised by the sum of the
    ''' enabled P_Cont, P_MOB and P_Over percentages. Example: M_mat 120 gives 1.2; with M_Global
    ''' 1.1 that becomes 1.32; with P_Cont 10 and P_MOB 5 enabled the factor is 1.15, so the result
    ''' is 1.518.
    ''' </summary>
    Function Get_Mmat(ByRef a As CostInputs) As Double
        Dim iq As Double
        ' Use_total_M selects M_Tot over M_mat; either one is divided by 100 in the same way.
        If (a.Use_total_M = True) Then
            iq = a.CityCST.M_Tot / 100
        Else
            iq = a.CityCST.M_mat / 100
        End If
        If (a.Include_MGlobal) Then
            iq = iq * a.M_Global
        End If
        ' jp starts at zero, so with no flag set the final factor is exactly 1 and iq is returned
        ' as computed above.
        Dim jp As Double
        If (a.Include_Cont = True) Then
            jp = jp + a.P_Cont
        End If
        If (a.Include_MOB = True) Then
            jp = jp + a.P_MOB
        End If
        If (a.Include_Over = True) Then
            jp = jp + a.P_Over
        End If

        ' The percentages are added before they are applied, not compounded: 10 and 5 give a
        ' factor of 1.15, not 1.10 × 1.05 = 1.155.
        jp = 1 + jp / 100
        iq = iq * jp

        Return iq

    End Function
    ''' <summary>
    ''' Writes a block of stage totals as multi-line text at (xv0, yv0) when a.jh is set, and a
    ''' fixed notice in its place otherwise. Every figure is preceded by the currency designation of
    ''' the first CostInputs entry, so that collection must hold at least one element before this
    ''' runs.
    ''' </summary>
    Sub DRAW_COST_ESTIMATION(ByRef a As StageListHelpers.StageSettings, ByRef g As Graphics, ByRef xv0 As Integer, ByRef yv0 As Integer, ByRef EXCTl_FOrm As CountryLookup.ProjectModel)

        Dim blackPen As New Pen(Drawing.Color.Black)
        blackPen.Width = 0.04
        Dim FontCT As New Font("Arial", 8, FontStyle.Regular)
        Dim Brushstg As New Drawing.SolidBrush(Drawing.Color.Black)
        Dim BAK_COLOR As New Drawing.SolidBrush(Drawing.Color.Black)
        Dim strtxt As String


        Dim sw As String = EXCTl_FOrm.CostInputs(0).CUR.DES


        ' a.jh alone decides between the figures and the notice; nothing else about the stage is
        ' checked.
        If (a.jh) Then
            strtxt = "Total Nr. of units:  "
            strtxt = strtxt + "Total Nr. of units:  " + sw + CStr(Math.Round(a.PileLayerData.Factor1, 0)) + "  "
            ' Area figures are rounded to whole numbers with Math.Round, which rounds halves to
            ' even: 12.5 shows as 12 and 13.5 as 14.
            strtxt = strtxt + vbNewLine + "Total Gross Area:  " + sw + CStr(Math.Round(a.PileLayerData.Factor7, 0)) + "  "
            strtxt = strtxt + vbNewLine + "Total Appartment Area:  " + sw + CStr(Math.Round(a.PileLayerData.Factor38, 0)) + "  "
            strtxt = strtxt + vbNewLine + "Total Balcony Area:  " + sw + CStr(Math.Round(a.PileLayerData.Factor53, 0)) + "  "
            strtxt = strtxt + vbNewLine + "Total Garage Area:  " + sw + CStr(Math.Round(a.PileLayerData.Factor59, 0)) + "  "
            strtxt = strtxt + vbNewLine + "Total Parking Area:  " + sw + CStr(Math.Round(a.PileLayerData.Factor68, 0)) + "  "
            strtxt = strtxt + vbNewLine + "Total Common Area:  " + sw + CStr(Math.Round(a.PileLayerData.Factor75, 0)) + "  "
            strtxt = strtxt + vbNewLine + "Total Lawns  Area:  " + sw + CStr(Math.Round(a.PileLayerData.Factor106, 0)) + "  "

            ' Only the total cost keeps one decimal, and it is followed by the Panel text of
            ' GeneralInfo.
            strtxt = strtxt + vbNewLine + "Total Cost :  " + sw + CStr(Math.Round(a.PileLayerData.Factor2, 1)) + "  " + EXCTl_FOrm.GeneralInfo.Panel + ".  "
        Else
            strtxt = "UNAVALABLE FUNCTION, CALC AND SHOW BUILDING UNITS  WORKED OUT AND ESTHETICS IS REQUIRED"
        End If


        Dim x1 As Integer
        x1 = xv0

        ' DrawString honours the vbNewLine breaks, so the whole block is drawn in a single call
        ' with its top-left corner at (x1, yv0), in Arial 8 black.
        g.DrawString(strtxt, FontCT, Brushstg, x1, yv0)



    End Sub
    ''' <summary>
    ''' Fills msg as a grid of 10 rows: column 0 holds the row captions and column ii + 1 holds
    ''' stage ii of cl. The array is reallocated here, so anything msg held before the call is
    ''' discarded.
    ''' </summary>
    Sub Cost_PrepareSummaryTable(ByRef msg(,) As String, ByRef cl As List(Of StageListHelpers.StageSettings), ByRef CC As CostInputs, ByRef show_cur As Boolean, ByRef EXCTl_FOrm As ProjectInfoHelper.ProjectInfo2)

        Dim cc0 As Integer


        Dim cc1 As Integer = cl.Count - 1

        Dim ii As Integer

        ' Rows 0 to 9 by columns 0 to cl.Count. For example, three stages give msg(9, 3), which is
        ' 10 × 4 cells. An empty list gives cc1 = -1 and a single caption column, and the loop
        ' below then does nothing.
        ReDim msg(9, cc1 + 1)
        msg(0, 0) = "Property/Unit"

        ' The two caption sets differ only in rows 1 and 2; rows 3 to 9 are identical in both
        ' branches.
        If (show_cur = False) Then
            msg(1, 0) = "Unit Cost[" + CC.CUR.DES
            msg(2, 0) = "Area [" + CC.CUR.DES
            msg(3, 0) = "Parking Area [" + CC.CUR.DES
            msg(4, 0) = "Balcony Area [" + CC.CUR.DES
            msg(5, 0) = "Garege Area [" + CC.CUR.DES
            msg(6, 0) = "Commom Area [" + CC.CUR.DES
            msg(7, 0) = "Landscape Area [" + CC.CUR.DES
            msg(8, 0) = "Lawn Area [" + CC.CUR.DES

            msg(9, 0) = CC.CUR.DES + "[" + EXCTl_FOrm.Panel + "]/Unit"
        Else
            msg(1, 0) = "Cost/Unit [" + CC.CUR.DES
            msg(2, 0) = "Area  [" + CC.CUR.DES
            msg(3, 0) = "Parking Area [" + CC.CUR.DES
            msg(4, 0) = "Balcony Area [" + CC.CUR.DES
            msg(5, 0) = "Garege Area [" + CC.CUR.DES
            msg(6, 0) = "Commom Area [" + CC.CUR.DES
            msg(7, 0) = "Landscape Area [" + CC.CUR.DES
            msg(8, 0) = "Lawn Area [" + CC.CUR.DES
            msg(9, 0) = CC.CUR.DES + "[" + EXCTl_FOrm.Panel + "]/Unit"
        End If

        For ii = 0 To cc1
            ' The column is offset by one because column 0 holds the captions.
            cc0 = ii + 1
            msg(0, cc0) = cl.Item(ii).Name
            ' Each Math.Round result is a Double stored into a String cell, so the cell holds the
            ' default text of the rounded value: 1234.6 becomes "1235".
            msg(1, cc0) = Math.Round(cl.Item(ii).PileLayerData.Factor1, 0)
            msg(2, cc0) = Math.Round(cl.Item(ii).PileLayerData.Factor7, 0)
            msg(3, cc0) = Math.Round(cl.Item(ii).PileLayerData.Factor38, 0)
            msg(4, cc0) = Math.Round(cl.Item(ii).PileLayerData.Factor53, 0)
            msg(5, cc0) = Math.Round(cl.Item(ii).PileLayerData.Factor59, 0)
            msg(6, cc0) = Math.Round(cl.Item(ii).PileLayerData.Factor68, 0)
            msg(7, cc0) = Math.Round(cl.Item(ii).PileLayerData.Factor75, 0)
            msg(8, cc0) = Math.Round(cl.Item(ii).PileLayerData.Factor106, 0)

            ' Only this row keeps one decimal and carries the Panel text and "/SM" inside the cell
            ' itself. For example, 812.34 becomes "812.3[" + Panel + "]/SM".
            msg(9, cc0) = CStr(Math.Round(cl.Item(ii).PileLayerData.Factor2, 1)) + "[" + EXCTl_FOrm.Panel + "]" + "/SM"
        Next

    End Sub


    ''' <summary>
    ''' Plots five per-stage series against the stage index (0, 1, 2, …), then adds a title and a
    ''' project line. The y axis is scaled from the last stage's Factor1 alone.
    ''' </summary>
    Sub Draw_TotalCostGraph_vs_STage(ByRef g As System.Drawing.Graphics, ByRef cl As List(Of StageListHelpers.StageSettings), ByRef cc As CostInputs, ByRef h As Integer, ByRef hh As Integer, ByRef xv0 As Integer, ByRef yv0 As Integer, ByRef xcord0 As Integer, ByRef ycord0 As Integer, ByRef EXCTl_FOrm As ProjectInfoHelper.ProjectInfo2)
        Dim ii As Integer
        Dim cc1 As Integer
        Dim ln As Integer

        cc1 = cl.Count - 1
        ' LC holds the x positions, which are the stage indices. zy holds one row per series: row
        ' 2 is the sum of Factor38, Factor53 and Factor59, and every other row is a single factor.
        Dim LC(cc1) As Double
        Dim zy(4, cc1) As Double


        For ii = 0 To cc1
            LC(ii) = ii
            zy(0, ii) = cl.Item(ii).PileLayerData.Factor1
            zy(1, ii) = cl.Item(ii).PileLayerData.Factor7
            Dim hold As Double
            hold = cl.Item(ii).PileLayerData.Factor38
            hold = hold + cl.Item(ii).PileLayerData.Factor53
            hold = hold + cl.Item(ii).PileLayerData.Factor59
            zy(2, ii) = hold
            zy(3, ii) = cl.Item(ii).PileLayerData.Factor106
            zy(4, ii) = cl.Item(ii).PileLayerData.Factor75
        Next


        Dim ls(4) As GraphDrawing2.SeriesStyle


        Dim Blackpen As New System.Drawing.Pen(Color.Black)
        Blackpen.Color = Drawing.Color.Black
        Blackpen.Width = 0.04

        Dim vf As Double
        Dim gr As GraphDrawing2.GraphSettings
        ' All five styles get the same defaults first. The colours, titles and thinner first pen
        ' set after the loop then override those defaults per series.
        For ii = 0 To 4
            ls(ii).MarkerSize = 7
            ls(ii).LineWidth = ii
            ls(ii).LinePen = New System.Drawing.Pen(Drawing.Color.Black)

            ls(ii).LineStyle = cc1

            ls(ii).LinePen.Width = 0.12

            ls(ii).ShowDataLabels = True
            ls(ii).ShowCaption = False
            ls(ii).ShowLine = True
            ls(ii).BackColor = Drawing.Color.Yellow
            ls(ii).UseBackColor = True
        Next
        ls(0).LinePen.Width = 0.06
        ls(0).LineColor = Drawing.Color.Black
        ls(1).LineColor = Drawing.Color.Gray
        ls(2).LineColor = Drawing.Color.Red
        ls(3).LineColor = Drawing.Color.Blue
        ls(4).LineColor = Drawing.Color.Brown

        ls(0).Title = "Appartments"
        ls(1).Title = "Gross-AR"
        ls(2).Title = "Parking"
        ls(3).Title = "Lawn"
        ls(4).Title = "Commom"

        ls(0).LinePen.Color = Drawing.Color.Black
        ls(1).LinePen.Color = Drawing.Color.Gray
        ls(2).LinePen.Color = Drawing.Color.Red
        ls(3).LinePen.Color = Drawing.Color.Blue
        ls(4).LinePen.Color = Drawing.Color.Brown
        Dim cul As Double
        ' Every step from here to the title sits in this Try, so an exception anywhere ends the
        ' drawing silently with whatever was already painted. With an empty stage list cc1 is -1,
        ' so reading zy(0, cc1) below throws and no axes, series or title are drawn.
        Try
            gr.DrawCurve = True
            gr.ReverseXAxis = False
            gr.YTickSpacing = 0
            gr.XTickSpacing = 0
            gr.SelectedIndex = 0
            gr.MinorGridPen = New System.Drawing.Pen(Drawing.Color.Black)
            gr.TickPen = New System.Drawing.Pen(Drawing.Color.LightGray)
            gr.ZeroLinePen = New System.Drawing.Pen(Drawing.Color.Black)
            gr.MajorGridPen = New System.Drawing.Pen(Drawing.Color.LightGray)
            gr.MinorGridPen.Color = Drawing.Color.DarkGray
            gr.ZeroLinePen.Color = Drawing.Color.DarkGray
            gr.MinValue = 1
            gr.MajorGridPen.Color = Drawing.Color.LightGray
            gr.TickPen.Color = Drawing.Color.LightGray
            gr.MaxValue = 1
            gr.PlotWidth = 10
            gr.PlotHeight = 10
            gr.IsSelected = True
            gr.ShowGrid = True
            gr.ShowPoints = True
            gr.Enabled = True
            gr.Visible = True
            gr.ShowAxisNames = False
            gr.AutoScale = False
            gr.ShowAxisNames = False
            gr.FramePen = New System.Drawing.Pen(Drawing.Color.Black)
            gr.AxisPen = New System.Drawing.Pen(Drawing.Color.Black)
            gr.FramePen.Color = Drawing.Color.Black
            gr.AxisPen.Color = Drawing.Color.Black


            ' The x range runs from 0 to one past the last stage index, so three stages (indices 0
            ' to 2) give an axis from 0 to 3.
            gr.Xmax = cc1 + 1
            gr.Xmin = 0
            gr.XLabel = "INV.nr"
            ' If the currency designation is Nothing, ToString throws and the fixed fallback label
            ' is used instead.
            Try
                gr.YLabel = cc.CUR.DES.ToString
            Catch ex As Exception
                gr.YLabel = "Borma"
            End Try

            gr.Ymin = 0
            ' Sets a provisional top: the last stage's Factor1 floored to a multiple of 50000, so
            ' 123456 gives 100000. This value stands only when no band below matches.
            gr.Ymax = Int(zy(0, cc1) / 50000) * 50000
            cul = zy(0, cc1)
            ' The bands pick a step vf from the last stage's Factor1. On a band hit, Ymax becomes
            ' Round(cul / vf + 1) × vf, Offset becomes vf and Spacing becomes vf / 10. For
            ' example, 5000 falls in the 100 band and gives 5100, while 120000 gives Round(2.2) =
            ' 2, so 200000. Halves round to even, so 150000 gives Round(2.5) = 2 and also 200000.
            If cul >= 0 And cul <= 100 Then vf = 50000
            If cul > 100 And cul <= 100000 Then vf = 100
            If cul > 100000 And cul <= 150000 Then vf = 100000
            If cul > 150000 And cul <= 200000 Then vf = 150000
            If cul > 200000 And cul <= 250000 Then vf = 200000
            If cul > 250000 And cul <= 300000 Then vf = 250000
            If cul > 300000 And cul <= 350000 Then vf = 300000
            If vf > 0 Then
                gr.Ymax = Math.Round(cul / vf + 1, 0) * vf
                gr.Offset = vf
                gr.Spacing = vf / 10
            Else
                ' With no band (a negative value or one above 350000), the floored top is kept and
                ' the step is derived from it. For example, 400000 gives Offset 8 and Spacing 0.8.
                gr.Offset = (gr.Ymax) / 50000

                gr.Spacing = (gr.Offset) / 10
            End If
            If gr.Ymax = 0 Then gr.Ymax = 100
            Try
                ' Scale errors are swallowed, and drawing continues with whatever scales gr
                ' already holds.
                GraphDrawing2.SetDrawingScales(gr, h, hh, xcord0, ycord0)
            Catch ex As Exception

            End Try

            Try

                GraphDrawing2.DrawGraphAxes(g, 99, 45, gr, UnitConversions.LabelFont, UnitConversions.LabelFont)
            Catch ex As Exception

            End Try

            ' yc is reused for every series: row ii of zy is copied into it and drawn before the
            ' next row overwrites it.
            Dim yc(cc1) As Double
            For ii = 0 To 4
                For ln = 0 To cc1
                    yc(ln) = zy(ii, ln)
                Next
                GraphDrawing2.DrawDataSeries(g, 99, 100, ls(ii), gr, LC, yc, cc1, UnitConversions.LabelFont)
            Next
            GraphDrawing2.DrawLegend(g, 38, 45, gr, ls, h, hh)


            'Draw TITTLE
            Dim msg_ttl As String
            msg_ttl = "TOTAL COST vs Stage "
            Dim msgfont As New Font("TIMES NEW ROMAN", 18, FontStyle.Bold)
            Dim msg2font As New Font("TIMES NEW ROMAN", 14, FontStyle.Bold)
            Dim Brushstg As New Drawing.SolidBrush(Color.Black)

            ' The title starts at xv0 plus a tenth of h, less 6 pixels per character, so the
            ' 20-character title is shifted 120 pixels left.
            g.DrawString(msg_ttl, msgfont, Brushstg, xv0 + h / 10 - msg_ttl.Length * 6, 14)

            ' The second line names the project, the city and the state from cc, and is drawn in
            ' the smaller 14-point font at y 19.
            msg_ttl = "PROJECT:" + EXCTl_FOrm.Name
            msg_ttl = msg_ttl + "     LOCATON:" + cc.CityCST.City
            msg_ttl = msg_ttl + "    State: " + cc.StateDes

            g.DrawString(msg_ttl, msg2font, Brushstg, xv0 + h / 10 - msg_ttl.Length * 270, 19)

        Catch ex As Exception

        End Try


    End Sub


End Module
