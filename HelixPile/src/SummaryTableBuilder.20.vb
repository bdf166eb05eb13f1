Partial Module SummaryTableBuilder

    ''' <summary>
    ''' Draws the "Stage = n" heading, then moves y0 down 42 pixels. Because y0 is ByRef, the caller
    ''' also sees the new value. The excavation sketch is then drawn through UpdateExcavationStages.
    ''' </summary>
    Public Sub PrintStageSketch(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal stage As Integer _
                          , ByRef Data As StageListHelpers.StageSettings, ByRef grid As ProjectInfoHelper.ProjectInfo2, ByRef ZGraph As GraphDrawing2.GraphSettings _
                          , ByRef x0 As Integer, ByRef y0 As Integer _
                              , ByRef startingPX As Integer, ByRef startingPY As Integer _
                              , ByVal plotGridLines As Boolean, ByVal plotPoints As Boolean _
                              , ByRef cI As DesignSection, ByRef FirstTimeDrawn As Boolean, ByVal plotPiles As Boolean _
                              , ByRef isExcavationStageActive() As Boolean, ByRef LastStageIndex As Integer, ByVal GridOnlyFromSoilLayers As Boolean)

        Dim fam As FontFamily = FontFamily.GenericSansSerif
        Dim stageNumberTextFontBig As New Font(fam, 14, FontStyle.Bold)
        Dim myPen As New Pen(Drawing.Color.Black)
        Dim SBrush As New SolidBrush(Color.Black)
        Dim stageNumberText As String
        Dim stageTextX As Single
        Dim stageTextY As Single
        stageTextX = x0 + 295
        stageTextY = y0 + 76
        stageNumberText = "Stage = " & stage
        e.Graphics.DrawString(stageNumberText, stageNumberTextFontBig, SBrush, stageTextX, stageTextY)
        ' Every later coordinate in this method uses the shifted y0. For example, with y0 = 100
        ' the heading sits at y = 176, and the sketch text starts at 142 + startingPY.
        y0 = y0 + 42
        'and one for a label string
        Dim labelString As String
        Dim labelX As Single
        Dim labelY As Single

        Dim textStartX As Integer = x0 + startingPX
        Dim textStartY As Integer = y0 + startingPY

        Dim startCsWidth As Integer
        Dim labelStartTextY As Integer = y0

        ' This is the horizontal reference passed to UpdateExcavationStages as the cross-section
        ' start, 76 pixels right of the page origin.
        startCsWidth = x0 + 76

        ' The True argument and the trailing False, 0, 0 are fixed for this page sketch. All
        ' geometry and stage state comes from the caller's references.
        UpdateExcavationStages(cI, e.Graphics, textStartX, textStartY, Data, grid, ZGraph, stage, startCsWidth, labelStartTextY, FirstTimeDrawn, plotPiles, True, isExcavationStageActive, LastStageIndex, GridOnlyFromSoilLayers, False, 0, 0)

    End Sub
    ''' <summary>
    ''' Draws the previous stage's left surface with the style of the first soil layer series. It
    ''' first sets that series' label and caption flags to match UnitConversions.AllowRotation.
    ''' </summary>
    Public Sub DrawStageSurface(ByRef g As Graphics, ByVal x0 As Integer, ByVal y0 As Integer, ByRef prev As StageListHelpers.StageSettings, ByRef aval As ProjectInfoHelper.ProjectInfo2, ByRef zg As GraphDrawing2.GraphSettings, ByRef section As DesignSection, ByRef font As Font)


        ' These flags are written into section.SoilLayers(0) itself, so they stay in place after
        ' this call and affect any later drawing of that series.
        If UnitConversions.AllowRotation = True Then

            section.SoilLayers(0).ShowDataLabels = True
            section.SoilLayers(0).ShowCaption = True
        Else
            section.SoilLayers(0).ShowDataLabels = False
            section.SoilLayers(0).ShowCaption = False
        End If

        ' DrawDataSeries receives the upper bound, not the count, as its last point index. A
        ' surface with 5 points passes Np = 4.
        Dim Np As Integer = prev.LeftSurface.GetUpperBound(0)
        ' The line width is only ever set to zero here and never restored. After one call with
        ' ShowTextBoxes set, the series stays at width 0 for later draws.
        If UnitConversions.ShowTextBoxes = True Then section.SoilLayers(0).LineWidth = 0
        GraphDrawing2.DrawDataSeries(g, x0, y0, section.SoilLayers(0), zg, prev.LeftSurface, Np, font)

    End Sub

    ''' <summary>
    ''' Fills the closed polygon of points 0..Ymax of x_double/y_double with the Shade colour, using
    ''' the graph's scales and axis directions. Ymax is the last index used, so both arrays need at
    ''' least Ymax + 1 entries or the catch block reports the error.
    ''' </summary>
    Public Sub FillDataSeries(ByRef GraphicsObject As System.Drawing.Graphics, ByRef sender As Object _
                                  , ByVal x0 As Double, ByVal y0 As Double _
                                   , ByRef mySeries As GraphDrawing2.SeriesStyle, ByRef myZG As GraphDrawing2.GraphSettings _
                                   , ByRef x_double As Double(), ByRef y_double As Double(), ByVal Ymax As Integer _
                                   , ByVal Shade As Color)

        Dim j As Integer

        Dim x2, y2, x1, y1 As Integer
        Dim DX As Double = myZG.XScale
        Dim DY As Double = myZG.YScale
        Dim counter As Integer

        Dim X_Series_Coordinate As Double
        Dim Y_Series_Coordinate As Double
        Dim Xmin As Double
        Dim Ymin As Double

        Dim Function_Value As Double
        Dim k As Integer

        ' Each of these is +1 or -1. It flips an axis so that the chosen origin value (min or max)
        ' maps to the pixel origin x0/y0.
        Dim mGx As Integer 'this is the go to this multiplayer for the horizontal axis
        Dim mGy As Integer 'this is the go to this multiplayer for the vertical axis

        Dim mSBrush As New SolidBrush(Color.Black)

        Try

            mSBrush.Color = Shade


            ' On a reversed X axis the origin becomes Xmax and distances run the other way. For
            ' example, with Xmax 10, DX 5 and x0 50, a point at x = 8 lands at 50 + (8 -
            ' 10)·(-1)·5 = 60.
            If (myZG.ReverseXAxis = False) Then
                mGx = 1
                Xmin = myZG.Xmin
            Else
                mGx = -1
                Xmin = myZG.Xmax
            End If
            ' DrawCurve decides the vertical direction. When it is set, Ymax is the origin and
            ' values are negated, so larger y values plot higher on screen.
            If (myZG.DrawCurve = False) Then
                mGy = 1
                Ymin = myZG.Ymin
            Else
                mGy = -1
                Ymin = myZG.Ymax
            End If

            ' Assigning the Double result to an Integer rounds it to the nearest whole pixel. The
            ' first point is kept so the path can be closed back to it.
            x1 = x0 + (x_double(0) - Xmin) * mGx * DX
            y1 = y0 + (y_double(0) - Ymin) * mGy * DY
            Dim startX As Integer = x1
            Dim startY As Integer = y1

            Dim FillPath As New Drawing2D.GraphicsPath

            ' Each segment joins the previous pixel point to the next one, so the path follows the
            ' data in array order.
            For counter = 1 To Ymax
                x2 = x0 + (x_double(counter) - Xmin) * mGx * DX
                y2 = y0 + (y_double(counter) - Ymin) * mGy * DY
                FillPath.AddLine(x1, y1, x2, y2)

                x1 = x2
                y1 = y2

            Next
            ' This closing segment back to point 0 completes the polygon for filling, even when
            ' the first and last data points differ.
            FillPath.AddLine(x1, y1, startX, startY)

            GraphicsObject.FillPath(mSBrush, FillPath)


        Catch ex As Exception
            ' A failure, such as an index past the arrays' ends, shows the exception text in a
            ' message box and does not rethrow.
            MsgBox(ex.ToString, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the section name centred horizontally on a position derived from startCsWidth and x0,
    ''' at a fixed offset above startY.
    ''' </summary>
    Public Sub DrawSectionName(ByRef GraphicsObject As System.Drawing.Graphics, ByRef x0 As Integer, ByRef y0 As Integer, ByVal startCsWidth As Integer, ByVal startY As Integer, ByRef s As String, ByRef FontUsed As Font)

        Dim Sbrush As New SolidBrush(Color.Black)

        Dim lx As Integer
        Dim ly As Integer



        Dim mSize As SizeF = GraphicsObject.MeasureString(s, FontUsed)
        'final testing with 1680x1050 monitor at 100% and office screen
        ly = startY - 290
        ' The name's measured width is halved and subtracted to centre it. For example, with
        ' startCsWidth 400, x0 110 and a 60-pixel-wide string, lx = 400 - 42 + 10 - 30 = 338.
        lx = startCsWidth - 42 + (x0 / 11) - mSize.Width / 2


        GraphicsObject.DrawString(s, FontUsed, Sbrush, lx, ly)

    End Sub

    ''' <summary>
    ''' Draws every pile in the list for the last printed stage in a fixed order: result cylinder,
    ''' body and plates by GeneralType, then corrosion, capacity and dimensions. Each step depends
    ''' on the analysis and display flags.
    ''' </summary>
    Public Sub DrawPileSupports(ByRef g As Graphics, ByRef p As List(Of MOD_PileClass.Pile), ByRef zgraph As GraphDrawing2.GraphSettings, ByVal Data As ProjectInfoHelper.ProjectInfo2, ByVal startingX As Integer, ByVal y0 As Integer, ByVal dx As Double, ByRef LastPrintedStageNumber As Integer, ByRef FirstTimeDrawn As Boolean, ByRef LastStageIndex As Integer, ByRef isPileDrawn As Boolean, ByRef x0 As Integer, ByRef Fontused As Font, ByRef FEARadio As DesignSection)
        ' The pile width is the larger of PressureUnitScale and LastStageIndex. With ShowTextBoxes
        ' set it is replaced by the fixed value 91.
        Dim pileWidth As Double = Math.Max(UnitConversions.PressureUnitScale, LastStageIndex)

        For i = 0 To p.Count - 1

            ' Only in ShowTextBoxes mode are piles that are inactive at the printed stage skipped.
            ' Otherwise all piles are drawn whatever their stage activity.
            If UnitConversions.ShowTextBoxes = True Then
                pileWidth = 91
                If p(i).MyPile.IsActive(LastPrintedStageNumber) = False Then
                    Continue For
                End If
            End If

            ' The cylinder-style result drawing comes before the pile body, so the body is painted
            ' over it.
            If p(i).IsHelical() Then
                p(i).ControlResultDrawingsCylinder(g, CountryLookup.HelicalAnchors(p(i).MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio, CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked)
            Else
                p(i).ControlResultDrawingsCylinderNH(g, CountryLookup.HelicalAnchors(p(i).MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio, CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked)

            End If

            ' GeneralType 1 is drawn with the helical-anchor data, 0 with the non-helical
            ' sections, and 2 as a stone column. Any other value draws no body or plates, but
            ' corrosion, capacity and dimensions still follow.
            Select Case p(i).MyPile.GeneralType
                Case 1

                    p(i).Draw(g, CountryLookup.HelicalAnchors(p(i).MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, x0, Fontused, False, 0, 0, 0)
                    p(i).ControlResultDrawingsPlates(g, CountryLookup.HelicalAnchors(p(i).MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio, CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked)

                Case 0

                    p(i).MyPile.drawNH(g, CountryLookup.NonHelicalSections(), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, x0, Fontused, 0, False, 0, 0, 0)
                    p(i).ControlResultDrawingsPlatesNH(g, CountryLookup.HelicalAnchors(p(i).MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio, CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked)

                Case 2
                    p(i).MyPile.drawStoneColumn(g, CountryLookup.Project3D.StoneColumnSections, LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, x0, Fontused, 0, False, 0, 0, 0)
                    ' The stone column stress check needs the pile to have been drawn, and both
                    ' the whole section and this stage to be calculated. The stage index comes
                    ' from LastPrintedStageNumber, so FEARadio.Stages must hold that index.
                    If isPileDrawn = True Then
                        If FEARadio.IsCalculated = True And FEARadio.Stages(LastPrintedStageNumber).IsCalculated = True Then
                            p(i).MyPile.drawStoneColumnStressCheck(g, p(i).MyRes, LastPrintedStageNumber, startingX, y0, zgraph, Fontused)
                        End If
                    End If

                    p(i).ControlResultDrawingsPlatesNH(g, CountryLookup.HelicalAnchors(p(i).MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio, CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked)

            End Select

            ' Corrosion is drawn only once the section has been calculated.
            If FEARadio.IsCalculated = True Then
                Call p(i).DrawCorrosion(g, CountryLookup.HelicalAnchors(p(i).MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, x0, Fontused)
            End If

            ' This overview always passes False for the stone column results flag, and passes
            ' CodeTables.IsPileRounded as the last argument.
            p(i).DrawCapacity(g, CountryLookup.HelicalAnchors(p(i).MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph,
                              Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio,
                              CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked, False, CodeTables.IsPileRounded)

            ' Dimensions are drawn only when UnitConversions.IsCalibrated is set. The helical or
            ' non-helical variant is chosen by IsHelical, not by GeneralType.
            If UnitConversions.IsCalibrated = True Then
                If p(i).IsHelical Then


                    p(i).MyPile.DrawDimensions(g, CountryLookup.HelicalAnchors(p(i).MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph,
                                                 Data, FirstTimeDrawn, pileWidth, isPileDrawn, x0, Fontused)
                Else

                    p(i).MyPile.drawdimensionsNH(g, CountryLookup.NonHelicalSections(), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, x0, Fontused)
                End If
            End If
        Next

    End Sub

    Public Sub DrawPileCaps(ByRef g As Graphics, ByRef PileCaps As List(Of FootingModule.Footing), ByRef zgraph As GraphDrawing2.GraphSettings, ByVal Data As ProjectInfoHelper.ProjectInfo2, ByVal startingX As Integer, ByVal y0 As Integer, ByVal dx As Double, ByRef LastPrintedStageNumber As Integer, ByRef FirstTimeDrawn As Boolean, ByRef LastStageIndex As Integer, ByRef isPileDrawn As Boolean, ByRef x0 As Integer, ByRef Fontused As Font, ByRef FEARadio As DesignSection, ByRef PrintFemDiagrams As Boolean, ByRef PileAndLateralAxialForcesCheck As Double, ByRef PileAndLateralShearForcesCheck As Double)
        ' With no footings there is nothing to draw. Otherwise each footing draws itself for the
        ' printed stage with the FEM diagram and force check values.
        If PileCaps.Count = 0 Then Exit Sub
        For nn = 0 To PileCaps.Count - 1
            PileCaps(nn).Draw(g, zgraph, LastPrintedStageNumber, startingX, y0, Data, PrintFemDiagrams, PileAndLateralAxialForcesCheck, PileAndLateralShearForcesCheck, False, FEARadio)
        Next


    End Sub
    ''' <summary>
    ''' Draws a single pile with the same width and activity rules as DrawPileSupports. The body and
    ''' plate routines are chosen only by IsHelical, and the caller's result print flags are passed
    ''' to DrawCapacity.
    ''' </summary>
    Public Sub DrawPile(ByRef g As Graphics, p As MOD_PileClass.Pile, ByRef zgraph As GraphDrawing2.GraphSettings, ByVal Data As ProjectInfoHelper.ProjectInfo2, ByVal startingX As Integer, ByVal y0 As Integer, ByVal dx As Double, ByRef LastPrintedStageNumber As Integer, ByRef FirstTimeDrawn As Boolean, ByRef LastStageIndex As Integer, ByRef isPileDrawn As Boolean, ByRef x0 As Integer, ByRef Fontused As Font, ByRef FEARadio As DesignSection, ByRef PrintStoneColumnResults As Boolean, ByRef PrintPileResults As Boolean)
        Dim pileWidth As Double


        pileWidth = Math.Max(UnitConversions.PressureUnitScale, LastStageIndex)
        ' In ShowTextBoxes mode an inactive pile is skipped entirely, including its capacity and
        ' dimensions.
        If UnitConversions.ShowTextBoxes = True Then
            pileWidth = 91
            If p.MyPile.IsActive(LastPrintedStageNumber) = False Then
                Exit Sub
            End If
        End If

        ' For helical piles the order is result cylinder, body, then plates, so the plates lie on
        ' top of the body.
        If p.IsHelical() Then
            p.ControlResultDrawingsCylinder(g, CountryLookup.HelicalAnchors(p.MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio, CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked)
            p.Draw(g, CountryLookup.HelicalAnchors(p.MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, x0, Fontused, False, 0, 0, 0)
            p.ControlResultDrawingsPlates(g, CountryLookup.HelicalAnchors(p.MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio, CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked)

        Else
            p.ControlResultDrawingsCylinderNH(g, CountryLookup.HelicalAnchors(p.MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio, CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked)
            p.MyPile.drawNH(g, CountryLookup.NonHelicalSections(), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, x0, Fontused, 0, False, 0, 0, 0)
            p.ControlResultDrawingsPlatesNH(g, CountryLookup.HelicalAnchors(p.MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio, CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked)
        End If

        p.DrawCapacity(g, CountryLookup.HelicalAnchors(p.MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph,
                       Data, FirstTimeDrawn, pileWidth, isPileDrawn, Fontused, dx, FEARadio,
                      CodeTables.IsPileHidden, CodeTables.IsPileAutoSaveEnabled, CodeTables.IsPileLocked, PrintStoneColumnResults, PrintPileResults)

        If UnitConversions.IsCalibrated = True Then
            If p.IsHelical Then


                p.MyPile.DrawDimensions(g, CountryLookup.HelicalAnchors(p.MyPile.Index), LastPrintedStageNumber, startingX, y0, zgraph,
                                             Data, FirstTimeDrawn, pileWidth, isPileDrawn, x0, Fontused)
            Else

                p.MyPile.drawdimensionsNH(g, CountryLookup.NonHelicalSections(), LastPrintedStageNumber, startingX, y0, zgraph, Data, FirstTimeDrawn, pileWidth, isPileDrawn, x0, Fontused)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Draws the pile body, then one result diagram chosen by ResultToBePloted for the last printed
    ''' stage, then dimensions when calibrated. The diagram is scaled so that its value range spans
    ''' startingY pixels.
    ''' </summary>
    Public Sub DrawPileAndLateralResult(ByRef g As Graphics, ByRef p As MOD_PileClass.Pile, ByRef zg As GraphDrawing2.GraphSettings, ByVal Data As ProjectInfoHelper.ProjectInfo2, ByVal startingX As Integer, ByVal y0 As Integer, ByVal dx As Double, ByRef LastPrintedStageNumber As Integer, ByRef FirstTimeDrawn As Boolean, ByRef LastStageIndex As Integer, ByRef isPileDrawn As Boolean, ByRef x0 As Integer, ByRef Fontused As Font, ByRef FEARadio As DesignSection, ByRef CaseIsActive As Boolean, ByRef PrintLegend As Boolean, ByRef ResultToBePloted As Integer, ByRef startingY As Integer, ByRef DX_displacement As Integer, ByRef ShearConsidersUniformLoad As Boolean)
        ' This zero width is passed to the result diagram routines. The pile body and dimensions
        ' use pileWidth2, which follows the same rule as the other pile methods.
        Dim pileWidth As Integer
        pileWidth = 0

        Dim maxvalue As Double
        Dim minValue As Double



        Dim myScale As Double


        Dim pileWidth2 As Double = Math.Max(UnitConversions.PressureUnitScale, LastStageIndex)

        If UnitConversions.ShowTextBoxes = True Then
            pileWidth2 = 91
            If p.MyPile.IsActive(LastPrintedStageNumber) = False Then
                Exit Sub
            End If
        End If


        If p.IsHelical Then
            p.Draw(g, CountryLookup.HelicalAnchors(p.MyPile.Index), LastPrintedStageNumber, startingX, y0, zg, Data, FirstTimeDrawn, pileWidth2, isPileDrawn, x0, Fontused, False, 0, 0, 0)

        Else
            p.MyPile.drawNH(g, CountryLookup.NonHelicalSections(), LastPrintedStageNumber, startingX, y0, zg, Data, FirstTimeDrawn, pileWidth2, isPileDrawn, x0, Fontused, 0, False, 0, 0, 0)

        End If

        ' ResultToBePloted values are: 0 displacement, 1 moment, 2 shear, 3 soil reaction. Any
        ' other value draws no diagram. Each case fills with a different
        ' UnitConversions.GroundLayers brush.
        Select Case ResultToBePloted
            Case 0 ' displacement
                Dim j As Integer
                p.ReturnMaxMinDX(LastPrintedStageNumber, minValue, maxvalue, p.MyRes.StressPoints(LastPrintedStageNumber))
                ' The scale maps the full min-to-max range onto -startingY pixels. For example,
                ' startingY 200 with min -5 and max 15 gives myScale = -200 / 20 = -10. A zero
                ' range falls back to 1.5 so the division is never by zero.
                If Not maxvalue - minValue = 0 Then
                    myScale = (0 - startingY) / (maxvalue - minValue)
                Else
                    myScale = 1.5
                End If


                p.Draw_Pile_LateralDisplacements(g, LastPrintedStageNumber, p.MyRes.StressPoints(LastPrintedStageNumber), zg, myScale, startingX, y0, UnitConversions.GroundLayers(21).FillBrush, pileWidth, DX_displacement)

            Case 1
                Dim j As Integer

                p.ReturnMaxMinMomentXXbase(LastPrintedStageNumber, minValue, maxvalue, p.MyRes.StressPoints(LastPrintedStageNumber), UnitConversions.ForceRecalc)
                If Not maxvalue - minValue = 0 Then
                    myScale = (0 - startingY) / (maxvalue - minValue)
                Else
                    myScale = 1.5
                End If
                p.Draw_Pile_Moments(g, LastPrintedStageNumber, p.MyRes.StressPoints(LastPrintedStageNumber), zg, myScale, startingX, y0, UnitConversions.GroundLayers(19).FillBrush, pileWidth, DX_displacement)

            Case 2 ' shear soil pressure

                ' Whether the uniform load is counted in the shear range is decided by the
                ' caller's ShearConsidersUniformLoad.
                p.ReturnMaxMinShear(LastPrintedStageNumber, minValue, maxvalue, p.MyRes.StressPoints(LastPrintedStageNumber), ShearConsidersUniformLoad)

                If Not maxvalue - minValue = 0 Then
                    myScale = (0 - startingY) / (maxvalue - minValue)
                Else

                    myScale = 1.5
                End If


                p.Draw_Pile_Shears(g, LastPrintedStageNumber, p.MyRes.StressPoints(LastPrintedStageNumber), zg, myScale, startingX, y0, UnitConversions.GroundLayers(20).FillBrush, pileWidth, DX_displacement)

            Case 3 ' SOIL PRESSURE - FEA

                p.ReturnMaxMinHreact(LastPrintedStageNumber, minValue, maxvalue, p.MyRes.StressPoints(LastPrintedStageNumber))
                If Not maxvalue - minValue = 0 Then
                    myScale = (0 - startingY) / (maxvalue - minValue)
                Else

                    myScale = 1.5
                End If


                p.Draw_Pile_LateralSoilReactions(g, LastPrintedStageNumber, p.MyRes.StressPoints(LastPrintedStageNumber), zg, myScale, startingX, y0, UnitConversions.GroundLayers(0).FillBrush, pileWidth, DX_displacement)

        End Select

        ' Dimensions use pileWidth2, not the zero diagram width, so they line up with the drawn
        ' pile body.
        If UnitConversions.IsCalibrated = True Then
            If p.MyPile.IsHelical() Then

                p.MyPile.DrawDimensions(g, CountryLookup.HelicalAnchors(p.MyPile.Index), LastPrintedStageNumber, startingX, y0, zg,
                                                 Data, FirstTimeDrawn, pileWidth2, isPileDrawn, x0, Fontused)
            Else

                p.MyPile.drawdimensionsNH(g, CountryLookup.NonHelicalSections(), LastPrintedStageNumber, startingX, y0, zg, Data, FirstTimeDrawn, pileWidth2, isPileDrawn, x0, Fontused)
            End If

            p.MyPile.DrawDimensions(g, CountryLookup.HelicalAnchors(p.MyPile.Index), LastPrintedStageNumber, startingX, y0, zg,
                                                 Data, FirstTimeDrawn, pileWidth2, isPileDrawn, x0, Fontused)

        End If

    End Sub

End Module
