Imports System.Drawing.Drawing2D

Partial Module SupportDrawingModule

    Partial Public Class BoringSectionRenderer
        ''' <summary>
        ''' Draws one support as a horizontal slab band for one stage. It builds a pixel rectangle
        ''' from the support's base offset, free length and elevation. An active slab is filled and
        ''' outlined, and its fill comes from SupportStressColor when stresses are shown. A live
        ''' load is handed to SummaryTableBuilder.DrawSurcharge as a surface surcharge. An inactive
        ''' slab becomes one thick grey line. Hatching, unbraced-length markers and labels are added
        ''' only while UnitConversions.ShowTextBoxes is off.
        ''' </summary>
        Public Shared Sub DrawFloorSlab(ByRef g As Graphics, ByRef sup As SoilReinforcement.Support, ByVal section As SectionModule.ConcreteSection, ByVal stage As Integer, ByVal originX As Integer, ByVal originY As Integer, ByRef graph As GraphDrawing2.GraphSettings, ByVal info As ProjectInfoHelper.ProjectInfo2, ByVal loadScale As Double, ByRef transparent As Boolean, ByRef alpha As Integer, ByRef showStress As Boolean, ByRef colorMode As Integer, ByRef fnt As Font)
            Dim s As String
            Dim mainX As Single
            Dim mainY As Single
            Dim secondY As Single
            Dim xLeft, yTop, xRight, yBottom As Integer
            Dim pen As New Pen(Color.DimGray)
            Dim brush As New SolidBrush(Color.DimGray)

            ' These scales turn model units into pixels, and every coordinate below is multiplied
            ' by them.
            Dim MyScaleX As Double = graph.XScale
            Dim MyScaleY As Double = graph.YScale

            Dim gx As Integer
            Dim Xmin As Double
            ' When ReverseXAxis is set, x is measured from graph.Xmax and the -1 factor makes it
            ' grow leftward. Otherwise it is measured from graph.Xmin with the factor from
            ' BinaryResources. The other support drawers below use the same pattern.
            If Not graph.ReverseXAxis Then
                gx = BinaryResources.GetInt(0)
                Xmin = graph.Xmin
            Else
                gx = -1
                Xmin = graph.Xmax
            End If
            Dim gy As Integer
            Dim Ymin As Double
            ' The vertical direction is chosen by DrawCurve. When it is set, y is measured from
            ' graph.Ymax with factor -1.
            If Not graph.DrawCurve Then
                gy = BinaryResources.GetInt(0)
                Ymin = graph.Ymin
            Else
                gy = -1
                Ymin = graph.Ymax
            End If

            ' The section height is divided by info.Scale, scaled to pixels and truncated by CInt.
            ' The minimum applied below keeps a very thin section visible as a band, and that
            ' minimum depends on whether text boxes are shown.
            Dim slabHeight As Integer = CInt(section.Height / info.Scale * MyScaleY)
            If Not UnitConversions.ShowTextBoxes Then
                slabHeight = Math.Max(slabHeight, BinaryResources.GetInt(19))
            Else
                slabHeight = Math.Max(slabHeight, BinaryResources.GetInt(2))
            End If

            ' The angle test decides which side of BaseOffset the slab lies on. Otherwise the slab
            ' runs from BaseOffset by Lfree to the right; on this branch it ends at BaseOffset.
            ' Example on a reversed axis (gx = -1): Xmax = 10, BaseOffset = 2, Lfree = 5, XScale =
            ' 10, originX = 50 gives xLeft = 50 + (2 - 10) * -1 * 10 = 130 and xRight = 80. So
            ' xRight can lie left of xLeft.
            If sup.Angle <> BinaryResources.GetDouble(8) Then
                xLeft = CInt(originX + (sup.BaseOffset - Xmin) * gx * MyScaleX)
                ' yTop is raised by a fraction of slabHeight, so the band straddles the elevation
                ' line instead of hanging below it.
                yTop = CInt(originY + (sup.Elevation - Ymin) * gy * MyScaleY - slabHeight / BinaryResources.GetDouble(11))
                xRight = CInt(originX + (sup.BaseOffset + sup.Lfree - Xmin) * gx * MyScaleX)
            Else
                xLeft = CInt(originX + (sup.BaseOffset - sup.Lfree - Xmin) * gx * MyScaleX)
                yTop = CInt(originY + (sup.Elevation - Ymin) * gy * MyScaleY - slabHeight / BinaryResources.GetDouble(11))
                xRight = CInt(originX + (sup.BaseOffset - Xmin) * gx * MyScaleX)
            End If

            ' yBottom is only used to find the vertical middle of the slab for the prestress and
            ' stress labels.
            yBottom = yTop + slabHeight

            ' These are the defaults for the inactive look. Transparency swaps in the alpha value
            ' and keeps the RGB, and the same idiom repeats wherever a colour is replaced.
            pen.Color = Color.DimGray
            pen.DashStyle = BinaryResources.GetInt(0)
            If transparent Then
                pen.Color = Color.FromArgb(alpha, pen.Color.R, pen.Color.G, pen.Color.B)
                brush.Color = Color.FromArgb(alpha, brush.Color.R, brush.Color.G, brush.Color.B)
            End If

            ' In an active stage the slab gets a black outline and the section colour. The alpha
            ' is applied again because both colours were just overwritten. A stress colour set
            ' afterwards bypasses that alpha step.
            If sup.IsActive(stage) Then
                pen.DashStyle = BinaryResources.GetInt(1)
                pen.Color = Color.Black
                pen.Width = BinaryResources.GetFloat(0)
                brush.Color = section.MyColor
                If transparent Then
                    pen.Color = Color.FromArgb(alpha, pen.Color.R, pen.Color.G, pen.Color.B)
                    brush.Color = Color.FromArgb(alpha, brush.Color.R, brush.Color.G, brush.Color.B)
                End If
                If showStress Then brush.Color = SupportStressColor(sup, stage, BinaryResources.GetInt(0), colorMode)
                g.FillRectangle(brush, xLeft, yTop, xRight - xLeft, slabHeight)
                g.DrawRectangle(pen, xLeft, yTop, xRight - xLeft, slabHeight)
            End If

            ' Because this is And rather than AndAlso, LiveLoads(stage) is read even when the
            ' support is inactive. A temporary Surcharge is built so that the shared surcharge
            ' drawer can show the live load.
            If sup.IsActive(stage) And sup.LiveLoads(stage) > BinaryResources.GetDouble(8) Then
                Dim surchg As New SurchargeCalculations.Surcharge
                ' RedimStages must run before Stages(stage) is indexed in the lines below.
                surchg.RedimStages(stage)
                surchg.IsSurface = BinaryResources.GetInt(1)
                surchg.Stages(stage).IsActive = BinaryResources.GetInt(0)
                surchg.X1 = sup.BaseOffset
                ' X2 is BaseOffset minus the horizontal projection of Lfree along the support
                ' angle, so the load spans the slab's footprint.
                surchg.X2 = sup.BaseOffset - Math.Cos(sup.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * sup.Lfree
                Try
                    ' The load line is lifted above the elevation by a fixed pixel distance that
                    ' is converted to model units through YScale. If the expression throws, a
                    ' fixed model offset is used instead.
                    surchg.Stages(stage).Z2 = sup.Elevation + BinaryResources.GetDouble(60) / MyScaleY
                Catch ex As Exception
                    surchg.Stages(stage).Z2 = sup.Elevation + BinaryResources.GetDouble(9)
                End Try

                ' Z1 equals Z2 and qZ1 equals qZ2, which makes the surcharge a level, uniform band
                ' whose intensity is the stage's live load.
                surchg.Stages(stage).Z1 = surchg.Stages(stage).Z2
                surchg.Stages(stage).qZ1 = sup.LiveLoads(stage)
                surchg.Stages(stage).qZ2 = sup.LiveLoads(stage)
                SummaryTableBuilder.DrawSurcharge(g, surchg, stage, originX, originY, graph,
                                   info, loadScale, transparent, alpha, fnt, Color.DarkGreen)
            End If

            ' An inactive support is shown as one line whose pen width equals slabHeight. It is
            ' drawn on the elevation line itself, which is why yTop is recomputed without the
            ' offset.
            If Not sup.IsActive(stage) Then
                pen.Width = slabHeight
                pen.DashStyle = BinaryResources.GetInt(0)
                yTop = CInt(originY + (sup.Elevation - Ymin) * gy * MyScaleY)
                g.DrawLine(pen, xLeft, yTop, xRight, yTop)
            End If

            ' One path is reused for every hatching triangle. It is reset after each fill so the
            ' triangles do not pile up into a single path.
            Dim path As New GraphicsPath

            If Not UnitConversions.ShowTextBoxes Then
                If sup.IsActive(stage) Then
                    pen.Width = BinaryResources.GetFloat(0)
                    pen.Color = Color.Black
                    brush.Color = Color.LightGray
                    If transparent Then
                        pen.Color = Color.FromArgb(alpha, pen.Color.R, pen.Color.G, pen.Color.B)
                        brush.Color = Color.FromArgb(alpha, brush.Color.R, brush.Color.G, brush.Color.B)
                    End If
                    ' Triangles start one fixed step inside xLeft and repeat at that step. They
                    ' stop a margin before xRight, so a short slab may get none.
                    Dim e1 As Integer = xLeft + BinaryResources.GetInt(42)
                    Dim e2 As Integer = BinaryResources.GetInt(0)
                    Do While e1 <= xRight - BinaryResources.GetInt(21)
                        e2 = CInt(e2 / BinaryResources.GetDouble(3))
                        Dim y As Integer = yTop + BinaryResources.GetInt(15) + BinaryResources.GetInt(0) * e2
                        ' Three joined lines outline each triangle, which is then filled light
                        ' grey and outlined in black.
                        path.AddLine(e1, y, e1 + BinaryResources.GetInt(15), y)
                        path.AddLine(e1 + BinaryResources.GetInt(15), y, e1 - BinaryResources.GetInt(3), y + BinaryResources.GetInt(2) * e2)
                        path.AddLine(e1 - BinaryResources.GetInt(3), y + BinaryResources.GetInt(2) * e2, e1, y)
                        g.FillPath(brush, path)
                        g.DrawPath(pen, path)
                        path.Reset()

                        e1 = e1 + BinaryResources.GetInt(42)

                    Loop

                End If

                'lateral unbraced length
                If sup.UseCustomUnbraced And sup.IsActive(stage) Then

                    pen.Color = Color.Green
                    pen.Width = BinaryResources.GetFloat(2)
                    If transparent Then pen.Color = Color.FromArgb(alpha, pen.Color.R, pen.Color.G, pen.Color.B)
                    Dim eLu As Double
                    ' eLu is the pixel spacing between unbraced-length markers, taken from LuV.
                    ' The Math.Max in the loop keeps the step at or above the same resource bound.
                    ' The loop counts up from xLeft to xRight, so it draws only when xRight is at
                    ' least xLeft.
                    If xRight > xLeft Then eLu = Math.Max(sup.LuV, BinaryResources.GetDouble(9)) * MyScaleX Else eLu = -sup.LuV * MyScaleX
                    ' Markers sit on the slab's bottom edge, with each circle at mainY and its
                    ' tick line GetFloat(4) pixels lower.
                    mainY = yTop + slabHeight
                    secondY = mainY + BinaryResources.GetFloat(4)
                    For xc As Integer = xLeft To xRight Step CInt(Math.Max(eLu, BinaryResources.GetDouble(9)))
                        g.DrawEllipse(pen, xc - BinaryResources.GetInt(2), mainY, BinaryResources.GetFloat(4), BinaryResources.GetFloat(4)) 'circle
                        g.DrawLine(pen, xc - BinaryResources.GetInt(16), secondY, xc + BinaryResources.GetInt(16), secondY) 'line
                    Next
                End If

                If sup.IsPrestressed(stage) And sup.IsActive(stage) Then
                    ' The prestress is shown per unit spacing, rounded, and followed by the
                    ' Material and Panel unit text. If Spacing is zero, Double division gives
                    ' Infinity or NaN, and that is printed as text.
                    s = "" & Math.Round(sup.Prestress(stage) / sup.Spacing, BinaryResources.GetInt(0)) & "" & info.Material & "" & info.Panel
                    ' The label is roughly centred by taking a per-character width estimate away
                    ' from the slab's horizontal midpoint.
                    mainX = (xLeft + xRight) / BinaryResources.GetDouble(11) - s.Length * BinaryResources.GetInt(16)
                    mainY = (yTop + yBottom) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(95)
                    brush.Color = Color.Black
                    g.DrawString(s, fnt, brush, mainX, mainY)
                End If
            End If
            'Code verification
            If showStress And sup.IsActive(stage) Then
                ' The last assignment wins. StressCheck(stage) is the default, StressCheckMax
                ' replaces it when IsMetric is set, and ForceFactorA replaces both when IsSolving
                ' is set.
                s = "" & Math.Round(sup.StressCheck(stage), BinaryResources.GetInt(2))
                If UnitConversions.IsMetric Then s = "" & Math.Round(sup.StressCheckMax, BinaryResources.GetInt(2))
                If UnitConversions.IsSolving Then s = "" & Math.Round(sup.ForceFactorA, BinaryResources.GetInt(2))

                mainX = (xLeft + xRight) / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(96)
                ' The label is placed right of the slab centre and raised by its measured height,
                ' so it sits above the midline.
                mainY = (yTop + yBottom) / BinaryResources.GetDouble(11) - g.MeasureString(s, fnt, BinaryResources.GetInt(44)).ToSize.Height - BinaryResources.GetDouble(11)
                brush.Color = Color.Black
                g.DrawString(s, fnt, brush, mainX, mainY)
            End If
        End Sub
        ''' <summary>
        ''' Draws the shear diagram (blue p2) and the moment diagram (green p1) along a slab for one
        ''' stage, with every force divided by Spacing. The whole body is skipped when
        ''' UseCustomUnbraced is set. Both diagrams use sampled arrays xd, vd and md built from the
        ''' end shears, the end moments and a uniform load.
        ''' </summary>
        Public Shared Sub DrawFloorSlabMoments(ByRef g As Graphics, ByRef section As SectionModule.ConcreteSection, ByRef sup As SoilReinforcement.Support, ByRef stage As Integer, _
                                    ByVal originX As Integer, ByVal originY As Integer, ByRef graph As GraphDrawing2.GraphSettings, ByVal info As ProjectInfoHelper.ProjectInfo2, _
                                    ByVal momentScale As Double, ByRef transparent As Boolean, ByRef alpha As Integer, _
                                    ByRef showStress As Boolean, ByRef colorMode As Integer, ByRef fnt As Font, _
                                    ByRef showMoments As Boolean, ByRef showShear As Boolean, ByRef shearScale As Double)

            Dim x1, x2, y1, y2 As Integer
            Dim brush As SolidBrush = New SolidBrush(Color.Black)
            Dim p1 As Pen = New Pen(Color.DarkGreen)
            Dim p2 As Pen = New Pen(Color.DarkBlue)
            Dim MyScaleX As Double = graph.XScale
            Dim MyScaleY As Double = graph.YScale
            Dim a_end As Double
            Dim a_start As Double
            Dim M_right As Double
            Dim M_left As Double
            Dim MySlabS As Double
            Dim Xtmp As Double

            ' End shears come from AdhesionFactors and AuxValue6, end moments from LeftMoments and
            ' RightMoments, and the peak from MomentsPrimary.
            a_start = sup.AdhesionFactors(stage) / sup.Spacing
            a_end = sup.AuxValue6(stage) / sup.Spacing
            M_left = sup.LeftMoments(stage) / sup.Spacing
            M_right = sup.RightMoments(stage) / sup.Spacing
            Dim M_max As Double = sup.MomentsPrimary(stage) / sup.Spacing

            ' When MomentEffective equals the reference value, the ends are treated as moment-free
            ' and both end moments are zeroed.
            If sup.MomentEffective = BinaryResources.GetDouble(8) Then
                M_left = BinaryResources.GetDouble(8)
                M_right = BinaryResources.GetDouble(8)
            End If

            If Not sup.UseCustomUnbraced Then
                ' MySlabS is the uniform load, equal to the sum of the end shears over the free
                ' length. For example, a_start = 10, a_end = 10 and Lfree = 4 give 5 per unit
                ' length.
                MySlabS = (a_start + a_end) / sup.Lfree

                'If support has no moment, attracted moment is statically equivalent:

                If sup.MomentEffective = BinaryResources.GetDouble(8) Then
                    ' With no end moments, the load is worked back from M_max and Lfree. The
                    ' matching end shear is derived from it, and the sign is flipped for the angle
                    ' tested below.
                    MySlabS = BinaryResources.GetDouble(93) * M_max / (sup.Lfree ^ BinaryResources.GetDouble(11))
                    a_start = MySlabS * sup.Lfree / BinaryResources.GetDouble(11) 'V-shaped moment
                    a_end = a_start
                    If sup.Angle = BinaryResources.GetDouble(8) Then
                        MySlabS = BinaryResources.GetDouble(93) * M_max / (sup.Lfree ^ BinaryResources.GetDouble(11))
                        a_start = -MySlabS * sup.Lfree / BinaryResources.GetDouble(11) 'V-shaped moment
                        a_end = a_start
                    End If
                End If

                ' The span is cut into m segments, and the arrays are written and read at indices
                ' up to m.
                Dim m As Integer = BinaryResources.GetInt(19)

                Dim xd(m + BinaryResources.GetInt(0) - 1) As Double
                Dim md(m + BinaryResources.GetInt(0) - 1) As Double
                Dim vd(m + BinaryResources.GetInt(0) - 1) As Double
                ' dx is the horizontal step per segment, -Lfree * cos(angle) / m. When the cosine
                ' is positive the nodes run leftward from BaseOffset.
                Dim dx As Double = -sup.Lfree * Math.Cos(sup.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / m
                For idx As Integer = BinaryResources.GetInt(1) To m Step BinaryResources.GetInt(0)

                    xd(idx) = sup.BaseOffset + dx * idx
                    ' Shear falls linearly by MySlabS per unit distance. Moment is a parabola in
                    ' the same distance that starts from M_left.
                    vd(idx) = a_start - MySlabS * dx * idx
                    md(idx) = M_left + (BinaryResources.GetDouble(11) * a_start - MySlabS * dx * idx) * dx * idx / BinaryResources.GetDouble(11)
                Next
                ' The last ordinate is forced to M_right, so the curve ends exactly on the stored
                ' right-end moment.
                md(m) = M_right
                If (M_left = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) Or (M_right = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) Then

                    If M_left <> M_right Then
                        ' The peak position is the share of the span given by a_start / (a_start +
                        ' a_end). For example, a_start = 6, a_end = 2 and Lfree = 8 give 6 along
                        ' the span. That distance is then projected horizontally from BaseOffset.
                        Xtmp = a_start / (a_start + a_end) * sup.Lfree
                        Xtmp = sup.BaseOffset + Xtmp * Math.Cos(-sup.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        For idx As Integer = BinaryResources.GetInt(1) To m - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            If Xtmp > xd(idx) And (Not Xtmp <= xd(idx + BinaryResources.GetInt(0))) = CBool(BinaryResources.GetInt(1)) Then
                                ' At the first node pair that passes the test, node idx + 1 is
                                ' moved onto the peak and given M_max. The curve then passes
                                ' through the value that the label reports.
                                xd(idx + BinaryResources.GetInt(0)) = Xtmp
                                md(idx + BinaryResources.GetInt(0)) = sup.MomentsPrimary(stage) / sup.Spacing
                                Exit For
                            End If
                        Next
                    Else
                        ' With equal end moments the label position is taken from the first and
                        ' last node positions.
                        Xtmp = (xd(BinaryResources.GetInt(1)) + xd(m)) / BinaryResources.GetDouble(11)
                    End If
                Else
                    Xtmp = (xd(BinaryResources.GetInt(1)) + xd(m)) / BinaryResources.GetDouble(11)
                End If

                ' The baseline is measured down from graph.Ymax, and x from graph.Xmin. Unlike
                ' DrawFloorSlab, this does not use ReverseXAxis or DrawCurve.
                Dim MySlabZ As Double = sup.Elevation
                If showShear Then
                    Try
                        ' Shear is plotted upward (subtracted) at shearScale. The polyline starts
                        ' with a vertical line from the baseline, joins node to node, and closes
                        ' back to the baseline. Any exception abandons the rest of the diagram
                        ' silently.
                        y1 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY - vd(BinaryResources.GetInt(1)) * shearScale)
                        x1 = CInt(originX + (xd(BinaryResources.GetInt(1)) - graph.Xmin) * MyScaleX)
                        x2 = x1

                        y2 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY)
                        g.DrawLine(p2, x1, y1, x2, y2)

                        For idx As Integer = BinaryResources.GetInt(0) To m Step BinaryResources.GetInt(0)
                            y2 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY - vd(idx) * shearScale)
                            x2 = CInt(originX + (xd(idx) - graph.Xmin) * MyScaleX)
                            g.DrawLine(p2, x1, y1, x2, y2)
                            x1 = x2
                            y1 = y2
                        Next

                        x2 = x1
                        y2 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY)
                        g.DrawLine(p1, x1, y1, x2, y2)
                    Catch ex As Exception

                    End Try

                    ' End-shear labels appear only with ShowMeshLines and only where the source
                    ' shear is non-zero. They are rounded to info.Flags digits, and the right
                    ' label is right-aligned by taking away its measured width.
                    If UnitConversions.ShowMeshLines Then
                        Try
                            Dim txtMsg As String = "" & info.Material & "" & info.Panel

                            If sup.AdhesionFactors(stage) <> BinaryResources.GetDouble(8) Then
                                y1 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY - vd(BinaryResources.GetInt(1)) * shearScale - BinaryResources.GetDouble(97))
                                x1 = CInt(originX + (xd(BinaryResources.GetInt(1)) - graph.Xmin) * MyScaleX)
                                g.DrawString("" & Math.Round(vd(BinaryResources.GetInt(1)), info.Flags) & txtMsg, fnt, brush, x1, y1)
                            End If
                            If sup.AuxValue6(stage) <> BinaryResources.GetDouble(8) Then
                                y1 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY - vd(m) * shearScale + BinaryResources.GetDouble(97))
                                x1 = CInt(originX + (xd(m) - graph.Xmin) * MyScaleX)
                                Dim s As String = "" & Math.Round(vd(m), info.Flags) & txtMsg
                                x1 = x1 - g.MeasureString(s, fnt, BinaryResources.GetInt(45)).ToSize.Width
                                g.DrawString(s, fnt, brush, x1, y1)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If

                If showMoments Then
                    Try
                        ' Moment is plotted downward (added) at momentScale, with the same
                        ' closed-polyline shape as the shear diagram.
                        y1 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY + md(BinaryResources.GetInt(1)) * momentScale)
                        x1 = CInt(originX + (xd(BinaryResources.GetInt(1)) - graph.Xmin) * MyScaleX)
                        x2 = x1
                        y2 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY)
                        g.DrawLine(p1, x1, y1, x2, y2)
                        For idx As Integer = BinaryResources.GetInt(0) To m Step BinaryResources.GetInt(0)
                            y2 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY + md(idx) * momentScale)
                            x2 = CInt(originX + (xd(idx) - graph.Xmin) * MyScaleX)
                            g.DrawLine(p1, x1, y1, x2, y2)
                            x1 = x2
                            y1 = y2
                        Next
                        x2 = x1
                        y2 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY)
                        g.DrawLine(p1, x1, y1, x2, y2)
                    Catch ex As Exception

                    End Try

                    If UnitConversions.ShowMeshLines Then
                        Try
                            Dim s As String
                            ' Moment labels take their unit text from Packaging and Panel, while
                            ' shear labels use Material.
                            Dim t1 As String = "" & info.Packaging & "" & info.Panel
                            If M_left <> BinaryResources.GetDouble(8) Then
                                y1 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY + md(BinaryResources.GetInt(1)) * momentScale - BinaryResources.GetDouble(85))
                                x1 = CInt(originX + (xd(BinaryResources.GetInt(1)) - graph.Xmin) * MyScaleX)
                                g.DrawString("" & Math.Round(M_left, info.Flags) & t1, fnt, brush, x1, y1)
                            End If
                            If M_right <> BinaryResources.GetDouble(8) Then
                                y1 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY + md(m) * momentScale - BinaryResources.GetDouble(85))
                                x1 = CInt(originX + (xd(m) - graph.Xmin) * MyScaleX)
                                s = "" & Math.Round(M_right, info.Flags) & t1
                                x1 = x1 - g.MeasureString(s, fnt, BinaryResources.GetInt(45)).ToSize.Width
                                g.DrawString(s, fnt, brush, x1, y1)
                            End If
                            If sup.MomentsPrimary(stage) <> BinaryResources.GetDouble(8) Then
                                ' M_max is read again from MomentsPrimary, so the label shows the
                                ' stored peak. It sits at Xtmp, centred on its measured width and
                                ' pushed below the curve.
                                M_max = sup.MomentsPrimary(stage) / sup.Spacing
                                y1 = CInt(originY + (graph.Ymax - MySlabZ) * MyScaleY + M_max * momentScale + BinaryResources.GetDouble(85))
                                x1 = CInt(originX + (Xtmp - graph.Xmin) * MyScaleX)
                                s = "" & Math.Round(M_max, info.Flags) & t1
                                x1 = CInt(x1 - g.MeasureString(s, fnt, BinaryResources.GetInt(45)).ToSize.Width / BinaryResources.GetDouble(11))
                                g.DrawString(s, fnt, brush, x1, y1)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        End Sub

    End Class

End Module
