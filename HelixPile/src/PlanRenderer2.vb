Imports System.Drawing.Drawing2D

Module PlanRenderer2
    ''' <summary>
    ''' Module-wide node array: the module's Draw_ProjectPlan draws it and
    ''' SetPlan_ZoomReasonableScale reads perimeter coordinates from it, so it must be filled before
    ''' either runs.
    ''' </summary>
    Public Nodes3D() As NodeTools.Node
    Public NodeVars() As GeometryHelpers.NodeWithLayers
    Public Perimeters() As Perimeters2.Perimeter
    ''' <summary>
    ''' Read by DrawPlan_Results and Frame3D_ResultsAreVisible; while False, no result display
    ''' counts as visible.
    ''' </summary>
    Public HasResults As Boolean
    Public Sizes() As Double
    Public StageCount As Integer

#Region "___ Fundation_Plan_Drawing ____"
    ''' <summary>
    ''' Sets the view window with Plan_Scales and works out UnitScale for the caller. It then draws
    ''' the FootingList footings that are in view, every footing of designSection, and finally the
    ''' axes. The Integer Color parameter hides the Color type inside this method, so colours are
    ''' written as System.Drawing.Color; the integer goes to each footing as its colour code.
    ''' </summary>
    Public Sub DrawPlan(ByRef G As Graphics, ByRef MyPlan As GraphDrawing2.GraphSettings, ByRef Color As Integer,
                        ByRef FootingList As List(Of FootingModule.Footing),
                        ByRef stageSettings As StageListHelpers.StageSettings,
                        ByRef re As FlowBoundaryHelpers.AnalysisOptions, ByRef REINF() As SoilReinforcement.Support,
                        ByRef xper As Double, ByRef yper As Double, ByRef Scale As Double, ByRef UnitScale As Double,
                        ByRef GS As ProjectInfoHelper.ProjectInfo2, ByRef OffsetX As Integer, ByRef OffSetY As Integer,
                        ByRef ScaleX As Integer, ByRef ScaleY As Integer,
                        ByRef ShowDimensions As Boolean, ByRef showMarksX As Boolean, ByRef designSection As SummaryTableBuilder.DesignSection,
                        ByRef IsFinSec As Boolean, ByVal ShowSelected As Boolean, ByRef MaxNoOfStages As Integer, ByRef select_stage As Integer)

        Dim MCol As System.Drawing.Color = System.Drawing.Color.Empty
        'DRAWING OF PLAN

        'Set the scales for the PLAN Drawing
        Plan_Scales(MyPlan, xper, yper, Scale, ScaleX, ScaleY)

        Dim V1, V2 As Double
        Dim d As Integer
        ' UnitScale goes back to the caller through ByRef. Unit system 1 and the system equal to
        ' GetInt(3) divide Scale by fixed resource constants; any other system divides by the
        ' project's GS.Scale, where zero gives an infinite or NaN value instead of an exception,
        ' since this is Double division.
        Select Case GS.UnitSystem
            Case 1
                UnitScale = Scale / BinaryResources.GetDouble(95)
            Case BinaryResources.GetInt(3)
                UnitScale = Scale / BinaryResources.GetDouble(88)
            Case Else
                UnitScale = Scale / GS.Scale
        End Select

        'draw footings
        Try
            ' A Nothing FootingList draws nothing; only footings whose centre passes all four
            ' bound tests below are drawn, edges inclusive.
            If FootingList IsNot Nothing Then
                For d = 0 To FootingList.Count - 1
                    V1 = FootingList(d).CenterX
                    V2 = FootingList(d).CenterY
                    'DRAW FOOTING ONLY IF INSIDE BOUNDS.
                    If V1 >= MyPlan.Xmin Then
                        If V1 <= MyPlan.Xmax Then
                            If V2 <= MyPlan.Ymax Then
                                If V2 >= MyPlan.Ymin Then
                                    ' Most display switches come from shared settings rather than
                                    ' parameters, so changing those globals changes every footing
                                    ' drawn here.
                                    FootingList(d).DrawPlan(G, System.Drawing.Color.LightGray, Color, MyPlan, OffsetX, OffSetY, Scale,
                                                            ShowDimensions, showMarksX, GS, ShowSelected, MaxNoOfStages, designSection, select_stage,
                                                            LateralPileDrawing.DrawingSettings.ShowEnvelope,
                                                            FootingModule.Footing.ShowSecondaryRebar, FootingModule.Footing.ShowMainRebar,
                                                            LateralPileDrawing.DrawingSettings.NoSelection, FootingModule.Footing.ShowBotRebarNames,
                                                            LateralPileDrawing.DrawingSettings.UseMetricUnits)
                                End If 'V2
                            End If 'V2
                        End If 'V1
                    End If 'V1
                Next d
            End If
        Catch ex As Exception

        End Try

        Try
            ' Unlike FootingList, the design section's own footings are drawn with no view test;
            ' V1 and V2 are filled but not checked.
            If designSection.Footings IsNot Nothing Then
                For d = 0 To designSection.Footings.Count - 1
                    V1 = designSection.Footings(d).CenterX
                    V2 = designSection.Footings(d).CenterY

                    ' Each of these footings also receives designSection itself along with the
                    ' same shared switches.
                    designSection.Footings(d).DrawPlan(G, System.Drawing.Color.LightGray, Color, MyPlan, OffsetX, OffSetY, Scale,
                                            ShowDimensions, showMarksX, GS, ShowSelected, MaxNoOfStages, designSection, select_stage,
                                            LateralPileDrawing.DrawingSettings.ShowEnvelope,
                                            FootingModule.Footing.ShowSecondaryRebar, FootingModule.Footing.ShowMainRebar,
                                            LateralPileDrawing.DrawingSettings.NoSelection, FootingModule.Footing.ShowBotRebarNames,
                                            LateralPileDrawing.DrawingSettings.UseMetricUnits)

                Next d
            End If
        Catch ex As Exception

        End Try
        Try
            ' Axes use the shared label font for both axes and follow the footings so they stay on
            ' top; a failure is ignored.
            GraphDrawing2.DrawGraphAxesGR(G, ScaleX, ScaleY, OffsetX, OffSetY, MyPlan, UnitConversions.LabelFont, UnitConversions.LabelFont)
        Catch EX As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns a pixel plot size and a zoom into a plan-coordinate window: ScaleX / Scale and ScaleY
    ''' / Scale are the plan widths the plot can show. Example: an 800 by 600 plot at Scale 20 shows
    ''' 40 by 30 plan units. A zero Scale gives infinite extents.
    ''' </summary>
    Sub Plan_Scales(ByRef regionplan As GraphDrawing2.GraphSettings, ByRef Xper As Double, ByRef Yper As Double, ByRef Scale As Double, ByRef ScaleX As Integer, ByRef ScaleY As Integer)
        'set the local variables for the plan ypper, xper and scale
        Dim modx As Double = ScaleX / Scale
        Dim mody As Double = ScaleY / Scale
        'Adjust the Xper for centering
        regionplan.Xmax = Xper + (modx / BinaryResources.GetDouble(11))
        ' Xmin is taken from Xmax by the full width, so the window is exactly modx wide whatever
        ' divisor sets Xmax; Xper only decides where that window sits.
        regionplan.Xmin = regionplan.Xmax - modx
        'Adjust the Yper for centering
        regionplan.Ymin = Yper - (mody / BinaryResources.GetDouble(11))
        ' Ymax = Ymin + mody likewise keeps the height exact; X is anchored from its upper end and
        ' Y from its lower end.
        regionplan.Ymax = regionplan.Ymin + mody
        ' Tick size and spacing are derived from the window extents, so they follow every zoom
        ' change.
        regionplan.MinValue = (regionplan.Xmax - regionplan.Xmin) / BinaryResources.GetDouble(85)
        regionplan.Offset = (regionplan.Ymax - regionplan.Ymin) / BinaryResources.GetDouble(85)
        regionplan.ShowBorder = True
        regionplan.ShowFill = True
        regionplan.YLabel = TextDecoder.Decode("", 60310)
        regionplan.XLabel = TextDecoder.Decode("", 60039)
        ' Both axis scales equal Scale, so one plan unit spans the same pixels in both directions;
        ' Draw_ProjectPlan compares XScale before and after this call to notice zoom changes.
        regionplan.XScale = Scale
        regionplan.YScale = Scale
        regionplan.MaxValue = regionplan.MinValue / BinaryResources.GetDouble(11)
        regionplan.Spacing = regionplan.Offset / BinaryResources.GetDouble(11)
    End Sub

    ''' <summary>
    ''' Draws a section's reinforcement around screen point (sxt, syt): first an arc for the shear
    ''' bar when its area passes a threshold, then every bar layer in RStop. CONC_COL_DetRebarXY
    ''' places each layer's bars. Plan sizes become pixels by multiplying by Scale times GS.
    ''' </summary>
    Public Sub Draw_CIRCOLreinf(ByRef G As Graphics, sxt As Integer, syt As Integer, ByRef RCC As SectionModule.ConcreteSection, ByRef Scale As Double, ByRef GS As Double, ByRef T As Double)
        Dim R() As Double
        Dim S() As Double
        Dim i As Integer
        Dim rx As Integer
        Dim sep As Double
        Dim X0, y0, w As Integer

        'linking spiral
        If RCC.ShearRebar.SteelArea > BinaryResources.GetDouble(8) Then
            ' Pen width is the shear bar diameter in pixels converted to Integer; a width that
            ' ends up zero or below skips the arc.
            Dim PenW As Integer = RCC.ShearRebar.Diameter * GS * Scale
            If PenW > 0 Then
                ' sep keeps fractions while mysep holds the same expression as an Integer, so the
                ' arc's size is rounded before scaling and its offset is not.
                sep = ((RCC.Height - BinaryResources.GetDouble(11) * RCC.RStop(0).CentreCoord + RCC.RStop(0).Bar.Diameter + RCC.ShearRebar.Diameter) / BinaryResources.GetDouble(11))
                Dim mysep As Integer = (RCC.Height - BinaryResources.GetDouble(11) * RCC.RStop(0).CentreCoord + RCC.RStop(0).Bar.Diameter + RCC.ShearRebar.Diameter)
                Dim RvrPen As New Pen(Color.DarkGray, PenW)
                ' The arc's bounding box starts sep pixels (after scaling) up and left of the
                ' centre and is mysep scaled pixels square; the arc starts at angle 0 and sweeps a
                ' resource angle.
                X0 = sxt - sep * Scale * GS
                y0 = syt - sep * Scale * GS
                mysep = mysep * Scale * GS
                G.DrawArc(RvrPen, X0, y0, mysep, mysep, 0, BinaryResources.GetInt(2109))
            End If
        End If

        ' One pass per bar layer: Position2 and the ring offset sep are handed to
        ' CONC_COL_DetRebarXY, which fills R and S with the bar coordinates.
        For w = 0 To RCC.RStop.GetUpperBound(0)
            rx = RCC.RStop(w).Position2
            sep = (RCC.Height - BinaryResources.GetDouble(11) * RCC.RStop(w).CentreCoord) / BinaryResources.GetDouble(11)

            SlabDesign.CONC_COL_DetRebarXY(R, S, rx, sep)
            'loop through the rebar coordinates
            For i = 0 To R.GetUpperBound(0)
                ' R values are subtracted from sxt and S values added to syt, both scaled by Scale
                ' times GS.
                X0 = sxt - R(i) * Scale * GS
                y0 = syt + S(i) * Scale * GS
                ' A bar that fails to draw is skipped and the rest of the layer continues.
                Try
                    SlabDesign.Draw_Rebar(G, RCC.RStop(w).Bar, X0, y0, T, Color.Black)
                Catch ex As Exception
                End Try
            Next i
        Next w
    End Sub

#End Region
#Region "__DRAWS SIMPLE RECTTANGLE__"
    ''' <summary>
    ''' Fills and outlines a W by T rectangle centred on (centerX, centerY) and rotated by Angle
    ''' about that centre. Only the centre is tested against the view, so a rectangle partly in view
    ''' but centred outside is not drawn.
    ''' </summary>
    Public Sub DrawPlan_Rect(ByRef G As Graphics,
           ByRef W As Double, ByRef T As Double,
           ByRef centerX As Double, ByRef centerY As Double,
           ByRef Angle As Double, ByRef MyPlan As GraphDrawing2.GraphSettings,
           ByVal Originx As Double, ByVal Originy As Double,
           ByRef CSPen As System.Drawing.Pen, ByRef CSBrush As System.Drawing.Brush)

        'IF OUTSIDE RETURN
        If centerX <= MyPlan.Xmax Then
            If centerX >= MyPlan.Xmin Then
                If centerY < MyPlan.Ymax Then
                    If centerY >= MyPlan.Ymin Then
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        Dim i As Integer

        Dim Xsc As Double = MyPlan.XScale
        Dim Ysc As Double = MyPlan.YScale

        ' Arrays are sized from a resource count; only indices 0 through GetInt(2) are filled and
        ' converted below.
        Dim myX(BinaryResources.GetInt(15) - 1) As Double
        Dim myY(BinaryResources.GetInt(15) - 1) As Double
        Dim intX(BinaryResources.GetInt(15) - 1) As Integer
        Dim intY(BinaryResources.GetInt(15) - 1) As Integer

        Dim P As New System.Drawing.Drawing2D.GraphicsPath

        ' Two sides sit W times a resource factor either side of centerX, and the other two
        ' corners copy them, so corners pair up on shared X values.
        myX(0) = centerX + W * BinaryResources.GetDouble(17)
        myX(1) = centerX - W * BinaryResources.GetDouble(17)

        myX(BinaryResources.GetInt(3)) = myX(1)
        myX(BinaryResources.GetInt(2)) = myX(0)


        ' The first edge lies T times the same factor from centerY and the opposite edge exactly T
        ' from it, so the rectangle's height is T whatever that factor is.
        myY(0) = centerY + T * BinaryResources.GetDouble(17)
        myY(1) = myY(0)


        myY(BinaryResources.GetInt(3)) = myY(0) - T
        myY(BinaryResources.GetInt(2)) = myY(BinaryResources.GetInt(3))

        'ROTATE THE FOOTING ANGLE
        GeometryHelpers.Rotate_CoordinatesMult(myX, myY, centerX, centerY, Angle)

        'convert plan coordinates to screen coordinates
        For i = 0 To BinaryResources.GetInt(2)
            ' Plan to screen: x grows from Xmin at Originx, y is measured down from Ymax, so plan
            ' Y upward becomes screen Y downward. Example: Xmin 0, Ymax 50, both scales 10, origin
            ' (20, 30); plan point (3, 45) lands at (50, 80). The Integer targets round the
            ' result.
            intX(i) = Originx + (myX(i) - MyPlan.Xmin) * Xsc
            intY(i) = Originy + (MyPlan.Ymax - myY(i)) * Ysc
        Next i


        ' The path begins with the closing edge from the last corner to corner 0 and then adds the
        ' edges in order, making one closed loop.
        P.AddLine(intX(BinaryResources.GetInt(2)), intY(BinaryResources.GetInt(2)), intX(0), intY(0))
        For i = 1 To BinaryResources.GetInt(2)
            P.AddLine(intX(i - 1), intY(i - 1), intX(i), intY(i))
        Next i

        ' Fill first, then outline, so the pen line stays visible over the fill.
        G.FillPath(CSBrush, P)
        G.DrawPath(CSPen, P)
    End Sub

#End Region

#Region "__DRAWS WHEEL SECTION__"
    ''' <summary>
    ''' Draws two outlines at W times a resource factor either side of plancenterX, their Y
    ''' following a circle of radius mycirc whose centre lies mycirc above plancenterY, with cross
    ''' lines at every sample. Only (plancenterX, plancenterY) is tested against the view.
    ''' </summary>
    Public Sub Draw_WheelSection(ByRef G As Graphics,
           ByRef RADIUS As Double, ByRef W As Double, ByRef T As Double,
           ByRef plancenterX As Double, ByRef centerX As Double, ByRef plancenterY As Double,
           ByRef Angle As Double, ByRef MyPlan As GraphDrawing2.GraphSettings,
           ByVal Originx As Double, ByVal Originy As Double,
           ByRef CSPen As System.Drawing.Pen, ByRef CSBrush As System.Drawing.Brush)

        'IF OUTSIDE RETURN
        If plancenterX <= MyPlan.Xmax Then
            If plancenterX >= MyPlan.Xmin Then
                If plancenterY < MyPlan.Ymax Then
                    If plancenterY >= MyPlan.Ymin Then
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        Dim i As Integer

        Dim Xsc As Double = MyPlan.XScale
        Dim Ysc As Double = MyPlan.YScale
        Dim mycirc As Double

        Dim myX() As Double 'away from center
        Dim myX2() As Double
        Dim myX3() As Double 'away from center
        Dim myX4() As Double
        Dim myY() As Double
        Dim intX() As Integer
        Dim intX2() As Integer
        Dim intX3() As Integer
        Dim intX4() As Integer
        Dim intY() As Integer

        Dim P1 As New GraphicsPath
        Dim P2 As New GraphicsPath
        ' mycirc is RADIUS times a resource factor; sample count and step come from resources, so
        ' hlCount steps of Dang cover exactly the resource sweep angle.
        mycirc = (RADIUS) * BinaryResources.GetDouble(17)
        Dim hlCount As Integer = BinaryResources.GetInt(23)
        Dim Dang As Double = BinaryResources.GetDouble(397) / hlCount

        ' ReDim Preserve on unallocated arrays simply allocates them with hlCount + 1 entries,
        ' indices 0 to hlCount.
        ReDim Preserve myX(hlCount)
        ReDim Preserve myX2(hlCount)
        ReDim Preserve myX3(hlCount)
        ReDim Preserve myX4(hlCount)
        ReDim Preserve myY(hlCount)
        ReDim Preserve intX(hlCount)
        ReDim Preserve intX3(hlCount)
        ReDim Preserve intX2(hlCount)
        ReDim Preserve intY(hlCount)
        ReDim Preserve intX4(hlCount)

        ' myX and myX3 are the same at every sample, myX2 and myX4 start identical, and only myY
        ' traces the circle.
        For i = 0 To hlCount
            myX(i) = plancenterX + W * BinaryResources.GetDouble(17)
            myX2(i) = centerX + mycirc * Math.Cos(Dang * i)
            myX3(i) = plancenterX - W * BinaryResources.GetDouble(17)
            myX4(i) = centerX + mycirc * Math.Cos(Dang * i)
            myY(i) = plancenterY + mycirc + mycirc * Math.Sin(Dang * i)
        Next i

        'ROTATE THE CIRCULAR MAST ANGLE
        GeometryHelpers.Rotate_CoordinatesMult(myX, myX2, plancenterX, centerX, Angle)
        ' Both sets are rotated about the same point with myX2 and myX4 in the second-coordinate
        ' position; after rotation those two are compared to choose the painting order.
        GeometryHelpers.Rotate_CoordinatesMult(myX3, myX4, plancenterX, centerX, Angle)

        'convert plan coordinates to screen coordinates
        For i = 0 To hlCount
            ' Only the outline X values and the circle Y values reach the screen; myX2 and myX4
            ' serve only the order test below.
            intX(i) = Originx + (myX(i) - MyPlan.Xmin) * Xsc
            intX3(i) = Originx + (myX3(i) - MyPlan.Xmin) * Xsc
            intY(i) = Originy + (MyPlan.Ymax - myY(i)) * Ysc
        Next i

        ' Consecutive samples are joined, then sample hlCount is joined back to sample 0, closing
        ' each outline.
        For i = 0 To hlCount - 1
            Dim J As Integer = i + 1
            P1.AddLine(intX(i), intY(i), intX(J), intY(J))
            P2.AddLine(intX3(i), intY(i), intX3(J), intY(J))
        Next i
        i = hlCount
        P1.AddLine(intX(i), intY(i), intX(0), intY(0))
        P2.AddLine(intX3(i), intY(i), intX3(0), intY(0))
        ' When myX4(0) exceeds myX2(0), P2 is painted first and P1 last; otherwise the order is
        ' reversed. The cross lines go in between, so whichever outline is painted last covers
        ' their ends.
        If myX4(0) > myX2(0) Then
            G.FillPath(CSBrush, P2)
            G.DrawPath(CSPen, P2)
            For i = 0 To hlCount
                G.DrawLine(CSPen, intX(i), intY(i), intX3(i), intY(i))
            Next i

            G.FillPath(CSBrush, P1)
            G.DrawPath(CSPen, P1)
        Else
            G.FillPath(CSBrush, P1)
            G.DrawPath(CSPen, P1)

            For i = 0 To hlCount
                G.DrawLine(CSPen, intX(i), intY(i), intX3(i), intY(i))
            Next i
            G.FillPath(CSBrush, P2)
            G.DrawPath(CSPen, P2)

        End If
    End Sub
#End Region

#Region "__DRAW GRAPH PATH RECTANGLE ___"
    ''' <summary>
    ''' Builds the same rotated rectangle as DrawPlan_Rect but appends its closed outline to the
    ''' caller's path P instead of painting it, so several shapes can be filled or hit-tested
    ''' together. P must already exist; when the centre is out of view P is left unchanged.
    ''' </summary>
    Public Sub PassDrawPlan_RectToGRP(ByRef P As GraphicsPath,
           ByRef W As Double, ByRef T As Double,
           ByRef centerX As Double, ByRef centerY As Double,
           ByRef Angle As Double, ByRef MyPlan As GraphDrawing2.GraphSettings,
           ByVal Originx As Double, ByVal Originy As Double)

        'IF OUTSIDE RETURN
        If centerX <= MyPlan.Xmax Then
            If centerX >= MyPlan.Xmin Then
                If centerY < MyPlan.Ymax Then
                    If centerY >= MyPlan.Ymin Then
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        Dim i As Integer

        Dim Xsc As Double = MyPlan.XScale
        Dim Ysc As Double = MyPlan.YScale

        Dim myX(BinaryResources.GetInt(15) - 1) As Double
        Dim myY(BinaryResources.GetInt(15) - 1) As Double
        Dim intX(BinaryResources.GetInt(15) - 1) As Integer
        Dim intY(BinaryResources.GetInt(15) - 1) As Integer

        myX(0) = centerX + W * BinaryResources.GetDouble(17)
        myX(1) = centerX - W * BinaryResources.GetDouble(17)

        myX(BinaryResources.GetInt(3)) = myX(1)
        myX(BinaryResources.GetInt(2)) = myX(0)


        myY(0) = centerY + T * BinaryResources.GetDouble(17)
        myY(1) = myY(0)


        myY(BinaryResources.GetInt(3)) = myY(0) - T
        myY(BinaryResources.GetInt(2)) = myY(BinaryResources.GetInt(3))

        'ROTATE THE FOOTING ANGLE
        GeometryHelpers.Rotate_CoordinatesMult(myX, myY, centerX, centerY, Angle)

        'convert plan coordinates to screen coordinates
        For i = 0 To BinaryResources.GetInt(2)
            intX(i) = Originx + (myX(i) - MyPlan.Xmin) * Xsc
            intY(i) = Originy + (MyPlan.Ymax - myY(i)) * Ysc
        Next i


        P.AddLine(intX(BinaryResources.GetInt(2)), intY(BinaryResources.GetInt(2)), intX(0), intY(0))
        For i = 1 To BinaryResources.GetInt(2)
            P.AddLine(intX(i - 1), intY(i - 1), intX(i), intY(i))
        Next i

    End Sub

    ''' <summary>
    ''' Builds the same two outlines as Draw_WheelSection and appends them to P without painting;
    ''' the cross lines are not added.
    ''' </summary>
    Public Sub PassDraw_WheelSectionToGRP(ByRef P As GraphicsPath,
           ByRef RADIUS As Double, ByRef W As Double, ByRef T As Double,
           ByRef plancenterX As Double, ByRef centerX As Double, ByRef plancenterY As Double,
           ByRef Angle As Double, ByRef MyPlan As GraphDrawing2.GraphSettings,
           ByVal Originx As Double, ByVal Originy As Double)

        'IF OUTSIDE RETURN
        If plancenterX <= MyPlan.Xmax Then
            If plancenterX >= MyPlan.Xmin Then
                If plancenterY < MyPlan.Ymax Then
                    If plancenterY >= MyPlan.Ymin Then
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If
        Dim i As Integer

        Dim Xsc As Double = MyPlan.XScale
        Dim Ysc As Double = MyPlan.YScale
        Dim mycirc As Double

        Dim myX() As Double 'away from center
        Dim myX2() As Double
        Dim myX3() As Double 'away from center
        Dim myX4() As Double
        Dim myY() As Double
        Dim intX() As Integer
        Dim intX2() As Integer
        Dim intX3() As Integer
        Dim intX4() As Integer
        Dim intY() As Integer

        Dim P1 As New GraphicsPath
        Dim P2 As New GraphicsPath
        mycirc = (RADIUS) * BinaryResources.GetDouble(17)
        Dim hlCount As Integer = BinaryResources.GetInt(23)
        Dim Dang As Double = BinaryResources.GetDouble(397) / hlCount

        ReDim Preserve myX(hlCount)
        ReDim Preserve myX2(hlCount)
        ReDim Preserve myX3(hlCount)
        ReDim Preserve myX4(hlCount)
        ReDim Preserve myY(hlCount)
        ReDim Preserve intX(hlCount)
        ReDim Preserve intX3(hlCount)
        ReDim Preserve intX2(hlCount)
        ReDim Preserve intY(hlCount)
        ReDim Preserve intX4(hlCount)

        For i = 0 To hlCount
            myX(i) = plancenterX + W * BinaryResources.GetDouble(17)
            myX2(i) = centerX + mycirc * Math.Cos(Dang * i)
            myX3(i) = plancenterX - W * BinaryResources.GetDouble(17)
            myX4(i) = centerX + mycirc * Math.Cos(Dang * i)
            myY(i) = plancenterY + mycirc + mycirc * Math.Sin(Dang * i)
        Next i

        'ROTATE THE CIRCULAR MAST ANGLE
        GeometryHelpers.Rotate_CoordinatesMult(myX, myX2, plancenterX, centerX, Angle)
        GeometryHelpers.Rotate_CoordinatesMult(myX3, myX4, plancenterX, centerX, Angle)

        'convert plan coordinates to screen coordinates
        For i = 0 To hlCount
            intX(i) = Originx + (myX(i) - MyPlan.Xmin) * Xsc
            intX3(i) = Originx + (myX3(i) - MyPlan.Xmin) * Xsc
            intY(i) = Originy + (MyPlan.Ymax - myY(i)) * Ysc
        Next i

        For i = 0 To hlCount - 1
            Dim J As Integer = i + 1
            P1.AddLine(intX(i), intY(i), intX(J), intY(J))
            P2.AddLine(intX3(i), intY(i), intX3(J), intY(J))
        Next i
        i = hlCount
        P1.AddLine(intX(i), intY(i), intX(0), intY(0))
        P2.AddLine(intX3(i), intY(i), intX3(0), intY(0))

        ' AddPath with connect False keeps the two outlines as separate figures, so no line joins
        ' one to the other.
        P.AddPath(P1, False)
        P.AddPath(P2, False)
    End Sub
#End Region
#Region "__NODES__"
    ''' <summary>
    ''' Hit-tests every node at (X, Y) and leaves only the hit nodes enabled. Returns their indices
    ''' in ascending order, or Nothing when no node is hit or Nodes is Nothing. Changed is only ever
    ''' set True, never cleared, so callers must reset it before calling.
    ''' </summary>
    Public Function DetectNodes3D(ByRef Nodes() As NodeTools.Node, ByRef X As Integer, ByRef Y As Integer, ByRef Changed As Boolean) As System.Array
        Dim i As Integer
        Dim Detected() As Integer
        If Nodes IsNot Nothing Then
            Dim TotN As Integer = Nodes.GetUpperBound(0)
            Dim WasEnabled(TotN) As Boolean
            Dim TotDetected As Integer = -1
            If TotN >= 0 Then
                ' Every node is disabled first, with its old state saved, so the result replaces
                ' the previous selection instead of adding to it.
                For i = 0 To TotN
                    WasEnabled(i) = Nodes(i).Plan.IsEnabled
                    Nodes(i).Plan.IsEnabled = False
                Next i
                For i = 0 To TotN
                    ' A node whose hit test throws counts as not hit.
                    Try
                        If Nodes(i).Plan.IsDetected(X, Y) Then
                            TotDetected += 1
                            ' The array grows by one for each hit, keeping indices in node order.
                            ReDim Preserve Detected(TotDetected)
                            Detected(TotDetected) = i
                            Nodes(i).Plan.IsEnabled = True
                        End If
                    Catch ex As Exception
                    End Try
                Next i
                'flag a change in the selection
                For i = 0 To TotN
                    ' Changed is set as soon as any node's enabled state differs from before.
                    ' Example: nodes 2 and 5 were enabled and the click hits only 5, so node 2
                    ' differs and Changed becomes True.
                    If WasEnabled(i) <> Nodes(i).Plan.IsEnabled Then
                        Changed = True
                        Exit For
                    End If
                Next i
            End If
        End If
        Return Detected
    End Function

    ''' <summary>
    ''' Selects the first pile bottom or footing base under MousePt, using its pixel coordinates.
    ''' Piles are tested before footings, so a pile wins where both are hit. SelType is reset to -1
    ''' first and stays there when nothing is hit; the other outputs then keep their old values.
    ''' </summary>
    Public Sub DetectPlan_MouseDown(ByRef Button As Integer, ByRef X As Double, ByRef Y As Double, ByRef GS As ProjectInfoHelper.ProjectInfo2,
                                    ByRef SelType As Integer, ByRef SelFooting As Integer, ByRef SelItem As Integer, ByRef SelSubItem As Integer,
                                    ByVal IsShift As Boolean, ByVal Stage As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef MousePt As Point)
        SelType = -1
        Dim i, j As Integer
        'piles
        Try
            For i = 0 To designSection.Footings.Count - 1
                For j = 0 To designSection.Footings(i).Piles.Count - 1
                    If designSection.Footings(i).Piles(j).Element.MyPile.BottomEnd.IsDetected(MousePt.X, MousePt.Y) Then
                        ' A pile hit records its footing and pile index with SelSubItem -1 and
                        ' returns at once, so no later pile or footing is tested.
                        SelType = BinaryResources.GetInt(3)
                        SelItem = j
                        SelSubItem = -1
                        SelFooting = i
                        Exit Sub
                    End If
                Next j
            Next i
        Catch ex As Exception
        End Try
        'footings
        Try
            For i = 0 To designSection.Footings.Count - 1
                If designSection.Footings(i).BaseSoil.IsDetected(MousePt.X, MousePt.Y) Then
                    ' A footing hit sets SelType 1 with item and sub-item -1.
                    SelType = 1
                    SelItem = -1
                    SelSubItem = -1
                    SelFooting = i
                    Exit Sub
                End If
            Next i
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces Nodes with a fresh array of default nodes around (X, Y) at height Z; whatever the
    ''' array held before is discarded.
    ''' </summary>
    Public Sub SetDefault_NODES(ByRef Nodes() As NodeTools.Node, ByRef X As Double, ByRef Y As Double, ByVal Z As Double)
        Nodes = New NodeTools.Node(BinaryResources.GetInt(15) - 1) {}
        Dim i As Integer
        ' Nodes 0 through GetInt(2) each get a decoded name prefix plus their index, their index,
        ' X, Z and a Y stepped by a resource spacing per index.
        For i = 0 To BinaryResources.GetInt(2)
            Nodes(i).IsSurface = False
            Nodes(i).Name = TextDecoder.Decode("", 60736) & i
            Nodes(i).Index = i
            Nodes(i).X = X
            Nodes(i).Y = Y + i * BinaryResources.GetInt(76)
            Nodes(i).Z = Z
        Next i
        ' Two nodes are then moved: the one at GetInt(3) shifts in X by a resource offset and
        ' takes node 1's Y, the one at GetInt(2) takes that shifted X with node 0's Y. With Y0 and
        ' Y1 the Y of nodes 0 and 1, the four nodes sit at (X, Y0), (X, Y1), (X + offset, Y1), (X
        ' + offset, Y0).
        Nodes(BinaryResources.GetInt(3)).X = X + BinaryResources.GetDouble(195)
        Nodes(BinaryResources.GetInt(3)).Y = Nodes(1).Y
        Nodes(BinaryResources.GetInt(2)).X = Nodes(BinaryResources.GetInt(3)).X
        Nodes(BinaryResources.GetInt(2)).Y = Nodes(0).Y
    End Sub

    ''' <summary>
    ''' Replaces Nodes with corner nodes at indices 0, 1, GetInt(3) and GetInt(2), placed at (X1,
    ''' Y1), (X1, Y2), (X2, Y2) and (X2, Y1). Each gets Layers + 1 Z entries, all set to Z; Layers
    ''' of -1 gives empty Z arrays and the fill loop does not run.
    ''' </summary>
    Public Sub SetDefault_NODES_VAR(ByRef Nodes() As GeometryHelpers.NodeWithLayers, ByRef X1 As Double, ByRef Y1 As Double, ByRef Z As Double,
                                    ByRef X2 As Double, ByRef Y2 As Double, ByVal Layers As Integer)
        Nodes = New GeometryHelpers.NodeWithLayers(BinaryResources.GetInt(15) - 1) {}
        Dim i As Integer = 0
        Nodes(i).Name = TextDecoder.Decode("", 60638) & i
        Nodes(i).X = X1
        Nodes(i).Y = Y1
        Nodes(i).Z = New Double(Layers) {}
        i = 1
        Nodes(i).Name = TextDecoder.Decode("", 60638) & i
        Nodes(i).X = X1
        Nodes(i).Y = Y2
        Nodes(i).Z = New Double(Layers) {}
        i = BinaryResources.GetInt(3)
        Nodes(i).Name = TextDecoder.Decode("", 60638) & i
        Nodes(i).X = X2
        Nodes(i).Y = Y2
        Nodes(i).Z = New Double(Layers) {}
        i = BinaryResources.GetInt(2)
        Nodes(i).Name = TextDecoder.Decode("", 60638) & i
        Nodes(i).X = X2
        Nodes(i).Y = Y1
        Nodes(i).Z = New Double(Layers) {}
        For i = 0 To Layers
            Nodes(0).Z(i) = Z
            Nodes(1).Z(i) = Z
            Nodes(BinaryResources.GetInt(3)).Z(i) = Z
            Nodes(BinaryResources.GetInt(2)).Z(i) = Z
        Next i
    End Sub

    ''' <summary>
    ''' Combines the X, Y and Z differences of the two nodes, each raised to a resource power, under
    ''' a square root.
    ''' </summary>
    Public Function Lnodes3D(ByRef N1 As NodeTools.Node, ByRef N2 As NodeTools.Node) As Double
        Return Math.Sqrt((N2.X - N1.X) ^ BinaryResources.GetDouble(11) + (N2.Y - N1.Y) ^ BinaryResources.GetDouble(11) + (N2.Z - N1.Z) ^ BinaryResources.GetDouble(11))
    End Function

    ''' <summary>
    ''' Simpler plan view: sets the window with Plan_Scales, draws every footing with no view test,
    ''' then the module-level Nodes3D, then the axes when UnitConversions.HasChanges is set.
    ''' </summary>
    Public Sub Draw_ProjectPlan(ByRef G As Graphics, ByVal Color As Integer, ByRef designSection As SummaryTableBuilder.DesignSection,
                                ByRef Footings As List(Of FootingModule.Footing), ByRef GS As ProjectInfoHelper.ProjectInfo2,
                                ByRef MyPlan As GraphDrawing2.GraphSettings, ByRef ScaleY As Integer, ByRef ScaleX As Integer,
                                ByRef OffsetX As Integer, ByRef OffsetY As Integer,
                                ByRef xper As Double, ByRef yper As Double, ByRef Scale As Double,
                                ByVal ShowDimensions As Boolean, ByVal showMarksX As Boolean, ByRef ViewMode As Integer,
                                ByRef ShowNodes As Boolean, ByRef VX() As Boolean, ByRef ShowBeams As Boolean, ByRef ShowPerimeters As Boolean,
                                ByRef ShowResults As Boolean, ByRef ShowSelected As Boolean, ByVal MaxNoOfStages As Integer, ByRef select_stage As Integer)
        Dim RedPen As New Pen(System.Drawing.Color.Red)
        Dim SmallFont As New Font(TextDecoder.Decode("", 62135), BinaryResources.GetFloat(7))
        Dim d As Integer
        Dim AxisFont As New Font(TextDecoder.Decode("", 62135), BinaryResources.GetFloat(12))
        Dim BigFont As New Font(TextDecoder.Decode("", 62135), BinaryResources.GetFloat(13))
        Dim V1, V2 As Double

        'Set the scales for the PLAN Drawing
        Plan_Scales(MyPlan, xper, yper, Scale, ScaleX, ScaleY)
        'draw footings
        Try
            ' A failing footing stops the remaining footings, but the nodes and axes are still
            ' drawn.
            For d = 0 To Footings.Count - 1
                V1 = Footings(d).CenterX
                V2 = Footings(d).CenterY
                Footings(d).DrawPlan(G, System.Drawing.Color.LightGray, Color, MyPlan, OffsetX, OffsetY, Scale,
                                     ShowDimensions, showMarksX, GS, ShowSelected, MaxNoOfStages, designSection, select_stage,
                                     LateralPileDrawing.DrawingSettings.ShowEnvelope,
                                     FootingModule.Footing.ShowSecondaryRebar, FootingModule.Footing.ShowMainRebar,
                                     LateralPileDrawing.DrawingSettings.NoSelection, FootingModule.Footing.ShowBotRebarNames,
                                     LateralPileDrawing.DrawingSettings.UseMetricUnits)
            Next d
        Catch ex As Exception
        End Try
        'draw nodes
        DrawNodes3D(Nodes3D, G, MyPlan, OffsetX, OffsetY)
        Try
            If UnitConversions.HasChanges Then
                GraphDrawing2.DrawGraphAxesGR(G, ScaleX, ScaleY, OffsetX, OffsetY, MyPlan, AxisFont, AxisFont)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' List overload: a Nothing list draws nothing, otherwise each node goes through DrawNode3D,
    ''' which also rebuilds its hit-test shape.
    ''' </summary>
    Public Sub DrawNodes3D(ByRef Nodes As List(Of NodeTools.Node), ByRef G As Graphics, ByRef MyPlan As GraphDrawing2.GraphSettings,
                           ByRef ScrX0 As Integer, ByRef ScrY0 As Integer)
        If Nodes IsNot Nothing Then
            For i As Integer = 0 To Nodes.Count - 1
                DrawNode3D(Nodes(i), G, MyPlan, ScrX0, ScrY0)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Array overload with the same behaviour as the list version.
    ''' </summary>
    Public Sub DrawNodes3D(ByRef Nodes() As NodeTools.Node, ByRef G As Graphics, ByRef MyPlan As GraphDrawing2.GraphSettings,
                           ByRef ScrX0 As Integer, ByRef ScrY0 As Integer)
        If Nodes IsNot Nothing Then
            For i As Integer = 0 To Nodes.GetUpperBound(0)
                DrawNode3D(Nodes(i), G, MyPlan, ScrX0, ScrY0)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Draws one node's marker and label at its screen position and rebuilds Node.Plan from that
    ''' marker. DetectNodes3D later tests Node.Plan, so the shape it tests comes from the latest
    ''' draw.
    ''' </summary>
    Public Sub DrawNode3D(ByRef Node As NodeTools.Node, ByRef G As Graphics, ByRef MyPlan As GraphDrawing2.GraphSettings,
                          ByRef ScrX0 As Integer, ByRef ScrY0 As Integer)
        ' Same plan-to-screen mapping as the other drawers, rounded into Integers.
        Dim X As Integer = ScrX0 + (Node.X - MyPlan.Xmin) * MyPlan.XScale
        Dim Y As Integer = ScrY0 + (MyPlan.Ymax - Node.Y) * MyPlan.YScale
        ' Node.Plan is replaced with a fresh shape on every draw, and DrawSimpleMark adds the
        ' marker into its Path.
        Node.Plan = New PathDetection.PathShape(0, 0, 0, 0)
        Dim Label As String
        GraphDrawing2.DrawSimpleMark(G, X, Y, BinaryResources.GetInt(15), False, BinaryResources.GetInt(21), Pens.Green,
                                     CType(Brushes.Yellow, SolidBrush), Node.Plan.Path)
        Label = Node.Name
        ' With AllowRotation on, the label appends X and Y rounded to a resource number of
        ' decimals between decoded separators.
        If UnitConversions.AllowRotation Then
            Label = Label & TextDecoder.Decode("", 59650) & Math.Round(Node.X, BinaryResources.GetInt(2)) &
                TextDecoder.Decode("", 63524) & Math.Round(Node.Y, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62374)
        End If
        ' The label starts a resource pixel offset right of the marker and uses the shared label
        ' font in black.
        X = X + BinaryResources.GetInt(16)
        G.DrawString(Label, UnitConversions.LabelFont, Brushes.Black, X, Y)
    End Sub
#End Region
#Region "__DRAW BEAM IN PLAN__"
    ''' <summary>
    ''' Draws a steel section in plan from N1 towards N2. It sizes a depth offset DEL and web offset
    ''' W from the type and SB, lays the outline along +X from N1 over the plan length, and shears
    ''' the ends for the slopes. It then rotates the outline to the N1–N2 direction, fills and
    ''' strokes it, adds web lines and records the outline in BeamPath.
    ''' </summary>
    Public Sub DrawPlan_Beam(ByRef G As Graphics, ByRef BM As SteelBeamXml.SteelBeamSection, ByVal Originx As Integer, ByVal Originy As Integer,
                             ByRef MyPlan As GraphDrawing2.GraphSettings, ByRef Scale As Double, ByRef GS As Double,
                             ByRef N1 As NodeTools.Node, ByRef N2 As NodeTools.Node, ByRef SB As Double, ByRef Beta As Double, ByRef IsVar As Boolean,
                             ByRef TopAngle As Double, ByRef BotAngle As Double,
                             ByRef BeamPath As GraphicsPath, ByRef FillBrush As System.Drawing.Brush, Optional ByVal NewPath As Boolean = True)
        If BeamPath Is Nothing Then
            ' A missing BeamPath is created up front so the final AddPath always has a target.
            BeamPath = New GraphicsPath
        End If
        Dim myBPen As System.Drawing.Pen
        myBPen = New System.Drawing.Pen(System.Drawing.Color.DimGray)

        Dim I1, X1, Y1, X2, Y2 As Integer
        Dim myPen As Pen = New Pen(System.Drawing.Color.Black)
        Dim myBrush2 As New SolidBrush(System.Drawing.Color.LightGray)
        Dim RATIO As Double
        Dim Dx(), Dy() As Double
        ' SF is SB scaled by two resource constants; it only matters in the blended branches,
        ' where depth mixes D and bf through sin and cos of SF.
        Dim SF As Double = (SB * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90)
        Dim ELEV, AGX As Double
        Dim BOFF As Double
        Dim TopSlope As Double = TopAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        Dim BotSlope As Double = BotAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        Dim DEL, W As Double

        'IF IT IS AN RC OR PRE-TENSION BEAM
        If BM.Type = 0 Or BM.Type = BinaryResources.GetInt(2) Or BM.Type = BinaryResources.GetInt(17) Then
            ' SB is compared exactly with two resource values; only those exact values pick the
            ' pure depth or pure width case, and any other SB falls to the blended case. Only the
            ' pure depth case gets a solid web pen.
            If SB = BinaryResources.GetDouble(198) Then
                'DEPTH IS D (HEIGHT)
                DEL = BM.D
                'WEB IS IN X DIRECTION
                W = BM.D - BinaryResources.GetDouble(11) * BM.tf
                myPen.DashStyle = DashStyle.Solid
            ElseIf SB = BinaryResources.GetDouble(8) Then
                'DEPTH IS BF 
                DEL = BM.bf
                'WEB IS IN X DIRECTION
                W = BM.tw
                myPen.DashStyle = DashStyle.Dash
            Else
                ' Blended example: sin(SF) 0.6 and cos(SF) 0.8 with D 300 and bf 150 give 0.6×300
                ' + 0.8×150 = 300.
                DEL = BM.D * Math.Abs(Math.Sin(SF)) + BM.bf * Math.Abs(Math.Cos(SF))
                'WEB IS IN X DIRECTION
                W = DEL - BinaryResources.GetDouble(11) * BM.tw
                myPen.DashStyle = DashStyle.Dash
            End If
        ElseIf BM.Type = 1 Then
            ' Type 1 always uses D for depth and tP for the web offset, with a dashed web pen.
            DEL = BM.D
            W = DEL - BinaryResources.GetDouble(11) * BM.tP
            myPen.DashStyle = DashStyle.Dash
        ElseIf BM.Type = BinaryResources.GetInt(3) Then
            If SB = BinaryResources.GetDouble(198) Then
                'DEPTH IS D (HEIGHT)
                DEL = BM.D
                'WEB IS IN X DIRECTION
                W = BM.D - BinaryResources.GetDouble(11) * BM.tw
                myPen.DashStyle = DashStyle.Solid
            ElseIf SB = BinaryResources.GetDouble(8) Then
                'DEPTH IS BF 
                DEL = BM.bf
                'WEB IS IN X DIRECTION
                W = BM.bf - BinaryResources.GetDouble(11) * BM.tw
                myPen.DashStyle = DashStyle.Dash
            Else
                DEL = BM.D * Math.Abs(Math.Sin(SF)) + BM.bf * Math.Abs(Math.Cos(SF))
                'WEB IS IN X DIRECTION
                W = DEL - BinaryResources.GetDouble(11) * BM.tw
                myPen.DashStyle = DashStyle.Dash
            End If
        End If

        ' Section sizes become plan units through GS over Scale and a resource divisor; DEL and W
        ' are then used as distances each side of the axis, so the outline is 2 DEL deep.
        DEL *= GS / Scale / BinaryResources.GetDouble(11)
        W *= GS / Scale / BinaryResources.GetDouble(11)
        'GET THE LENGTH OF THE BEAM
        ELEV = Math.Sqrt((N1.X - N2.X) ^ BinaryResources.GetDouble(11) + (N1.Y - N2.Y) ^ BinaryResources.GetDouble(11))
        Dx = New Double(BinaryResources.GetInt(19) - 1) {}
        Dy = New Double(BinaryResources.GetInt(19) - 1) {}
        Dim ScrX(BinaryResources.GetInt(19) - 1) As Integer
        Dim ScrY(BinaryResources.GetInt(19) - 1) As Integer

        'DEPTH OF SECTION
        If IsVar Then
            ' With IsVar, Beta only picks the side: positive shifts the outline by +DEL, negative
            ' by -DEL, and Beta equal to GetDouble(8) leaves BOFF at its default 0. Without IsVar,
            ' Beta itself is the shift in plan units.
            If Beta > BinaryResources.GetDouble(8) Then
                BOFF = DEL
            ElseIf Beta < BinaryResources.GetDouble(8) Then
                BOFF = -DEL
            End If
        Else
            BOFF = Beta
        End If
        ' Indices 0 through GetInt(2) hold the outline corners at the start and end X; indices
        ' GetInt(15) through GetInt(18) hold the two web lines over the same span.
        Dx(0) = N1.X
        Dx(1) = N1.X + ELEV
        Dx(BinaryResources.GetInt(3)) = Dx(1)
        Dx(BinaryResources.GetInt(2)) = Dx(0)

        'web lines
        Dx(BinaryResources.GetInt(15)) = Dx(0)
        Dx(BinaryResources.GetInt(16)) = Dx(1)
        Dx(BinaryResources.GetInt(17)) = Dx(1)
        Dx(BinaryResources.GetInt(18)) = Dx(0)

        ' Outline edges sit DEL either side of the axis, web lines W either side, all moved by
        ' BOFF.
        Dy(0) = N1.Y + DEL + BOFF
        Dy(1) = Dy(0)

        Dy(BinaryResources.GetInt(3)) = N1.Y - DEL + BOFF
        Dy(BinaryResources.GetInt(2)) = Dy(BinaryResources.GetInt(3))

        Dy(BinaryResources.GetInt(15)) = N1.Y - W + BOFF
        Dy(BinaryResources.GetInt(16)) = Dy(BinaryResources.GetInt(15))

        Dy(BinaryResources.GetInt(17)) = N1.Y + W + BOFF
        Dy(BinaryResources.GetInt(18)) = Dy(BinaryResources.GetInt(17))

        ' ********************** TOP AND BOT BEAM SLOPE ***********************
        Dim GP As GraphicsPath
        Dim TotCoord As Integer

        'TOP
        If TopSlope <> BinaryResources.GetDouble(8) Then
            ' A top slope shears the start end: corner 0 moves by -DEL·tan and its partner by
            ' +DEL·tan, web points by ±W·tan. Example: DEL 0.2 and tan 0.5 move the two corners
            ' 0.1 in opposite directions.
            RATIO = Math.Tan(TopSlope)
            Dx(0) += -DEL * RATIO
            Dx(BinaryResources.GetInt(2)) += DEL * RATIO
            Dx(BinaryResources.GetInt(15)) += W * RATIO
            Dx(BinaryResources.GetInt(18)) += -W * RATIO
        End If
        'BOT
        If BotSlope <> BinaryResources.GetDouble(8) Then
            ' The bottom slope shears the far-end points in the same way.
            RATIO = Math.Tan(BotSlope)
            Dx(1) += -DEL * RATIO
            Dx(BinaryResources.GetInt(3)) += DEL * RATIO
            Dx(BinaryResources.GetInt(16)) += W * RATIO
            Dx(BinaryResources.GetInt(17)) += -W * RATIO
        End If

        'NOW CHECK IF THE ANGLE IS NOT 0, IF NOT APPLY A ROTATION TRANSFORMATION TO X(I) and Y(I) 
        AGX = GeometryHelpers.FindAnglefromX(N2.X, N2.Y, N1.X, N1.Y)
        ' The outline is built along +X and rotated about N1 by the angle of the N1–N2 line; no
        ' rotation is applied when that angle equals GetDouble(8).
        If AGX <> BinaryResources.GetDouble(8) Then GeometryHelpers.Rotate_CoordinatesMult(Dx, Dy, N1.X, N1.Y, AGX)

        GP = New GraphicsPath

        'COVERT TO SCREEN COORDINATES
        For TotCoord = 0 To Dx.GetUpperBound(0)
            ' Screen conversion multiplies by the Scale parameter on both axes, not MyPlan.XScale,
            ' so callers must pass the plan's pixel scale.
            ScrX(TotCoord) = Originx + Scale * (Dx(TotCoord) - MyPlan.Xmin)
            ScrY(TotCoord) = Originy + Scale * (MyPlan.Ymax - Dy(TotCoord))
        Next

        ' Consecutive points are joined up to index GetInt(3) + 1, then a line from the point at
        ' GetInt(2) back to point 0 closes the figure.
        For I1 = 0 To BinaryResources.GetInt(3)
            GP.AddLine(ScrX(I1), ScrY(I1), ScrX(I1 + 1), ScrY(I1 + 1))
        Next
        X1 = ScrX(0)
        Y1 = ScrY(0)
        X2 = ScrX(BinaryResources.GetInt(2))
        Y2 = ScrY(BinaryResources.GetInt(2))
        GP.AddLine(X2, Y2, X1, Y1)

        ' The outline is filled with the caller's brush and stroked in black before the web lines
        ' go on top.
        G.FillPath(FillBrush, GP)
        G.DrawPath(Pens.Black, GP)
        ' *************** DRAW WEB LINES *******************************
        If BM.Type <> BinaryResources.GetInt(17) Then
            G.DrawLine(myPen, ScrX(BinaryResources.GetInt(18)), ScrY(BinaryResources.GetInt(18)), ScrX(BinaryResources.GetInt(17)), ScrY(BinaryResources.GetInt(17)))
            G.DrawLine(myPen, ScrX(BinaryResources.GetInt(15)), ScrY(BinaryResources.GetInt(15)), ScrX(BinaryResources.GetInt(16)), ScrY(BinaryResources.GetInt(16)))
        End If
        ' With NewPath (the default) BeamPath is replaced and holds only this beam; with NewPath
        ' False the outline is appended, so a caller can gather several beams in one path.
        If NewPath Then
            BeamPath = New GraphicsPath
        End If
        BeamPath.AddPath(GP, True)
    End Sub
#End Region

#Region "___Draw_Concrete_Section_Plan__"
    ''' <summary>
    ''' Concrete counterpart of DrawPlan_Beam, with the same layout, slope, rotation and screen
    ''' steps using Height, FlangeWidth, FlangeThickness and WebThickness. It has only four outline
    ''' points and no web lines, and BeamPath always ends up holding just this beam.
    ''' </summary>
    Public Sub DrawPlan_ConcreteBeam(ByRef G As Graphics, ByRef BM As SectionModule.ConcreteSection, ByVal Originx As Integer, ByVal Originy As Integer,
                                     ByRef MyPlan As GraphDrawing2.GraphSettings, ByRef Scale As Double, ByRef GS As Double,
                                     ByRef N1 As NodeTools.Node, ByRef N2 As NodeTools.Node, ByRef SB As Double, ByRef Beta As Double, ByRef IsVar As Boolean,
                                     ByRef TopAngle As Double, ByRef BotAngle As Double,
                                     ByRef BeamPath As GraphicsPath, ByRef FillBrush As System.Drawing.Brush)

        Dim myBPen As System.Drawing.Pen
        myBPen = New System.Drawing.Pen(System.Drawing.Color.DimGray)
        Dim I1, X1, Y1, X2, Y2 As Integer

        Dim myPen As Pen = New Pen(System.Drawing.Color.Black)
        Dim myBrush2 As New SolidBrush(System.Drawing.Color.LightGray)
        Dim RATIO As Double
        Dim Dx(), Dy() As Double
        Dim SF As Double = (SB * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90)
        Dim ELEV, AGX As Double
        Dim BOFF, DEL, W As Double

        ' Same exact SB test as the steel version: only the two resource values give the pure
        ' cases.
        If SB = BinaryResources.GetDouble(198) Then
            'DEPTH IS D (HEIGHT)
            DEL = BM.Height
            'WEB IS IN X DIRECTION
            W = BM.Height - BinaryResources.GetDouble(11) * BM.FlangeThickness
            myPen.DashStyle = DashStyle.Solid
        ElseIf SB = BinaryResources.GetDouble(8) Then
            'DEPTH IS BF 
            DEL = BM.FlangeWidth
            'WEB IS IN X DIRECTION
            W = BM.WebThickness
            myPen.DashStyle = DashStyle.Dash
        Else
            DEL = BM.Height * Math.Abs(Math.Sin(SF)) + BM.FlangeWidth * Math.Abs(Math.Cos(SF))
            'WEB IS IN X DIRECTION
            W = DEL - BinaryResources.GetDouble(11) * BM.WebThickness
            myPen.DashStyle = DashStyle.Dash
        End If

        DEL *= GS / Scale / BinaryResources.GetDouble(11)
        W *= GS / Scale / BinaryResources.GetDouble(11)
        'GET THE LENGTH OF THE BEAM
        ELEV = Math.Sqrt((N1.X - N2.X) ^ BinaryResources.GetDouble(11) + (N1.Y - N2.Y) ^ BinaryResources.GetDouble(11))
        ' Only GetInt(15) points are allocated, enough for the outline since there are no web-line
        ' points.
        Dx = New Double(BinaryResources.GetInt(15) - 1) {}
        Dy = New Double(BinaryResources.GetInt(15) - 1) {}
        Dim ScrX(BinaryResources.GetInt(15) - 1) As Integer
        Dim ScrY(BinaryResources.GetInt(15) - 1) As Integer
        Dim TopSlope As Double = TopAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        Dim BotSlope As Double = BotAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

        'DEPTH OF SECTION
        If IsVar Then
            If Beta > BinaryResources.GetDouble(8) Then
                BOFF = DEL
            ElseIf Beta < BinaryResources.GetDouble(8) Then
                BOFF = -DEL
            End If
        Else
            BOFF = Beta
        End If
        Dx(0) = N1.X
        Dx(1) = N1.X + ELEV
        Dx(BinaryResources.GetInt(3)) = Dx(1)
        Dx(BinaryResources.GetInt(2)) = Dx(0)

        Dy(0) = N1.Y + DEL + BOFF
        Dy(1) = Dy(0)

        Dy(BinaryResources.GetInt(3)) = N1.Y - DEL + BOFF
        Dy(BinaryResources.GetInt(2)) = Dy(BinaryResources.GetInt(3))

        ' ********************** TOP AND BOT BEAM SLOPE ***********************
        Dim GP As GraphicsPath
        Dim TotCoord As Integer

        'TOP
        If TopSlope <> BinaryResources.GetDouble(8) Then
            RATIO = Math.Tan(TopSlope)
            Dx(0) += -DEL * RATIO
            Dx(BinaryResources.GetInt(2)) += DEL * RATIO
        End If
        'BOT
        If BotSlope <> BinaryResources.GetDouble(8) Then
            RATIO = Math.Tan(BotSlope)
            Dx(1) += -DEL * RATIO
            Dx(BinaryResources.GetInt(3)) += DEL * RATIO
        End If

        'NOW CHECK IF THE ANGLE IS NOT 0, IF NOT APPLY A ROTATION TRANSFORMATION TO X(I) and Y(I) 
        AGX = GeometryHelpers.FindAnglefromX(N2.X, N2.Y, N1.X, N1.Y)
        If AGX <> BinaryResources.GetDouble(8) Then GeometryHelpers.Rotate_CoordinatesMult(Dx, Dy, N1.X, N1.Y, AGX)

        GP = New GraphicsPath

        'COVERT TO SCREEN COORDINATES
        For TotCoord = 0 To Dx.GetUpperBound(0)
            ScrX(TotCoord) = Originx + Scale * (Dx(TotCoord) - MyPlan.Xmin)
            ScrY(TotCoord) = Originy + Scale * (MyPlan.Ymax - Dy(TotCoord))
        Next

        For I1 = 0 To BinaryResources.GetInt(3)
            GP.AddLine(ScrX(I1), ScrY(I1), ScrX(I1 + 1), ScrY(I1 + 1))
        Next
        X1 = ScrX(0)
        Y1 = ScrY(0)
        X2 = ScrX(BinaryResources.GetInt(2))
        Y2 = ScrY(BinaryResources.GetInt(2))
        GP.AddLine(X2, Y2, X1, Y1)

        G.FillPath(FillBrush, GP)
        G.DrawPath(Pens.Black, GP)
        If BeamPath Is Nothing Then
            BeamPath = New GraphicsPath
        End If
        ' Reset clears any earlier figures before this outline is added, unlike DrawPlan_Beam's
        ' optional append.
        BeamPath.Reset()
        BeamPath.AddPath(GP, True)
    End Sub
#End Region 'concrete
#Region "__DRAW PERIMETER SURFACE___"
    ''' <summary>
    ''' Builds the perimeter's screen path with Perimeter3D_GenerateGraphicsPath, outlines it in
    ''' black and fills it with MyColor. Because the fill comes after the outline, it paints over
    ''' the inner part of the border line. Any exception ends the drawing silently.
    ''' </summary>
    Public Sub DrawPlan_PerimeterSurface(ByRef G As Graphics,
                                         ByRef P As Perimeters2.Perimeter,
                                         ByRef Nodes() As NodeTools.Node,
                                         ByRef VarNode() As GeometryHelpers.NodeWithLayers,
                                         ByRef Plan As GraphDrawing2.GraphSettings,
                                         ByRef BG As ProjectInfoHelper.ProjectInfo2,
                                         ByRef ScX0 As Integer, ByRef ScrY0 As Integer,
                                         ByRef Scale As Double, ByRef MyColor As System.Drawing.Color,
                                         ByRef Thickness As Double)

        Dim TotC As Integer = P.Points.Count - 1


        Dim MyPath As New GraphicsPath
        Dim myBrush = New System.Drawing.SolidBrush(MyColor)
        ' MyPath is passed ByRef and replaced inside the generator, so the path created above is
        ' discarded.
        Try
            '1. LOOP THROUGH THE NO OF COORD SET X AND Y(Screen coords)
            Perimeter3D_GenerateGraphicsPath(P,
                                    Nodes,
                                    VarNode,
                                    Plan,
                                    BG,
                                    ScX0,
                                    ScrY0,
                                    Scale,
                                    MyPath,
                                    Thickness)

            '2. DRAW THE PERIMETER SURFACE
            G.DrawPath(Pens.Black, MyPath)
            G.FillPath(myBrush, MyPath)

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' List overload; it behaves like the array version, using list-based node collections.
    ''' </summary>
    Public Sub DrawPlan_PerimeterSurface(ByRef G As Graphics,
                                         ByRef P As Perimeters2.Perimeter,
                                         ByRef Nodes As List(Of NodeTools.Node),
                                         ByRef VarNode As List(Of GeometryHelpers.NodeWithLayers),
                                         ByRef Plan As GraphDrawing2.GraphSettings,
                                         ByRef BG As ProjectInfoHelper.ProjectInfo2,
                                         ByRef ScX0 As Integer, ByRef ScrY0 As Integer,
                                         ByRef Scale As Double, ByRef MyColor As System.Drawing.Color,
                                         ByRef Thickness As Double)

        Dim TotC As Integer = P.Points.Count - 1


        Dim MyPath As New GraphicsPath
        Dim myBrush = New System.Drawing.SolidBrush(MyColor)
        Try
            '1. LOOP THROUGH THE NO OF COORD SET X AND Y(Screen coords)
            Perimeter3D_GenerateGraphicsPath(P,
                                    Nodes,
                                    VarNode,
                                    Plan,
                                    BG,
                                    ScX0,
                                    ScrY0,
                                    Scale,
                                    MyPath,
                                    Thickness)

            '2. DRAW THE PERIMETER SURFACE
            G.DrawPath(Pens.Black, MyPath)
            G.FillPath(myBrush, MyPath)

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Draws the perimeter as a dashed MyColor line from the perimeter's own GenerateGraphicsPath,
    ''' then stores a widened copy in P.PlanSettings.Path for hit testing.
    ''' </summary>
    Public Sub DrawPlan_Perimeter3D(ByRef G As Graphics,
                                    ByRef P As Perimeters2.Perimeter,
                                    ByRef Nodes As List(Of NodeTools.Node),
                                    ByRef VarNode As List(Of GeometryHelpers.NodeWithLayers),
                                    ByRef Plan As GraphDrawing2.GraphSettings,
                                    ByRef BG As ProjectInfoHelper.ProjectInfo2,
                                    ByRef ScX0 As Integer, ByRef ScrY0 As Integer,
                                    ByRef Scale As Double, ByRef MyColor As System.Drawing.Color, ByRef Thickness As Double)

        Dim TotC As Integer = P.Points.Count - 1
        Dim MyPath As New GraphicsPath
        Dim myBrush = New System.Drawing.SolidBrush(MyColor)
        Try
            '1. LOOP THROUGH THE NO OF COORD SET X AND Y(Screen coords)
            P.GenerateGraphicsPath(Nodes,
                                   VarNode,
                                   Plan,
                                   BG,
                                   ScX0,
                                   ScrY0,
                                   Scale,
                                   MyPath,
                                   Thickness)

            '2. DRAW THE PERIMETER SURFACE
            G.DrawPath(New Pen(MyColor) With {.DashStyle = DashStyle.Dash}, MyPath)
            ' A new path replaces the old one on every draw, so hit testing matches the latest
            ' view.
            P.PlanSettings.Path = New GraphicsPath
            ' Widen runs after drawing, so the dashed line stays thin on screen while the stored
            ' path becomes a band GetFloat(2) pixels wide around it.
            MyPath.Widen(New Pen(System.Drawing.Color.Blue, BinaryResources.GetFloat(2)))
            P.PlanSettings.Path.AddPath(MyPath, True)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Resolves each perimeter point to plan X and Y from Nodes or VarNode according to IsVAR,
    ''' optionally offsets them by Thickness and converts them to screen with the single Scale
    ''' factor. The points are then joined into MyGraphicsPath, which always receives a fresh path.
    ''' </summary>
    Public Sub Perimeter3D_GenerateGraphicsPath(ByRef P As Perimeters2.Perimeter,
                                                ByRef Nodes() As NodeTools.Node,
                                                ByRef VarNode() As GeometryHelpers.NodeWithLayers,
                                                ByRef MyPlan As GraphDrawing2.GraphSettings,
                                                ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                ByRef ScrX0 As Integer,
                                                ByRef ScrY0 As Integer,
                                                ByRef Scale As Double,
                                                ByRef MyGraphicsPath As GraphicsPath,
                                                ByRef Thickness As Double)
        Dim TotNo As Integer = P.Points.Count - 1
        Dim Px() As Double = New Double(TotNo) {} 'X and Y coordinates
        Dim Py() As Double = New Double(TotNo) {}

        ' MyGraphicsPath is replaced first, so on failure the caller still gets a path holding
        ' whatever lines were added before the error; an empty perimeter leaves it empty because
        ' reading Scx(0) fails.
        MyGraphicsPath = New GraphicsPath
        Dim TotC As Integer

        Try
            'SET TOT NO OF POINTS FOR SCREEN COORDS(SC)
            Dim Scx(TotNo) As Integer
            Dim Scy(TotNo) As Integer

            ' 1. Loop Through The Points and get the coordinates
            For TotC = 0 To TotNo
                ' IsVAR decides which collection NodeIndexAt indexes, so one index value can mean
                ' different nodes in the two collections.
                If P.IsVAR(TotC) = False Then
                    Px(TotC) = Nodes(P.NodeIndexAt(TotC)).X
                    Py(TotC) = Nodes(P.NodeIndexAt(TotC)).Y
                Else
                    Px(TotC) = VarNode(P.NodeIndexAt(TotC)).X
                    Py(TotC) = VarNode(P.NodeIndexAt(TotC)).Y
                End If
            Next

            'OFFSET THE PATH BY THE THICKNESS
            If Thickness <> BinaryResources.GetDouble(8) Then
                ' Px and Py are passed as both source and target, so Offset_Path works on them in
                ' place, with P.IsOpen passed along; Thickness equal to GetDouble(8) skips the
                ' offset.
                GeometryHelpers.Offset_Path(Px, Py, Px, Py, Thickness, P.IsOpen)
            End If

            'CONVERT TO SCREEN COORDINATES
            Scx(0) = ScrX0 + (Px(0) - MyPlan.Xmin) * Scale
            ' Both axes use Scale rather than the plan's XScale and YScale, and Y is flipped from
            ' Ymax as in the other drawers.
            Scy(0) = ScrY0 + (MyPlan.Ymax - Py(0)) * Scale
            For TotC = 1 To TotNo
                Scx(TotC) = ScrX0 + (Px(TotC) - MyPlan.Xmin) * Scale
                Scy(TotC) = ScrY0 + (MyPlan.Ymax - Py(TotC)) * Scale
                MyGraphicsPath.AddLine(Scx(TotC - 1), Scy(TotC - 1), Scx(TotC), Scy(TotC))
            Next
            'the last point is connected to the initial point using a line
            MyGraphicsPath.AddLine(Scx(TotNo), Scy(TotNo), Scx(0), Scy(0))
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' List overload; the steps are the same as in the array version.
    ''' </summary>
    Public Sub Perimeter3D_GenerateGraphicsPath(ByRef P As Perimeters2.Perimeter,
                                                ByRef Nodes As List(Of NodeTools.Node),
                                                ByRef VarNode As List(Of GeometryHelpers.NodeWithLayers),
                                                ByRef MyPlan As GraphDrawing2.GraphSettings,
                                                ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                ByRef ScrX0 As Integer,
                                                ByRef ScrY0 As Integer,
                                                ByRef Scale As Double,
                                                ByRef MyGraphicsPath As GraphicsPath,
                                                ByRef Thickness As Double)
        Dim TotNo As Integer = P.Points.Count - 1
        Dim Px() As Double = New Double(TotNo) {} 'X and Y coordinates
        Dim Py() As Double = New Double(TotNo) {}

        MyGraphicsPath = New GraphicsPath
        Dim TotC As Integer

        Try
            'SET TOT NO OF POINTS FOR SCREEN COORDS(SC)
            Dim Scx(TotNo) As Integer
            Dim Scy(TotNo) As Integer

            ' 1. Loop Through The Points and get the coordinates
            For TotC = 0 To TotNo
                If P.IsVAR(TotC) = False Then
                    Px(TotC) = Nodes(P.NodeIndexAt(TotC)).X
                    Py(TotC) = Nodes(P.NodeIndexAt(TotC)).Y
                Else
                    Px(TotC) = VarNode(P.NodeIndexAt(TotC)).X
                    Py(TotC) = VarNode(P.NodeIndexAt(TotC)).Y
                End If
            Next

            'OFFSET THE PATH BY THE THICKNESS
            If Thickness <> BinaryResources.GetDouble(8) Then
                GeometryHelpers.Offset_Path(Px, Py, Px, Py, Thickness, P.IsOpen)
            End If

            'CONVERT TO SCREEN COORDINATES
            Scx(0) = ScrX0 + (Px(0) - MyPlan.Xmin) * Scale
            Scy(0) = ScrY0 + (MyPlan.Ymax - Py(0)) * Scale
            For TotC = 1 To TotNo
                Scx(TotC) = ScrX0 + (Px(TotC) - MyPlan.Xmin) * Scale
                Scy(TotC) = ScrY0 + (MyPlan.Ymax - Py(TotC)) * Scale
                MyGraphicsPath.AddLine(Scx(TotC - 1), Scy(TotC - 1), Scx(TotC), Scy(TotC))
            Next
            'the last point is connected to the initial point using a line
            MyGraphicsPath.AddLine(Scx(TotNo), Scy(TotNo), Scx(0), Scy(0))
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Plan length of the perimeter after the same optional thickness offset used for drawing.
    ''' Consecutive segments are summed and the closing segment is added only for a closed
    ''' perimeter. Example: segments 4, 3 and 4 with a closing segment of 3 give 14 closed and 11
    ''' open. An error returns the sum so far, and an empty perimeter returns 0.
    ''' </summary>
    Public Function Perimeter3D_ReturnLength(ByRef P As Perimeters2.Perimeter,
                                             ByRef Nodes() As NodeTools.Node,
                                             ByRef VarNodes() As GeometryHelpers.NodeWithLayers,
                                             ByRef Thickness As Double) As Double
        Dim TotC As Integer
        Dim TotNo As Integer = P.Points.Count - 1

        Dim myLength As Double
        Dim Px() As Double = New Double(TotNo) {}
        Dim Py() As Double = New Double(TotNo) {}

        Try

            'SET TOT NO OF POINTS FOR SCREEN COORDS(SC)
            Dim Scx(TotNo) As Integer
            Dim Scy(TotNo) As Integer

            For TotC = 0 To TotNo
                'Get the coords
                If P.IsVAR(TotC) = False Then
                    Px(TotC) = Nodes(P.NodeIndexAt(TotC)).X
                    Py(TotC) = Nodes(P.NodeIndexAt(TotC)).Y
                Else
                    Px(TotC) = VarNodes(P.NodeIndexAt(TotC)).X
                    Py(TotC) = VarNodes(P.NodeIndexAt(TotC)).Y
                End If
            Next
            If Thickness <> BinaryResources.GetDouble(8) Then
                GeometryHelpers.Offset_Path(Px, Py, Px, Py, Thickness, P.IsOpen)
            End If

            For TotC = 1 To TotNo
                myLength += Math.Sqrt((Px(TotC) - Px(TotC - 1)) ^ BinaryResources.GetDouble(11) +
                                      (Py(TotC) - Py(TotC - 1)) ^ BinaryResources.GetDouble(11))
            Next
            ' Only closed perimeters add the segment from the last point back to point 0.
            If P.IsOpen = False Then
                TotC = TotNo
                myLength += Math.Sqrt((Px(TotC) - Px(0)) ^ BinaryResources.GetDouble(11) +
                                      (Py(TotC) - Py(0)) ^ BinaryResources.GetDouble(11))
            End If
        Catch ex As Exception
        End Try
        Return myLength
    End Function

#Region "Is Perimeter Surface Clocks wise or Counter Clockwise"
    ''' <summary>
    ''' Adds up AreaUnderLineSegment over consecutive point pairs from point 0 to point TotPts - 1
    ''' and returns True when the total reaches GetDouble(8). A perimeter with a single point
    ''' returns False straight away.
    ''' </summary>
    Public Function Perimeter3D_IsClockWise(ByRef P As Perimeters2.Perimeter, ByRef Nodes() As NodeTools.Node, ByRef VarNode() As GeometryHelpers.NodeWithLayers) As Boolean
        Perimeter3D_IsClockWise = False

        Dim total As Double = 0
        Dim i As Integer
        Dim TotPts As Integer = P.Points.Count - 1
        If TotPts = 0 Then
            Perimeter3D_IsClockWise = False
            Exit Function
        End If
        Dim X1, X2, Y1, Y2 As Double

        i = 0
        ' Each point is read from VarNode or Nodes according to IsVAR, as in the path builders.
        If P.IsVAR(i) = True Then
            X1 = VarNode(P.NodeIndexAt(i)).X
            Y1 = VarNode(P.NodeIndexAt(i)).Y
        Else
            X1 = Nodes(P.NodeIndexAt(i)).X
            Y1 = Nodes(P.NodeIndexAt(i)).Y
        End If

        For i = 1 To TotPts - 1
            If P.IsVAR(i) = True Then
                X2 = VarNode(P.NodeIndexAt(i)).X
                Y2 = VarNode(P.NodeIndexAt(i)).Y
            Else
                X2 = Nodes(P.NodeIndexAt(i)).X
                Y2 = Nodes(P.NodeIndexAt(i)).Y
            End If
            total += GeometryHelpers.AreaUnderLineSegment(X1, Y1, X2, Y2)
            X1 = X2
            Y1 = Y2
        Next i
        If total >= BinaryResources.GetDouble(8) Then Perimeter3D_IsClockWise = True
    End Function
#End Region

    Public Sub DrawPlan_Results(ByRef sx As Integer, ByRef G As Graphics, ByRef graphSettings As GraphDrawing2.GraphSettings, ByRef GS As ProjectInfoHelper.ProjectInfo2,
                                ByRef ScaleY As Integer, ByRef ScaleX As Integer,
                                ByRef VX() As Boolean, ByRef DrawPrintLabel As Boolean, ByRef OffSetX As Integer)
        ' s grows by h for each listed VX flag that is True; h is one resource step for unit
        ' system 0 or below and another for positive systems. VX must be long enough for every
        ' index read.
        Dim s As Double = BinaryResources.GetDouble(8)
        Dim h As Double = BinaryResources.GetDouble(381)
        If GS.UnitSystem > 0 Then
            h = BinaryResources.GetDouble(382)
        End If

        If HasResults Then
            If UnitConversions.ShowCentroids Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
                Dim ResultsVisible As Boolean = False
            End If
        End If

        'COMPUTE SPACING
        If VX(BinaryResources.GetInt(19)) Then s += h
        If VX(BinaryResources.GetInt(2)) Then s += h
        If VX(BinaryResources.GetInt(74)) Then s += h
        If VX(BinaryResources.GetInt(20)) Then s += h
        If VX(BinaryResources.GetInt(21)) Then s += h
        If VX(BinaryResources.GetInt(24)) Then
        End If

    End Sub

    ''' <summary>
    ''' True only when HasResults is set and at least one of the centroid, annotation or
    ''' dimension-line switches or the listed VX flags is on; otherwise the default False is
    ''' returned. VX is read only when HasResults is True.
    ''' </summary>
    Public Function Frame3D_ResultsAreVisible(ByRef VX() As Boolean) As Boolean

        If HasResults Then
            If UnitConversions.ShowCentroids Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then Frame3D_ResultsAreVisible = True

            If VX(BinaryResources.GetInt(19)) Then Frame3D_ResultsAreVisible = True
            If VX(BinaryResources.GetInt(2)) Then Frame3D_ResultsAreVisible = True
            If VX(BinaryResources.GetInt(74)) Then Frame3D_ResultsAreVisible = True
            If VX(BinaryResources.GetInt(20)) Then Frame3D_ResultsAreVisible = True
            If VX(BinaryResources.GetInt(24)) Then Frame3D_ResultsAreVisible = True
        End If

    End Function

#End Region
#Region "___ Change the viewable Scale in Plan_View_FINSEC___"
    ''' <summary>
    ''' Fits every perimeter of BMLOADCASE into the W by H pixel area minus the shifts. It takes the
    ''' bounding box of their points in Nodes3D, adds a margin and keeps the smaller pixels-per-unit
    ''' ratio so both directions fit. The other axis is then centred on the middle of the box.
    ''' </summary>
    Public Sub SetPlan_ZoomReasonableScale(ByRef Plan As GraphDrawing2.GraphSettings, ByRef BMLOADCASE() As Perimeters2.Perimeter,
                                           ByRef W As Double, ByRef H As Integer,
                                           ByRef ShiftX As Integer, ByRef ShiftY As Integer)

        'This procedure changes the current view of the plan to show the whole area

        Dim minx, miny, maxx, maxy As Double
        ' For a non-empty array Math.Min(0, upper bound) is 0, so the box is seeded from perimeter
        ' 0's first point; an empty array gives -1 and the lookup fails.
        Dim loadcase As Integer = Math.Min(0, BMLOADCASE.GetUpperBound(0))
        Dim Sev, midY, midX As Double
        Dim XDiv2, Ydiv2 As Double
        Dim j, CNo As Integer

        minx = Nodes3D(BMLOADCASE(loadcase).NodeIndexAt(0)).X
        maxx = Nodes3D(BMLOADCASE(loadcase).NodeIndexAt(0)).X
        miny = Nodes3D(BMLOADCASE(loadcase).NodeIndexAt(0)).Y
        maxy = Nodes3D(BMLOADCASE(loadcase).NodeIndexAt(0)).Y
        For j = 0 To BMLOADCASE.GetUpperBound(0)
            ' Points are scanned from index 1 of each perimeter; point 0 enters only for perimeter
            ' 0, through the seed above.
            For CNo = 1 To BMLOADCASE(j).Points.Count - 1
                minx = Math.Min(minx, Nodes3D(BMLOADCASE(j).NodeIndexAt(CNo)).X)
                maxx = Math.Max(maxx, Nodes3D(BMLOADCASE(j).NodeIndexAt(CNo)).X)
                miny = Math.Min(miny, Nodes3D(BMLOADCASE(j).NodeIndexAt(CNo)).Y)
                maxy = Math.Max(maxy, Nodes3D(BMLOADCASE(j).NodeIndexAt(CNo)).Y)
            Next CNo
        Next j
        'MARGIN AROUND THE PLAN
        Sev = BinaryResources.GetDouble(85)
        ' The margin added on every side is one resource value for unit system 0 or below and
        ' another for positive unit systems.
        If CountryLookup.GeneralInfo().UnitSystem > 0 Then
            Sev = BinaryResources.GetDouble(43)
        End If

        'CENTER OF THE PLAN
        midY = (maxy + miny) / BinaryResources.GetDouble(11)
        midX = (maxx + minx) / BinaryResources.GetDouble(11)

        ' ADDING EXTRA SIDES
        minx += -Sev
        maxx += Sev
        miny += -Sev
        maxy += Sev

        ' Pixels per plan unit available in each direction. Example: W 800, ShiftX 0 and a padded
        ' width of 100 give 8; H 600, ShiftY 0 and a padded height of 50 give 12.
        XDiv2 = (W - ShiftX) / (maxx - minx)
        Ydiv2 = (H - ShiftY) / (maxy - miny)

        'Considering the X direction
        If XDiv2 <= Ydiv2 Then
            'DISPLAY ALL X within plan
            Plan.XScale = XDiv2
            ' In that example 8 <= 12, so X decides: both scales become 8, the X bounds are the
            ' padded box, and the Y window is laid around midY from the pixel height over 8,
            ' leaving spare room vertically.
            Plan.YScale = XDiv2
            Plan.Xmax = maxx
            Plan.Xmin = minx
            'use the center to display maxy and miny
            Plan.Ymax = midY + BinaryResources.GetDouble(17) * (H - ShiftY) / XDiv2
            Plan.Ymin = midY - BinaryResources.GetDouble(17) * (H - ShiftY) / XDiv2
            ' Exit keeps the Y-driven settings below from overwriting these.
            Exit Sub
        End If
        'SET Ymax and Ymin based on Ydiv
        Plan.XScale = Ydiv2
        ' Otherwise Y decides: the Y bounds are the padded box and X is centred on midX in the
        ' same way.
        Plan.YScale = Ydiv2
        Plan.Ymax = maxy
        Plan.Ymin = miny
        'use the center to display maxx and minx
        Plan.Xmax = midX + BinaryResources.GetDouble(17) * (W - ShiftX) / Ydiv2
        Plan.Xmin = midX - BinaryResources.GetDouble(17) * (W - ShiftX) / Ydiv2
    End Sub 'sets scale that the whole structure in the window uses

#End Region
#Region "_______ Generate 3D finite Element Model function ____"
    ''' <summary>
    ''' Largest stage count across CountryLookup.DesignSections(), 0 when there are none; if a
    ''' section throws, the maximum found so far is returned.
    ''' </summary>
    Public Function GEN3D_MaxNoOfStages() As Integer
        Dim i2 As Integer
        GEN3D_MaxNoOfStages = 0

        Try
            For i2 = 0 To CountryLookup.DesignSections().GetUpperBound(0)
                GEN3D_MaxNoOfStages = System.Math.Max(GEN3D_MaxNoOfStages, CountryLookup.DesignSections(i2).GetNumberOfStages())
            Next i2
        Catch ex As Exception
        End Try
    End Function
#End Region
#Region "______ Modify Units ____"
    Public Sub Node_ModifyUnits(ByRef Node As NodeTools.Node, ByRef UC As UnitConversions.UnitConversion, ByRef Round As Boolean)
        ' X, Y and Z are multiplied by the length factor UC.L and, with Round set, rounded to UC.h
        ' decimals. Example: UC.L 0.3048 and X 10 give 3.048, which becomes 3.05 with UC.h 2.
        Node.X *= UC.L : Node.Y *= UC.L : Node.Z *= UC.L 'convert to coordinates in meters


        If Round Then
            Node.X = Math.Round(Node.X, UC.h)
            Node.Y = Math.Round(Node.Y, UC.h)
            Node.Z = Math.Round(Node.Z, UC.h)
        End If

    End Sub

    ''' <summary>
    ''' Same conversion for a layered node: X, Y and every Z level are scaled and rounded on
    ''' request; a node with no Z array only has X and Y changed.
    ''' </summary>
    Public Sub NodeVAR_ModifyUnits(ByRef Node As GeometryHelpers.NodeWithLayers, ByRef UC As UnitConversions.UnitConversion, ByRef Round As Boolean)
        Dim i As Integer
        Node.X *= UC.L : Node.Y *= UC.L
        If Node.Z IsNot Nothing Then
            For i = 0 To Node.Z.GetUpperBound(0)
                Node.Z(i) *= UC.L
            Next
        End If
        If Round Then
            Node.X = Math.Round(Node.X, UC.h)
            Node.Y = Math.Round(Node.Y, UC.h)
            If Node.Z IsNot Nothing Then
                For i = 0 To Node.Z.GetUpperBound(0)
                    Node.Z(i) = Math.Round(Node.Z(i), UC.h)
                Next
            End If
        End If
    End Sub
#End Region
#Region "__Check if a perimeter has any node associated with a deleted node__"
    ''' <summary>
    ''' Applies the deletion to every perimeter in the array; a Nothing array is ignored.
    ''' </summary>
    Public Sub Perimeter3D_CheckForDeletedNode(ByRef DeletedNode As Integer, ByRef IsVarnode As Boolean, ByRef P() As Perimeters2.Perimeter)
        If P Is Nothing Then Return
        Dim perimeterIndex As Integer
        For perimeterIndex = 0 To P.GetUpperBound(0)
            Perimeter3D_CheckForDeletedNode(DeletedNode, IsVarnode, P(perimeterIndex))
        Next perimeterIndex
    End Sub

    ''' <summary>
    ''' Keeps a perimeter consistent after node DeletedNodindex of one kind is removed. Points using
    ''' that node are dropped, and later references of the same kind move down by one so they still
    ''' name the same nodes. Example: points on 2, 5 and 7 with node 5 deleted leave points on 2 and
    ''' 6. Points of the other kind are untouched.
    ''' </summary>
    Public Sub Perimeter3D_CheckForDeletedNode(ByRef DeletedNodindex As Integer, ByRef IsVarnode As Boolean, ByRef P As Perimeters2.Perimeter)
        If P.Points Is Nothing Then Return
        If P.Points.Count = 0 Then
            Exit Sub
        End If

        Dim myC As Integer
        Dim Total As Integer

        Dim myList As ArrayList
        myList = New ArrayList
        Total = P.Points.Count - 1

        'Scan the nodes in the list and mark all that are associated with the deleted node
        For myC = 0 To Total
            ' A point matches only when both its kind (IsVAR equal to IsVarnode) and its node
            ' index match.
            If P.IsVAR(myC) = IsVarnode Then  ' CHECKS IF IT'S THE SAME KIND OF NODE
                If P.NodeIndexAt(myC) = DeletedNodindex Then
                    myList.Add(myC) ' MATCH WITH THE INDEX THEN ADD TO LIST
                End If
            End If
        Next myC


        'Use the List to remove the listed nodes
        If myList.Count > 0 Then
            'Sort the list to make sure you remove at the bottom first
            myList.Sort()

            ' Removing from the highest position down keeps the lower recorded positions valid
            ' while items are removed; the sort guarantees that order.
            For myC = myList.Count - 1 To 0 Step -1
                Dim IVa As Integer = myList.Item(myC)
                P.Points.RemoveAt(IVa)
            Next myC
        End If

        ' A perimeter emptied by the removal is left empty and nothing is shifted.
        If P.Points Is Nothing Then Exit Sub
        If P.Points.Count = 0 Then Exit Sub
        'Shift the references above the deleted node
        For myC = 0 To P.Points.Count - 1
            ' The shift runs after the removal, so it only touches surviving points.
            If P.IsVAR(myC) = IsVarnode Then
                If P.NodeIndexAt(myC) > DeletedNodindex Then
                    P.Points.Item(myC).NodeIndex -= 1
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds the perimeter's polygon from Nodes or VarNodes, repeats the first point at the end to
    ''' close it, and asks GeometryHelpers.PointInPolygon about (Xc, Yc). Perimeters with no points,
    ''' or whose last index is below GetInt(3), return False without testing.
    ''' </summary>
    Public Function PointIsWithinPerimeter(ByRef P As Perimeters2.Perimeter,
                                           ByRef Nodes() As NodeTools.Node,
                                           ByRef VarNodes() As GeometryHelpers.NodeWithLayers,
                                           ByRef Xc As Double, ByRef Yc As Double) As Boolean

        PointIsWithinPerimeter = False
        If P.Points Is Nothing Then Return False
        If P.Points.Count = 0 Then Return False
        Dim TotP As Integer = P.Points.Count - 1
        If TotP < BinaryResources.GetInt(3) Then Return False
        Dim Pt = New List(Of GraphDrawing2.DataPoint)
        Dim i As Integer
        For i = 0 To TotP
            Dim P2 As GraphDrawing2.DataPoint
            If P.IsVAR(i) Then
                P2.X = VarNodes(P.NodeIndexAt(i)).X
                P2.Y = VarNodes(P.NodeIndexAt(i)).Y
            Else
                P2.X = Nodes(P.NodeIndexAt(i)).X
                P2.Y = Nodes(P.NodeIndexAt(i)).Y
            End If
            Pt.Add(P2)
        Next
        i = 0
        ' Point 0 is resolved again rather than copied from Pt(0); it gives the same coordinates.
        Dim P0 As GraphDrawing2.DataPoint
        If P.IsVAR(i) Then
            P0.X = VarNodes(P.NodeIndexAt(i)).X
            P0.Y = VarNodes(P.NodeIndexAt(i)).Y
        Else
            P0.X = Nodes(P.NodeIndexAt(i)).X
            P0.Y = Nodes(P.NodeIndexAt(i)).Y
        End If
        Pt.Add(P0)
        PointIsWithinPerimeter = GeometryHelpers.PointInPolygon(Pt, Xc, Yc)
    End Function
#End Region
#Region "__DRAWS A CLOSED PATH___"
    ''' <summary>
    ''' Strokes the slab points as one closed outline in screen space; an empty list draws nothing,
    ''' and CNodes must not be Nothing.
    ''' </summary>
    Public Sub DrawClosedNodePathPlan(ByRef CNodes As List(Of SlabReinforcement.SlabPoint), ByRef G As Graphics, ByRef ScrX0 As Integer, ByRef ScrY0 As Integer,
                                      ByRef MyPlan As GraphDrawing2.GraphSettings, ByRef myPen As Pen)
        If CNodes.Count > 0 Then
            Dim X1, y1, x2, y2, i As Integer
            Dim GP As New GraphicsPath

            ' The screen position uses the plan's XScale and YScale, unlike the perimeter builders
            ' that take a single Scale.
            X1 = ScrX0 + (CNodes(0).X - MyPlan.Xmin) * MyPlan.XScale
            y1 = ScrY0 + (MyPlan.Ymax - CNodes(0).Y) * MyPlan.YScale

            ' The loop starts at 0, so its first segment joins point 0 to itself; CloseFigure then
            ' adds the edge from the last point back to the first.
            For i = 0 To CNodes.Count - 1
                x2 = ScrX0 + (CNodes(i).X - MyPlan.Xmin) * MyPlan.XScale
                y2 = ScrY0 + (MyPlan.Ymax - CNodes(i).Y) * MyPlan.YScale
                GP.AddLine(X1, y1, x2, y2)
                X1 = x2
                y1 = y2
            Next
            GP.CloseFigure()
            G.DrawPath(myPen, GP)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Flattens a perimeter into coordinate arrays, as MOD_Draw2DPlan does for its perimeters.
    ''' For IsVAR points Z is taken at level MyN, clamped to the last level the node has. A closed
    ''' perimeter gets an extra point repeating the first.
    ''' </summary>
    Public Sub PassPerimeter3D_ToPoints(ByRef MyN As Integer, ByRef PER As Perimeters2.Perimeter, ByRef NN As List(Of NodeTools.Node), ByRef NV As List(Of GeometryHelpers.NodeWithLayers), ByRef XP() As Double, ByRef YP() As Double, ByRef ZP() As Double)
        Dim N As Integer = PER.Points.Count - 1
        ' With no points N is -1, ReDim yields empty arrays, and the closing step below is
        ' skipped.
        ReDim XP(N), YP(N), ZP(N)
        For I As Integer = 0 To N
            Dim pt As Perimeters2.PerimeterPoint = PER.Points(I)
            If Not pt.IsVAR Then
                XP(I) = NN(pt.NodeIndex).X
                YP(I) = NN(pt.NodeIndex).Y
                ZP(I) = NN(pt.NodeIndex).Z
            Else
                ' Example: MyN 5 on a node whose Z runs 0 to 3 reads Z(3); MyN 1 reads Z(1).
                Dim N2 As Integer = Math.Min(MyN, NV(pt.NodeIndex).Z.GetUpperBound(0))
                XP(I) = NV(pt.NodeIndex).X
                YP(I) = NV(pt.NodeIndex).Y
                ZP(I) = NV(pt.NodeIndex).Z(N2)
            End If
        Next
        ' A closed perimeter of four points ends with five entries per array; an open one keeps
        ' four.
        If Not PER.IsOpen AndAlso N >= 0 Then
            ReDim Preserve XP(N + 1), YP(N + 1), ZP(N + 1)
            XP(N + 1) = XP(0) : YP(N + 1) = YP(0) : ZP(N + 1) = ZP(0)
        End If
    End Sub
End Module
