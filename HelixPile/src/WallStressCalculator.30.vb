' Draws the horizontal stress diagram along one section line onto a Graphics surface, for the
' frame chosen by frrr. Each point of the line is mapped to pixels: depth gives the vertical
' position, and the point's position minus a scaled stress gives the horizontal one. The PRSx and
' timestep tables together give a stepped outline. Arrows labelled with rounded values link the
' outline back to the line at the first point, at every Nmm-th drawn point and at the last point.
' Text labels are added when UnitConversions.ShowMeshLines is set, and the sign of the first
' direction entry decides which table starts the outline and labels the arrows.
Imports System.Drawing.Drawing2D
Imports GMap.NET.MapProviders
Imports MathNet.Numerics.Statistics
Imports Clipper2Lib

Partial Module WallStressCalculator


#Region "Horizontal Val.Stress. RTLine"

    ''' <summary>
    ''' PRSx and timestep are indexed by line point first and by frrr second, so both must cover
    ''' every index up to stressLine.np for that frame.
    ''' </summary>
    Public Sub Draw_HorizontalValStresses_RTline(ByRef stressLine As SectionGeometry.RtLine, ByRef frrr As Integer, ByRef gr As Graphics, ByRef vertex_extr As GraphDrawing2.GraphSettings, ByRef distFcoof As Double, ByRef DepthFcoof As Double, ByRef stressFcoof As Double, ByRef grayPen As Pen, ByRef _MainFont As Font, ByRef pBrush As Brush, ByRef vBrush As Brush, ByRef x0 As Integer, ByRef y0 As Integer, ByRef PRSx As Double(,), ByRef timestep As Double(,))

        Dim ipw As Integer
        ' Beam_X0 and oBeam_X0 hold vertical pixel positions and Beam_Y0 and oBeam_Y0 hold
        ' horizontal ones; Beam_Y0/Beam_X0 is the outline point carried from one drawn point to
        ' the next.
        Dim Beam_Y0, Beam_X0, oBeam_Y0, oBeam_X0, oBeam_X1, oBeam_Y1, Beam_X01 As Integer

        ' Nmm is the number of drawn points between intermediate arrows; counter counts the points
        ' drawn since the last arrow.
        Dim Nmm As Integer = BinaryResources.GetInt(21)
        Dim counter As Integer

        ' With no direction array nothing is drawn.
        If Not stressLine.xDir Is Nothing Then
            If stressLine.xDir(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then  'Normal stresses

                ipw = BinaryResources.GetInt(1) 'at the initial point
                ' Vertical pixel grows as yp falls below Ymax, for example y0=40, Ymax=10, yp=4
                ' and DepthFcoof=5 give 40+30*... i.e. 40+6*5=70.
                Beam_X0 = CInt(y0 + (vertex_extr.Ymax - stressLine.yp(ipw)) * DepthFcoof)
                ' Horizontal pixel is the line position minus the scaled stress times the
                ' direction. Example: x0=50, xp=3, Xmin=1, distFcoof=20 gives 90; a value of -4.5
                ' with stressFcoof=2 and xDir=1 gives 90-9=81. Abs keeps the outline on the side
                ' set by xDir whatever the stress sign.
                Beam_Y0 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof - Math.Abs(PRSx(ipw, frrr)) * stressFcoof * stressLine.xDir(ipw))
                counter = BinaryResources.GetInt(1)
                ' Direction values are tested as Booleans here, so a point whose direction is zero
                ' is neither drawn nor used to move the carried outline point.
                If stressLine.xDir(ipw) Then
                    oBeam_X1 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof)
                    oBeam_Y1 = Beam_X0

                    ' The arrow runs from the outline to the line at the same depth; it is left
                    ' out when the scaled value rounds to no horizontal offset.
                    If oBeam_X1 <> Beam_Y0 Then
                        GraphDrawing2.Draw_Arrow_FromTo(gr, Beam_Y0, Beam_X0, oBeam_X1, oBeam_Y1, Math.Round(PRSx(ipw, frrr), BinaryResources.GetInt(2)), BinaryResources.GetInt(1) <> 0, grayPen.Color, _MainFont, vBrush)
                    End If

                    If UnitConversions.ShowMeshLines Then
                        ' A label is written only when the rounded value differs from
                        ' BinaryResources.GetDouble(8).
                        If Not Math.Round(PRSx(ipw, frrr), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8) Then
                            Dim DirectionArrow As String = Math.Round(PRSx(ipw, frrr), BinaryResources.GetInt(2))
                            gr.DrawString(DirectionArrow, _MainFont, pBrush, Beam_Y0, Beam_X0)
                        End If
                    End If
                End If

                For ipw = BinaryResources.GetInt(0) To stressLine.np Step BinaryResources.GetInt(0)
                    If stressLine.xDir(ipw) Then
                        counter += BinaryResources.GetInt(0)
                        oBeam_X0 = CInt(y0 + (vertex_extr.Ymax - stressLine.yp(ipw)) * DepthFcoof)
                        oBeam_Y0 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof - Math.Abs(PRSx(ipw, frrr)) * stressFcoof * stressLine.xDir(ipw))
                        ' Each drawn point adds two segments: one from the carried point to the
                        ' PRSx position at the new depth, then one horizontal step to the timestep
                        ' position at that same depth.
                        gr.DrawLine(grayPen, Beam_Y0, Beam_X0, oBeam_Y0, oBeam_X0)

                        Beam_X01 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof - Math.Abs(timestep(ipw, frrr)) * stressFcoof * stressLine.xDir(ipw))
                        gr.DrawLine(grayPen, oBeam_Y0, oBeam_X0, Beam_X01, oBeam_X0)
                        ' In this branch the carried point becomes the timestep end, so the next
                        ' sloped segment starts from the timestep side.
                        Beam_Y0 = Beam_X01
                        Beam_X0 = oBeam_X0
                        ' Once counter reaches Nmm an arrow labelled with the timestep value is
                        ' drawn and the count restarts.
                        If counter = Nmm Then
                            oBeam_X1 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof)
                            oBeam_Y1 = Beam_X0

                            GraphDrawing2.Draw_Arrow_FromTo(gr, Beam_Y0, Beam_X0, oBeam_X1, oBeam_Y1, Math.Round(timestep(ipw, frrr), BinaryResources.GetInt(2)), BinaryResources.GetInt(1) <> 0, grayPen.Color, _MainFont, vBrush)
                            counter = BinaryResources.GetInt(1)
                        End If
                    End If



                Next ipw

                ' After the loop the last point gets its own arrow, drawn from the carried outline
                ' point, which already sits at that point's depth if the point was drawn in the
                ' loop.
                ipw = stressLine.np

                If stressLine.xDir(ipw) Then


                    oBeam_X1 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof)
                    oBeam_Y1 = Beam_X0

                    GraphDrawing2.Draw_Arrow_FromTo(gr, Beam_Y0, Beam_X0, oBeam_X1, oBeam_Y1, Math.Round(timestep(ipw, frrr), BinaryResources.GetInt(2)), BinaryResources.GetInt(1) <> 0, grayPen.Color, _MainFont, vBrush)

                    If UnitConversions.ShowMeshLines Then
                        If Not Math.Round(timestep(ipw, frrr), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8) Then
                            Dim DirectionArrow As String = Math.Round(timestep(ipw, frrr), BinaryResources.GetInt(2))
                            gr.DrawString(DirectionArrow, _MainFont, pBrush, Beam_Y0, Beam_X0)

                        End If
                    End If

                End If

            ElseIf stressLine.xDir(BinaryResources.GetInt(1)) < BinaryResources.GetInt(1) Then  'Water flow stresses

                ' In this branch the first point is placed by the timestep value instead of PRSx.
                ipw = BinaryResources.GetInt(1) 'at the initial point
                Beam_X0 = CInt(y0 + (vertex_extr.Ymax - stressLine.yp(ipw)) * DepthFcoof)
                Beam_Y0 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof - Math.Abs(timestep(ipw, frrr)) * stressFcoof * stressLine.xDir(ipw))
                counter = BinaryResources.GetInt(1)
                If stressLine.xDir(ipw) Then
                    oBeam_X1 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof)
                    oBeam_Y1 = Beam_X0

                    GraphDrawing2.Draw_Arrow_FromTo(gr, Beam_Y0, Beam_X0, oBeam_X1, oBeam_Y1, Math.Round(timestep(ipw, frrr), BinaryResources.GetInt(2)), BinaryResources.GetInt(1) <> 0, grayPen.Color, _MainFont, vBrush)

                    If UnitConversions.ShowMeshLines Then
                        If Not Math.Round(timestep(ipw, frrr), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8) Then
                            Dim DirectionArrow As String = Math.Round(timestep(ipw, frrr), BinaryResources.GetInt(2))
                            gr.DrawString(DirectionArrow, _MainFont, pBrush, Beam_Y0, Beam_X0)

                        End If
                    End If


                End If


                ' The loop builds the same two segments per point as the first branch.
                For ipw = BinaryResources.GetInt(0) To stressLine.np Step BinaryResources.GetInt(0)
                    If stressLine.xDir(ipw) Then
                        counter += BinaryResources.GetInt(0)
                        oBeam_X0 = CInt(y0 + (vertex_extr.Ymax - stressLine.yp(ipw)) * DepthFcoof)
                        oBeam_Y0 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof - Math.Abs(PRSx(ipw, frrr)) * stressFcoof * stressLine.xDir(ipw))
                        gr.DrawLine(grayPen, Beam_Y0, Beam_X0, oBeam_Y0, oBeam_X0)

                        Beam_X01 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof - Math.Abs(timestep(ipw, frrr)) * stressFcoof * stressLine.xDir(ipw))
                        gr.DrawLine(grayPen, oBeam_Y0, oBeam_X0, Beam_X01, oBeam_X0)
                        ' Here the carried point stays at the PRSx position, so the timestep step
                        ' is drawn as a spur and the next segment starts from the PRSx side.
                        Beam_Y0 = oBeam_Y0
                        Beam_X0 = oBeam_X0
                        If counter = Nmm Then
                            oBeam_X1 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof)
                            oBeam_Y1 = Beam_X0

                            ' Intermediate and final arrows in this branch are labelled with the
                            ' PRSx value.
                            GraphDrawing2.Draw_Arrow_FromTo(gr, Beam_Y0, Beam_X0, oBeam_X1, oBeam_Y1, Math.Round(PRSx(ipw, frrr), BinaryResources.GetInt(2)), BinaryResources.GetInt(1) <> 0, grayPen.Color, _MainFont, vBrush)
                            counter = BinaryResources.GetInt(1)
                        End If
                    End If
                Next ipw

                ' The closing arrow and label for the last point use PRSx, matching the loop.
                ipw = stressLine.np
                If stressLine.xDir(ipw) Then


                    oBeam_X1 = CInt(x0 + (stressLine.xp(ipw) - vertex_extr.Xmin) * distFcoof)
                    oBeam_Y1 = Beam_X0

                    GraphDrawing2.Draw_Arrow_FromTo(gr, Beam_Y0, Beam_X0, oBeam_X1, oBeam_Y1, Math.Round(PRSx(ipw, frrr), BinaryResources.GetInt(2)), BinaryResources.GetInt(1) <> 0, grayPen.Color, _MainFont, vBrush)

                    If UnitConversions.ShowMeshLines Then
                        If Not Math.Round(PRSx(ipw, frrr), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8) Then
                            Dim DirectionArrow As String = Math.Round(PRSx(ipw, frrr), BinaryResources.GetInt(2))
                            gr.DrawString(DirectionArrow, _MainFont, pBrush, Beam_Y0, Beam_X0)

                        End If
                    End If
                End If
            End If

        End If


        ' Also reached when the first direction equals the BinaryResources.GetInt(1) threshold, in
        ' which case neither branch draws anything.
        Return



    End Sub

#End Region

End Module
