' Builds the filled soil regions of a design section's cross-section and converts stratigraphy
' lines into an equivalent vertical boring at a chosen X. For drawing, DrawRegionsFromLayers gets
' the ground cut line from SetGroundSurfaceArray and walks SurfaceLines from top to bottom. Each
' band's boundary lines are copied into coordinate arrays, optionally given extra vertices at XInt
' positions, and trimmed against the cut line. JointTwoLinesToPolygon then closes each band into a
' ring, and FillRegion maps that ring to pixels. For borings, Y_Line collects the sorted
' elevations where each line crosses X, and InsertMultizone merges them into parallel elevation,
' soil-index and OCR arrays. Those arrays are then expanded into BoringHelpers layers, with soil
' colours and soil indexes resolved per stage by ReturnMyIndex.
Partial Friend Module SurfaceLineModule
    Partial Public Class SurfaceLine
        ''' <summary>
        ''' Copies the X and Y of every point into fresh parallel arrays whose upper bound matches
        ''' Points. The caller's XP and YP are replaced, not appended to, and an empty Points array
        ''' gives zero-length outputs. Because these are new Double arrays, later in-place edits by
        ''' the region builders never touch the SurfaceLine itself.
        ''' </summary>
        Public Sub PassToTwoPointArray(ByRef MyLine As SurfaceLine, ByRef XP() As Double, ByRef YP() As Double)
            Dim i As Integer
            Dim sgb As Integer = MyLine.Points.GetUpperBound(0)
            ReDim XP(sgb)
            ReDim YP(sgb)
            For i = 0 To sgb
                XP(i) = MyLine.Points(i).X
                YP(i) = MyLine.Points(i).Y
            Next
        End Sub
        Public Sub JointTwoLinesToPolygon(ByRef X1() As Double, ByRef Y1() As Double, ByRef X2() As Double, ByRef Y2() As Double, ByRef XF() As Double, ByRef YF() As Double)
            Dim i As Integer
            Dim j As Integer
            Dim sgb As Integer
            Dim UB1 As Integer
            UB1 = X1.GetUpperBound(0)
            Dim UB2 As Integer
            UB2 = X2.GetUpperBound(0)
            ' Index of the closing point; the total point count is UB1+UB2+3.
            sgb = UB1 + 1 + UB2 + 1
            ReDim XF(sgb)
            ReDim YF(sgb)
            For i = 0 To UB1
                XF(i) = X1(i)
                YF(i) = Y1(i)
            Next
            ' Starting j at UB1 makes the first increment land on the slot right after the first
            ' line.
            j = UB1
            For i = UB2 To 0 Step -1
                j += 1
                XF(j) = X2(i)
                YF(j) = Y2(i)
            Next
            ' Repeating the first vertex closes the ring explicitly.
            XF(sgb) = XF(0)
            YF(sgb) = YF(0)
        End Sub
        ''' <summary>
        ''' Builds the band between an upper and a lower surface line. Each value in XInt is given
        ''' to Path_Insert_Xintersect for both boundary copies, so both boundaries receive the same
        ''' X positions. Both copies are then trimmed with RemoveFromPolygonCutLine against the cut
        ''' line, and finally joined into a closed ring in XPL/YPL.
        ''' </summary>
        Public Sub GenerateRegionPolygon(ByRef My_Line_Above As SurfaceLine,
                                         ByRef My_Line_Below As SurfaceLine,
                                         ByRef XCUT() As Double,
                                         ByRef YCUT() As Double,
                                         ByRef XPL() As Double,
                                         ByRef YPL() As Double,
                                         ByRef XInt() As Double)
            'XPL:X polygon
            'YPL:Y polygon
            Dim TW_X() As Double
            Dim TW_Y() As Double
            Dim BW_X() As Double
            Dim BW_Y() As Double
            ' Works on copies, so the ByRef helpers below may resize or rewrite the arrays freely.
            PassToTwoPointArray(My_Line_Above, TW_X, TW_Y)
            PassToTwoPointArray(My_Line_Below, BW_X, BW_Y)

            'INSERT X INTERESECT
            If Not XInt Is Nothing Then
                Dim i As Integer

                For i = 0 To XInt.GetUpperBound(0)
                    GeometryHelpers.Path_Insert_Xintersect(TW_X, TW_Y, XInt(i))
                    GeometryHelpers.Path_Insert_Xintersect(BW_X, BW_Y, XInt(i))
                Next
            End If
            'REMOVE CAVITIES OUT OF CUT LINE
            RemoveFromPolygonCutLine(XCUT, YCUT, TW_X, TW_Y)
            RemoveFromPolygonCutLine(XCUT, YCUT, BW_X, BW_Y)

            ' The upper line is walked forward and the lower one backward, giving a non-crossing
            ' ring when both run in the same X direction.
            JointTwoLinesToPolygon(TW_X, TW_Y, BW_X, BW_Y, XPL, YPL)
        End Sub


        ''' <summary>
        ''' Builds the lowest band, between an upper surface line and a flat elevation. The bottom
        ''' edge is a two-point horizontal segment at EL_Below that spans the first and last X of
        ''' the upper line, taken after any XInt vertices are inserted. For an upper line from X=0
        ''' to X=40 with EL_Below=-20, the bottom is (0,-20) to (40,-20).
        ''' </summary>
        Public Sub GenerateRegionPolygonOneLineWithEL(ByRef My_Line_Above As SurfaceLine,
                                                      ByRef EL_Below As Double,
                                                      ByRef XCUT() As Double,
                                                      ByRef YCUT() As Double,
                                                      ByRef XPL() As Double,
                                                      ByRef YPL() As Double,
                                                      ByRef XInt() As Double)
            'XPL:X polygon
            'YPL:Y polygon
            Dim TW_X() As Double
            Dim TW_Y() As Double
            Dim BW_X(1) As Double
            Dim BW_Y(1) As Double
            Dim g As Integer
            PassToTwoPointArray(My_Line_Above, TW_X, TW_Y)
            If Not XInt Is Nothing Then
                For g = 0 To XInt.GetUpperBound(0)
                    GeometryHelpers.Path_Insert_Xintersect(TW_X, TW_Y, XInt(g))
                Next
            End If
            ' g is reused as the upper line's last index after insertion, so the flat bottom
            ' covers any X range the inserted vertices added.
            g = TW_X.GetUpperBound(0)
            BW_X(0) = TW_X(0)
            BW_Y(0) = EL_Below
            BW_X(1) = TW_X(g)
            BW_Y(1) = EL_Below

            ' Both edges are trimmed against the cut line, so the flat bottom is clipped the same
            ' way as the upper line.
            RemoveFromPolygonCutLine(XCUT, YCUT, TW_X, TW_Y)
            RemoveFromPolygonCutLine(XCUT, YCUT, BW_X, BW_Y)

            JointTwoLinesToPolygon(TW_X, TW_Y, BW_X, BW_Y, XPL, YPL)
        End Sub

        ''' <summary>
        ''' Closes a single polyline down to a bottom elevation by appending three points: straight
        ''' down at the last X, across to the first X, and back up to the first point. For input
        ''' (0,10),(20,8) the output is (0,10),(20,8),(20,EL),(0,EL),(0,10), with upper bound sgb+3
        ''' = 4.
        ''' </summary>
        Public Sub GeneratePolygonAndBottomEL(ByRef X2B() As Double,
                                              ByRef Y2B() As Double,
                                              ByRef X2BP() As Double,
                                              ByRef Y2BP() As Double,
                                              ByRef EL_Bottom As Double)
            Dim i As Integer
            Dim sgb As Integer
            sgb = X2B.GetUpperBound(0)
            ReDim X2BP(sgb + 3)
            ReDim Y2BP(sgb + 3)
            For i = 0 To sgb
                X2BP(i) = X2B(i)
                Y2BP(i) = Y2B(i)
            Next
            X2BP(sgb + 1) = X2BP(sgb)
            Y2BP(sgb + 1) = EL_Bottom
            X2BP(sgb + 2) = X2BP(0)
            Y2BP(sgb + 2) = EL_Bottom
            X2BP(sgb + 3) = X2BP(0)
            Y2BP(sgb + 3) = Y2BP(0)
        End Sub
        ''' <summary>
        ''' Builds the top band, bounded above by the cut line itself and below by a surface line.
        ''' Only the lower line receives the XInt vertices and the trimming; the XCUT and YCUT
        ''' arrays are passed straight through as the upper edge.
        ''' </summary>
        Public Sub GeneratePolygonSurfaceAndBotSurfaceLine(ByRef XCUT() As Double,
                                                           ByRef YCUT() As Double,
                                                           ByRef My_Bottom_Survey As SurfaceLine,
                                                           ByRef XPL() As Double,
                                                           ByRef YPL() As Double,
                                                           ByRef XInt() As Double)

            'XPL:X polygon
            'YPL:Y polygon
            Dim BW_X() As Double
            ' Only the bottom line is copied, because the cut arrays are read as they are.
            Dim BW_Y() As Double
            PassToTwoPointArray(My_Bottom_Survey, BW_X, BW_Y)
            'INSERT X INTERESECT
            If Not XInt Is Nothing Then
                Dim i As Integer

                For i = 0 To XInt.GetUpperBound(0)
                    GeometryHelpers.Path_Insert_Xintersect(BW_X, BW_Y, XInt(i))
                Next
            End If

            RemoveFromPolygonCutLine(XCUT, YCUT, BW_X, BW_Y)

            JointTwoLinesToPolygon(XCUT, YCUT, BW_X, BW_Y, XPL, YPL)
        End Sub
        Public Sub DrawRegionsFromLayers(ByRef EXAMPLEgraph As System.Drawing.Graphics,
                                         ByRef SP As Integer,
                                         ByRef scLOC As GraphDrawing2.GraphSettings,
                                         ByRef gXc As Integer,
                                         ByRef gYc As Integer,
                                         ByRef designSection As SummaryTableBuilder.DesignSection,
                                         ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                         ByRef VerifyOCR As Boolean,
                                         ByRef OCR_AlphaValue As Integer)

            Dim X2BP() As Double
            Dim Y2BP() As Double
            ' One brush is recoloured for each region and disposed on both exit paths.
            Dim myBrush As New System.Drawing.SolidBrush(Drawing.Color.Orange)
            Dim BottomEL As Double = designSection.ProjectInfo.Bottom
            Dim i As Integer
            Dim IndexStratig As Integer

            'GET CUT POLYGON*************
            Dim XCUT() As Double
            Dim YCUT() As Double
            ' xBP stays Nothing in this method, so every generator call skips its X-insertion
            ' step.
            Dim xBP() As Double = Nothing

            SetGroundSurfaceArray(SP, designSection, XCUT, YCUT)

            Dim sgb As Integer
            sgb = designSection.SurfaceLines.Count - 1
            ' sgb of 0 means exactly one surface line.
            If sgb = 0 Then
                'raro
                GeneratePolygonAndBottomEL(XCUT, YCUT, X2BP, Y2BP, BottomEL)
                IndexStratig = designSection.SurfaceLines(0).ReturnMyIndex(designSection.SurfaceLines(0), SP)
                myBrush.Color = MySoils(IndexStratig).Color
                ' Color.FromArgb keeps the soil's RGB values and swaps in the alpha; it throws if
                ' OCR_AlphaValue is outside 0 to 255.
                If VerifyOCR Then
                    myBrush.Color = Drawing.Color.FromArgb(OCR_AlphaValue, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
                End If
                FillRegion(EXAMPLEgraph, myBrush, X2BP, Y2BP, scLOC, gXc, gYc)
                ' Disposed here because the early Exit Sub bypasses the disposal at the end.
                myBrush.Dispose()
                Exit Sub
            End If
            'CASO NORMAL*************
            'INITIAL LINE


            GeneratePolygonSurfaceAndBotSurfaceLine(XCUT, YCUT, designSection.SurfaceLines(1), X2BP, Y2BP, xBP)    'myFIRST:INCIAL SUPERFICIE DE FONDO
            IndexStratig = designSection.SurfaceLines(0).ReturnMyIndex(designSection.SurfaceLines(0), SP)
            myBrush.Color = MySoils(IndexStratig).Color
            If VerifyOCR Then
                myBrush.Color = Drawing.Color.FromArgb(OCR_AlphaValue, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
            End If
            FillRegion(EXAMPLEgraph, myBrush, X2BP, Y2BP, scLOC, gXc, gYc)

            ' Middle bands exist only when there are at least three surface lines.
            If sgb > 1 Then

                For i = 1 To sgb - 1

                    GenerateRegionPolygon(designSection.SurfaceLines(i), designSection.SurfaceLines(i + 1), XCUT, YCUT, X2BP, Y2BP, xBP)
                    IndexStratig = designSection.SurfaceLines(0).ReturnMyIndex(designSection.SurfaceLines(i), SP)
                    myBrush.Color = MySoils(IndexStratig).Color

                    If VerifyOCR Then
                        myBrush.Color = Drawing.Color.FromArgb(OCR_AlphaValue, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
                    End If

                    FillRegion(EXAMPLEgraph, myBrush, X2BP, Y2BP, scLOC, gXc, gYc)
                Next i
            End If
            'Y LAST REGION AND GROUND SURFACE
            GenerateRegionPolygonOneLineWithEL(designSection.SurfaceLines(sgb), BottomEL, XCUT, YCUT, X2BP, Y2BP, xBP)
            ' The last line's soil fills from that line down to the project bottom elevation.
            IndexStratig = designSection.SurfaceLines(0).ReturnMyIndex(designSection.SurfaceLines(sgb), SP)
            myBrush.Color = MySoils(IndexStratig).Color
            If VerifyOCR Then
                myBrush.Color = Drawing.Color.FromArgb(OCR_AlphaValue, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B)
            End If
            FillRegion(EXAMPLEgraph, myBrush, X2BP, Y2BP, scLOC, gXc, gYc)
            myBrush.Dispose()

        End Sub
        ''' <summary>
        ''' Converts world coordinates to pixels as X = gXc + (x - Xmin)*XScale and Y = gYc + (Ymax
        ''' - y)*YScale, so higher elevations plot higher on screen. With Xmin=0, XScale=2 and
        ''' gXc=50, x=10 maps to 70; with Ymax=20, YScale=2 and gYc=30, y=15 maps to 40. Results are
        ''' rounded to Integer pixels, chained into segments, closed and filled.
        ''' </summary>
        Public Sub FillRegion(ByRef g As System.Drawing.Graphics,
                                ByRef b As System.Drawing.Brush,
                                ByRef XPL() As Double,
                                ByRef YPL() As Double,
                                ByRef scLOC As GraphDrawing2.GraphSettings,
                                ByRef gXc As Double,
                                ByRef gYc As Double)
            Dim SG As Integer
            Dim i As Integer
            ' At least one point is needed, because index 0 seeds the first segment start.
            SG = XPL.GetUpperBound(0)
            Dim XI As Integer
            Dim YI As Integer
            Dim XF As Integer
            Dim YF As Integer
            XI = gXc + (XPL(0) - scLOC.Xmin) * scLOC.XScale
            YI = gYc + (scLOC.Ymax - YPL(0)) * scLOC.YScale
            Dim myp As New System.Drawing.Drawing2D.GraphicsPath
            For i = 1 To SG
                XF = gXc + (XPL(i) - scLOC.Xmin) * scLOC.XScale
                YF = gYc + (scLOC.Ymax - YPL(i)) * scLOC.YScale
                myp.AddLine(XI, YI, XF, YF)
                XI = XF
                YI = YF
            Next
            ' CloseFigure joins the last point back to the first, so the fill does not depend on
            ' the closing vertex that the generators add.
            myp.CloseFigure()
            g.FillPath(b, myp)
            myp.Dispose()

        End Sub
        ''' <summary>
        ''' Fills XCUT and YCUT with stage SP's LeftSurface. When HubExtraPoints is True, it also
        ''' adds a point 5% of the project width left of ProjectInfo.Left at the first elevation and
        ''' one 5% right of ProjectInfo.Right at the last elevation. With Left=0 and Right=100, the
        ''' added X values are -5 and 105. The Nothing default for the Boolean is False.
        ''' </summary>
        Public Function SetGroundSurfaceArray(ByRef SP As Integer,
                                              ByRef designSection As SummaryTableBuilder.DesignSection,
                                              ByRef XCUT() As Double,
                                              ByRef YCUT() As Double,
                                              Optional ByRef HubExtraPoints As Boolean = Nothing)
            Dim k As Integer
            Dim SG As Integer
            Dim Adder As Integer
            With designSection
                SG = .Stages(SP).LeftSurface.GetUpperBound(0)
                ' Adder shifts every copied point one slot right to make room for the leading
                ' extension.
                If HubExtraPoints Then
                    Adder = 1
                End If
                ReDim XCUT(SG + Adder)
                ReDim YCUT(SG + Adder)
                If HubExtraPoints Then
                    XCUT(0) = .ProjectInfo.Left - 0.05 * (.ProjectInfo.Right - .ProjectInfo.Left)
                    YCUT(0) = .Stages(SP).LeftSurface(0).Y
                End If
                For k = Adder To SG + Adder

                    XCUT(k) = .Stages(SP).LeftSurface(k - Adder).X
                    YCUT(k) = .Stages(SP).LeftSurface(k - Adder).Y

                Next
                ' SG now indexes the last filled slot.
                SG = SG + Adder
                If HubExtraPoints Then
                    SG = SG + 1
                    ReDim Preserve XCUT(SG), YCUT(SG)
                    k = SG
                    XCUT(k) = .ProjectInfo.Right + 0.05 * (.ProjectInfo.Right - .ProjectInfo.Left)
                    ' The trailing extension stays level with the last real point.
                    YCUT(k) = YCUT(k - 1)
                End If
            End With
        End Function
        ''' <summary>
        ''' Builds a cut line that follows the wall geometry. It takes Walls(0)'s LeftSurface, may
        ''' drop to WallBottomActive, then appends Walls(0)'s RightSurface. If UseRightWall is set,
        ''' it may drop again and then appends Walls(1)'s RightSurface, and it adds the same 5% side
        ''' extensions as SetGroundSurfaceArray. The drop points are added only when UseRT_Wall is
        ''' False and the stage's fa flag is set.
        ''' </summary>
        Public Function SetGroundSurfaceArrayBottomWallPoints(ByRef SP As Integer,
                                              ByRef designSection As SummaryTableBuilder.DesignSection,
                                              ByRef XCUT() As Double,
                                              ByRef YCUT() As Double,
                                              Optional ByRef HubExtraPoints As Boolean = Nothing)
            Dim k As Integer
            Dim SG As Integer
            Dim Adder As Integer
            Dim AdderRight As Integer
            Dim AdderBotW As Integer
            Dim AdderBotR As Integer
            With designSection
                SG = .Walls(0).Stages(SP).LeftSurface.GetUpperBound(0)
                AdderRight = .Walls(0).Stages(SP).RightSurface.GetUpperBound(0)
                If HubExtraPoints Then
                    Adder = 1
                End If
                ReDim XCUT(SG + Adder)
                ReDim YCUT(SG + Adder)
                If HubExtraPoints Then
                    XCUT(0) = .ProjectInfo.Left - 0.05 * (.ProjectInfo.Right - .ProjectInfo.Left)
                    YCUT(0) = .Walls(0).Stages(SP).LeftSurface(0).Y
                End If
                For k = Adder To SG + Adder

                    XCUT(k) = .Walls(0).Stages(SP).LeftSurface(k - Adder).X
                    YCUT(k) = .Walls(0).Stages(SP).LeftSurface(k - Adder).Y

                Next
                ' SG now indexes the last left-surface point, which the wall-bottom check below
                ' compares against.
                SG = SG + Adder
                'LEFT BOTTOM RECTA
                If .Walls(0).MyWall.UseRT_Wall = False And .Walls(0).Stages(SP).fa Then
                    'EN CASO QUE EL BOTTOM WALL SEA MENOR QUE EL SUPERFICIE Y PROFUNDA IZQUIERDA
                    If .Walls(0).Stages(SP).WallBottomActive < YCUT(SG) Then
                        'DEBEMOS AGREGAR UN PUNTO EXTRA PEGADO EN EL BOTTOM WALL
                        SG = SG + 1
                        ' When the wall bottom lies below the last left point, a vertex at the
                        ' wall's X and WallBottomActive is appended so the line steps down there.
                        ReDim Preserve XCUT(SG), YCUT(SG)
                        XCUT(SG) = .Walls(0).MyWall.X
                        YCUT(SG) = .Walls(0).Stages(SP).WallBottomActive
                    End If
                    'EN CASO QUE EL BOTTOM WALL SEA MENOR QUE EL B IZQUIERDO
                    If .Walls(0).Stages(SP).WallBottomActive < .Walls(0).Stages(SP).RightSurface(0).Y Then
                        'DEBEMOS AGREGAR UN PUNTO EXTRA PEGADO EN EL LAYER 2 IZQUIERDO
                        SG = SG + 1
                        ' A second vertex at the wall bottom, under the first RightSurface X,
                        ' makes the line run level at WallBottomActive before rising to the right
                        ' surface.
                        ReDim Preserve XCUT(SG), YCUT(SG)
                        XCUT(SG) = .Walls(0).Stages(SP).RightSurface(0).X
                        YCUT(SG) = .Walls(0).Stages(SP).WallBottomActive
                    End If
                End If
                'LAYER B IZQUIERDO*******************************************************************************
                AdderBotW = SG + 1
                SG += 1 + AdderRight
                ReDim Preserve XCUT(SG), YCUT(SG)
                Dim j As Integer
                For k = 0 To AdderRight

                    j = AdderBotW + k
                    XCUT(j) = .Walls(0).Stages(SP).RightSurface(k).X
                    YCUT(j) = .Walls(0).Stages(SP).RightSurface(k).Y

                Next
                'FINISH LEFT BOTTOM RECTA*******************************************************************************
                If .UseRightWall Then
                    ' AdderBotR is the last index of the right wall's RightSurface.
                    AdderBotR = .Walls(1).Stages(SP).RightSurface.GetUpperBound(0)
                    'RT BOTTOM RECTA
                    If .Walls(1).MyWall.UseRT_Wall = False And .Walls(1).Stages(SP).fa Then
                        'EN CASO QUE EL BOTTOM WALL SEA MENOR QUE EL B DERECHO
                        If .Walls(1).Stages(SP).WallBottomActive < .Walls(0).Stages(SP).RightSurface(AdderRight).Y Then
                            'DEBEMOS AGREGAR UN PUNTO EXTRA PEGADO EN EL LAYER 2 DERECHO
                            SG = SG + 1
                            ReDim Preserve XCUT(SG), YCUT(SG)
                            ' XCUT(SG-1) is the last point copied from Walls(0).RightSurface, so
                            ' this drop is vertical at that X.
                            XCUT(SG) = XCUT(SG - 1)
                            YCUT(SG) = .Walls(1).Stages(SP).WallBottomActive
                        End If
                        'EN CASO QUE EL BOTTOM WALL SEA MENOR QUE EL B DERECHO
                        If .Walls(1).Stages(SP).WallBottomActive < .Walls(1).Stages(SP).RightSurface(0).Y Then
                            'DEBEMOS AGREGAR UN PUNTO EXTRA PEGADO EN EL LAYER 1 DERECHO
                            SG = SG + 1
                            ReDim Preserve XCUT(SG), YCUT(SG)
                            ' A level run at the right wall's bottom ends under Walls(1)'s first
                            ' right-surface X.
                            XCUT(SG) = .Walls(1).Stages(SP).RightSurface(0).X
                            YCUT(SG) = .Walls(1).Stages(SP).WallBottomActive
                        End If
                    End If
                    'LAYER B DERECHO*******************************************************************************
                    AdderBotW = SG + 1
                    SG += 1 + AdderBotR
                    ReDim Preserve XCUT(SG), YCUT(SG)
                    For k = 0 To AdderBotR

                        j = AdderBotW + k
                        XCUT(j) = .Walls(1).Stages(SP).RightSurface(k).X
                        YCUT(j) = .Walls(1).Stages(SP).RightSurface(k).Y

                    Next
                End If
                'RIGHT ZONE B
                If HubExtraPoints Then
                    ' The trailing extension is added last so it sits beyond every wall point.
                    SG = SG + 1
                    ReDim Preserve XCUT(SG), YCUT(SG)
                    k = SG
                    XCUT(k) = .ProjectInfo.Right + 0.05 * (.ProjectInfo.Right - .ProjectInfo.Left)
                    YCUT(k) = YCUT(k - 1)
                End If
            End With
        End Function
        ''' <summary>
        ''' Returns the line's Index by default. When UseAllStages is set and StageIndexes exists,
        ''' it returns the entry for stage SP, clamped to the last entry. With three StageIndexes
        ''' (upper bound 2) and SP=5, POS is 2. A negative SP is not clamped.
        ''' </summary>
        Public Function ReturnMyIndex(ByRef MyCol As SurfaceLine,
                                      ByRef SP As Integer) As Integer
            ReturnMyIndex = MyCol.Index
            If MyCol.UseAllStages AndAlso MyCol.StageIndexes IsNot Nothing Then
                Dim POS As Integer
                POS = Math.Min(SP, MyCol.StageIndexes.GetUpperBound(0))
                ReturnMyIndex = MyCol.StageIndexes(POS)
            End If
        End Function
        Public Sub GenerateEquivalentBoringAtX(ByRef SP As Integer,
                                               ByRef ChX As Double,
                                               ByRef designSection As SummaryTableBuilder.DesignSection,
                                               ByRef MySPTBoring As BoringHelpers.Boring,
                                               ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                               ByRef CrossLine As CountryLookup.ProjectModel)

            ' Because the boring is ByRef, the caller receives the newly created instance.
            If MySPTBoring Is Nothing Then
                MySPTBoring = New BoringHelpers.Boring(True, False)
            End If
            Dim i As Integer
            Dim j As Integer
            Dim aa As Integer
            Dim sgb As Integer
            sgb = designSection.SurfaceLines.Count - 1
            Dim ELm(0) As Double
            Dim PositionInLayer(0) As Integer
            ' CrossingElevations receives the elevations where each line crosses ChX.
            Dim CrossingElevations() As Double
            Dim OCRm(0) As Double
            i = 0

            ELm(0) = designSection.SurfaceLines(i).Y_Surface(ChX)
            PositionInLayer(0) = designSection.SurfaceLines(i).ReturnMyIndex(designSection.SurfaceLines(i), SP)
            ' Only this seed OCR is floored at 1; crossing lines pass their raw OCR to
            ' InsertMultizone.
            OCRm(0) = System.Math.Max(designSection.SurfaceLines(i).OCR, 1)
            For i = 0 To sgb

                ' A False result means the line has no segment spanning ChX, so the stale
                ' CrossingElevations contents are not used.
                If Y_Line(designSection.SurfaceLines(i), ChX, CrossingElevations) Then
                    j = designSection.SurfaceLines(i).ReturnMyIndex(designSection.SurfaceLines(i), SP)
                    InsertMultizone(ELm, PositionInLayer, CrossingElevations, j, OCRm, designSection.SurfaceLines(i).OCR)
                End If
            Next i

            sgb = ELm.GetUpperBound(0)
            ' Any existing layers are discarded before the column is rebuilt.
            MySPTBoring.Layers.Clear()
            MySPTBoring.Layers.Add(New BoringHelpers.SoilLayer)
            Dim y As Double
            y = SurfaceCalculations.Y_SurfaceGeneral(SP, ChX, designSection)
            ' The top elevation can be raised to the general stage surface but is never lowered by
            ' it.
            ELm(0) = Math.Max(ELm(0), y)

            For i = 1 To sgb + 1

                aa = i - 1
                MySPTBoring.Layers.Add(New BoringHelpers.SoilLayer)
                MySPTBoring.Layers(i).EL = ELm(aa)
                MySPTBoring.Layers(i).SoilTypeIndex = PositionInLayer(aa)
                MySPTBoring.Layers(i).Ko = MySoils(PositionInLayer(aa)).KoNormallyConsolidated
                MySPTBoring.Layers(i).OCR = OCRm(aa)
                ' This replaces the normally consolidated Ko set two lines above with the
                ' OCR-adjusted value.
                MySPTBoring.Layers(i).Ko = EarthPressure.Ko_nOCR(MySoils(PositionInLayer(aa)), MySPTBoring.Layers(i).OCR)
            Next i
        End Sub
        ''' <summary>
        ''' Same column build as GenerateEquivalentBoringAtX, with two differences. The top
        ''' elevation is raised to the caller's Y_Surface rather than to the general stage surface.
        ''' Ko is left at the normally consolidated value instead of being adjusted for OCR.
        ''' </summary>
        Public Sub GenerateEquivalentBoringAtX_SpecificEL(ByRef SP As Integer,
                                               ByRef ChX As Double,
                                               ByRef designSection As SummaryTableBuilder.DesignSection,
                                               ByRef MySPTBoring As BoringHelpers.Boring,
                                               ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                               ByRef Y_Surface As Double)

            If MySPTBoring Is Nothing Then
                MySPTBoring = New BoringHelpers.Boring(True, False)
            End If
            Dim i As Integer
            Dim j As Integer
            Dim aa As Integer
            Dim sgb As Integer
            sgb = designSection.SurfaceLines.Count - 1
            Dim ELm(0) As Double
            Dim PositionInLayer(0) As Integer
            Dim CrossingElevations() As Double
            Dim OCRm(0) As Double
            i = 0

            ELm(0) = designSection.SurfaceLines(i).Y_Surface(ChX)
            PositionInLayer(0) = designSection.SurfaceLines(i).ReturnMyIndex(designSection.SurfaceLines(i), SP)
            OCRm(0) = System.Math.Max(designSection.SurfaceLines(i).OCR, 1)
            For i = 0 To sgb

                If Y_Line(designSection.SurfaceLines(i), ChX, CrossingElevations) Then
                    j = designSection.SurfaceLines(i).ReturnMyIndex(designSection.SurfaceLines(i), SP)
                    InsertMultizone(ELm, PositionInLayer, CrossingElevations, j, OCRm, designSection.SurfaceLines(i).OCR)
                End If
            Next i

            sgb = ELm.GetUpperBound(0)
            MySPTBoring.Layers.Clear()
            MySPTBoring.Layers.Add(New BoringHelpers.SoilLayer)
            Dim y As Double
            y = Y_Surface
            ELm(0) = Math.Max(ELm(0), y)

            For i = 1 To sgb + 1

                aa = i - 1
                MySPTBoring.Layers.Add(New BoringHelpers.SoilLayer)
                MySPTBoring.Layers(i).EL = ELm(aa)
                MySPTBoring.Layers(i).SoilTypeIndex = PositionInLayer(aa)
                MySPTBoring.Layers(i).Ko = MySoils(PositionInLayer(aa)).KoNormallyConsolidated
                MySPTBoring.Layers(i).OCR = OCRm(aa)
            Next i
        End Sub

        Public Sub GenerateEquivalentBoringLayerLineIndexesAtX(ByRef SP As Integer,
                                               ByRef ChX As Double,
                                               ByRef designSection As SummaryTableBuilder.DesignSection,
                                               ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                               ByRef LineIndexes() As Integer)
            Dim i As Integer
            Dim PositionInLayer As Integer

            Dim sgb As Integer
            sgb = designSection.SurfaceLines.Count - 1
            Dim QueSurface() As Double
            ReDim QueSurface(0)
            ReDim LineIndexes(0)
            Dim QueLayer() As Double
            Dim QueOCR(0) As Double
            i = 0
            QueSurface(0) = designSection.SurfaceLines(i).Y_Surface(ChX)
            LineIndexes(0) = 0
            For i = 0 To sgb
                If Y_Line(designSection.SurfaceLines(i), ChX, QueLayer) Then
                    PositionInLayer = i
                    InsertMultizone(QueSurface, LineIndexes, QueLayer, PositionInLayer, QueOCR, 1)
                End If
            Next i
        End Sub
        ''' <summary>
        ''' Collects the interpolated Y of every segment whose X range, half-open as [min,max),
        ''' contains ChX, then sorts the results with Array_Sort. For points (0,10),(10,12),(20,8)
        ''' and ChX=10, only the second segment matches, so a shared vertex is counted once. An X
        ''' equal to the line's largest X, or a vertical segment, yields no hit. Returns False with
        ''' Yii unchanged when nothing matches.
        ''' </summary>
        Public Function Y_Line(ByRef MyLine As SurfaceLine,
                                ByRef ChX As Double,
                                ByRef Yii() As Double) As Boolean
            Dim i As Integer
            Dim Min As Double
            Dim max As Double
            Dim POS As Integer
            Dim Y As Double
            Dim sgb As Integer = MyLine.Points.GetUpperBound(0)

            Y_Line = False
            POS = -1
            For i = 0 To sgb - 1

                Min = Math.Min(MyLine.Points(i).X, MyLine.Points(i + 1).X)

                max = Math.Max(MyLine.Points(i).X, MyLine.Points(i + 1).X)

                If Min <= ChX And ChX < max Then
                    POS += 1
                    ' The first hit truncates any old Yii to one slot, so only fresh values
                    ' remain.
                    ReDim Preserve Yii(POS)
                    Y = GeometryHelpers.Find_VALinBetweenX(ChX, MyLine.Points(i), MyLine.Points(i + 1))
                    Yii(POS) = Y
                    Y_Line = True
                End If
            Next i
            If Y_Line Then GeometryHelpers.Array_Sort(Yii, True)
        End Function
        ''' <summary>
        ''' Merges one line's crossing elevations into the column arrays. A single crossing goes to
        ''' SetZoneBelowEL, which also receives the OCR. Otherwise, consecutive pairs go to
        ''' InsertZone, and an odd leftover goes to SetZoneBelowEL. Three crossings (sgb=2) give
        ''' InsertZone(E0,E1) and then SetZoneBelowEL(E2); four crossings (sgb=3) give two
        ''' InsertZone calls only.
        ''' </summary>
        Public Sub InsertMultizone(ByRef ELii() As Double,
                                   ByRef LayerIndexesA() As Integer,
                                   ByRef ELiin() As Double,
                                   ByRef LayerNumber As Integer,
                                   ByRef OCRii() As Double,
                                   ByRef OCR As Double)

            Dim sgb As Integer
            Dim i As Integer
            sgb = ELiin.GetUpperBound(0)
            If sgb = 0 Then
                SetZoneBelowEL(ELii, LayerIndexesA, ELiin(0), LayerNumber, OCR, OCRii)
                Exit Sub
            End If
            ' Stepping by 2 pairs the crossings as (0,1), (2,3) and so on.
            For i = 0 To sgb - 1 Step 2
                InsertZone(ELii, LayerIndexesA, ELiin(i), ELiin(i + 1), LayerNumber)
            Next
            ' An even upper bound means an odd count, so one crossing is left unpaired.
            If GeometryHelpers.IsEven(sgb) Then
                SetZoneBelowEL(ELii, LayerIndexesA, ELiin(sgb), LayerNumber, OCR, OCRii)
            End If
        End Sub
    End Class
End Module
