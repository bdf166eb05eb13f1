' Draws result diagrams along a pile onto a GDI+ Graphics surface. Each Draw_Pile_* routine copies
' one result quantity per pile station from the StressPoint W into two parallel arrays. Where an
' OptAxisType argument is read, it picks an X, a Y or a resultant component. Draw_Along_Points
' offsets values perpendicular to the pile axis, while Draw_Along_Points_Perp offsets them
' horizontally only. Both build one closed GraphicsPath from the offset axis out to the value
' curve and back, fill it with a translucent brush, outline it, and can then label local maxima
' and minima. Runtime errors end a routine quietly through On Error or an empty Catch, leaving
' whatever was already drawn.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Module MOD_PileClass
    Partial Public Class Pile

#Region "DRAW SUBROUTINE FOR DRAWING DIFFERENT TYPES OF GRAPH"
        ''' <summary>
        ''' Draws two bands with the same crimson pen and fill. The first band uses the negated
        ''' values and the second the positive ones, so the two mirror each other about the offset
        ''' pile axis.
        ''' </summary>
        Sub Draw_PileCap_Shear(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the shaers at top and bottom of pile cap
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------

            Dim MyPen As New Pen(Brushes.Crimson, 2)
            ' The arrays are sized from PYpileRES, and the plotter reads W.X and W.Z up to the
            ' same bound. Those arrays therefore need at least Max + 1 entries; otherwise the
            ' error jump ends the routine before anything is drawn.
            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            ' OptAxisType 0 takes the first-axis values, 1 the YY values and 2 a combined
            ' magnitude. Any other value leaves both arrays at zero, so the band collapses onto
            ' the offset axis.
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        ' Negating puts this first band on the opposite side of the axis from the
                        ' second band built further down.
                        VAL1(j) = -W.PYpileRES(j).VcapTOP
                        VAL2(j) = -W.PYpileRES(j).VcapBOT
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = -W.PYpileRES(j).VcapTOPYY
                        VAL2(j) = -W.PYpileRES(j).VcapBOTYY
                    Next
                Case 2
                    For j = 0 To Max
                        VAL1(j) = -Math.Sqrt((W.PYpileRES(j).McapXX ^ 2 + W.PYpileRES(j).McapYY ^ 2))
                        ' VAL2 copies VAL1, so each station adds one point to the outline rather
                        ' than a step between two values.
                        VAL2(j) = VAL1(j)
                    Next
            End Select

            ' The arrays are refilled straight after this call. The path has already been filled
            ' and stroked by then, so overwriting them does not alter this band.
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, MyPen, Offset, VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitF, False, True, False)

            ' Same selection as above without the sign change, so this second band falls on the
            ' other side of the axis.
            Select Case OptAxisType
                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).VcapTOP
                        VAL2(j) = W.PYpileRES(j).VcapBOT
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).VcapTOPYY
                        VAL2(j) = W.PYpileRES(j).VcapBOTYY
                    Next
                Case 2
                    For j = 0 To Max
                        ' Each station's magnitude comes from the two components by Pythagoras.
                        ' For example, VcapTOP 3 and VcapTOPYY 4 give 5, and the result is never
                        ' negative.
                        VAL1(j) = Math.Sqrt((W.PYpileRES(j).VcapTOP ^ 2 + W.PYpileRES(j).VcapTOPYY ^ 2))
                        VAL2(j) = Math.Sqrt((W.PYpileRES(j).VcapBOT ^ 2 + W.PYpileRES(j).VcapBOTYY ^ 2))
                    Next
            End Select

            ' Draws the second, positive band over the first with the same pen and brush.
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, MyPen, Offset, VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitF, False, True, False)

Err_:
        End Sub

        ''' <summary>
        ''' Plots the lateral soil reaction at each station as a single curve perpendicular to the
        ''' pile axis.
        ''' </summary>
        Sub Draw_Pile_LateralSoilReactions(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the lateral soil reactions along the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            ' Case 0 uses HReaction_XX, case 1 HReaction_YY and case 2 their resultant. Any other
            ' value leaves the arrays at zero and draws nothing visible beyond the axis line.
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).HReaction_XX
                        VAL2(j) = W.PYpileRES(j).HReaction_XX
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).HReaction_YY
                        VAL2(j) = W.PYpileRES(j).HReaction_YY
                    Next
                Case 2
                    For j = 0 To Max
                        ' For example, components 6 and 8 give 10. Because the resultant is never
                        ' negative, the case 2 curve always lies on one side of the axis.
                        VAL1(j) = Math.Sqrt((W.PYpileRES(j).HReaction_XX ^ 2 + W.PYpileRES(j).HReaction_YY ^ 2))
                        VAL2(j) = VAL1(j)
                    Next
            End Select

            ' The outline uses Pens.Black, a shared system pen. Values are labelled with the force
            ' rounding and force unit from the general settings.
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitF, False, True)
Err_:
        End Sub

        ''' <summary>
        ''' Draws the axial load diagram. When OptShowCap is True, it first draws the cap load from
        ''' Pcap as a separate orange band.
        ''' </summary>
        Sub Draw_Pile_AxialLoadDistribution(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptShowCap As Boolean)
            '--------------------------------------------------------------------
            'This subroutine plot the distribution of axial load
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim mypenCap As Pen
            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            ' The cap band is drawn first, so the axial band drawn after it paints over it where
            ' the two overlap.
            If OptShowCap = True Then
                For j = 0 To Max
                    VAL1(j) = W.PYpileRES(j).Pcap
                    VAL2(j) = W.PYpileRES(j).Pcap
                Next
                ' A new 2-pixel red pen outlines the cap band, and Brushes.Orange replaces the
                ' caller's fill for it.
                mypenCap = New Pen(Color.Red, 2)
                Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, Brushes.Orange, mypenCap, Offset, VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitF, False, True)
            End If
            ' Paxial and PaxialBot are read as the first and second value of each station. Where
            ' they differ, the outline steps from one to the other within that station instead of
            ' passing through a single point.
            For j = 0 To Max
                VAL1(j) = W.PYpileRES(j).Paxial
                VAL2(j) = W.PYpileRES(j).PaxialBot
            Next
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitF, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' Plots lateral displacements with the horizontal-offset plotter. The curve is therefore
        ''' shifted left or right on screen rather than perpendicular to an inclined pile.
        ''' </summary>
        Sub Draw_Pile_LateralDisplacements(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the lateral displacements of the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------

            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            ' Case 2 takes the stored DxMax field directly instead of combining DX and DY here.
            ' Any other OptAxisType leaves the arrays at zero.
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).DX
                        VAL2(j) = W.PYpileRES(j).DX
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).DY
                        VAL2(j) = W.PYpileRES(j).DY
                    Next
                Case 2
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).DxMax
                        VAL2(j) = W.PYpileRES(j).DxMax
                    Next
            End Select

            ' Passes the displacement rounding RoundDX and displacement unit UnitD, where the
            ' force plots pass RoundF and UnitF.
            Draw_Along_Points_Perp(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundDX, MOD_3D_Project.Project3D.GeneralInfo.UnitD, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' Plots DZ at every station. OptAxisType is accepted but not read, so the same curve is
        ''' drawn whatever axis option is chosen.
        ''' </summary>
        Sub Draw_Pile_VerticalDisplacement(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the vertical displacements of the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer

            For j = 0 To Max
                VAL1(j) = W.PYpileRES(j).DZ
                VAL2(j) = W.PYpileRES(j).DZ
            Next


            ' Uses the horizontal-offset plotter with the displacement rounding and unit, the same
            ' as for lateral displacements.
            Draw_Along_Points_Perp(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundDX, MOD_3D_Project.Project3D.GeneralInfo.UnitD, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' Plots rotations RX, RY or their resultant with the horizontal-offset plotter.
        ''' </summary>
        Sub Draw_Pile_LateralRotations(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the rotations of the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------

            Dim Max As Integer = W.PYpileRES.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).RX
                        VAL2(j) = W.PYpileRES(j).RX
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.PYpileRES(j).RY
                        VAL2(j) = W.PYpileRES(j).RY
                    Next
                Case 2
                    For j = 0 To Max
                        ' For example, RX 0.003 and RY 0.004 give 0.005. VAL2 repeats the same
                        ' expression rather than copying VAL1, which gives the same result.
                        VAL1(j) = Math.Sqrt((W.PYpileRES(j).RX ^ 2 + W.PYpileRES(j).RY ^ 2))
                        VAL2(j) = Math.Sqrt((W.PYpileRES(j).RX ^ 2 + W.PYpileRES(j).RY ^ 2))
                    Next
            End Select

            ' Passes the constant 6 and the text "rad" in the iR and MyUnit positions. The other
            ' plots fill those from the GeneralInfo rounding and unit settings.
            Draw_Along_Points_Perp(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset, VAL1, VAL2, 6, "rad", False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' Plots the tf_shaft array along the pile. There is no axis option, and each station
        ''' contributes one point.
        ''' </summary>
        Sub Draw_Pile_SideShear(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double)
            '--------------------------------------------------------------------
            'This subroutine plot the shear force of the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.tf_shaft.GetUpperBound(0)
            ' Sized from tf_shaft, whose upper bound also sets how far the plotter reads W.X and
            ' W.Z.
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer

            For j = 0 To Max
                VAL1(j) = W.tf_shaft(j)
                VAL2(j) = W.tf_shaft(j)
            Next

            ' Outline pen comes from DrawResultsSettings entry 44, so the user's colour setting
            ' for this plot applies. Values are labelled with the UnitS unit.
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, DrawResultsSettings(44).LinePen, Offset,
                              VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitS, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' Plots the W.c values along the pile as one curve, using the shared perpendicular
        ''' plotter.
        ''' </summary>
        Sub Draw_Pile_SuOrC(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double)
            '--------------------------------------------------------------------
            'This subroutine plot the Su or c values along the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.tf_shaft.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer

            For j = 0 To Max
                ' The loop bound comes from tf_shaft but the values come from W.c. W.c needs at
                ' least as many entries, or the error jump ends the routine with nothing drawn.
                VAL1(j) = W.c(j)
                VAL2(j) = W.c(j)
            Next

            ' Outline pen comes from DrawResultsSettings entry 48, and labels use UnitS as in the
            ' side-shear plot.
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, DrawResultsSettings(48).LinePen, Offset,
                              VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitS, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub

        ''' <summary>
        ''' Plots the W.U values at each station with a blue outline. OptAxisType is accepted but
        ''' not read.
        ''' </summary>
        Sub Draw_Pile_WatePressures(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the Pore Pressures of the groundwater level
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.U.GetUpperBound(0)
            ' Sized from W.U, so W.X and W.Z must hold at least as many stations for the plotter.
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer

            For j = 0 To Max
                VAL1(j) = W.U(j)
                VAL2(j) = W.U(j)
            Next

            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Blue, Offset,
                              VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitF, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub
        ''' <summary>
        ''' Plots lateral wave loads uWaveX, uWaveY or their resultant, chosen by OptAxisType.
        ''' </summary>
        Sub Draw_Pile_LateralWaveLoads(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the lateral wave loads on the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.uWaveX.GetUpperBound(0)
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.uWaveX(j)
                        VAL2(j) = W.uWaveX(j)
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.uWaveY(j)
                        VAL2(j) = W.uWaveY(j)
                    Next
                Case 2
                    For j = 0 To Max
                        ' Resultant example: uWaveX 5 and uWaveY 12 give 13.
                        VAL1(j) = Math.Sqrt((W.uWaveX(j) ^ 2 + W.uWaveY(j) ^ 2))
                        VAL2(j) = VAL1(j)
                    Next
            End Select
            ' Drawn with the force rounding and force unit and a black outline, like the other
            ' load plots.
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset,
                              VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitF, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub
        ''' <summary>
        ''' Plots lateral flow loads uFlowX, uFlowY or their resultant, chosen by OptAxisType.
        ''' </summary>
        Sub Draw_Pile_LateralFlowLoads(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            '--------------------------------------------------------------------
            'This subroutine plot the lateral flow loads on the pile
            '--------------------------------------------------------------------
            On Error GoTo Err_
            '--------------------------------------------------------------------
            Dim Max As Integer = W.uWaveX.GetUpperBound(0)
            ' The arrays are sized from uWaveX but filled from uFlowX and uFlowY. Those arrays
            ' must have at least as many entries, or the error jump ends the routine before
            ' drawing.
            Dim VAL1(Max) As Double
            Dim VAL2(Max) As Double
            Dim j As Integer
            Select Case OptAxisType

                Case 0
                    For j = 0 To Max
                        VAL1(j) = W.uFlowX(j)
                        VAL2(j) = W.uFlowX(j)
                    Next
                Case 1
                    For j = 0 To Max
                        VAL1(j) = W.uFlowY(j)
                        VAL2(j) = W.uFlowY(j)
                    Next
                Case 2
                    For j = 0 To Max
                        ' Resultant example: uFlowX 8 and uFlowY 15 give 17.
                        VAL1(j) = Math.Sqrt((W.uFlowX(j) ^ 2 + W.uFlowY(j) ^ 2))
                        VAL2(j) = VAL1(j)
                    Next
            End Select
            ' Same drawing call and settings as the wave load plot, so the two diagrams are drawn
            ' alike.
            Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, Pens.Black, Offset,
                              VAL1, VAL2, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitF, False, True)
            '--------------------------------------------------------------------
Err_:
        End Sub


        ''' <summary>
        ''' Draws one filled diagram whose value curve is pushed perpendicular to the pile axis.
        ''' VALI and VALJ must each have at least as many entries as VALI's upper bound plus one,
        ''' and W.X and W.Z the same. Show_MinMaxB decides whether the extreme values are labelled
        ''' afterwards.
        ''' </summary>
        Sub Draw_Along_Points(ByRef g As System.Drawing.Graphics, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, MyPen As Pen, ByRef Offset As Double, ByRef VALI() As Double, ByRef VALJ() As Double, ByVal iR As Integer, MyUnit As String, ByRef OptTypeValSwitch As Boolean, Optional ByRef Show_MinMaxB As Boolean = True)
            '--------------------------------------------------------------------
            'This subroutine plot the pile
            '--------------------------------------------------------------------
            Dim MyFont10 As New Font("Arial", 8, FontStyle.Regular)
            Dim N, MaxN As Integer
            Dim Xp1, Yp1, Xp2, Yp2 As Integer
            Dim Xp1_SC, Yp1_SC, Xp2_SC, Yp2_SC As Integer
            Dim myBrushT As New SolidBrush(Color.Black)
            Dim MyBrushTrans As New SolidBrush(Color.Black)
            ' XScale and YScale convert model coordinates and Offset into pixels. Values are
            ' multiplied only by SCLDraw, so SCLDraw acts as pixels per value unit.
            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale
            Dim GP As New GraphicsPath
            '--------------------------------------------------------------------
            '1. Find axis length and the pile inclination
            '2. SCL
            '--------------------------------------------------------------------
            '1. original pile axis
            '--------------------------------------------------------------------
            Try
                ' The number of stations comes from VALI alone. VALJ is read with the same indexes
                ' and must be at least as long.
                MaxN = VALI.GetUpperBound(0)
                ' The axis direction runs from the last station to the first. Adding a quarter
                ' turn gives the direction in which values and Offset are laid out, across the
                ' pile.
                Dim theta As Double = FindAnglefromX(W.X(MaxN), W.Z(MaxN), W.X(0), W.Z(0))
                theta += Math.PI / 2
                '------------------------ FIRST POINTS ------------------------------
                N = 0
                ' Screen Y grows downward, so Ymax − Z turns higher Z into smaller Y. Offset moves
                ' the start point off the true axis by the same rotated direction that the values
                ' use.
                Yp1 = CInt(Yo + (MyG.Ymax - W.Z(N)) * ScaleY + Offset * Math.Sin(theta) * ScaleY) 'REAL SCALE OF GRAPH
                Xp1 = CInt(Xo + (W.X(N) - MyG.Xmin) * ScaleX - Offset * Math.Cos(theta) * ScaleX)
                ' Each pass adds two segments: from the previous point to this station's VALI
                ' point, then across to its VALJ point. The outline therefore zig-zags only where
                ' the two values differ.
                For N = 0 To MaxN
                    '------------------------ SECOND POINTS ------------------------------
                    Yp2 = CInt(Yo + (MyG.Ymax - W.Z(N)) * ScaleY + VALI(N) * SCLDraw * Math.Sin(theta) + Offset * Math.Sin(theta) * ScaleY) 'REAL SCALE OF GRAPH
                    ' Example: if theta ends at π, cos is −1 and sin 0. A value of 10 with SCLDraw
                    ' 2 then shifts the point 20 pixels right and not at all vertically. CInt
                    ' rounds to the nearest pixel, with halves going to even.
                    Xp2 = CInt(Xo + (W.X(N) - MyG.Xmin) * ScaleX - VALI(N) * SCLDraw * Math.Cos(theta) - Offset * Math.Cos(theta) * ScaleX)
                    GP.AddLine(Xp1, Yp1, Xp2, Yp2)
                    '------------------------ SECOND POINTS ------------------------------
                    Yp2_SC = CInt(Yo + (MyG.Ymax - W.Z(N)) * ScaleY + VALJ(N) * SCLDraw * Math.Sin(theta) + Offset * Math.Sin(theta) * ScaleY) 'REAL SCALE OF GRAPH
                    Xp2_SC = CInt(Xo + (W.X(N) - MyG.Xmin) * ScaleX - VALJ(N) * SCLDraw * Math.Cos(theta) - Offset * Math.Cos(theta) * ScaleX)
                    GP.AddLine(Xp2, Yp2, Xp2_SC, Yp2_SC)
                    ' The VALJ point becomes the start of the next station's first segment,
                    ' chaining the stations into one outline.
                    Xp1 = Xp2_SC
                    Yp1 = Yp2_SC
                Next N
                '------------------------ CLOSEFILL ------------------------------
                N = MaxN
                ' Returns to the offset axis at the last station so that the closed figure covers
                ' the area between the axis and the value curve.
                Yp1 = CInt(Yo + (MyG.Ymax - W.Z(N)) * ScaleY + Offset * Math.Sin(theta) * ScaleY)
                Xp1 = CInt(Xo + (W.X(N) - MyG.Xmin) * ScaleX - Offset * Math.Cos(theta) * ScaleX)
                GP.AddLine(Xp2, Yp2, Xp1, Yp1)
                ' CloseFigure adds the final edge back to the first station's offset-axis point,
                ' which runs along the offset axis.
                GP.CloseFigure()
                ' The transparency level passed on is never below 25, whatever
                ' ShowTransparentLevel holds.
                Dim myTransparent As Integer = CInt(Math.Max(ShowTransparentLevel, 25))
                MyBrushTrans.Color = ReturnColor(ShowTransparentModel, myTransparent, MyFillBrush.Color)
                ' Fill first, then outline, so the pen line stays visible on top of the
                ' translucent fill.
                g.FillPath(MyBrushTrans, GP)
                g.DrawPath(MyPen, GP)
            Catch ex As Exception

            Finally
                ' GDI+ objects are released here whether or not drawing failed. Any exception
                ' above is swallowed by the empty Catch.
                GP.Dispose()
                myBrushT.Dispose()
                MyBrushTrans.Dispose()
                MyFont10.Dispose()
            End Try
            '--------------------------------------------------------------------
            'Find max min and draw
            '--------------------------------------------------------------------
            If Show_MinMaxB = True Then
                ' Runs after the Try block, so the labels are attempted even when the path drawing
                ' failed part way.
                PlotValuesLocalMaximaMin(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush,
                             MyPen, Offset, VALI, VALJ, iR, MyUnit, OptTypeValSwitch)
            End If
            '--------------------------------------------------------------------
        End Sub


        ''' <summary>
        ''' Same closed-path diagram as Draw_Along_Points, but values shift only along screen X,
        ''' whatever the pile's inclination. Offset still follows the rotated direction, and
        ''' Show_MinMaxB must be given explicitly here.
        ''' </summary>
        Sub Draw_Along_Points_Perp(ByRef g As System.Drawing.Graphics, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As SolidBrush, MyPen As Pen, ByRef Offset As Double, ByRef VALI() As Double, ByRef VALJ() As Double, ByVal iR As Integer, MyUnit As String, ByRef OptTypeValSwitch As Boolean, ByRef Show_MinMaxB As Boolean)
            '--------------------------------------------------------------------
            'This subroutine plot the pile
            '--------------------------------------------------------------------
            Dim MyFont10 As New Font("Arial", 8, FontStyle.Regular)
            Dim N, MaxN As Integer
            Dim Xp1, Yp1, Xp2, Yp2 As Integer
            Dim Xp1_SC, Yp1_SC, Xp2_SC, Yp2_SC As Integer
            Dim myBrushT As New SolidBrush(Color.Black)
            Dim MyBrushTrans As New SolidBrush(Color.Black)
            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale
            Dim GP As New GraphicsPath
            '--------------------------------------------------------------------
            '1. Find axis length and the pile inclination
            '2. SCL
            '--------------------------------------------------------------------
            '1. original pile axis
            '--------------------------------------------------------------------
            Try
                MaxN = VALI.GetUpperBound(0)
                Dim theta As Double = FindAnglefromX(W.X(MaxN), W.Z(MaxN), W.X(0), W.Z(0))
                theta += Math.PI / 2
                '------------------------ FIRST POINTS ------------------------------
                N = 0
                Yp1 = CInt(Yo + (MyG.Ymax - W.Z(N)) * ScaleY + Offset * Math.Sin(theta) * ScaleY) 'REAL SCALE OF GRAPH
                Xp1 = CInt(Xo + (W.X(N) - MyG.Xmin) * ScaleX - Offset * Math.Cos(theta) * ScaleX)
                For N = 0 To MaxN
                    '------------------------ SECOND POINTS ------------------------------
                    Yp2 = CInt(Yo + (MyG.Ymax - W.Z(N)) * ScaleY + Offset * Math.Sin(theta) * ScaleY) 'REAL SCALE OF GRAPH
                    ' Value shift is −VAL × SCLDraw with no cosine factor. Example: a value of
                    ' 0.01 with SCLDraw 1000 puts the point 10 pixels left of the offset axis, and
                    ' a negative value moves it right.
                    Xp2 = CInt(Xo + (W.X(N) - MyG.Xmin) * ScaleX - VALI(N) * SCLDraw - Offset * ScaleX * Math.Cos(theta))
                    GP.AddLine(Xp1, Yp1, Xp2, Yp2)
                    '------------------------ SECOND POINTS ------------------------------
                    Yp2_SC = CInt(Yo + (MyG.Ymax - W.Z(N)) * ScaleY + Offset * Math.Sin(theta) * ScaleY) 'REAL SCALE OF GRAPH
                    Xp2_SC = CInt(Xo + (W.X(N) - MyG.Xmin) * ScaleX - VALJ(N) * SCLDraw - Offset * ScaleX * Math.Cos(theta))
                    GP.AddLine(Xp2, Yp2, Xp2_SC, Yp2_SC)
                    Xp1 = Xp2_SC
                    Yp1 = Yp2_SC
                Next N
                '------------------------ CLOSEFILL ------------------------------
                N = MaxN
                Yp1 = CInt(Yo + (MyG.Ymax - W.Z(N)) * ScaleY + Offset * Math.Sin(theta) * ScaleY)
                Xp1 = CInt(Xo + (W.X(N) - MyG.Xmin) * ScaleX - Offset * Math.Cos(theta) * ScaleX)
                ' Closes back to the offset axis at the last station, as in the perpendicular
                ' plotter, so the fill spans axis to curve.
                GP.AddLine(Xp2, Yp2, Xp1, Yp1)
                GP.CloseFigure()
                ' Same lower limit of 25 on the transparency level as in Draw_Along_Points.
                Dim myTransparent As Integer = CInt(Math.Max(ShowTransparentLevel, 25))
                MyBrushTrans.Color = ReturnColor(ShowTransparentModel, myTransparent, MyFillBrush.Color)
                g.FillPath(MyBrushTrans, GP)
                g.DrawPath(MyPen, GP)
            Catch ex As Exception

            Finally
                GP.Dispose()
                myBrushT.Dispose()
                MyBrushTrans.Dispose()
                MyFont10.Dispose()
            End Try
            '--------------------------------------------------------------------
            'Find max min and draw
            '--------------------------------------------------------------------
            If Show_MinMaxB = True Then
                ' Uses the _Perp labelling routine, matching the horizontal value offsets used for
                ' this diagram.
                PlotValuesLocalMaximaMin_Perp(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush,
                             MyPen, Offset, VALI, VALJ, iR, MyUnit, OptTypeValSwitch)
            End If
            '--------------------------------------------------------------------
        End Sub


#End Region


    End Class
End Module
