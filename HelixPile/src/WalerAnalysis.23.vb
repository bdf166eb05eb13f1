Option Explicit On
Option Strict On


Imports System.Drawing.Drawing2D
Imports V = HelixPile.My.Resources.Language_Resource_Manager

Partial Module WalerAnalysis

    Partial Public Class Waler
        ''' <summary>
        ''' This shared string table supplies the pieces pm and pn that GetSectionDescription joins
        ''' into section text.
        ''' </summary>
        Private Shared ReadOnly pl As New PlStringTable




        Public Const FixPointAboveWaler As Integer = -1, BackwardDirection As Integer = 0
        ''' <summary>
        ''' The shear diagram takes the stage's end shears VI and VJ from Me.Results and draws them
        ''' through Draw_Along_Points, labelled with units.Material.
        ''' </summary>
        Public Sub Draw_Waler_Shears(ByRef gr As System.Drawing.Graphics, ByVal stage As Integer, ByRef walerRes As AnalysisData, ByVal graph As GraphDrawing2.GraphSettings, ByVal valueScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef fillBrush As System.Drawing.SolidBrush, ByRef offset As Double, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef plotValues As Boolean)
            Dim CursorPen As Pen = System.Drawing.Pens.Black
            Draw_Along_Points(gr, Me.Results, graph, valueScale, originX, originY, fillBrush, CursorPen, offset, Me.Results.RES(stage).VI, Me.Results.RES(stage).VJ, units.Style, units.Material, True, plotValues)
        End Sub

        ' The moment and displacement diagrams along the waler, drawn as the shear one is: the
        ' values at both ends of each element (MI/MJ, DYI/DYJ), labelled in the moment and length
        ' units.
        Public Sub Draw_Waler_Moments(ByRef gr As System.Drawing.Graphics, ByVal stage As Integer, ByRef walerRes As AnalysisData, ByVal graph As GraphDrawing2.GraphSettings, ByVal valueScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef fillBrush As System.Drawing.SolidBrush, ByRef offset As Double, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef plotValues As Boolean)
            Dim CursorPen As Pen = System.Drawing.Pens.Black
            Draw_Along_Points(gr, Me.Results, graph, valueScale, originX, originY, fillBrush, CursorPen, offset, Me.Results.RES(stage).MI, Me.Results.RES(stage).MJ, units.Style, units.Packaging, True, plotValues)
        End Sub
        Public Sub Draw_Waler_Displacements(ByRef gr As System.Drawing.Graphics, ByVal stage As Integer, ByRef walerRes As AnalysisData, ByVal graph As GraphDrawing2.GraphSettings, ByVal valueScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef fillBrush As System.Drawing.SolidBrush, ByRef offset As Double, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef plotValues As Boolean)
            Dim CursorPen As Pen = System.Drawing.Pens.Black
            Draw_Along_Points(gr, Me.Results, graph, valueScale, originX, originY, fillBrush, CursorPen, offset, Me.Results.RES(stage).DYI, Me.Results.RES(stage).DYJ, units.Style, units.Panel, True, plotValues)
        End Sub

        ''' <summary>
        ''' The axial-force diagram uses PI and PJ and the same units.Material label as the shear
        ''' diagram.
        ''' </summary>
        Public Sub Draw_Waler_Axial(ByRef gr As System.Drawing.Graphics, ByVal stage As Integer, ByRef walerRes As AnalysisData, ByVal graph As GraphDrawing2.GraphSettings, ByVal valueScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef fillBrush As System.Drawing.SolidBrush, ByRef offset As Double, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef plotValues As Boolean)
            Dim CursorPen As Pen = System.Drawing.Pens.Black
            Draw_Along_Points(gr, Me.Results, graph, valueScale, originX, originY, fillBrush, CursorPen, offset, Me.Results.RES(stage).PI, Me.Results.RES(stage).PJ, units.Style, units.Material, True, plotValues)
        End Sub
        ''' <summary>
        ''' The line-load diagram uses the stage's WeightI and WeightJ values, labelled with
        ''' units.Pigment.
        ''' </summary>
        Public Sub Draw_Waler_LineLoad(ByRef gr As System.Drawing.Graphics, ByVal stage As Integer, ByRef walerRes As AnalysisData, ByVal graph As GraphDrawing2.GraphSettings, ByVal valueScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef fillBrush As System.Drawing.SolidBrush, ByRef offset As Double, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef plotValues As Boolean)
            Dim CursorPen As Pen = System.Drawing.Pens.Black
            Draw_Along_Points(gr, Me.Results, graph, valueScale, originX, originY, fillBrush, CursorPen, offset, Me.Results.RES(stage).WeightI, Me.Results.RES(stage).WeightJ, units.Style, units.Pigment, True, plotValues)
        End Sub

        ''' <summary>
        ''' One leader with its rounded value is drawn at each joint whose QL differs from
        ''' BinaryResources.GetDouble(8). The leader's length is QL × valueScale, and its direction
        ''' is set by the waler angle.
        ''' </summary>
        Public Sub Draw_Waler_PointLoads(ByRef gr As System.Drawing.Graphics, ByVal stage As Integer, ByRef walerRes As AnalysisData, ByVal graph As GraphDrawing2.GraphSettings, ByVal valueScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef loadPen As System.Drawing.Pen, ByRef offset As Double, ByRef units As ProjectInfoHelper.ProjectInfo2)
            Dim PointLoadFont As New System.Drawing.Font("Tahoma", BinaryResources.GetFloat(4), System.Drawing.FontStyle.Regular)
            Dim ColumnBrush_Right As New SolidBrush(Color.Black)
            Dim X0 As Double, Y0 As Double, P As Double
            Dim i3 As Integer, i2 As Integer
            Dim Xs As Double = graph.XScale, Ys As Double = graph.YScale
            Dim GP As New GraphicsPath

            Try

                ' The QL upper bound sets the joint count, so walerRes.CoordX and CoordY must have
                ' at least as many entries as QL.
                i3 = Me.Results.RES(stage).QL.GetUpperBound(0)
                ' The angle runs from the last joint to the first, plus a constant from
                ' BinaryResources. It sets the direction of both the baseline offset and the
                ' plotted values.
                Dim WalerAngleX As Double = FindAnglefromX(walerRes.CoordX(i3), walerRes.CoordY(i3), walerRes.CoordX(0), walerRes.CoordY(0))

                WalerAngleX += BinaryResources.GetDouble(12)
                For i2 = 0 To i3
                    If Not Me.Results.RES(stage).QL(i2) = BinaryResources.GetDouble(8) Then
                        ' World-to-screen mapping: X = originX + (x − Xmin) × Xs and Y = originY +
                        ' (Ymax − y) × Ys, so larger y plots higher. For example, x = 3, Xmin = 0,
                        ' Xs = 10 and originX = 50 give X = 80 before the offset.
                        Y0 = originY + (graph.Ymax - walerRes.CoordY(i2)) * Ys + offset * Math.Sin(WalerAngleX) * Ys
                        X0 = originX + (walerRes.CoordX(i2) - graph.Xmin) * Xs - offset * Math.Cos(WalerAngleX) * Xs
                        P = (Me.Results.RES(stage).QL(i2) * valueScale)
                        DrawLeaderTo(gr, X0, Y0, P, WalerAngleX, BinaryResources.GetDouble(85), BinaryResources.GetDouble(8), CStr(Math.Round(Me.Results.RES(stage).QL(i2), units.Style)), loadPen, PointLoadFont, BinaryResources.GetDouble(60))
                    End If
                Next


            Catch ex As Exception

            End Try

        End Sub

        Public Sub Draw_Along_Points(ByRef gr As System.Drawing.Graphics, ByRef walerRes As AnalysisData, ByVal graph As GraphDrawing2.GraphSettings, ByVal valueScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef fillBrush As System.Drawing.SolidBrush, ByVal outlinePen As System.Drawing.Pen, ByRef offset As Double, ByRef valuesI() As Double, ByRef valuesJ() As Double, ByVal decimals As Integer, ByVal unitLabel As String, ByRef showAllValues As Boolean, ByVal plotValues As Boolean)
            Dim TextFont As New Font("Tahoma", BinaryResources.GetFloat(5), System.Drawing.FontStyle.Regular)
            Dim SectionBrush As New SolidBrush(System.Drawing.Color.Black)
            Dim ColumnBrush_Right As New SolidBrush(Color.Black)
            Dim X0 As Integer, X1 As Integer, Y0 As Integer, Y1 As Integer
            Dim Xn As Integer, Yn As Integer
            Dim i3 As Integer, i2 As Integer, i1 As Integer
            Dim Xs As Double = graph.XScale, Ys As Double = graph.YScale
            Dim GP As New GraphicsPath

            Try
                ' The joint count comes from valuesI. valuesJ, CoordX and CoordY need at least
                ' that many entries, or the exception ends the drawing and nothing is filled.
                i3 = valuesI.GetUpperBound(0)
                Dim WalerAngleX As Double = FindAnglefromX(walerRes.CoordX(i3), walerRes.CoordY(i3), walerRes.CoordX(0), walerRes.CoordY(0))
                WalerAngleX += BinaryResources.GetDouble(12)

                i1 = 0
                ' The first point is joint 0 on the baseline, shifted only by offset scaled by Xs
                ' and Ys.
                Y1 = CInt(originY + (graph.Ymax - walerRes.CoordY(i1)) * Ys + offset * Math.Sin(WalerAngleX) * Ys)
                X1 = CInt(originX + (walerRes.CoordX(i1) - graph.Xmin) * Xs - offset * Math.Cos(WalerAngleX) * Xs)
                For i2 = 0 To i3
                    ' The value is added along the waler angle in screen units. valueScale is
                    ' applied directly, unlike the offset term, which is scaled by Xs and Ys.
                    Y0 = CInt(originY + (graph.Ymax - walerRes.CoordY(i2)) * Ys + valuesI(i2) * valueScale * Math.Sin(WalerAngleX) + offset * Math.Sin(WalerAngleX) * Ys)
                    X0 = CInt(originX + (walerRes.CoordX(i2) - graph.Xmin) * Xs - valuesI(i2) * valueScale * Math.Cos(WalerAngleX) - offset * Math.Cos(WalerAngleX) * Xs)
                    GP.AddLine(X1, Y1, X0, Y0)

                    Yn = CInt(originY + (graph.Ymax - walerRes.CoordY(i2)) * Ys + valuesJ(i2) * valueScale * Math.Sin(WalerAngleX) + offset * Math.Sin(WalerAngleX) * Ys)
                    Xn = CInt(originX + (walerRes.CoordX(i2) - graph.Xmin) * Xs - valuesJ(i2) * valueScale * Math.Cos(WalerAngleX) - offset * Math.Cos(WalerAngleX) * Xs)
                    GP.AddLine(X0, Y0, Xn, Yn)
                    ' The J point becomes the start of the next joint's line, which keeps the
                    ' polygon continuous.
                    X1 = Xn
                    Y1 = Yn
                Next

                ' The path returns to the baseline at the last joint. CloseFigure then joins it
                ' back to the starting baseline point of joint 0.
                i2 = i3
                Y1 = CInt(originY + (graph.Ymax - walerRes.CoordY(i2)) * Ys + offset * Math.Sin(WalerAngleX) * Ys)
                X1 = CInt(originX + (walerRes.CoordX(i2) - graph.Xmin) * Xs - offset * Math.Cos(WalerAngleX) * Xs)
                GP.AddLine(X0, Y0, X1, Y1)

                GP.CloseFigure()
                ' The fill colour comes from ReturnColor, using ShowGridNumbers, the larger of
                ' CutoffDepth and a resource value, and the caller's colour. A separate brush is
                ' used, so fillBrush itself is not changed.
                i1 = CInt(Math.Max(UnitConversions.CutoffDepth, BinaryResources.GetDouble(288)))
                SectionBrush.Color = ReturnColor(UnitConversions.ShowGridNumbers, i1, fillBrush.Color)
                gr.FillPath(SectionBrush, GP)
                gr.DrawPath(outlinePen, GP)
            Catch ex As Exception

            End Try

            ' Labels are drawn outside the Try block, so they are still attempted when drawing the
            ' polygon failed.
            If plotValues Then PlotValuesLocalMaximaMin(gr, walerRes, graph, valueScale, originX, originY, fillBrush, outlinePen, offset, valuesI, valuesJ, decimals, unitLabel, showAllValues)
        End Sub


        Public Sub PlotValuesLocalMaximaMin(ByRef gr As System.Drawing.Graphics, ByRef walerRes As AnalysisData, ByVal graph As GraphDrawing2.GraphSettings, ByVal valueScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef fillBrush As System.Drawing.SolidBrush, ByVal outlinePen As System.Drawing.Pen, ByRef offset As Double, ByRef valuesI() As Double, ByRef valuesJ() As Double, ByVal decimals As Integer, ByRef unitLabel As String, ByRef showAllValues As Boolean)
            Dim Xs As Double = graph.XScale, Ys As Double = graph.YScale
            Dim X0 As Integer, Y0 As Integer
            Dim i3 As Integer, i2 As Integer
            Dim PlotStr As String

            Try
                ' The joint count here comes from CoordY, not from the value arrays, so valuesI
                ' and valuesJ must have at least as many entries.
                i3 = walerRes.CoordY.GetUpperBound(0)
                Dim WalerAngleX As Double = FindAnglefromX(walerRes.CoordX(i3), walerRes.CoordY(i3), walerRes.CoordX(0), walerRes.CoordY(0))
                WalerAngleX += BinaryResources.GetDouble(12)

                ' In peaks-only mode, an interior joint is labelled only when |valuesI| is
                ' strictly greater than at both neighbours. For example, 2, 5, 3 labels the 5,
                ' while 5, 5, 3 labels nothing. The end joints are never labelled in this mode.
                If Not showAllValues Then
                    For i2 = 1 To i3 - 1
                        If Math.Abs(valuesI(i2)) > Math.Abs(valuesI(i2 - 1)) And Math.Abs(valuesI(i2)) > Math.Abs(valuesI(i2 + 1)) Then
                            Y0 = CInt(originY + (graph.Ymax - walerRes.CoordY(i2)) * Ys + valuesI(i2) * valueScale * Math.Sin(WalerAngleX) + offset * Math.Sin(WalerAngleX) * Ys)
                            X0 = CInt(originX + (walerRes.CoordX(i2) - graph.Xmin) * Xs - valuesI(i2) * valueScale * Math.Cos(WalerAngleX) - offset * Math.Cos(WalerAngleX) * Xs)
                            PlotStr = Math.Round(valuesI(i2), decimals) & unitLabel
                            gr.DrawString(PlotStr, UnitConversions.TitleFont, Brushes.Black, X0, Y0)
                        End If
                    Next
                Else
                    ' In show-all mode, the first joint is labelled with its J value.
                    i2 = 0
                    Y0 = CInt(originY + (graph.Ymax - walerRes.CoordY(i2)) * Ys + valuesJ(i2) * valueScale * Math.Sin(WalerAngleX) + offset * Math.Sin(WalerAngleX) * Ys)
                    X0 = CInt(originX + (walerRes.CoordX(i2) - graph.Xmin) * Xs - valuesJ(i2) * valueScale * Math.Cos(WalerAngleX) - offset * Math.Cos(WalerAngleX) * Xs)
                    PlotStr = Math.Round(valuesJ(i2), decimals) & unitLabel
                    gr.DrawString(PlotStr, UnitConversions.TitleFont, Brushes.Black, X0, Y0)
                    For i2 = 1 To i3 - 1
                        If Not valuesI(i2) = valuesJ(i2) Then
                            Y0 = CInt(originY + (graph.Ymax - walerRes.CoordY(i2)) * Ys + valuesI(i2) * valueScale * Math.Sin(WalerAngleX) + offset * Math.Sin(WalerAngleX) * Ys)
                            X0 = CInt(originX + (walerRes.CoordX(i2) - graph.Xmin) * Xs - valuesI(i2) * valueScale * Math.Cos(WalerAngleX) - offset * Math.Cos(WalerAngleX) * Xs)
                            PlotStr = Math.Round(valuesI(i2), decimals) & unitLabel
                            gr.DrawString(PlotStr, UnitConversions.TitleFont, Brushes.Black, X0, Y0)
                            Y0 = CInt(originY + (graph.Ymax - walerRes.CoordY(i2)) * Ys + valuesJ(i2) * valueScale * Math.Sin(WalerAngleX) + offset * Math.Sin(WalerAngleX) * Ys)
                            X0 = CInt(originX + (walerRes.CoordX(i2) - graph.Xmin) * Xs - valuesJ(i2) * valueScale * Math.Cos(WalerAngleX) - offset * Math.Cos(WalerAngleX) * Xs)
                            PlotStr = Math.Round(valuesJ(i2), decimals) & unitLabel
                            gr.DrawString(PlotStr, UnitConversions.TitleFont, Brushes.Black, X0, Y0)
                        End If
                    Next

                    i2 = i3
                    Y0 = CInt(originY + (graph.Ymax - walerRes.CoordY(i2)) * Ys + valuesI(i2) * valueScale * Math.Sin(WalerAngleX) + offset * Math.Sin(WalerAngleX) * Ys)
                    X0 = CInt(originX + (walerRes.CoordX(i2) - graph.Xmin) * Xs - valuesI(i2) * valueScale * Math.Cos(WalerAngleX) - offset * Math.Cos(WalerAngleX) * Xs)
                    PlotStr = Math.Round(valuesI(i2), decimals) & unitLabel
                    gr.DrawString(PlotStr, UnitConversions.TitleFont, Brushes.Black, X0, Y0)
                End If


            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' WL_Index is kept if it appears in iWaleIndex. Otherwise, including when iWaleIndex is
        ''' Nothing, it is reset to 0.
        ''' </summary>
        Public Sub CheckWaleSectionIndex(ByRef iWaleIndex() As Integer, ByRef sW As List(Of WaleSectionModule.WaleSection))
            If Not (iWaleIndex Is Nothing) Then
                For idx As Integer = 0 To iWaleIndex.GetUpperBound(0)
                    If iWaleIndex(idx) = WL_Index Then
                        WL_Index = iWaleIndex(idx) : Exit Sub
                    End If
                Next
            End If
            WL_Index = 0
        End Sub
        ''' <summary>
        ''' The single-waler check is applied to each Waler in sL. A Nothing list changes nothing.
        ''' </summary>
        Public Sub CheckWaleSectionIndex(ByRef iWaleIndex() As Integer, ByRef sW As List(Of WaleSectionModule.WaleSection), ByRef sL As List(Of Waler))
            If Not sL Is Nothing Then
                For idx As Integer = 0 To sL.Count - 1
                    sL.Item(idx).CheckWaleSectionIndex(iWaleIndex, sW)
                Next
            End If
        End Sub
        ''' <summary>
        ''' WalerSectionType chooses the list that WL_Index indexes. Only the FixityFree case clamps
        ''' the index to the list's last entry; an empty aW gives index -1, and the lookup throws.
        ''' An unmatched type returns Nothing.
        ''' </summary>
        Public Function GetSectionDescription(ByVal aW As List(Of WaleSectionModule.WaleSection), ByRef aATS As List(Of BeamJackModule.JackBeam), ByRef lRCS As List(Of TimberSectionLibrary.TimberSection), ByRef aUnits As ProjectInfoHelper.ProjectInfo2) As String

            Dim [iF] As Integer = WL_Index

            Select Case WalerSectionType

                Case Waler.FixityFree
                    [iF] = Math.Min([iF], aW.Count - 1)
                    Return GetSectionDescription(aW([iF]), aUnits)
                Case Waler.FixityPinned
                    Return aATS([iF]).Name
                Case Waler.FixityFixed
                    Return lRCS([iF]).Name
            End Select

            Return Nothing
        End Function
        ''' <summary>
        ''' Type 0 gives the beam section name, prefixed by the beam count and pm when there is more
        ''' than one beam; for example, 2 beams give "2" &amp; pm &amp; section. Type 1 gives pn,
        ''' then height, pm and flange width, rounded to aUnits.Alignment. Other types return
        ''' Nothing.
        ''' </summary>
        Public Function GetSectionDescription(ByRef relTruss As WaleSectionModule.WaleSection, ByRef aUnits As ProjectInfoHelper.ProjectInfo2) As String
            Select Case relTruss.Type

                Case 0
                    Dim aStr As String = relTruss.BM.Section
                    If relTruss.UseMultipleBeams And (relTruss.nBeams > 1) Then aStr = CStr(relTruss.nBeams) & pl.pm & aStr
                    Return aStr

                Case 1
                    Return pl.pn & Math.Round(relTruss.SL.Height, aUnits.Alignment) & pl.pm & Math.Round(relTruss.SL.FlangeWidth, aUnits.Alignment)

            End Select

            Return Nothing
        End Function

        ''' <summary>
        ''' aST is re-created with rows 0 to 17 and one column per stage, plus three leading columns
        ''' when ThinWallExist. Only rows 0 to 3 and 15 to 17 are written, and stage nj goes to
        ''' column nj + i3.
        ''' </summary>
        Public Sub GenerateSummaryTable(ByRef aST As String(,), ByRef ThinWallExist As Boolean, ByRef bb As ProjectInfoHelper.ProjectInfo2)
            Dim ns As Integer = IsActive.GetUpperBound(0), Ic As Integer
            Dim nj As Integer

            Dim i3 As Integer = 0

            ' With ThinWallExist, header column 0 holds the row names and column 1 the unit
            ' labels. Column 2 is never written.
            If ThinWallExist Then i3 = 3

            ReDim aST(17, ns + i3)

            If ThinWallExist Then

                Ic = 0
                aST(0, Ic) = V.im_19
                aST(1, Ic) = ""
                aST(3, Ic) = ""
                aST(2, Ic) = ""
                aST(15, Ic) = V.in_30
                aST(16, Ic) = V.in_31
                aST(17, Ic) = V.in_32

                Ic = 1
                aST(0, Ic) = V.im_20
                aST(1, Ic) = V.in_5 & bb.Packaging & V.in_9
                aST(3, Ic) = V.in_5 & bb.Material & V.in_9
                aST(2, Ic) = V.in_5 & bb.Material & V.in_9
                aST(15, Ic) = V.in_14
                aST(16, Ic) = V.in_14
                aST(17, Ic) = V.in_14
            End If

            For nj = 0 To ns
                Ic = nj + i3
                aST(0, Ic) = V.im_11 & CStr(nj)

                ' An inactive stage, or missing results, fills every row below the stage name with
                ' V.in_14.
                If IsActive(nj) Then

                    If Results.RES Is Nothing Then

                        For idx As Integer = 1 To aST.GetUpperBound(0)
                            aST(idx, Ic) = V.in_14
                        Next

                    Else

                        ' Mmax is rounded to bb.Flags digits, and Vmax and Pmax to bb.Style
                        ' digits. Row 3 holds Vmax and row 2 holds Pmax, matching the header rows.
                        ' The three stress ratios are rounded to 2 places.
                        aST(1, Ic) = CStr(Math.Round(Results.RES(nj).Mmax, bb.Flags))
                        aST(3, Ic) = CStr(Math.Round(Results.RES(nj).Vmax, bb.Style))
                        aST(2, Ic) = CStr(Math.Round(Results.RES(nj).Pmax, bb.Style))

                        aST(15, Ic) = CStr(Math.Round(Results.RES(nj).StressCheckMax, 2))
                        aST(16, Ic) = CStr(Math.Round(Results.RES(nj).StressCheckMaxM, 2))
                        aST(17, Ic) = CStr(Math.Round(Results.RES(nj).StressCheckMaxV, 2))
                    End If

                Else

                    For idx As Integer = 1 To aST.GetUpperBound(0)
                        aST(idx, Ic) = V.in_14
                    Next

                End If

            Next
        End Sub

    End Class

End Module
