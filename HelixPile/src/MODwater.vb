' Handles groundwater for a design section and its stages. It resets and sets water levels and
' converts the water height (unit weight) with the unit convertor. It finds the water elevation
' and pore pressure at a point. Pore-pressure lines are tried first, then a flat level or custom
' water line, and in extended mode a stage pressure profile overrides the result.
' Water_between_two_points builds the resultant water force on a vertical strip from closed-form
' triangles and trapezoids and from Water_LineF_and_F_Elevation, which samples Water_UatXYZ.
' DS.Water.Height scales every pressure. The rest of the module draws water tables, marks, seepage
' grids and colour legends with GDI+ and reads and writes the water settings as XML.
Imports HelixPile.ModBorings

Module MODwater


    ''' <summary>
    ''' Restores default water settings for the whole section. MyW gets a zero origin, the base
    ''' height and Vary off. Every stage from 0 to DS.Nstages then gets level -15, mode 1, type 0
    ''' and an empty custom surface.
    ''' </summary>
    Sub ResetWater(ByRef MyW As FlowBoundaryHelpers.FlowSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
        Dim N As Integer = DS.Nstages, S As Integer
        ' Assigning Nothing discards whatever MyW held before, so only the fields set below and
        ' the unit conversion define the result.
        MyW = Nothing
        MyW.X = 0 : MyW.Y = 0
        ' The base height is expressed in the units of UnitConvert(0). The next two calls convert
        ' it into the project's unit system, so it must be set before ModifyUnits_GroundWater
        ' runs.
        MyW.Height = 62.4
        MyW.Vary = False
        Dim Cnv As UnitConversions.UnitConversion

        ' MyI.UnitSystem is 1-based, hence the -1 when indexing UnitConvert. With UnitSystem = 1,
        ' source and target are both UnitConvert(0).
        Cnv = ModMain.DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
        ModifyUnits_GroundWater(MyW, Cnv, True, DS)

        ' The upper bound is inclusive, so DS.Stages must hold at least DS.Nstages + 1 entries.
        For i = 0 To DS.Nstages
            DS.Stages(i).WaterData.Z = -15
            DS.Stages(i).WaterData.Mode = 1
            DS.Stages(i).WaterData.Type = 0
            ' Each stage gets its own new SurfaceLine, so later edits to one stage's custom
            ' surface do not touch another's.
            DS.Stages(i).WaterData.CustomSurface = New SurfaceLine
            DS.Stages(i).WaterData.ConstantHead = False
            DS.Stages(i).WaterData.UsePorePressureLines = False
            DS.Stages(i).WaterData.UpdatePressures = True
        Next i

    End Sub
    ''' <summary>
    ''' Sets the water elevation (Z) and PrimaryValue to val for stages n1 to n2, with n2 capped at
    ''' DS.GetNumberOfStages(). Stages without a custom water line may then have their values
    ''' replaced by the flood water level.
    ''' </summary>
    Sub Set_GroundWaterEL(ByRef val As Double, n1 As Integer, n2 As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim Nmax As Integer = DS.GetNumberOfStages()
        ' Both ends are inclusive. Example: n1 = 0, n2 = 99 and 3 stages reported gives g = 0..3.
        ' If n1 is above the cap the loop does not run.
        For g = n1 To Math.Min(n2, Nmax)
            DS.Stages(g).WaterData.Z = val
            DS.Stages(g).WaterData.PrimaryValue = val
            ' Only a flat water level is adjusted for flooding. A stage using a custom water line
            ' keeps val in Z and PrimaryValue.
            If DS.Stages(g).WaterData.UseWaterLine = False Then
                AdjustWaterElevationsForFlooding(DS.Stages(g), DS.Stages(g).WaterData)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Copies height, Vary and the X/Y origin from W1 into W2. Any exception is swallowed, leaving
    ''' W2 partly updated.
    ''' </summary>
    Sub CopyWater(ByRef W1 As FlowBoundaryHelpers.FlowSettings, ByRef W2 As FlowBoundaryHelpers.FlowSettings, CopyStageStatus As Boolean, CheckMin1 As Boolean)
        Try
            W2.Height = W1.Height
            W2.Vary = W1.Vary
            W2.X = W1.X
            W2.Y = W1.Y
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Copies per-stage water data from DS1 into every stage of DS2 from 0 to
    ''' DS2.GetNumberOfStages(), passing True to CopyTo.
    ''' </summary>
    Sub CopyWaterStageStatus(ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef DS2 As SummaryTableBuilder.DesignSection)
        Dim N1 As Integer = DS1.GetNumberOfStages()
        Dim j As Integer
        For i = 0 To DS2.GetNumberOfStages()
            ' When DS2 has more stages than DS1, the last DS1 stage is reused. Example: N1 = 2 and
            ' DS2 reports 4, so DS2 stages 3 and 4 both copy DS1 stage 2.
            j = Math.Min(i, N1)
            DS1.Stages(j).WaterData.CopyTo(DS2.Stages(i).WaterData, True)
        Next
    End Sub
    Sub CopyWaterCustomSurfacesFor2ndWall(ByVal DS As SummaryTableBuilder.DesignSection)
        On Error Resume Next
        Dim W As Integer = DS.UseRightWall
    End Sub

    ''' <summary>
    ''' Returns the water elevation at X. This is the flat level GWT.Z unless a custom water line is
    ''' active, then the line's elevation at X. This overload and the two below compute the same
    ''' result from GWT and X alone.
    ''' </summary>
    Function Y_water(ByVal MyN As Integer, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByVal X As Double, ByVal Xwall As Double) As Double
        ' Assigned before the Try so that a failure inside Y_Surface still returns the flat level.
        Y_water = GWT.Z
        Try
            If GWT.UseWaterLine Then
                Y_water = GWT.CustomSurface.Y_Surface(X)
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same result as the overload above, without the Xwall argument.
    ''' </summary>
    Function Y_water(ByVal MyN As Integer, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByVal X As Double) As Double
        Y_water = GWT.Z
        Try
            If GWT.UseWaterLine Then
                Y_water = GWT.CustomSurface.Y_Surface(X)
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same result as the overloads above, for callers that have no stage number.
    ''' </summary>
    Function Y_water(ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByVal X As Double) As Double
        Y_water = GWT.Z
        Try
            If GWT.UseWaterLine Then
                Y_water = GWT.CustomSurface.Y_Surface(X)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Draws the water table for one stage on the section graph. A custom water line is delegated
    ''' to its own Draw. Otherwise a horizontal blue line is drawn at GWT.Z between the graph limits
    ''' or the custom X limits, with two water marks and optional elevation labels.
    ''' </summary>
    Sub DrawGroundWaterTable(ByRef g As Graphics, ByVal MyWT As FlowBoundaryHelpers.AnalysisOptions, ByVal MyST As StageListHelpers.StageSettings,
                             ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2,
                             ByRef UseCustomXLIMs As Boolean, ByRef XcL1 As Double, ByRef XcR1 As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFontC As Font)

        Dim x1 As Integer, x2 As Integer, y1 As Integer, y2 As Integer
        Dim MyPen As New Pen(Color.DimGray)
        Dim MyBrushWT As New SolidBrush(Color.LightBlue)
        Dim MyBrushWM As New SolidBrush(Color.Blue)

        Dim XsA As Double, XsB As Double
        Dim ScaleX As Double, ScaleY As Double
        ScaleX = MyG.XScale : ScaleY = MyG.YScale

        ' Gives the pen and water-table brush alpha TranLevel. The RGB channels are kept, so only
        ' opacity changes.
        If ShowTransparentB Then
            MyPen.Color = Color.FromArgb(TranLevel, CType(MyPen.Color.R, Integer), CType(MyPen.Color.G, Integer), CType(MyPen.Color.B, Integer))
            MyBrushWT.Color = Color.FromArgb(TranLevel, CType(MyBrushWT.Color.R, Integer), CType(MyBrushWT.Color.G, Integer), CType(MyBrushWT.Color.B, Integer))
        End If
        Dim SignX As Integer, SignY As Integer
        Dim XrefBase As Double, YrefBase As Double

        Dim WatermarkX As Integer, WaterLabel As String


        'Check to see if it is a custom surface that has to be drawn

        Try
            ' A custom water line draws itself and ends the routine. If Draw throws, the catch
            ' falls through and the flat line at MyWT.Z is drawn instead.
            If MyWT.UseWaterLine Then
                MyWT.CustomSurface.Draw(g, Xo, Yo, MyI, MOD_3D_Project.DesignSections(0).BearingLayers(0), MyG, MyFontSmall)
                Exit Sub
            End If
        Catch ex As Exception

        End Try


        ' Maps model X to pixels as Xo + (x - XrefBase) * SignX * ScaleX. A reversed axis measures
        ' from Xmax with the sign flipped. Y uses the same scheme, switched by DrawCurve.
        If Not MyG.ReverseXAxis Then
            SignX = 1
            XrefBase = MyG.Xmin
        Else
            SignX = -1
            XrefBase = MyG.Xmax
        End If
        If Not MyG.DrawCurve Then
            SignY = 1
            YrefBase = MyG.Ymin
        Else
            SignY = -1
            YrefBase = MyG.Ymax
        End If


        ' If the water is higher than the top of the soil profile given then don't draw
        MyPen.Width = 1.0F
        ' Example: Xo = 50, Xmin = 0, Xmax = 100, ScaleX = 5. A point at x = 20 lands at 150
        ' normally, and at 50 + (20 - 100) * -1 * 5 = 450 when the axis is reversed.
        x1 = CInt(Xo + (MyG.Xmin - XrefBase) * SignX * ScaleX)
        ' Custom limits XcL1/XcR1 replace only the line's end points. The mapping still measures
        ' from XrefBase.
        If UseCustomXLIMs Then x1 = CInt(Xo + (XcL1 - XrefBase) * SignX * ScaleX)
        y1 = CInt(Yo + (MyWT.Z - YrefBase) * SignY * ScaleY)

        y2 = y1

        x2 = CInt(Xo + (MyG.Xmax - XrefBase) * SignX * ScaleX)
        If UseCustomXLIMs Then x2 = CInt(Xo + (XcR1 - XrefBase) * SignX * ScaleX)

        ' Setting Color.Blue drops any alpha, so the transparency below is applied again to the
        ' pen and to both brushes.
        MyPen.Color = Color.Blue
        If ShowTransparentB Then
            MyPen.Color = Color.FromArgb(TranLevel, CType(MyPen.Color.R, Integer), CType(MyPen.Color.G, Integer), CType(MyPen.Color.B, Integer))
            MyBrushWT.Color = Color.FromArgb(TranLevel, CType(MyBrushWT.Color.R, Integer), CType(MyBrushWT.Color.G, Integer), CType(MyBrushWT.Color.B, Integer))
            MyBrushWM.Color = Color.FromArgb(TranLevel, CType(MyBrushWM.Color.R, Integer), CType(MyBrushWM.Color.G, Integer), CType(MyBrushWM.Color.B, Integer))
        End If

        ' The line is drawn only when MyI.Bottom <= Z <= MyI.Top. A level outside the profile
        ' produces no line, marks or labels.
        If Not (MyWT.Z > MyI.Top Or MyWT.Z < MyI.Bottom) Then
            If MyST.UseCenterWaterDrawdown Then MyPen.DashStyle = Drawing2D.DashStyle.Dash
            g.DrawLine(MyPen, x1, y1, x2, y2)

            ' Marks sit at one quarter and three quarters of the line. Example: x1 = 50, x2 = 450
            ' puts them at 150 and 350.
            WatermarkX = CInt(x1 + (x2 - x1) / 4)
            DrawWaterMark(g, WatermarkX, CInt((y1 + y2) / 2), ShowTransparentB, TranLevel)

            'annotate with the elevation unless no annotation is selected
            If Show_WaterElevations Then
                ' The label is the level rounded to one decimal plus the project length unit. It
                ' is placed 20 px right of and 10 px above the mark.
                WaterLabel = Math.Round(MyWT.Z, 1) & " " & MyI.UnitL
                g.DrawString(WaterLabel, MyFontC, MyBrushWM, WatermarkX + 20, y1 - 10)
            End If

            WatermarkX = CInt(x1 + (x2 - x1) * 3 / 4)
            DrawWaterMark(g, WatermarkX, CInt((y1 + y2) / 2), ShowTransparentB, TranLevel)

            'annotate with the elevation unless no annotation is selected
            If Show_WaterElevations Then
                WaterLabel = Math.Round(MyWT.Z, 1) & " " & MyI.UnitL
                g.DrawString(WaterLabel, MyFontC, MyBrushWM, WatermarkX + 20, y1 - 10)
            End If

        End If


    End Sub
    ''' <summary>
    ''' Draws one water symbol centred on (MyX, MyY): a filled downward triangle above the point and
    ''' three shrinking horizontal strokes below it. It owns and disposes its pen, brush and path.
    ''' </summary>
    Sub DrawWaterMark(ByRef g As Graphics, ByVal MyX As Integer, ByVal MyY As Integer, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer)
        Dim MyPen As New Pen(Color.Blue)
        Dim MyBrushWM As New SolidBrush(Color.LightBlue)
        Dim X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer
        Dim X3 As Integer, X4 As Integer
        Dim Shift As Integer = 4, TrWadd As Integer
        Dim GrPath As System.Drawing.Drawing2D.GraphicsPath

        GrPath = New System.Drawing.Drawing2D.GraphicsPath
        If ShowTransparentB Then
            MyPen.Color = Color.FromArgb(TranLevel, CType(MyPen.Color.R, Integer), CType(MyPen.Color.G, Integer), CType(MyPen.Color.B, Integer))
            MyBrushWM.Color = Color.FromArgb(TranLevel, CType(MyBrushWM.Color.R, Integer), CType(MyBrushWM.Color.G, Integer), CType(MyBrushWM.Color.B, Integer))

        End If

        TrWadd = 20

        ' The triangle is 20 px wide and 10 px tall, with its apex 4 px above MyY. Example: (100,
        ' 200) gives apex (100, 196) and top edge from (90, 186) to (110, 186).
        X1 = CInt(MyX - TrWadd / 2) : X2 = CInt(MyX + TrWadd / 2)
        Y1 = CInt(MyY - TrWadd / 2 - Shift) : Y2 = CInt(MyY - Shift)

        GrPath.Reset()
        GrPath.AddLine(MyX, Y2, X1, Y1)
        GrPath.AddLine(X1, Y1, X2, Y1)
        GrPath.AddLine(X2, Y1, MyX, Y2)

        g.FillPath(MyBrushWM, GrPath)
        g.DrawPath(MyPen, GrPath)

        ' The strokes lie 3 px apart starting 4 px below MyY, each 3 px shorter per side. For
        ' (100, 200) they run 90–110 at y 204, 93–107 at 207 and 96–104 at 210.
        For i = 0 To 2
            Y1 = CInt(MyY + Shift + 3 * i)
            X3 = CInt(MyX - TrWadd / 2 + 3 * i)
            X4 = CInt(MyX + TrWadd / 2 - 3 * i)
            g.DrawLine(MyPen, X3, Y1, X4, Y1)
        Next i
        MyPen.Dispose() : MyBrushWM.Dispose() : GrPath.Dispose()

    End Sub
    ''' <summary>
    ''' Draws every node of the seepage grid Pw as a small cross with a text label "i, j=value". The
    ''' value shown depends on which results are enabled in DrawMyResults. Active nodes are red, or
    ''' blue when the node has a defined head; inactive nodes are green.
    ''' </summary>
    Sub DrawGroundWaterGrid(ByRef g As Graphics, ByRef Pw(,) As GroundWaterPoint, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByVal Xo As Integer, ByVal Yo As Integer)
        Dim i As Integer, j As Integer, k As Integer
        Dim x1 As Integer, x2 As Integer, y1 As Integer, y2 As Integer
        Dim MyPen As New Pen(Color.OrangeRed)
        Dim MyBrush As New SolidBrush(Color.Red)

        Dim XsA As Double, XsB As Double
        Dim ScaleX As Double, ScaleY As Double
        ScaleX = MyG.XScale : ScaleY = MyG.YScale


        Dim SignX As Integer
        Dim yref As Integer
        Dim XrefBase As Double
        Dim wsize As Single, LSize As Single, DfromTop As Single
        Dim MyfontURL As New Font("Arial", 6, FontStyle.Regular)
        Dim P1 As Single, P2 As Single

        Dim pnNew As New Pen(Color.DarkRed)
        Dim AnyMessage As String
        Dim RoundDig As Integer = 2
        Dim MyFastCode, FoSValToPrint As Double
        Dim DrawCodeIndexPt As Integer = -1
        pnNew.Width = 3.0F
        ' Checks run in order 11, 12, 15, 16, 17, so when several results are enabled the last one
        ' wins. Example: 12 and 16 both set gives 3 (SVE).
        If DrawMyResults(11) Then DrawCodeIndexPt = 0
        If DrawMyResults(12) Then DrawCodeIndexPt = 1
        If DrawMyResults(15) Then DrawCodeIndexPt = 2
        If DrawMyResults(16) Then DrawCodeIndexPt = 3
        If DrawMyResults(17) Then DrawCodeIndexPt = 4
        'ensure piezo surface is always drawn by default if nothing else is selected. 
        If (DrawCodeIndexPt = -1) AndAlso (DrawMyResults(14)) Then DrawCodeIndexPt = 1

        If Not MyG.ReverseXAxis Then
            SignX = 1
            XrefBase = MyG.Xmin
        Else
            SignX = -1
            XrefBase = MyG.Xmax
        End If
        If Not MyG.DrawCurve Then


        End If
        MyPen.Width = 1.0F
        For i = 0 To Pw.GetUpperBound(0)
            For j = 0 To Pw.GetUpperBound(1)
                ' Y is measured down from MyG.Ymax whatever DrawCurve says. X uses the usual
                ' reversible-axis mapping. The cross spans ±2 px.
                x1 = CInt(Xo + (Pw(i, j).X - XrefBase) * SignX * ScaleX) : y1 = CInt(Yo + (MyG.Ymax - Pw(i, j).Y) * ScaleY)
                If Pw(i, j).IsActive Then MyPen.Color = Color.Red Else MyPen.Color = Color.Gray
                g.DrawLine(MyPen, x1 - 2, y1 - 2, x1 + 2, y1 + 2) : g.DrawLine(MyPen, x1 - 2, y1 + 2, x1 + 2, y1 - 2)
                Dim MyN As Integer = Pw(i, j).n : Dim MySum As Double = 0
                Dim MyIndex As Integer
                If MyN > 0 Then
                    For k = 0 To MyN
                        MySum += Pw(i, j).Fr(k)
                    Next k
                    MySum = Pw(i, j).Fr(1) 'Used to be equal to one... but I changed it to show weighted values
                End If
                ' For active nodes the label shows u, SVT or SVE rounded to the project's RoundF
                ' digits, or H or FShyd rounded to 2 digits.
                If Pw(i, j).IsActive Then

                    MyBrush.Color = Color.Red
                    P1 = x1 + 2 : P2 = y1 - 7
                    If Pw(i, j).DefinedHead Then MyBrush.Color = Color.Blue

                    Select Case DrawCodeIndexPt
                        Case 0 'drawing pressures U
                            AnyMessage = i & ", " & j & "=" & Math.Round(Pw(i, j).u, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                        Case 1 'drawing total head
                            AnyMessage = i & ", " & j & "=" & Math.Round(Pw(i, j).H, 2)
                        Case 2 'SVT
                            AnyMessage = i & ", " & j & "=" & Math.Round(Pw(i, j).SVT, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                        Case 3 'SVE
                            AnyMessage = i & ", " & j & "=" & Math.Round(Pw(i, j).SVE, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                        Case 4 'hydro
                            'we use FShyd to avoid adding more variables to the class.
                            AnyMessage = i & ", " & j & "=" & Math.Round(Pw(i, j).FShyd, 2)
                    End Select
                    g.DrawString(AnyMessage, MyfontURL, MyBrush, P1, P2)

                Else
                    ' Inactive nodes show OnWallIndex by default. Only the SVT and SVE options
                    ' replace it, so pressure, head and hydro values are shown for active nodes
                    ' alone.
                    P1 = x1 + 2 : P2 = y1 - 7
                    AnyMessage = i & ", " & j & "=" & Pw(i, j).OnWallIndex
                    Select Case DrawCodeIndexPt
                        Case 2 'SVT
                            AnyMessage = i & ", " & j & "=" & Math.Round(Pw(i, j).SVT, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                        Case 3 ' SVE
                            AnyMessage = i & ", " & j & "=" & Math.Round(Pw(i, j).SVE, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    End Select
                    MyBrush.Color = Color.Green
                    g.DrawString(AnyMessage, MyfontURL, MyBrush, P1, P2)

                End If
            Next j
        Next i
        MyPen.Dispose() : pnNew.Dispose() : MyBrush.Dispose() : MyfontURL.Dispose()

    End Sub
    ''' <summary>
    ''' Draws a single grid node as an orange-red cross with MyVal, rounded to RoundDig digits, in
    ''' yellow 8-pt text just below-right of it.
    ''' </summary>
    Sub DrawGroundWaterGrid_Point(ByRef g As Graphics, ByRef Pw As GroundWaterPoint, ByRef MyG As GraphDrawing2.GraphSettings,
                                  ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByVal Xo As Integer, ByVal Yo As Integer, ByVal MyVal As Double, ByVal RoundDig As Integer)

        Dim x1 As Integer, y1 As Integer
        Dim MyPen As New Pen(Color.OrangeRed)
        Dim MyBrush As New SolidBrush(Color.Red)
        Dim ScaleX As Double, ScaleY As Double
        ScaleX = MyG.XScale : ScaleY = MyG.YScale
        Dim SignX As Integer
        Dim XrefBase As Double
        Dim P1 As Single, P2 As Single
        Dim MyfontURL As New Font("Arial", 8, FontStyle.Regular)
        Dim MyMessage As String

        If Not MyG.ReverseXAxis Then
            SignX = 1
            XrefBase = MyG.Xmin
        Else
            SignX = -1
            XrefBase = MyG.Xmax
        End If
        If Not MyG.DrawCurve Then
        End If
        MyPen.Width = 1.0F

        ' Uses the same pixel mapping as DrawGroundWaterGrid: X reversible, Y measured down from
        ' Ymax.
        x1 = CInt(Xo + (Pw.X - XrefBase) * SignX * ScaleX) : y1 = CInt(Yo + (MyG.Ymax - Pw.Y) * ScaleY)

        g.DrawLine(MyPen, x1 - 2, y1 - 2, x1 + 2, y1 + 2) : g.DrawLine(MyPen, x1 - 2, y1 + 2, x1 + 2, y1 - 2)

        P1 = x1 + 2 : P2 = y1 + 2


        MyBrush.Color = Color.Yellow
        MyMessage = Math.Round(MyVal, RoundDig)
        g.DrawString(MyMessage, MyfontURL, MyBrush, P1, P2)
    End Sub
    ''' <summary>
    ''' Fills the part of one cell whose values lie between IV1 and IV2. The cell is the closed
    ''' polygon xp/yp, with value Val at each vertex and the last vertex joined back to the first.
    ''' Each edge adds up to two points: vertices inside the band, or crossing points found by
    ''' Find_InterValPoint for the limit value crossed. The crossing branches treat IV1 as the lower
    ''' and IV2 as the upper limit.
    ''' </summary>
    Sub Draw_GridShade(ByRef g As Graphics, ByRef IV1 As Double, ByRef IV2 As Double, ByRef xp() As Double, ByRef yp() As Double, ByRef Val() As Double, ByVal Xo As Integer, ByVal yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyColor As Color)
        Dim i As Integer, j As Integer, Nmax As Integer = xp.GetUpperBound(0), V1 As Double, v2 As Double
        ' There are Nmax + 1 edges with at most two points each, so 2 * Nmax + 2 slots are enough.
        ' Example: a 4-vertex cell (Nmax = 3) gets 8 slots.
        Dim X(((Nmax * 2) + 1)), Y(((Nmax * 2) + 1)), Zi(((Nmax * 2) + 1)) As Double
        Dim ClVAL As Double, ChVal As Double
        ClVAL = Math.Min(IV1, IV2) : ChVal = Math.Max(IV1, IV2)
        ' IC is the index of the last stored point. It starts at -1 so that the first pair lands
        ' in slots 0 and 1.
        Dim IC As Integer = -1
        Dim CC As Double = Val(0), CC2 As Double = Val(1)

        ' Covers edges i → i+1. The closing edge Nmax → 0 is handled after the loop with the same
        ' case table.
        For i = 0 To Nmax - 1
            j = i + 1
            V1 = Val(i) : v2 = Val(j)
            ' Both ends below IV1 or both above IV2 means the edge never enters the band and adds
            ' nothing.
            If (V1 < IV1 And v2 < IV1) OrElse (V1 > IV2 And v2 > IV2) Then 'no intersection
                'do nothing
            ElseIf ((V1 >= ClVAL) And (V1 <= ChVal) AndAlso (v2 >= ClVAL) AndAlso (v2 <= ChVal)) Then 'all four intersect
                ' Both ends inside the band: the edge is kept whole.
                X(IC + 1) = xp(i) : Y(IC + 1) = yp(i)
                X(IC + 2) = xp(j) : Y(IC + 2) = yp(j)
                IC = IC + 2
                'increase shade


            ElseIf (((V1 <= IV1) And (v2 >= IV1)) And (v2 <= IV2)) Then
                ' Rising edge that enters at IV1 and ends inside the band: the crossing point,
                ' then the end vertex.
                Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 1), Y(IC + 1))
                X(IC + 2) = xp(j) : Y(IC + 2) = yp(j)
                IC = IC + 2
            ElseIf (V1 <= IV1) And (v2 >= IV2) Then
                'increasing
                Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 1), Y(IC + 1))
                ' Rising edge that passes right through the band. Example: values 2 → 8 with band
                ' 4–6 stores the point at 4, then the point at 6.
                Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 2), Y(IC + 2))
                IC = IC + 2

            ElseIf (V1 > IV2) And (v2 <= IV1) Then
                ' Falling edge that passes right through the band: the crossing at IV2 comes
                ' first, keeping points in edge order.
                Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 1), Y(IC + 1))
                Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 2), Y(IC + 2))
                IC = IC + 2

            ElseIf ((V1 >= IV1) And (V1 <= IV2)) And (v2 < IV1) Then
                ' Edge that starts inside and drops below IV1: the start vertex, then the exit
                ' point.
                X(IC + 1) = xp(i) : Y(IC + 1) = yp(i)
                Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 2), Y(IC + 2))
                IC = IC + 2
                'this is a reduction

            ElseIf ((V1 >= IV1) And (V1 <= IV2)) And (v2 > IV2) Then
                ' Edge that starts inside and rises above IV2: the start vertex, then the exit
                ' point at IV2.
                X(IC + 1) = xp(i) : Y(IC + 1) = yp(i)
                Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 2), Y(IC + 2))
                IC = IC + 2

            ElseIf (V1 > IV2) And (v2 >= IV1) And v2 <= IV2 Then
                ' Edge that falls into the band from above: entry point at IV2, then the end
                ' vertex.
                Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 1), Y(IC + 1))
                X(IC + 2) = xp(j) : Y(IC + 2) = yp(j)
                IC = IC + 2

            End If
        Next

        ' The closing edge runs from the last vertex back to vertex 0.
        i = Nmax : j = 0
        V1 = Val(i) : v2 = Val(j)
        ' Unlike the loop, this test uses <= and >=, so a closing edge whose two ends both sit
        ' exactly on the same limit adds nothing here.
        If (V1 <= IV1 And v2 <= IV1) OrElse (V1 >= IV2 And v2 >= IV2) Then 'no intersection
            'do nothing
        ElseIf ((V1 >= ClVAL) And (V1 <= ChVal) AndAlso (v2 >= ClVAL) AndAlso (v2 <= ChVal)) Then 'all four intersect
            X(IC + 1) = xp(i) : Y(IC + 1) = yp(i)

            X(IC + 2) = xp(j) : Y(IC + 2) = yp(j)
            IC = IC + 2
            'increase shade


        ElseIf (((V1 <= IV1) And (v2 >= IV1)) And (v2 <= IV2)) Then
            Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 1), Y(IC + 1))
            X(IC + 2) = xp(j) : Y(IC + 2) = yp(j)
            IC = IC + 2
        ElseIf (V1 <= IV1) And (v2 >= IV2) Then
            'increasing
            Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 1), Y(IC + 1))
            Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 2), Y(IC + 2))
            IC = IC + 2

        ElseIf (V1 > IV2) And (v2 <= IV1) Then
            Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 1), Y(IC + 1))
            Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 2), Y(IC + 2))
            IC = IC + 2

        ElseIf ((V1 >= IV1) And (V1 <= IV2)) And (v2 < IV1) Then
            X(IC + 1) = xp(i) : Y(IC + 1) = yp(i)
            Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 2), Y(IC + 2))
            IC = IC + 2


        ElseIf (((V1 >= IV1) And (V1 <= IV2)) And (v2 > IV2)) Then
            X(IC + 1) = xp(i) : Y(IC + 1) = yp(i)
            Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 2), Y(IC + 2))
            IC = IC + 2

        ElseIf (V1 > IV2) And (v2 >= IV1) And v2 <= IV2 Then
            Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(j), yp(j), Val(j), X(IC + 1), Y(IC + 1))
            X(IC + 2) = xp(j) : Y(IC + 2) = yp(j)
            IC = IC + 2
        End If
        ' At least two points are needed before a fill is attempted.
        If IC > 0 Then
            Dim MyBrushWT As New SolidBrush(Color.Blue)
            Dim MyPen As New Pen(Color.Orange)
            MyPen.Width = 1.0
            Dim ScaleX As Double, ScaleY As Double
            ScaleX = MyG.XScale : ScaleY = MyG.YScale
            Dim SignX As Integer
            Dim XrefBase As Double
            If Not MyG.ReverseXAxis Then
                SignX = 1
                XrefBase = MyG.Xmin
            Else
                SignX = -1
                XrefBase = MyG.Xmax
            End If
            If Not MyG.DrawCurve Then
            End If
            Dim GrPath As System.Drawing.Drawing2D.GraphicsPath
            Dim xo1 As Integer, yo1 As Integer, x1 As Integer, y1 As Integer
            GrPath = New System.Drawing.Drawing2D.GraphicsPath
            MyBrushWT.Color = MyColor
            MyPen.Color = Color.Pink
            If IC >= 1 Then
                ' The path joins the points in stored order. The vertex and crossing order
                ' gathered above therefore decides the polygon's shape.
                xo1 = CInt(Xo + (X(0) - XrefBase) * SignX * ScaleX)
                yo1 = CInt(yo + (MyG.Ymax - Y(0)) * ScaleY)
                For j = 1 To IC
                    x1 = CInt(Xo + (X(j) - XrefBase) * SignX * ScaleX)
                    y1 = CInt(yo + (MyG.Ymax - Y(j)) * ScaleY)
                    GrPath.AddLine(xo1, yo1, x1, y1)
                    xo1 = x1
                    yo1 = y1
                Next
                ' The closing line from the last point back to the first completes the outline
                ' before FillPath fills it with MyColor.
                xo1 = CInt(Xo + (X(IC) - XrefBase) * SignX * ScaleX)
                yo1 = CInt(yo + (MyG.Ymax - Y(IC)) * ScaleY)
                x1 = CInt(Xo + (X(0) - XrefBase) * SignX * ScaleX)
                y1 = CInt(yo + (MyG.Ymax - Y(0)) * ScaleY)
                GrPath.AddLine(xo1, yo1, x1, y1)
                g.FillPath(MyBrushWT, GrPath)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws a vertical colour legend of nINT bands from VAL1 at the top to VAL2 at the bottom.
    ''' Each band's colour moves linearly from (R1,G1,B1) towards (R2,G2,B2). Values and ticks go on
    ''' the right and the title above. Any exception aborts the rest of the drawing silently.
    ''' </summary>
    Sub DrawShadeMeasure(ByRef g As Graphics, ByRef MyX As Integer, ByRef MyY As Integer, ByRef MyW As Integer,
                         ByRef MyH As Integer, ByRef VAL1 As Double, ByRef VAL2 As Double, ByRef nINT As Integer, ByRef myTitle As String,
                         ByRef Fsize As Single, ByRef R1 As Integer, ByRef R2 As Integer, ByRef G1 As Integer, ByRef G2 As Integer,
                         ByRef B1 As Integer, ByRef B2 As Integer)
        Dim myPen As New Pen(Color.Black), MyBrushWT As New SolidBrush(Color.Red)
        Dim MyFont As New Font("Arial", Fsize)
        Dim MyBrushF As New SolidBrush(Color.Black), TXT As String
        MyBrushWT.Color = Color.FromArgb(R1, G1, B1)
        Dim X As Integer, WL As Integer, Y As Integer, I As Integer
        Dim ALineX As Integer, ALineY As Integer, WF As Integer
        Dim Rinc As Double, RCurrent As Double
        Dim Ginc As Double, GCurrent As Double
        Dim Binc As Double, BCurrent As Double
        Dim nIntervals As Integer

        Dim DVAL As Double

        ' This step is computed outside the Try. With nINT = 0 the division is by 0.0 and does not
        ' throw; the failure comes later, inside the Try.
        DVAL = (VAL2 - VAL1) / CType(nINT, Double)

        Try
            nIntervals = nINT
            X = MyX : WL = MyW
            ALineX = X + MyW + 5
            ' The last band is i = nINT - 1, so the end colour itself is never reached. Example:
            ' R1 = 0, R2 = 255, nINT = 5 gives Rinc = 51 and reds 0, 51, 102, 153, 204.
            Rinc = (R2 - R1) / CType(nIntervals, Double)
            Ginc = (G2 - G1) / CType(nIntervals, Double)
            Binc = (B2 - B1) / CType(nIntervals, Double)

            WF = WL


            Dim MyFactor As Integer, GP As Integer
            MyFactor = 1
            ' Band height in whole pixels. With nIntervals = 0 the result is not a finite number,
            ' the conversion throws, and the catch leaves the legend undrawn.
            Y = CType(MyH / nIntervals, Integer)


            ' Short bands get a label on every second band only. 15 / Y is capped at 2 and then
            ' rounded, so MyFactor is 1 or 2. Example: Y = 10 gives 1.5 → 2, and Y = 12 gives 1.25
            ' → 1.
            If (Y < 15) Then
                MyFactor = CType(Math.Min(2, 15 / Y), Integer)
            End If


            ' Starting GP at MyFactor - 1 makes the first band (i = 0) always carry a label.
            GP = MyFactor - 1


            For i = 0 To nIntervals - 1
                RCurrent = R1 + (Rinc * i)
                GCurrent = G1 + (Ginc * i)
                BCurrent = B1 + (Binc * i)
                MyBrushWT.Color = Color.FromArgb(CInt(RCurrent), CInt(GCurrent), CInt(BCurrent))
                ALineY = CType(MyY + (Y * i), Integer)
                g.FillRectangle(MyBrushWT, X, ALineY, WL, Y)
                g.DrawRectangle(myPen, X, ALineY, WL, Y)

                ' The label is the value at the band's top edge. Example: VAL1 = 0, VAL2 = 1, nINT
                ' = 4 gives 0, 0.25, 0.5 and 0.75, with 1 printed separately at the bottom.
                TXT = Math.Round(VAL1 + (i * DVAL), 2)
                GP += 1
                If GP = MyFactor Then
                    g.DrawString(TXT, MyFont, MyBrushF, ALineX, ALineY - 5)
                    g.DrawLine(myPen, X + WL, ALineY, X + WL + 5, ALineY)
                    GP = 0
                End If
            Next i

            ' The bottom value is written at the legend's lower edge, which no band label reaches.
            TXT = Math.Round((VAL2), 2)
            g.DrawString(TXT, MyFont, MyBrushF, ALineX, MyY + MyH - 5)
            g.DrawString(myTitle, MyFont, MyBrushF, MyX - 5, MyY - 20)

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Same legend as DrawShadeMeasure, except that bands whose rounded top value is at or below
    ''' LowLimit take their colour from MyCL1 and MyCL2 instead of the R/G/B ramp.
    ''' </summary>
    Sub DrawShadeMeasureWithLowerLimit(ByRef g As Graphics, ByRef MyX As Integer, ByRef MyY As Integer, ByRef MyW As Integer, ByRef MyH As Integer, ByRef VAL1 As Double, ByRef VAL2 As Double, ByRef nINT As Integer, ByRef myTitle As String, ByRef Fsize As Single, ByRef R1 As Integer, ByRef R2 As Integer, ByRef G1 As Integer, ByRef G2 As Integer, ByRef B1 As Integer, ByRef B2 As Integer, ByRef LowLimit As Double, ByRef MyCL1 As Color, ByRef MyCL2 As Color)
        Dim myPen As New Pen(Color.Black), MyBrushWT As New SolidBrush(Color.Red)
        Dim MyFont As New Font("Arial", Fsize)
        Dim MyBrushF As New SolidBrush(Color.Black), TXT As String
        MyBrushWT.Color = Color.FromArgb(R1, G1, B1)
        Dim X As Integer, WL As Integer, Y As Integer, I As Integer
        Dim ALineX As Integer, ALineY As Integer, WF As Integer
        Dim Rinc As Double, RCurrent As Double
        Dim Ginc As Double, GCurrent As Double
        Dim Binc As Double, BCurrent As Double
        Dim nIntervals As Integer
        Dim DVAL As Double

        DVAL = (VAL2 - VAL1) / CType(nINT, Double)

        Try
            nIntervals = nINT
            X = MyX : WL = MyW
            ALineX = X + MyW + 5
            Rinc = (R2 - R1) / CType(nIntervals, Double)
            Ginc = (G2 - G1) / CType(nIntervals, Double)
            Binc = (B2 - B1) / CType(nIntervals, Double)

            WF = WL


            Dim MyFactor As Integer, GP As Integer
            MyFactor = 1
            Y = CType(MyH / nIntervals, Integer)


            If (Y < 15) Then
                MyFactor = CType(Math.Min(2, 15 / Y), Integer)
            End If


            GP = MyFactor - 1
            Dim RCF As Double
            For i = 0 To nIntervals - 1
                RCurrent = R1 + (Rinc * i)
                GCurrent = G1 + (Ginc * i)
                BCurrent = B1 + (Binc * i)
                RCF = Math.Round(VAL1 + (i * DVAL), 2)
                ' Each channel comes from Find_VALinBetweenX, with (VAL1, MyCL1) and (LowLimit,
                ' MyCL2) as the two reference pairs. Bands above LowLimit keep the linear ramp.
                If (RCF <= LowLimit) Then
                    RCurrent = Find_VALinBetweenX(RCF, VAL1, MyCL1.R, LowLimit, MyCL2.R)
                    GCurrent = Find_VALinBetweenX(RCF, VAL1, MyCL1.G, LowLimit, MyCL2.G)
                    BCurrent = Find_VALinBetweenX(RCF, VAL1, MyCL1.B, LowLimit, MyCL2.B)
                End If


                MyBrushWT.Color = Color.FromArgb(CInt(RCurrent), CInt(GCurrent), CInt(BCurrent))
                ALineY = CType(MyY + (Y * i), Integer)
                g.FillRectangle(MyBrushWT, X, ALineY, WL, Y)
                g.DrawRectangle(myPen, X, ALineY, WL, Y)

                TXT = Math.Round(VAL1 + (i * DVAL), 2)
                GP += 1
                If GP = MyFactor Then
                    g.DrawString(TXT, MyFont, MyBrushF, ALineX, ALineY - 5)
                    g.DrawLine(myPen, X + WL, ALineY, X + WL + 5, ALineY)
                    GP = 0
                End If
            Next i


            TXT = Math.Round((VAL2), 2)
            g.DrawString(TXT, MyFont, MyBrushF, ALineX, MyY + MyH - 5)
            g.DrawString(myTitle, MyFont, MyBrushF, MyX - 5, MyY - 20)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Draws a legend of fixed 0.1-wide bands from 0 up to VALmax, capped at 1.4. Each band is
    ''' coloured by ModMain.interpolatedColor at its top value, and the font is supplied by the
    ''' caller.
    ''' </summary>
    Sub DrawShadeMeasureWithInterColorUpperLimit1(ByRef g As Graphics, ByRef MyX As Integer, ByRef MyY As Integer, ByRef MyW As Integer, ByRef MyH As Integer, ByRef VALmax As Double, ByRef myTitle As String, ByRef Fsize As Single, ByRef MyFont As Font)
        Dim myPen As New Pen(Color.Black), MyBrushWT As New SolidBrush(Color.Red)
        Dim MyBrushF As New SolidBrush(Color.Black), TXT As String
        Dim X As Integer, WL As Integer, Y As Integer, I As Integer
        Dim ALineX As Integer, ALineY As Integer, WF As Integer

        Dim VAL1 As Double = 0
        Dim VAL2 As Double = Math.Min(VALmax, 1.4)
        Dim nINT As Integer, RCF As Double
        Dim DVAL As Double = 0.1
        ' The conversion rounds the band count to the nearest integer. Example: VALmax = 2 gives
        ' VAL2 = 1.4 and 14 bands, and VALmax = 0.5 gives 5 bands.
        nINT = CType((VAL2 - VAL1) / DVAL, Integer)

        Try
            X = MyX : WL = MyW
            ALineX = X + MyW + 5
            WF = WL
            Dim MyFactor As Integer, GP As Integer
            MyFactor = 1
            ' When VALmax <= 0 the band count is 0, this division gives a value that is not
            ' finite, and the conversion throws, so the catch draws nothing.
            Y = CType(MyH / CType(nINT, Double), Integer)
            If (Y < 15) Then MyFactor = CType(Math.Min(2, 15 / Y), Integer)
            GP = MyFactor - 1
            For i = 0 To nINT - 1

                RCF = Math.Round(VAL1 + (i * DVAL), 2)

                MyBrushWT.Color = ModMain.interpolatedColor(RCF)
                ALineY = CType(MyY + (Y * i), Integer)
                g.FillRectangle(MyBrushWT, X, ALineY, WL, Y)
                g.DrawRectangle(myPen, X, ALineY, WL, Y)

                TXT = Math.Round(VAL1 + (i * DVAL), 2)
                GP += 1
                If GP = MyFactor Then
                    g.DrawString(TXT, MyFont, MyBrushF, ALineX, ALineY - 5)
                    g.DrawLine(myPen, X + WL, ALineY, X + WL + 5, ALineY)
                    GP = 0
                End If

            Next i
            ' When VALmax exceeds the 1.4 cap, the bottom label shows the real maximum prefixed
            ' with "<=". Otherwise it shows the top of the range.
            If VALmax <= 1.4 Then TXT = Math.Round((VAL2), 2) Else TXT = "<=" & Math.Round(VALmax, 2)
            g.DrawString(TXT, MyFont, MyBrushF, ALineX, MyY + MyH - 5)
            g.DrawString(myTitle, MyFont, MyBrushF, MyX - 5, MyY - 20)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the section water settings as a Water element carrying the ID attribute. The height
    ''' goes under "g", with Vary, X and Y beside it. WaterFromXML reads these same names back.
    ''' </summary>
    Sub WaterToXML(ByRef X As Xml.XmlWriter, ByRef W As FlowBoundaryHelpers.FlowSettings, ByRef ID As String)
        X.WriteStartElement("Water") : X.WriteAttributeString("ID", ID)
        X.WriteElementString("g", W.Height)
        X.WriteElementString("Vary", W.Vary)
        X.WriteElementString("X", W.X)
        X.WriteElementString("Y", W.Y)
        X.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Reads a Water element back into W1. Each WaterStage child becomes a new AnalysisOptions
    ''' appended to WL. Unknown element names are ignored.
    ''' </summary>
    Sub WaterFromXML(ByRef XL As Xml.XmlNode, ByRef W1 As FlowBoundaryHelpers.FlowSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef WL As List(Of FlowBoundaryHelpers.AnalysisOptions))
        Dim PRP, PRP2, Act As Xml.XmlNode
        Dim WG As FlowBoundaryHelpers.AnalysisOptions, WGsi As Integer
        For Each PRP In XL.ChildNodes
            Select Case PRP.LocalName
                Case "g" : W1.Height = PRP.InnerText
                Case "Vary" : W1.Vary = PRP.InnerText
                Case "X" : W1.X = PRP.InnerText
                Case "Y" : W1.Y = PRP.InnerText
                Case "Stages" : Dim N As Integer
                    N = CType(PRP.InnerText, Integer)
                ' Stage entries are appended in document order, so their position in WL follows
                ' the file order of the WaterStage elements.
                Case "WaterStage" : Dim Nz As Integer, i As Integer
                    Nz = CType(PRP.Attributes("No").InnerText, Integer)
                    WG = New FlowBoundaryHelpers.AnalysisOptions
                    For Each PRP2 In PRP.ChildNodes
                        Select Case PRP2.LocalName
                            Case "Mode" : WG.Mode = CType(PRP2.InnerText, Integer)

                            Case "Type" : WG.Type = CType(PRP2.InnerText, Integer)
                            Case "UseLining" : WG.UseLining = CType(PRP2.InnerText, Boolean)
                            Case "UpdatePressures" : WG.UpdatePressures = CType(PRP2.InnerText, Boolean)
                            Case "Z" : WG.Z = CType(PRP2.InnerText, Double)
                            ' This element name sets UseWaterLine.
                            Case "UseCustomeSurface" : WG.UseWaterLine = CType(PRP2.InnerText, Boolean)
                            ' A fresh SurfaceLine is created before ReadFromXML, so each stage
                            ' gets its own custom surface object.
                            Case "SurfaceLine" : WG.CustomSurface = New SurfaceLine
                                WG.CustomSurface.ReadFromXML(PRP2)
                            Case "ConstantHead" : WG.ConstantHead = CType(PRP2.InnerText, Boolean)
                            Case "UsePorePressureLines" : WG.UsePorePressureLines = CType(PRP2.InnerText, Boolean)

                        End Select
                    Next
                    WL.Add(WG)
            End Select
        Next PRP


    End Sub
    ''' <summary>
    ''' Returns the flat level GWT.Z, or the custom water line's elevation at X when one is active.
    ''' A failed surface lookup keeps the flat level.
    ''' </summary>
    Function Water_EL(ByVal MyN As Integer, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByVal X As Double) As Double
        Water_EL = GWT.Z
        Try
            If (GWT.UseWaterLine) Then
                Water_EL = GWT.CustomSurface.Y_Surface(X)
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Same lookup for stage MyN of DS. ReturnGWTindex is always set to 0.
    ''' </summary>
    Function Water_EL(ByRef MyN As Integer, ByRef X As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef ReturnGWTindex As Integer) As Double

        ReturnGWTindex = 0
        Water_EL = DS.Stages(MyN).WaterData.Z
        Try
            If DS.Stages(MyN).WaterData.UseWaterLine Then
                Water_EL = DS.Stages(MyN).WaterData.CustomSurface.Y_Surface(X)
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Pore pressure at (X, Z), with Z as the elevation. Pore-pressure lines are used when enabled.
    ''' Otherwise the hydrostatic value is max(water level - Z, 0) * DS.Water.Height / ConvF,
    ''' replaced by the stage pressure profile in extended mode.
    ''' </summary>
    Function Water_U(ByVal MyN As Integer, ByVal GWT As FlowBoundaryHelpers.AnalysisOptions, ByVal X As Double, ByVal Z As Double, ByRef MyU As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection) As Double
        Dim ConvF As Double, U As Double
        Try
            ' If the pore-pressure-line lookup throws, the catch falls through to the hydrostatic
            ' calculation below.
            If GWT.UsePorePressureLines Then
                Return DS.AlternateSurfaceLines(0).ReturnWaterUAtXZ(MyN, X, Z, DS, DS.AlternateSurfaceLines, 0)
            End If
        Catch ex As Exception
        End Try
        ' Unit systems 1 and 0 divide by 1000. Systems 2 and above divide by 1 / MyI.ConvG, which
        ' multiplies by ConvG.
        ConvF = 1000 'default to kn/m3
        Select Case MyU
            Case 1 : ConvF = 1000 'kn/m3
            Case Is >= 2 : ConvF = 1.0# / MyI.ConvG ' lb/ft3

        End Select

        ' Example: level 10, Z = 4, Height 9810 and MyU = 1 give 6 * 9810 / 1000 = 58.86. At Z =
        ' 12 the head is negative and clamps to 0.
        U = GWT.Z : Water_U = U

        Try
            If GWT.UseWaterLine Then U = GWT.CustomSurface.Y_Surface(X)
        Catch ex As Exception

        End Try
        'max function prevents negative water pressures due to fluid flow up past pile etc
        U = (Math.Max(U - Z, 0.0#)) * DS.Water.Height / ConvF
        ' Mode is read from DS.Stages(MyN), not from GWT. The profile takes over only when it has
        ' at least two points.
        If DS.Stages(MyN).WaterData.Mode = FlowBoundaryHelpers.AnalysisOptions.ModeExtended Then
            If DS.Stages(MyN).UPRESSL IsNot Nothing AndAlso DS.Stages(MyN).UPRESSL.Points.Count > 1 Then
                U = (DS.Stages(MyN).UPRESSL.ReturnPressureAtElevation(Z))

            End If
        End If
        Return U
    End Function
    ''' <summary>
    ''' Integrates pore pressure along the segment (X1,Y1)–(X2,Y2) with the trapezoid rule.
    ''' Water_UatXYZ is sampled at N2 + 1 evenly spaced points, treating Y as elevation. Any
    ''' exception returns 0.
    ''' </summary>
    Function Water_LineF(ByVal MyN As Integer, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MyST As StageListHelpers.StageSettings, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal DX As Double, ByRef MyU As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS1 As SummaryTableBuilder.DesignSection) As Double
        Dim L As Double
        Dim X As Double

        Dim DList As Double, i As Integer
        DList = 0.0#
        Dim DY As Double, N2 As Integer

        L = System.Math.Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2)

        Try
            ' Example: L = 2 and DX = 0.5 give N2 = 5 pieces of DY = 0.4. A pressure rising
            ' linearly from 0 to 20 over that span integrates to exactly 20.
            N2 = CType((L / DX) + 1, Integer)
            DY = L / N2

            Dim XL As Double, YL As Double, ULeft As Double, URight As Double, DiffY As Double, XR As Double, YR As Double

            XL = X1 : YL = Y1
            'Left Point, end segment
            ULeft = Water_UatXYZ(MyN, GWT, MyST, MyST, XL, YL, 0.0#, MyU, MyI, DS1)
            If X1 = X2 And Y1 <> Y2 Then 'Vertical Line
                ' For vertical lines DY takes the sign of Y2 - Y1 so that stepping goes the right
                ' way. Math.Abs keeps each area positive.
                DiffY = Y2 - Y1 : XR = XL : DY = DY * (Y2 - Y1) / Math.Abs(Y2 - Y1)
                For i = 1 To N2
                    YR = YL + DY
                    URight = Water_UatXYZ(MyN, GWT, MyST, MyST, XR, YR, 0.0#, MyU, MyI, DS1)
                    DList += ((URight + ULeft) * Math.Abs(DY) / 2)
                    YL = YR
                    ULeft = URight
                Next i
            ElseIf Y1 = Y2 And X1 <> X2 Then 'Horizontal Line
                ' Horizontal lines step in X by (X2 - X1) / N2 and weight each piece by DY, which
                ' equals that step length.
                DiffY = X2 - X1 : YR = YL
                For i = 1 To N2
                    XR = XL + DiffY / N2
                    URight = Water_UatXYZ(MyN, GWT, MyST, MyST, XR, YR, 0.0#, MyU, MyI, DS1)
                    DList += ((URight + ULeft) * DY / 2)
                    XL = XR
                    ULeft = URight
                Next i

            ElseIf X1 <> X2 And Y1 <> Y2 Then 'Sloped Line
                Dim SL As Double
                ' Sloped lines place point i at X1 + i * (X2 - X1) / N2 on the line. DY is the
                ' true length of each piece along the slope.
                SL = (Y2 - Y1) / (X2 - X1)
                DiffY = X2 - X1
                For i = 1 To N2
                    XR = X1 + (i * DiffY / N2)
                    YR = Y1 + (SL * (XR - X1))
                    URight = Water_UatXYZ(MyN, GWT, MyST, MyST, XR, YR, 0.0#, MyU, MyI, DS1)
                    DList += ((URight + ULeft) * DY / 2)
                    XL = XR : YL = YR
                    ULeft = URight
                Next i
            Else

                ' Coincident end points give zero length and no force.
                DList = 0.0#
                'insufficient data, leave at zero
            End If
        Catch ex As Exception
            DList = 0.0#
        End Try
        Water_LineF = DList
    End Function
    ''' <summary>
    ''' Vertical-line shortcut at X1 from Y1 to Y2. It uses stage MyN's water data and settings and
    ''' the section's own unit system and project info.
    ''' </summary>
    Function Water_LineF(ByVal MyN As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal Y2 As Double, ByVal DX As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Return Water_LineF(MyN, DS.Stages(MyN).WaterData, DS.Stages(MyN), X1, Y1, X1, Y2, DX, DS.ProjectInfo.UnitSystem, DS.ProjectInfo, DS)
    End Function

    ''' <summary>
    ''' Pore pressure at X with Y as the elevation. The Z argument is not read. Precedence:
    ''' pore-pressure lines, then the flat level or custom water line, then in extended mode the
    ''' MyST pressure profile.
    ''' </summary>
    Function Water_UatXYZ(ByVal MyN As Integer, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MyST As StageListHelpers.StageSettings, ByRef MySTF As StageListHelpers.StageSettings, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByRef MyU As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection) As Double
        Dim ConvF As Double, U As Double
        Try
            If GWT.UsePorePressureLines Then
                Return DS.AlternateSurfaceLines(0).ReturnWaterUAtXZ(MyN, X, Y, DS, DS.AlternateSurfaceLines, 0)
            End If
        Catch ex As Exception
        End Try

        ConvF = 1000 'default to kn/m3
        Select Case MyU
            Case 1 : ConvF = 1000 'kn/m3
            ' Same unit rule as Water_U: 1000 for systems 1 and 0, and 1 / MyI.ConvG for 2 and
            ' above.
            Case Is >= 2 : ConvF = 1 / MyI.ConvG ' lb/ft3
        End Select
        'First Value is for when Z represents Depth
        U = (Math.Max(GWT.Z - Y, 0.0#)) * DS.Water.Height / ConvF
        ' The flat-level value is computed first, so a failure inside Y_Surface leaves that value
        ' as the result.
        Try
            If GWT.UseWaterLine Then
                U = GWT.CustomSurface.Y_Surface(X)
                U = (Math.Max(U - Y, 0.0#)) * DS.Water.Height / ConvF
                'max function prevents negative water pressures due to fluid flow up past pile etc
            End If
        Catch ex As Exception

        End Try
        ' Unlike Water_U, mode comes from GWT and the pressure profile from MyST.
        If GWT.Mode = FlowBoundaryHelpers.AnalysisOptions.ModeExtended Then
            If MyST.UPRESSL IsNot Nothing AndAlso MyST.UPRESSL.Points.Count > 1 Then
                U = (MyST.UPRESSL.ReturnPressureAtElevation(Y))

            End If
        End If

        Water_UatXYZ = U
    End Function
    ''' <summary>
    ''' Stage-based variant where Z is the elevation and Y is not read. Callers must pass the
    ''' elevation in the fourth argument. The unit system comes from DS.ProjectInfo, while ConvG
    ''' comes from MyI.
    ''' </summary>
    Function Water_UatXYZ(ByVal MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByVal X As Double, ByVal Z As Double, ByVal Y As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim U As Double
        Try
            If DS.Stages(MyN).WaterData.UsePorePressureLines Then
                Return DS.AlternateSurfaceLines(0).ReturnWaterUAtXZ(MyN, X, Z, DS, DS.AlternateSurfaceLines, 0)
            End If
        Catch ex As Exception
        End Try
        Dim ConvF As Double = 1000 'default to kn/m3
        Select Case DS.ProjectInfo.UnitSystem
            Case 1 : ConvF = 1000 'kn/m3
            Case Is >= 2 : ConvF = 1 / MyI.ConvG ' lb/ft3
        End Select
        'First Value is for when Z represents Depth
        U = (Math.Max(DS.Stages(MyN).WaterData.Z - Z, 0.0#)) * DS.Water.Height / ConvF
        ' If the custom surface lookup throws, the value based on the flat level computed above
        ' stays.
        Try
            If DS.Stages(MyN).WaterData.UseWaterLine Then
                U = DS.Stages(MyN).WaterData.CustomSurface.Y_Surface(X)
                U = (Math.Max(U - Z, 0.0#)) * DS.Water.Height / ConvF
                'max function prevents negative water pressures due to fluid flow up past pile etc
            End If
        Catch ex As Exception

        End Try
        ' An extended-mode profile with at least two points replaces everything above.
        If DS.Stages(MyN).WaterData.Mode = FlowBoundaryHelpers.AnalysisOptions.ModeExtended Then
            If DS.Stages(MyN).UPRESSL IsNot Nothing AndAlso DS.Stages(MyN).UPRESSL.Points.Count > 1 Then
                U = DS.Stages(MyN).UPRESSL.ReturnPressureAtElevation(Z)

            End If
        End If

        Water_UatXYZ = U
    End Function
    ''' <summary>
    ''' Water force on a vertical strip at xs between yb and yt. F_Elev returns the elevation where
    ''' that force acts. Levels at or above Ywater, from ModMain.Y_SurfaceGeneral, use closed-form
    ''' triangles or trapezoids of slope MyGamma from the water elevation. Parts below Ywater are
    ''' integrated numerically.
    ''' </summary>
    Function Water_between_two_points(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef xs As Double, ByVal yb As Double, ByVal yt As Double, ByRef F_Elev As Double) As Double

        Dim ElevWS As Double, Ywater As Double, Fb As Double, Fs As Double, MyGamma As Double
        Dim DLBOT As Double, DLTOP As Double, F1 As Double, F2 As Double, WFArea1 As Double, WFArea2 As Double
        Dim FloodComponentHydro As Double, WFArea3 As Double, V2Proj3 As Double, DLTOP2 As Double, V1proj2 As Double
        Dim DLBOT2 As Double, zcw As Double
        Dim GWI As Integer = 0 'when using hydrostatic pressures, the ground water index is always equal to zero
        ' Ywater is the level that splits the closed-form part from the integrated part in every
        ' case below.
        Ywater = ModMain.Y_SurfaceGeneral(MyN, xs, DS)

        ElevWS = Water_EL(MyN, xs, DS, GWI)
        ' The closed-form parts use Height * ConvG, while the integrated parts go through
        ' Water_UatXYZ and its own ConvF.
        MyGamma = DS.Water.Height * DS.ProjectInfo.ConvG
        ' yb and yt are ByVal, so swapping them to make yb the lower end does not affect the
        ' caller.
        If yt < yb Then
            Dim temp As Double = yt
            yt = yb
            yb = temp
        End If
        ' A strip entirely above water returns Fs, still 0, and leaves F_Elev unchanged.
        If yb > ElevWS Then
            Water_between_two_points = Fs : Exit Function

        End If

        If ((yt > ElevWS)) Then
            If (yb >= Ywater) Then
                ' Strip crosses the water surface and lies wholly at or above Ywater: a triangle.
                ' Example: level 10, yb = 4, MyGamma = 10 gives base pressure 60, force 180 acting
                ' at 6.
                DLBOT = (ElevWS - yb) * MyGamma
                F_Elev = yb + (ElevWS - yb) / 3
                Fs = DLBOT * (ElevWS - yb) / 2
            ElseIf Ywater > ElevWS Then
                ' If Ywater is above the water surface, the whole wet part from yb to the surface
                ' is integrated in steps of 0.1.
                Fs = Water_LineF_and_F_Elevation(MyN, xs, yb, ElevWS, 0.1, DS, DS.ProjectInfo, F_Elev)
            Else
                ' Otherwise a closed-form triangle between Ywater and the surface is combined with
                ' the integrated part below Ywater. The combined elevation is the force-weighted
                ' average of the two part elevations.
                F1 = (ElevWS - Ywater) * MyGamma * (ElevWS - Ywater) / 2
                WFArea1 = Ywater + (ElevWS - Ywater) / 3
                F2 = Water_LineF_and_F_Elevation(MyN, xs, yb, Ywater, 0.1, DS, DS.ProjectInfo, WFArea2)
                If (F1 + F2) <> 0 Then
                    F_Elev = ((WFArea1 * F1) + (WFArea2 * F2)) / (F1 + F2)
                    Fs = F1 + F2
                Else
                    Fs = 0
                    F_Elev = 0
                End If
            End If

        ElseIf yb >= Ywater Then
            ' Strip fully under water and at or above Ywater: a trapezoid with pressure DLBOT at
            ' yt and DLTOP at yb. Example: level 10, yt = 6, yb = 2, MyGamma = 10 gives 40 and 80,
            ' force (40 + 80) * 4 / 2 = 240.
            DLBOT = (ElevWS - yt) * MyGamma

            DLTOP = (ElevWS - yb) * MyGamma
            F1 = (DLBOT + DLTOP) * (yt - yb) / 2
            ' The elevation of action comes from Find_Centroid_TrapezoidVals, given both end
            ' pressures.
            Call Find_Centroid_TrapezoidVals(xs, yt, xs, DLBOT, yb, DLTOP, xs, F_Elev)
            Fs = F1
        ElseIf Ywater > ElevWS Then
            ' When Ywater lies above the water surface, the whole strip is integrated.
            Fs = Water_LineF_and_F_Elevation(MyN, xs, yb, yt, 0.1, DS, DS.ProjectInfo, F_Elev)
        Else
            ' Otherwise the strip is split at Ywater: a trapezoid above it and an integrated part
            ' below. They are combined as in the partly submerged case, with both results 0 if the
            ' forces cancel.
            V2Proj3 = (ElevWS - yt) * MyGamma
            DLTOP2 = (ElevWS - Ywater) * MyGamma
            F1 = (V2Proj3 + DLTOP2) * (yt - Ywater) / 2
            Call Find_Centroid_TrapezoidVals(xs, yt, xs, V2Proj3, Ywater, DLTOP2, xs, WFArea1)
            F2 = Water_LineF_and_F_Elevation(MyN, xs, yb, Ywater, 0.1, DS, DS.ProjectInfo, WFArea2)
            If (F1 + F2) <> 0 Then
                F_Elev = ((WFArea1 * F1) + (WFArea2 * F2)) / (F1 + F2)
                Fs = F1 + F2
            Else
                Fs = 0
                F_Elev = 0
            End If
        End If

        Return Fs
    End Function
    ''' <summary>
    ''' Same trapezoid integration as Water_LineF. In addition, the elevation of action is estimated
    ''' from only the first and last sampled pressures as a trapezoid, whatever shape lies between
    ''' them.
    ''' </summary>
    Function Water_LineF_and_F_Elevation(ByVal MyN As Integer, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MyST As StageListHelpers.StageSettings, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal DX As Double, ByRef MyU As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef F_Elev As Double) As Double
        Dim L As Double
        Dim X As Double

        Dim DList As Double, i As Integer
        DList = 0.0#
        Dim DY As Double, N2 As Integer

        L = System.Math.Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2)

        Try
            N2 = CType((L / DX) + 1, Integer)
            DY = L / N2

            Dim XL As Double, YL As Double, ULeft As Double, URight As Double, DiffY As Double, XR As Double, YR As Double

            XL = X1 : YL = Y1
            'Left Point, end segment
            ULeft = Water_UatXYZ(MyN, GWT, MyST, MyST, XL, YL, 0.0#, MyU, MyI, DS1)
            ' XLU keeps the start pressure, because ULeft is overwritten while stepping along the
            ' line.
            Dim XLU, XXLU As Double
            XLU = ULeft
            If X1 = X2 And Y1 <> Y2 Then 'Vertical Line
                DiffY = Y2 - Y1 : XR = XL : DY = DY * (Y2 - Y1) / Math.Abs(Y2 - Y1)
                For i = 1 To N2
                    YR = YL + DY
                    URight = Water_UatXYZ(MyN, GWT, MyST, MyST, XR, YR, 0.0#, MyU, MyI, DS1)
                    DList += ((URight + ULeft) * Math.Abs(DY) / 2)
                    YL = YR
                    ULeft = URight
                Next i
            ElseIf Y1 = Y2 And X1 <> X2 Then 'Horizontal Line
                DiffY = X2 - X1 : YR = YL
                For i = 1 To N2
                    XR = XL + DiffY / N2
                    URight = Water_UatXYZ(MyN, GWT, MyST, MyST, XR, YR, 0.0#, MyU, MyI, DS1)
                    DList += ((URight + ULeft) * DY / 2)
                    XL = XR
                    ULeft = URight
                Next i

            ElseIf X1 <> X2 And Y1 <> Y2 Then 'Sloped Line
                Dim SL As Double
                SL = (Y2 - Y1) / (X2 - X1)
                DiffY = X2 - X1
                For i = 1 To N2
                    XR = X1 + (i * DiffY / N2)
                    YR = Y1 + (SL * (XR - X1))
                    URight = Water_UatXYZ(MyN, GWT, MyST, MyST, XR, YR, 0.0#, MyU, MyI, DS1)
                    DList += ((URight + ULeft) * DY / 2)
                    XL = XR : YL = YR
                    ULeft = URight
                Next i
            Else

                DList = 0.0#
                'insufficient data, leave at zero
            End If
            ' After the loop URight holds the end pressure. For coincident end points no sample is
            ' taken, and it is still 0.
            Dim XRU As Double
            XRU = URight


            Call Find_Centroid_TrapezoidVals(X1, Y1, X2, XLU, Y2, XRU, X1, F_Elev)

        Catch ex As Exception
            ' On an exception the force is returned as 0 and F_Elev keeps whatever it held.
            DList = 0.0#
        End Try
        Water_LineF_and_F_Elevation = DList
    End Function

    ''' <summary>
    ''' Vertical-line shortcut at X1 for stage MyN, used by Water_between_two_points. The step DX is
    ''' 0.1 from those calls.
    ''' </summary>
    Function Water_LineF_and_F_Elevation(ByVal MyN As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal Y2 As Double, ByVal DX As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef F_Elev As Double) As Double
        Return Water_LineF_and_F_Elevation(MyN, DS.Stages(MyN).WaterData, DS.Stages(MyN), X1, Y1, X1, Y2, DX, DS.ProjectInfo.UnitSystem, DS.ProjectInfo, DS, F_Elev)
    End Function


    ''' <summary>
    ''' Converts the water height by multiplying it by U.Gravity, optionally rounding to U.k
    ''' decimals. X, Y and Vary are left untouched.
    ''' </summary>
    Sub ModifyUnits_GroundWater(ByRef GW As FlowBoundaryHelpers.FlowSettings, U As UnitConversions.UnitConversion, ByVal DoRound As Boolean, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim N As Integer = DS.Stages.Count - 1


        With GW
            ' The result is not guarded against a second call, so calling this twice on the same
            ' settings scales the height twice.
            .Height *= U.Gravity

            If DoRound Then
                .Height = Math.Round(.Height, U.k)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Replaces the stage water level with the flood still-water level from
    ''' DebrisLoadModule.Context.SWELmri. This happens only when the flood calculation mode is 1, a
    ''' water elevation mode is chosen and SWEL100 lies above Zdatum.
    ''' </summary>
    Sub AdjustWaterElevationsForFlooding(ByRef ST As StageListHelpers.StageSettings, ByRef MyW As FlowBoundaryHelpers.AnalysisOptions)

        If ST.FloodSettings.CalculationMode = 1 Then
            If ST.FloodSettings.WaterElevationMode <> 0 Then
                'make sure the water is not within the datum...
                If ST.FloodSettings.SWEL100 > ST.FloodSettings.Zdatum Then
                    Dim SWEL As Double = DebrisLoadModule.Context.SWELmri(ST.FloodSettings)
                    ' Mode 1 sets both Z and PrimaryValue, mode 2 sets only Z, and mode 3 sets
                    ' only PrimaryValue. Any other value changes nothing.
                    Select Case ST.FloodSettings.WaterElevationMode
                        Case 1
                            'assign it to GWL as well and move on
                            MyW.Z = SWEL
                            MyW.PrimaryValue = SWEL

                        Case 2
                            MyW.Z = SWEL
                        Case 3
                            'now it is used as the exceptional value, not the GWT anymore
                            MyW.PrimaryValue = SWEL

                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One seepage grid node. X and Y are model coordinates, mapped to pixels by the drawing
    ''' routines. IsActive and DefinedHead pick the label colour, and u, H, SVT, SVE, FShyd and
    ''' OnWallIndex are the values the grid labels can show.
    ''' </summary>
    Public Structure GroundWaterPoint
        Public X As Double
        Public Y As Double
        Public kx As Double
        Public ky As Double
        Public u As Double
        Public H As Double
        Public Ho As Double
        Public Hp As Double
        Public IsActive As Boolean
        Public ClosedFlow As Boolean
        Public DefinedHead As Boolean
        ''' <summary>
        ''' When n &gt; 0, DrawGroundWaterGrid reads Fr(0) to Fr(n) and then Fr(1), so Fr must hold
        ''' at least n + 1 entries and at least two.
        ''' </summary>
        Public n As Integer
        Public I() As Integer
        Public J() As Integer
        Public Fr() As Double
        Public IsAboveGWT As Boolean
        Public SVT As Double
        Public SVE As Double
        Public qZ As Double
        Public qZtemp As Double
        Public qZperm As Double
        Public FS As Double
        Public FShyd As Double
        Public OnWallIndex As Integer
        Public nPoisson As Double
    End Structure

End Module
