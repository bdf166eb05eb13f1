' Renders parts of a design section onto a Graphics surface: a printed stage sketch, the left
' ground surface, filled polygons, a centred section title, and the pile supports and pile caps
' for one stage. PrintStageSketch writes a stage heading, moves the caller's vertical origin down
' and hands the page to UpdateExcavationStages for the full sketch. The pile routines layer result
' overlays in a fixed order (cylinder, body, plates, optional stress check, corrosion, capacity,
' dimensions), so later layers paint over earlier ones. Module-level switches such as
' OptionDrawPaperStyle, Show_Dimensions and the Show_Result* flags are read by several of these
' routines, so one setting changes every drawing.
Imports RenveVo
Imports RenveVo.API.MODmainExcel

Imports System.Drawing
Imports System.Windows.Forms
Imports RenveVo.MODmainDrawing
Imports CDBcloud

Partial Module MOD_DesignSection

#Region "Drawing"

    'Draws A Typical Stage of the Excavation
    Public Sub PrintStageSketch(ByRef MyF As Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef MyS As StageListHelpers.StageSettings,
                                ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Zo As Integer,
                                ByRef MyWidth As Integer, ByRef MyHeight As Integer, Show_Env As Boolean, Fill_Env As Boolean, ByRef DS As SummaryTableBuilder.DesignSection,
                                ByRef Show_InfoOnSideB As Boolean, ByVal Show_AssumtionsInBottomB As Boolean, ByRef MyDrawMyResults() As Boolean, ByRef DSindex As Integer, ByVal OptShowY As Boolean)


        ' The underlined font is used only for the stage heading; the rest of the sketch uses
        ' whatever UpdateExcavationStages draws with.
        Dim MyFont As New Font("Arial", 10, FontStyle.Underline)

        Dim MyPen1 As New Pen(Color.Black)
        Dim mybrush As New SolidBrush(Color.Black)
        Dim X1 As Single
        Dim y1 As Single
        Dim S As String
        ' The heading sits 70 px right of and 30 px below the origin; for Xo=100 and Zo=50 it is
        ' drawn at (170, 80).
        X1 = Xo + 70
        y1 = Zo + 30
        S = "Stage : " & MyN
        MyF.Graphics.DrawString(S, MyFont, mybrush, X1, y1)
        ' Zo is ByRef, so the caller's origin also moves down 20 px; y2 is computed after the
        ' shift, so Zo=50 and MyHeight=400 give Zo=70 and y2=470.
        Zo = Zo + 20
        Dim X2 As Integer
        Dim y2 As Integer
        X2 = Xo + MyWidth
        y2 = Zo + MyHeight
        Dim i As Integer
        Dim j As Integer
        Dim XoFC As Integer
        Dim ZoFC As Integer
        ' i and j carry the sketch's top-left corner: the shifted vertical origin and a 30 px
        ' horizontal inset from Xo.
        i = Zo
        j = Xo + 30
        ' The print page's Graphics is passed, so the stage is drawn straight into the printed
        ' page bounded by (j, i) and (X2, y2).
        UpdateExcavationStages(DS, MyF.Graphics, X2, y2, MyS, MyI, MyG, MyN, j, i, Show_InfoOnSideB,
                               Show_AssumtionsInBottomB, True, MyDrawMyResults, DSindex, OptShowY, False, 0, 0)
    End Sub

    ''' <summary>
    ''' Draws the stage's left ground surface using the first soil layer's series style; the label,
    ''' caption and line-width settings are written onto that shared style and stay on it for later
    ''' drawings that use it.
    ''' </summary>
    Sub DrawStageSurface(ByRef g As Graphics, ByVal MyXo As Integer, ByVal MyZo As Integer,
                         ByRef MyS As StageListHelpers.StageSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                         ByRef MyG As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyFont As Font)

        Dim npL As Integer
        ' ''''''''''' Draw Surface Curves
        If Show_XY = True Then
            DS.SoilLayers(0).ShowDataLabels = True
            DS.SoilLayers(0).ShowCaption = True
        Else
            DS.SoilLayers(0).ShowDataLabels = False
            DS.SoilLayers(0).ShowCaption = False
        End If

        ' npL is the last index, not the count, so a five-point surface passes 4 to
        ' DrawDataSeries.
        npL = MyS.LeftSurface.GetUpperBound(0)

        ' Paper style sets the shared style's line width to 0, and nothing here sets it back.
        If OptionDrawPaperStyle Then DS.SoilLayers(0).LineWidth = 0

        DrawDataSeries(g, MyXo, MyZo, DS.SoilLayers(0), MyG, MyS.LeftSurface, npL, MyFont)

    End Sub

    ''' <summary>
    ''' Converts data points to pixels and fills the closed polygon through them. nData is the last
    ''' index, because the loop runs 1 To nData, so Xval and Yval need nData+1 elements.
    ''' </summary>
    Public Sub FillDataSeries(ByRef g As Graphics, ByRef target As Object, ByVal Xo As Double, ByVal Yo As Double,
                               ByRef MyD As GraphDrawing2.SeriesStyle, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xval() As Double,
                                   ByRef Yval() As Double, ByVal nData As Integer, ByVal MyFillColor As Color)

        Dim j As Integer
        Dim kSign As Integer
        Dim lSign As Integer
        Dim ScaleX As Double
        Dim ScaleY As Double
        Dim XminP As Double
        Dim YminP As Double
        Dim mysolidbrushfill As New SolidBrush(Color.Black)
        Dim XX1 As Integer
        Dim YY1 As Integer
        Dim XX2 As Integer
        Dim YY2 As Integer
        Dim XXO As Integer
        Dim YYO As Integer
        Dim i As Integer

        ScaleX = MyG.XScale
        ScaleY = MyG.YScale

        Try
            mysolidbrushfill.Color = MyFillColor

            ' With a reversed X axis, distances are measured from Xmax and negated, so Xmax lands
            ' at Xo. With Xmin=0, Xmax=10, XScale=20, Xo=50 and x=3, the normal result is
            ' 50+3*20=110 and the reversed one is 50+(3-10)*-1*20=190.
            If MyG.ReverseXAxis = False Then
                kSign = 1
                XminP = MyG.Xmin
            Else
                kSign = -1
                XminP = MyG.Xmax
            End If
            ' When DrawCurve is True, Ymax maps to Yo and larger values move up the screen;
            ' otherwise Ymin maps to Yo and larger values move down.
            If MyG.DrawCurve = False Then
                lSign = 1
                YminP = MyG.Ymin
            Else
                lSign = -1
                YminP = MyG.Ymax
            End If
            ' The first vertex is also kept in XXO/YYO so the outline can be closed back to it
            ' after the loop.
            XX1 = CInt(Xo + (Xval(0) - XminP) * kSign * ScaleX)
            YY1 = CInt(Yo + (Yval(0) - YminP) * lSign * ScaleY)
            XXO = XX1
            YYO = YY1
            Dim mGpath As New Drawing2D.GraphicsPath()
            ' Each segment joins the previous pixel point to the next one; CInt rounds each
            ' coordinate to the nearest integer.
            For j = 1 To nData
                XX2 = CInt(Xo + (Xval(j) - XminP) * kSign * ScaleX)
                YY2 = CInt(Yo + (Yval(j) - YminP) * lSign * ScaleY)
                mGpath.AddLine(XX1, YY1, XX2, YY2)
                XX1 = XX2
                YY1 = YY2
            Next j
            'add Close line
            mGpath.AddLine(XX1, YY1, XXO, YYO)


            ' The path uses the default alternate fill mode, so where the outline crosses itself,
            ' overlapping regions are left unfilled.
            g.FillPath(mysolidbrushfill, mGpath)

        Catch ex As Exception
            ' Any exception, for example arrays shorter than nData+1, is shown in a message box
            ' and the polygon is not filled; the error is not passed on to the caller.
            MsgBox(ex.ToString)
        End Try
    End Sub

    'Draw the name of the Section to be drawn
    Public Sub DrawSectionName(ByRef g As Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer,
                         myXo As Integer, MyYo As Integer, ByRef TempS As String, ByRef MyFont As Font)
        ' Centres TempS over the width, shifted 20 px left and drawn 60 px above MyYo.
        Dim mySolidBrushTextInfo As New SolidBrush(Color.Black)

        Dim X1 As Integer
        Dim y1 As Integer
        Dim S As SizeF
        Dim textsize1 As Double
        Dim textsize2 As Double

        S = g.MeasureString(TempS, MyFont)
        textsize1 = S.Width
        textsize2 = S.Height

        y1 = MyYo - 60
        ' The result is rounded into an Integer; for myXo=100, MyWidth=400 and text 80 px wide, X1
        ' = 100-20+200-40 = 240.
        X1 = myXo - 20 + MyWidth / 2 - textsize1 / 2
        g.DrawString(TempS, MyFont, mySolidBrushTextInfo, X1, y1)

    End Sub

    ''' <summary>
    ''' Draws every pile of the section for StageCur. For each pile it draws a cylinder overlay
    ''' chosen by IsHelical, then the body and plates overlay chosen by GeneralType, then corrosion,
    ''' capacity and dimensions.
    ''' </summary>
    Public Sub DrawPileSupports(ByRef g As Graphics, ByRef MySP As List(Of MOD_PileClass.Pile),
                                ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByVal MyXo As Integer,
                                ByVal MyYo As Integer, ByVal SCLLOAD As Double, ByRef StageCur As Integer,
                                ByRef ShowTransparentB As Boolean, ByRef TranLevel1 As Integer, ByRef ShowStressCheckB As Boolean,
                                ByRef ResultOptionB As Integer, ByRef MyFont As Font, ByRef DS As SummaryTableBuilder.DesignSection)

        Dim no As Integer
        Dim i As Integer
        no = MySP.Count - 1
        'Draw Pile support for a specific Section and Stage

        Dim tempTransparent As Double = Math.Max(ShowTransparentMinSupports, TranLevel1)
        For i = 0 To no

            If OptionDrawPaperStyle Then
                tempTransparent = 150
                If Not MySP(i).MyPile.IsActive(StageCur) Then
                    Continue For
                End If
            End If

            ' The cylinder overlay is chosen on IsHelical, while the body below is chosen on
            ' GeneralType; the two are read separately.
            If MySP(i).IsHelical Then
                MySP(i).ControlResultDrawingsCylinder(g, ModMain.HelicalAnchors(MySP(i).MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates)

            Else
                MySP(i).ControlResultDrawingsCylinderNH(g, ModMain.HelicalAnchors(MySP(i).MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates)
            End If

            ' A pile whose GeneralType matches none of the three cases gets no body or plates
            ' overlay, but still gets corrosion, capacity and dimensions.
            Select Case MySP(i).MyPile.GeneralType
                Case Helical_Pile.GeneralType_HELICAL
                    MySP(i).Draw(g, ModMain.HelicalAnchors(MySP(i).MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, ResultOptionB, MyFont, False, 0, 0, 0)
                    MySP(i).ControlResultDrawingsPlates(g, ModMain.HelicalAnchors(MySP(i).MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates)
                Case Helical_Pile.GeneralType_PILE
                    MySP(i).MyPile.drawNH(g, ModMain.NonHelicalSections, StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, ResultOptionB, MyFont, False, False, 0, 0, 0)
                    MySP(i).ControlResultDrawingsPlatesNH(g, ModMain.HelicalAnchors(MySP(i).MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates)
                Case Helical_Pile.GeneralType_STONECOLUMN
                    MySP(i).MyPile.drawStoneColumn(g, MOD_3D_Project.Project3D.StoneColumnSections, StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, ResultOptionB, MyFont, False, False, 0, 0, 0)

                    'Draw stress check graph
                    If ShowStressCheckB AndAlso (DS.IsCalculated And DS.Stages(StageCur).IsCalculated) Then _
                                MySP(i).MyPile.drawStoneColumnStressCheck(g, MySP(i).MyRes, StageCur, MyXo, MyYo, MyG, MyFont)

                    MySP(i).ControlResultDrawingsPlatesNH(g, ModMain.HelicalAnchors(MySP(i).MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates)
            End Select

            'Draw corrosion model
            If DS.IsCalculated Then
                MySP(i).DrawCorrosion(g, ModMain.HelicalAnchors(MySP(i).MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, ResultOptionB, MyFont)
            End If

            ' Here the critical-failure-only option is always False, whereas DrawPile passes the
            ' caller's setting.
            MySP(i).DrawCapacity(g, ModMain.HelicalAnchors(MySP(i).MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates, False, Show_ResultAllGEOvalues)

            ' The dimensions routine is chosen on IsHelical, not GeneralType, matching the
            ' cylinder overlay choice.
            If Show_Dimensions Then
                If MySP(i).IsHelical Then
                    MySP(i).MyPile.DrawDimensions(g, ModMain.HelicalAnchors(MySP(i).MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, ResultOptionB, MyFont)
                Else
                    MySP(i).MyPile.drawdimensionsNH(g, ModMain.NonHelicalSections, StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, ResultOptionB, MyFont)
                End If
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Each footing draws itself; the Y-limit option and bounds are passed through unchanged, so
    ''' clipping to y1Min..y1Max is left to Footing.Draw.
    ''' </summary>
    Public Sub DrawPileCaps(ByRef g As Graphics, ByRef MyFT As List(Of FootingModule.Footing),
                            ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByVal MyXo As Integer,
                                ByVal MyYo As Integer, ByVal SCLLOAD As Double, ByRef StageCur As Integer,
                                ByRef ShowTransparentB As Boolean, ByRef TranLevel1 As Integer, ByRef ShowStressCheckB As Boolean,
                                ByRef ResultOptionB As Integer, ByRef MyFont As Font, ByRef DS As SummaryTableBuilder.DesignSection, ByRef OptConsiderYlims As Boolean, ByRef y1Min As Double, ByRef y1Max As Double)

        Dim no As Integer
        Dim i As Integer

        ' With an empty list the routine jumps to the end and draws nothing.
        If MyFT.Count = 0 Then GoTo skipfc

        no = MyFT.Count - 1

        For i = 0 To no
            MyFT(i).Draw(g, MyG, StageCur, MyXo, MyYo, MyI, OptConsiderYlims, y1Min, y1Max, False, DS)
        Next i

skipfc:
    End Sub

    ''' <summary>
    ''' Draws a single pile and chooses every layer on IsHelical alone. It has no stone-column
    ''' branch, no stress-check layer and no corrosion layer.
    ''' </summary>
    Public Sub DrawPile(ByRef g As Graphics, ByVal MySP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings,
                        MyI As ProjectInfoHelper.ProjectInfo2, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal SCLLOAD As Double,
                        ByRef StageCur As Integer, ByRef ShowTransparentB As Boolean, ByRef TranLevel1 As Integer, ByRef ShowStressCheckB As Boolean,
                        ByRef ResultOptionB As Integer, ByRef MyFont As Font, ByRef DS As SummaryTableBuilder.DesignSection, ByRef OptShowOnlyCriticalFailureB As Boolean, ByRef OptShow_AllGEOvalues As Boolean)

        Dim tempTransparent As Double = Math.Max(ShowTransparentMinSupports, TranLevel1)
        ' As in DrawPileSupports, paper style forces transparency to 150 and leaves the routine
        ' without drawing when the pile is inactive at StageCur.
        If OptionDrawPaperStyle Then
            tempTransparent = 150
            If Not MySP.MyPile.IsActive(StageCur) Then
                Exit Sub
            End If
        End If
        'Draw Pile support
        If MySP.IsHelical Then
            MySP.ControlResultDrawingsCylinder(g, ModMain.HelicalAnchors(MySP.MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates)
            MySP.Draw(g, ModMain.HelicalAnchors(MySP.MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, ResultOptionB, MyFont, False, 0, 0, 0)
            MySP.ControlResultDrawingsPlates(g, ModMain.HelicalAnchors(MySP.MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates)


        Else

            MySP.ControlResultDrawingsCylinderNH(g, ModMain.HelicalAnchors(MySP.MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates)
            MySP.MyPile.drawNH(g, ModMain.NonHelicalSections, StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, ResultOptionB, MyFont, False, False, 0, 0, 0)
            MySP.ControlResultDrawingsPlatesNH(g, ModMain.HelicalAnchors(MySP.MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates)
        End If

        ' Capacity receives the caller's critical-failure-only and all-GEO-values flags instead of
        ' fixed values.
        MySP.DrawCapacity(g, ModMain.HelicalAnchors(MySP.MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, MyFont, SCLLOAD, DS, Show_ResultTension, Show_ResultCylinder, Show_ResultPlates, OptShowOnlyCriticalFailureB, OptShow_AllGEOvalues)
        If Show_Dimensions Then
            If MySP.IsHelical Then
                MySP.MyPile.DrawDimensions(g, ModMain.HelicalAnchors(MySP.MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, ResultOptionB, MyFont)
            Else
                MySP.MyPile.drawdimensionsNH(g, ModMain.NonHelicalSections, StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, tempTransparent, ShowStressCheckB, ResultOptionB, MyFont)
            End If
        End If

    End Sub

#End Region


End Module
