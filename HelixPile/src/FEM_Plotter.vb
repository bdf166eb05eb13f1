' Renders finite element results onto a GDI+ Graphics surface. Element triangles are colour-filled
' from nodal values, outlined, labelled, marked for yielding, shown deformed or given displacement
' arrows, and a colour legend is drawn beside them. DrawFEMresults drives a plot: it passes each
' entry of TriangleList to DrawTriangle, overlays zero-pressure lines through DrawWatertable and
' isolineWaterTableInTriangle when the stage's water mode is 7, adds deformed wall lines, and ends
' with a legend from DrawShadeMeasur or DrawYieldingTable. Fill colours come from getColor, which
' places a value between a Min and a Max field on a blue-cyan-green-yellow-red ramp, so
' RESULT_VISIBLE and the public range fields are shared state that must be set before drawing. A
' separate path, plotSectionResults, samples the triangles along a line of points and hands the
' values to Draw_Along_PointsSingle, which draws a filled diagram and has PlotValuesLocalMaxMin
' label its extremes.
Imports System.Drawing.Drawing2D

''' <summary>
''' RESULT_VISIBLE, declared first below, holds one of the RES_ codes. It picks what DrawTriangle
''' fills, which legend DrawFEMresults draws and which ramp direction DrawShadeMeasur uses. Codes
''' with no fill branch, such as RES_NONE, leave triangles unfilled but still outlined.
''' </summary>
Public Class FEM_Plotter
    '================================================
    Public RESULT_VISIBLE As Integer = 0
    ''' <summary>
    ''' Passed by DrawFEMresults and DrawFEMresultsStruct as the drawLine argument, so it switches
    ''' element outlines and their ID labels on or off.
    ''' </summary>
    Public MESH_VISIBLE As Boolean

    ''' <summary>
    ''' Selects the displacement arrows DrawTriangle adds at each corner: 0 draws full displacement
    ''' vectors, 2 only the x component and 3 only the z component; any other value draws none.
    ''' </summary>
    Public DISP_ARR0WS_TYPE As Integer = 0
    ''' <summary>
    ''' When set, each arrow is labelled with its magnitude rounded to three decimals, followed by
    ''' the project's displacement unit text.
    ''' </summary>
    Public DISP_ARROW_SHOWVALS As Boolean
    ''' <summary>
    ''' Makes DrawFEMresults write a strength label midway between ExtraData.coorE and coorw at
    ''' elevation coors.
    ''' </summary>
    Public Show_CiPhi As Boolean = False
    ''' <summary>
    ''' NODEIDS_VISIBLE and ELEIDS_VISIBLE only take effect inside the drawLine block, so they show
    ''' nothing while MESH_VISIBLE is off.
    ''' </summary>
    Public NODEIDS_VISIBLE As Boolean = False
    Public ELEIDS_VISIBLE As Boolean = False

    ''' <summary>
    ''' Deformed shapes are scaled so that the largest absolute displacement component is drawn as
    ''' this many model units; DrawTriangle, DrawTriangleStructural and DrawWall all use the same
    ''' factor.
    ''' </summary>
    Public scaleCoef As Double = 60.0R


    '================================================

    Public Const RES_NONE = 0
    ''' <summary>
    ''' Result codes stored in RESULT_VISIBLE and passed as numbi to plotSectionResults.
    ''' DrawFEMresults picks the legend by the literal numbers, so renumbering a code also needs the
    ''' Select Case there changed.
    ''' </summary>
    Public Const RES_DX = 1
    Public Const RES_DZ = 2
    Public Const RES_SIGMAXX = 3
    Public Const RES_SIGMAZZ_TOT = 4
    Public Const RES_SIGMAZZ_EFF = 5
    Public Const RES_SHEAR_T = 6
    Public Const RES_WATER_U = 7
    Public Const RES_WATER_H = 8
    Public Const RES_DEFORMATION = 9
    Public Const RES_YIELDEDELEMENTS = 10
    Public Const RES_WATER_EXCESPOREPRESSURE = 11
    Public Const RES_Qx = 12
    Public Const RES_Qy = 13
    Public Const RES_Qabs = 14
    Public Const RES_s1 = 14
    Public Const RES_s3 = 15
    Public Const RES_s1_plus_s3 = 16
    Public Const RES_s1_minus_s3 = 17
    Public Const RES_abs_DU = 18
    Public Const RES_lodeAngle = 19

    Public Const Res_failureRatio = 20


    Public currentNsection As Integer = -1
    Public currentStageCur As Integer = -1
    ''' <summary>
    ''' Elements drawn by DrawFEMresults and searched by plotSectionResults; both skip entries whose
    ''' active flag is False.
    ''' </summary>
    Public TriangleList As New List(Of ResultTriangle)
    ''' <summary>
    ''' Groups of gravity wall elements; DrawFEMresultsStruct outlines the triangles of the active
    ''' groups only.
    ''' </summary>
    Public gravityWallList As New List(Of resultGravityWall)
    '=========================================

    Public SxxMin As Double
    ''' <summary>
    ''' From SxxMin above down to lodeAngleMax, these Min/Max pairs are the colour ranges getColor
    ''' maps onto the ramp and the values the legend prints. Nothing in this class fills them, so
    ''' the caller sets them for the current stage. uxMin/uxMax and uzMin/uzMax also scale the
    ''' deformed shapes and the arrow lengths.
    ''' </summary>
    Public SzzMin As Double
    Public SzztotMin As Double
    Public SxzMin As Double
    ''' <summary>
    ''' Range for the displacement magnitude mode (RES_abs_DU) and its legend.
    ''' </summary>
    Public uMin As Double
    Public uMax As Double

    Public uxMin As Double
    Public uzMin As Double
    Public SxxMax As Double
    Public SzzMax As Double
    Public SzztotMax As Double
    Public SxzMax As Double

    Public uxMax As Double
    Public uzMax As Double

    Public HeadMin As Double
    Public HeadMax As Double
    Public PressureMin As Double
    Public PressureMax As Double

    Public PexcesMin As Double
    Public PexcesMax As Double

    Public qxMin As Double
    Public qyMin As Double
    Public qabsMin As Double

    Public qxMax As Double
    Public qyMax As Double
    Public qabsMax As Double

    Public lodeAngleMin As Double
    Public lodeAngleMax As Double

    ''' <summary>
    ''' Draws one element. It projects the three corner nodes to pixels, fills the element according
    ''' to RESULT_VISIBLE, and, when drawLine is set, outlines it with the given pen and adds ID
    ''' labels. It then adds displacement arrows chosen by DISP_ARR0WS_TYPE. Fills read the Min/Max
    ''' fields of this class, so these must already hold the ranges of the stage being drawn.
    ''' </summary>
    Friend Sub DrawTriangle(ByRef a As ResultTriangle,
                            ByRef pen As Pen,
                            ByRef g As Graphics,
                            ByRef myScale As GraphDrawing2.GraphSettings,
                            ByRef X0 As Integer,
                            ByRef Y0 As Integer,
                            ByRef myAnalysis As ProjectInfoHelper.ProjectInfo2,
                            Optional ByVal drawLine As Boolean = True)

        If a.active Then
            ' Create points that define polygon.
            Dim myP(2) As Point

            ' Model-to-pixel mapping: x is measured from Xmin, and y downward from Ymax because
            ' screen y grows down. With X0 = 50, Xmin = 0 and XScale = 10, a node at x = 3 lands
            ' at pixel 80. With Y0 = 20, Ymax = 10 and YScale = 10, a node at y = 4 lands at pixel
            ' 80. Results go into Integer point fields, so they are rounded to whole pixels.
            myP(0).X = X0 + (a.Nodei.X - myScale.Xmin) * myScale.XScale
            myP(0).Y = Y0 + (myScale.Ymax - a.Nodei.Y) * myScale.YScale
            myP(1).X = X0 + (a.SecondNode.X - myScale.Xmin) * myScale.XScale
            myP(1).Y = Y0 + (myScale.Ymax - a.SecondNode.Y) * myScale.YScale
            myP(2).X = X0 + (a.nodek.X - myScale.Xmin) * myScale.XScale
            myP(2).Y = Y0 + (myScale.Ymax - a.nodek.Y) * myScale.YScale

            ' Define the path.
            Dim p As New GraphicsPath

            ' Add the polygon.
            Dim PP As New Point()
            ' Pixel centroid of the three corners; it anchors the element ID label and the yield
            ' marker circle.
            PP.X = CInt((myP(0).X + myP(1).X + myP(2).X) / 3.0R)
            PP.Y = CInt((myP(0).Y + myP(1).Y + myP(2).Y) / 3.0R)
            ' Pixel height and width of the element's bounding box; the smaller of the two sizes
            ' the yield marker.
            Dim dy = Math.Max(Math.Max(myP(0).Y, myP(1).Y), myP(2).Y) - Math.Min(Math.Min(myP(0).Y, myP(1).Y), myP(2).Y)
            Dim dx = Math.Max(Math.Max(myP(0).X, myP(1).X), myP(2).X) - Math.Min(Math.Min(myP(0).X, myP(1).X), myP(2).X)
            ' When any two corners land on the same pixel, the empty branch skips everything for
            ' this element: fill, outline, labels and arrows.
            If (myP(0).X = myP(1).X And myP(0).Y = myP(1).Y) Or
               (myP(0).X = myP(2).X And myP(0).Y = myP(2).Y) Or
               (myP(2).X = myP(1).X And myP(2).Y = myP(1).Y) Then
            Else
                ' Three corners on one pixel column or row would give a zero-area path, so the
                ' second corner is shifted by one pixel to give the path and the gradient brush
                ' some area.
                If (myP(0).X = myP(1).X And myP(0).X = myP(2).X) Then
                    myP(1).X += 1
                End If
                If (myP(0).Y = myP(1).Y And myP(0).Y = myP(2).Y) Then
                    myP(1).Y += 1
                End If

                ' p holds the undeformed outline. Every fill uses it, and so does the outline
                ' drawn later, even in deformation mode.
                p.AddLines(myP)
                p.CloseFigure()
                ' Each contour mode builds a PathGradientBrush on the element path. Corner colours
                ' come from the nodal values and the centre colour from their mean, so GDI+ blends
                ' the colours across the element. Passing True to getColor reverses the ramp
                ' (range maximum blue, minimum red); only RES_DX and RES_abs_DU use the forward
                ' ramp. Any exception, including an out-of-range colour component, is swallowed
                ' and leaves this element unfilled.
                If RESULT_VISIBLE = RES_SIGMAXX Then
                    Try
                        Dim path_gradient_brush As _
                                                New PathGradientBrush(p)

                        ' SurroundColors pair with the path points in order, so entry 0 belongs to
                        ' Nodei, 1 to SecondNode and 2 to nodek, matching the order of myP.
                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.Sxx(0), SxxMin, SxxMax, True),
                                getColor(a.Sxx(1), SxxMin, SxxMax, True),
                                getColor(a.Sxx(2), SxxMin, SxxMax, True)
                                }
                        ' The centre colour is that of the mean corner value: with Sxx values of
                        ' 10, 20 and 30 kPa, the centre takes the colour of 20.
                        path_gradient_brush.CenterColor =
                            getColor(((a.Sxx(0) + a.Sxx(1) + a.Sxx(2)) / 3.0R), SxxMin, SxxMax, True)
                        path_gradient_brush.SurroundColors = surrounding_colors

                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try
                ElseIf RESULT_VISIBLE = RES_SIGMAZZ_EFF Then
                    '++++++++++++++++++++++
                    Try
                        Dim path_gradient_brush As _
                                                New PathGradientBrush(p)

                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.Szz(0), SzzMin, SzzMax, True),
                                getColor(a.Szz(1), SzzMin, SzzMax, True),
                                getColor(a.Szz(2), SzzMin, SzzMax, True)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((a.Szz(0) + a.Szz(1) + a.Szz(2)) / 3.0R), SzzMin, SzzMax, True)
                        path_gradient_brush.SurroundColors = surrounding_colors

                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try
                ElseIf RESULT_VISIBLE = RES_SHEAR_T Then
                    '++++++++++++++++++++++
                    Try
                        Dim path_gradient_brush As _
                                                New PathGradientBrush(p)

                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.Sxz(0), SxzMin, SxzMax, True),
                                getColor(a.Sxz(1), SxzMin, SxzMax, True),
                                getColor(a.Sxz(2), SxzMin, SxzMax, True)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((a.Sxz(0) + a.Sxz(1) + a.Sxz(2)) / 3.0R), SxzMin, SxzMax, True)
                        path_gradient_brush.SurroundColors = surrounding_colors

                        g.FillPath(path_gradient_brush, p)

                    Catch ex As Exception
                    End Try
                ElseIf RESULT_VISIBLE = RES_DX Then
                    '++++++++++++++++++++++
                    Try
                        ' Forward ramp, unlike the stress modes, matching the forward legend that
                        ' DrawShadeMeasur draws for codes 1 and 18.
                        Dim path_gradient_brush As _
                                                New PathGradientBrush(p)

                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.ux(0), uxMin, uxMax),
                                getColor(a.ux(1), uxMin, uxMax),
                                getColor(a.ux(2), uxMin, uxMax)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((a.ux(0) + a.ux(1) + a.ux(2)) / 3.0R), uxMin, uxMax)
                        path_gradient_brush.SurroundColors = surrounding_colors

                        g.FillPath(path_gradient_brush, p)

                    Catch ex As Exception
                    End Try

                ElseIf RESULT_VISIBLE = RES_DZ Then
                    '++++++++++++++++++++++
                    Try
                        Dim path_gradient_brush As _
                                                New PathGradientBrush(p)

                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.uz(0), uzMin, uzMax, True),
                                getColor(a.uz(1), uzMin, uzMax, True),
                                getColor(a.uz(2), uzMin, uzMax, True)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((a.uz(0) + a.uz(1) + a.uz(2)) / 3.0R), uzMin, uzMax, True)
                        path_gradient_brush.SurroundColors = surrounding_colors

                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try

                ElseIf RESULT_VISIBLE = RES_abs_DU Then
                    '++++++++++++++++++++++
                    Try
                        Dim path_gradient_brush As _
                                                New PathGradientBrush(p)

                        ' Each corner is coloured by its displacement magnitude sqrt(ux² + uz²),
                        ' placed within uMin..uMax; ux = 3 and uz = 4 give 5.
                        Dim surrounding_colors() As Color =
                            {
                                getColor(Math.Sqrt(a.uz(0) ^ 2 + a.ux(0) ^ 2), uMin, uMax),
                                getColor(Math.Sqrt(a.uz(1) ^ 2 + a.ux(1) ^ 2), uMin, uMax),
                                getColor(Math.Sqrt(a.uz(2) ^ 2 + a.ux(2) ^ 2), uMin, uMax)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((Math.Sqrt(a.uz(0) ^ 2 + a.ux(0) ^ 2) +
                                       Math.Sqrt(a.uz(1) ^ 2 + a.ux(1) ^ 2) +
                                       Math.Sqrt(a.uz(2) ^ 2 + a.ux(2) ^ 2)) / 3.0R), uMin, uMax)
                        path_gradient_brush.SurroundColors = surrounding_colors

                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try
                ElseIf RESULT_VISIBLE = RES_WATER_U Then
                    '++++++++++++++++++++++
                    Try
                        ' Pore-pressure and head fills are drawn only for elements flagged
                        ' activeWater; other elements stay unfilled but are still outlined.
                        If a.activeWater Then
                            Dim path_gradient_brush As _
                                                New PathGradientBrush(p)

                            Dim surrounding_colors() As Color =
                            {
                                getColor(a.Pressure(0), PressureMin, PressureMax, True),
                                getColor(a.Pressure(1), PressureMin, PressureMax, True),
                                getColor(a.Pressure(2), PressureMin, PressureMax, True)
                                }
                            path_gradient_brush.CenterColor =
                            getColor(((a.Pressure(0) + a.Pressure(1) + a.Pressure(2)) / 3.0R), PressureMin, PressureMax, True)
                            path_gradient_brush.SurroundColors = surrounding_colors

                            g.FillPath(path_gradient_brush, p)
                        End If
                    Catch ex As Exception
                    End Try
                ElseIf RESULT_VISIBLE = RES_WATER_H Then
                    '++++++++++++++++++++++
                    Try
                        If a.activeWater Then
                            Dim path_gradient_brush As _
                                                New PathGradientBrush(p)

                            Dim surrounding_colors() As Color =
                            {
                                getColor(a.Head(0), HeadMin, HeadMax, True),
                                getColor(a.Head(1), HeadMin, HeadMax, True),
                                getColor(a.Head(2), HeadMin, HeadMax, True)
                                }
                            path_gradient_brush.CenterColor =
                            getColor(((a.Head(0) + a.Head(1) + a.Head(2)) / 3.0R), HeadMin, HeadMax, True)
                            path_gradient_brush.SurroundColors = surrounding_colors

                            g.FillPath(path_gradient_brush, p)
                        End If
                    Catch ex As Exception
                    End Try
                ElseIf RESULT_VISIBLE = RES_SIGMAZZ_TOT Then
                    '++++++++++++++++++++++
                    Try
                        Dim path_gradient_brush As _
                                                New PathGradientBrush(p)

                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.SzzTotal(0), SzztotMin, SzztotMax, True),
                                getColor(a.SzzTotal(1), SzztotMin, SzztotMax, True),
                                getColor(a.SzzTotal(2), SzztotMin, SzztotMax, True)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((a.SzzTotal(0) + a.SzzTotal(1) + a.SzzTotal(2)) / 3.0R), SzztotMin, SzztotMax, True)
                        path_gradient_brush.SurroundColors = surrounding_colors
                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try
                ElseIf RESULT_VISIBLE = RES_Qx Then
                    '++++++++++++++++++++++
                    Try
                        Dim path_gradient_brush As _
                                                New PathGradientBrush(p)

                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.qx(0), qxMin, qxMax, True),
                                getColor(a.qx(1), qxMin, qxMax, True),
                                getColor(a.qx(2), qxMin, qxMax, True)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((a.qx(0) + a.qx(1) + a.qx(2)) / 3.0R), qxMin, qxMax, True)
                        path_gradient_brush.SurroundColors = surrounding_colors
                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try

                ElseIf RESULT_VISIBLE = RES_Qy Then
                    '++++++++++++++++++++++
                    Try
                        Dim path_gradient_brush As _
                                            New PathGradientBrush(p)

                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.qy(0), qyMin, qyMax, True),
                                getColor(a.qy(1), qyMin, qyMax, True),
                                getColor(a.qy(2), qyMin, qyMax, True)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((a.qy(0) + a.qy(1) + a.qy(2)) / 3.0R), qyMin, qyMax, True)
                        path_gradient_brush.SurroundColors = surrounding_colors
                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try
                ElseIf RESULT_VISIBLE = RES_Qabs Then
                    '++++++++++++++++++++++
                    Try
                        Dim path_gradient_brush As _
                                            New PathGradientBrush(p)

                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.qabs(0), qabsMin, qabsMax, True),
                                getColor(a.qabs(1), qabsMin, qabsMax, True),
                                getColor(a.qabs(2), qabsMin, qabsMax, True)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((a.qabs(0) + a.qabs(1) + a.qabs(2)) / 3.0R), qabsMin, qabsMax, True)
                        path_gradient_brush.SurroundColors = surrounding_colors
                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try
                ElseIf RESULT_VISIBLE = RES_lodeAngle Then
                    '++++++++++++++++++++++
                    Try
                        Dim path_gradient_brush As _
                                            New PathGradientBrush(p)

                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.lodeAngle(0), lodeAngleMin, lodeAngleMax, True),
                                getColor(a.lodeAngle(1), lodeAngleMin, lodeAngleMax, True),
                                getColor(a.lodeAngle(2), lodeAngleMin, lodeAngleMax, True)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((a.lodeAngle(0) + a.lodeAngle(1) + a.lodeAngle(2)) / 3.0R), lodeAngleMin, lodeAngleMax, True)
                        path_gradient_brush.SurroundColors = surrounding_colors
                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try
                ElseIf RESULT_VISIBLE = Res_failureRatio Then
                    '++++++++++++++++++++++
                    Try
                        Dim path_gradient_brush As _
                                            New PathGradientBrush(p)

                        ' Failure ratio uses the fixed range 0 to 1 rather than a stored Min/Max
                        ' pair; with the reversed ramp, 1 is blue and 0 is red.
                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.failRatio(0), 0, 1, True),
                                getColor(a.failRatio(1), 0, 1, True),
                                getColor(a.failRatio(2), 0, 1, True)
                                }
                        path_gradient_brush.CenterColor =
                            getColor(((a.failRatio(0) + a.failRatio(1) + a.failRatio(2)) / 3.0R), 0, 1, True)
                        path_gradient_brush.SurroundColors = surrounding_colors
                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try

                ElseIf RESULT_VISIBLE = RES_DEFORMATION Then

                    ' Deformation exaggeration: the largest of uxMax, |uxMin|, uzMax and |uzMin|
                    ' is drawn as scaleCoef model units. With scaleCoef = 60 and a largest value
                    ' of 0.02, the factor is 3000, so a node that moves 0.01 is shown shifted by
                    ' 30 units.
                    Dim dumfactor = scaleCoef / Math.Max(Math.Max(uxMax, Math.Abs(uxMin)), Math.Max(uzMax, Math.Abs(uzMin)))
                    ' These lines overwrite myP, so the node ID labels and arrows drawn further
                    ' down sit at the deformed corners, while the outline still uses the
                    ' undeformed path p. A positive uz moves a corner up the screen.
                    myP(0).X = X0 + (a.Nodei.X + dumfactor * a.ux(0) - myScale.Xmin) * myScale.XScale
                    myP(0).Y = Y0 + (myScale.Ymax - (a.Nodei.Y + dumfactor * a.uz(0))) * myScale.YScale
                    myP(1).X = X0 + (a.SecondNode.X + dumfactor * a.ux(1) - myScale.Xmin) * myScale.XScale
                    myP(1).Y = Y0 + (myScale.Ymax - (a.SecondNode.Y + dumfactor * a.uz(1))) * myScale.YScale
                    myP(2).X = X0 + (a.nodek.X + dumfactor * a.ux(2) - myScale.Xmin) * myScale.XScale
                    myP(2).Y = Y0 + (myScale.Ymax - (a.nodek.Y + dumfactor * a.uz(2))) * myScale.YScale

                    ' Define the path.
                    Dim pp1 As New GraphicsPath

                    ' Add the polygon.
                    pp1.AddLines(myP)
                    pp1.CloseFigure()

                    ' Deformation mode draws only this light grey displaced outline; no fill is
                    ' applied.
                    g.DrawPath(Pens.LightGray, pp1)

                ElseIf RESULT_VISIBLE = RES_YIELDEDELEMENTS Then
                    ' Yield mode marks each yielding element with one circle at its centroid;
                    ' elements that are not yielding get nothing beyond the outline.
                    If a.isYielding Then
                        Dim b(2) As Brush
                        ' Nodal states 1 to 5 map to the colours that DrawYieldingTable labels
                        ' Tension, Compression, Cohesion, Mobilisation and Turning. Any other
                        ' state leaves that brush entry as Nothing.
                        For i = 0 To 2
                            If a.state(i) = 1 Then
                                b(i) = Brushes.DarkRed
                            End If
                            If a.state(i) = 2 Then
                                b(i) = Brushes.Aquamarine
                            End If
                            If a.state(i) = 3 Then
                                b(i) = Brushes.Blue
                            End If
                            If a.state(i) = 4 Then
                                b(i) = Brushes.Yellow
                            End If
                            If a.state(i) = 5 Then
                                b(i) = Brushes.Magenta
                            End If
                        Next

                        Try
                            ' The circle diameter is 7.5 times the smaller bounding-box side,
                            ' centred on the centroid. With dx = 4 and dy = 6 pixels the diameter
                            ' is 30, so the left edge is PP.X - 15.
                            Dim mydiam As Integer = CInt(Int(7.5R * Math.Min(dy, dx)))
                            Dim leftpoint As Integer = CInt(Int(PP.X - mydiam / 2.0R))
                            Dim uppoint As Integer = CInt(Int(PP.Y - mydiam / 2.0R))
                            ' Only the first node's state picks the fill. If that state is outside
                            ' 1 to 5, the brush is Nothing, FillEllipse throws, and the Catch
                            ' leaves the element unmarked.
                            g.FillEllipse(b(0), leftpoint, uppoint, mydiam, mydiam)
                            g.DrawEllipse(Pens.Black, leftpoint, uppoint, mydiam, mydiam)

                        Catch ex As Exception : End Try
                    End If

                ElseIf RESULT_VISIBLE = RES_WATER_EXCESPOREPRESSURE Then
                    Try
                        Dim path_gradient_brush As _
                                            New PathGradientBrush(p)

                        Dim surrounding_colors() As Color =
                            {
                                getColor(a.Pexces(0), PexcesMin, PexcesMax, True),
                                getColor(a.Pexces(1), PexcesMin, PexcesMax, True),
                                getColor(a.Pexces(2), PexcesMin, PexcesMax, True)
                                }
                        path_gradient_brush.CenterColor =
                        getColor(((a.Pexces(0) + a.Pexces(1) + a.Pexces(2)) / 3.0R), PexcesMin, PexcesMax, True)
                        path_gradient_brush.SurroundColors = surrounding_colors
                        g.FillPath(path_gradient_brush, p)
                    Catch ex As Exception
                    End Try

                End If

                ' DrawFEMresults passes MESH_VISIBLE as drawLine; ID labels are drawn only inside
                ' this block.
                If (drawLine) Then
                    g.DrawPath(pen, p)
                    If ELEIDS_VISIBLE Then
                        Dim myBrush As New SolidBrush(Color.SlateGray)
                        Dim myFont As New Font("", 5)
                        Dim MyBrush2 = New SolidBrush(Color.SlateGray)
                        ' The element ID sits 5 pixels above the centroid in a 5-point font.
                        g.DrawString(CStr(a.triangleid), myFont, MyBrush2, CSng(PP.X), CSng(PP.Y - 5))
                    End If
                    If NODEIDS_VISIBLE Then
                        Dim myBrush As New SolidBrush(Color.DarkGreen)
                        Dim myFont As New Font("", 5)
                        Dim MyBrush2 = New SolidBrush(Color.DarkGreen)
                        ' Corner node IDs go 5 pixels below each corner; in deformation mode these
                        ' are the displaced corners.
                        g.DrawString(CStr(a.Nodei.ID), myFont, MyBrush2, CSng(myP(0).X), CSng(myP(0).Y + 5))
                        g.DrawString(CStr(a.SecondNode.ID), myFont, MyBrush2, CSng(myP(1).X), CSng(myP(1).Y + 5))
                        g.DrawString(CStr(a.nodek.ID), myFont, MyBrush2, CSng(myP(2).X), CSng(myP(2).Y + 5))

                        ' Mid-side node IDs go at the edge midpoints, shifted 60 pixels down:
                        ' LNodeId on edge Nodei–SecondNode, MNodeId on SecondNode–nodek, and
                        ' NNodeId on nodek–Nodei.
                        g.DrawString(CStr(a.LNodeId), myFont, MyBrush2, CSng((myP(0).X + myP(1).X) / 2.0R), CSng((myP(0).Y + myP(1).Y) / 2.0R + 60))
                        g.DrawString(CStr(a.MNodeId), myFont, MyBrush2, CSng((myP(1).X + myP(2).X) / 2.0R), CSng((myP(1).Y + myP(2).Y) / 2.0R + 60))
                        g.DrawString(CStr(a.NNodeId), myFont, MyBrush2, CSng((myP(0).X + myP(2).X) / 2.0R), CSng((myP(2).Y + myP(0).Y) / 2.0R + 60))

                    End If
                End If


                ' Mode 0 draws a full displacement vector at each corner whose displacement is not
                ' zero. All corners share one scale, so arrow lengths can be compared across the
                ' whole mesh.
                If DISP_ARR0WS_TYPE = 0 Then
                    Dim mystring As String = ""
                    Dim myFont As Font = UnitConversions.TitleFont
                    Dim myLen As Double
                    Dim myAng As Double
                    If Math.Sqrt(a.ux(0) ^ 2 + a.uz(0) ^ 2) <> 0.0R Then
                        If DISP_ARROW_SHOWVALS Then
                            mystring = Math.Round(Math.Sqrt(a.ux(0) ^ 2 + a.uz(0) ^ 2), 3) &
                                       ": " & CountryLookup.Project3D.GeneralInfo.d
                        End If
                        ' Arrow length in pixels is 195 times the node's displacement magnitude,
                        ' divided by the largest absolute value among the ux and uz ranges. A node
                        ' with a magnitude of 0.01, against a largest component of 0.02, gets 97.5
                        ' pixels.
                        myLen = (195.0R) * Math.Sqrt(a.ux(0) ^ 2 + a.uz(0) ^ 2) / Math.Max(Math.Max(Math.Abs(uzMax), Math.Abs(uzMin)), Math.Max(Math.Abs(uxMax), Math.Abs(uxMin)))
                        ' uz is negated because screen y grows downward, so an upward displacement
                        ' points up on screen.
                        myAng = Math.Atan2(-a.uz(0), a.ux(0))
                        ' DrawLeader receives the point one arrow length from the corner along the
                        ' displacement direction, together with the length and the angle. mystring
                        ' stays empty unless DISP_ARROW_SHOWVALS is set.
                        GraphDrawing2.DrawLeader(g, myP(0).X + myLen * Math.Cos(myAng), myP(0).Y + myLen * Math.Sin(myAng), myLen, myAng, 93.0R, 0.0R, mystring, Pens.Red, myFont)
                    End If
                    If Math.Sqrt(a.ux(1) ^ 2 + a.uz(1) ^ 2) <> 0.0R Then
                        If DISP_ARROW_SHOWVALS Then
                            mystring = Math.Round(Math.Sqrt(a.ux(1) ^ 2 + a.uz(1) ^ 2), 3) &
                                       ": " & CountryLookup.Project3D.GeneralInfo.d
                        End If
                        myLen = (195.0R) * Math.Sqrt(a.ux(1) ^ 2 + a.uz(1) ^ 2) / Math.Max(Math.Max(Math.Abs(uzMax), Math.Abs(uzMin)), Math.Max(Math.Abs(uxMax), Math.Abs(uxMin)))
                        myAng = Math.Atan2(-a.uz(1), a.ux(1))
                        GraphDrawing2.DrawLeader(g, myP(1).X + myLen * Math.Cos(myAng), myP(1).Y + myLen * Math.Sin(myAng), myLen, myAng, 93.0R, 0.0R, mystring, Pens.Red, myFont)
                    End If
                    If Math.Sqrt(a.ux(2) ^ 2 + a.uz(2) ^ 2) <> 0.0R Then
                        If DISP_ARROW_SHOWVALS Then
                            mystring = Math.Round(Math.Sqrt(a.ux(2) ^ 2 + a.uz(2) ^ 2), 3) &
                                       ": " & CountryLookup.Project3D.GeneralInfo.d
                        End If
                        myLen = (195.0R) * Math.Sqrt(a.ux(2) ^ 2 + a.uz(2) ^ 2) / Math.Max(Math.Max(Math.Abs(uzMax), Math.Abs(uzMin)), Math.Max(Math.Abs(uxMax), Math.Abs(uxMin)))
                        myAng = Math.Atan2(-a.uz(2), a.ux(2))
                        GraphDrawing2.DrawLeader(g, myP(2).X + myLen * Math.Cos(myAng), myP(2).Y + myLen * Math.Sin(myAng), myLen, myAng, 93.0R, 0.0R, mystring, Pens.Red, myFont)
                    End If
                ElseIf DISP_ARR0WS_TYPE = 2 Then
                    ' Mode 2 shows only the horizontal components, scaled by the largest absolute
                    ' ux alone.
                    Dim mystring As String = ""
                    Dim myFont As Font = UnitConversions.TitleFont
                    Dim myLen As Double
                    Dim myAng As Double
                    If a.ux(0) <> 0.0R Then
                        If DISP_ARROW_SHOWVALS Then
                            mystring = Math.Round(Math.Sqrt(a.ux(0) ^ 2), 3) &
                                       ": " & CountryLookup.Project3D.GeneralInfo.d
                        End If
                        myLen = (195.0R) * Math.Sqrt(a.ux(0) ^ 2) / Math.Max(Math.Abs(uxMax), Math.Abs(uxMin))
                        ' Atan2 with a zero y argument gives 0 for a positive ux and pi for a
                        ' negative one, so the arrow is always horizontal.
                        myAng = Math.Atan2(0.0R, a.ux(0))
                        GraphDrawing2.DrawLeader(g, myP(0).X + myLen * Math.Cos(myAng), myP(0).Y + myLen * Math.Sin(myAng), myLen, myAng, 93.0R, 0.0R, mystring, Pens.Red, myFont)
                    End If
                    If a.ux(1) <> 0.0R Then
                        If DISP_ARROW_SHOWVALS Then
                            mystring = Math.Round(Math.Sqrt(a.ux(1) ^ 2), 3) &
                                       ": " & CountryLookup.Project3D.GeneralInfo.d
                        End If
                        myLen = (195.0R) * Math.Sqrt(a.ux(1) ^ 2) / Math.Max(Math.Abs(uxMax), Math.Abs(uxMin))
                        myAng = Math.Atan2(0.0R, a.ux(1))
                        GraphDrawing2.DrawLeader(g, myP(1).X + myLen * Math.Cos(myAng), myP(1).Y + myLen * Math.Sin(myAng), myLen, myAng, 93.0R, 0.0R, mystring, Pens.Red, myFont)
                    End If
                    If a.ux(2) <> 0.0R Then
                        If DISP_ARROW_SHOWVALS Then
                            mystring = Math.Round(Math.Sqrt(a.ux(2) ^ 2), 3) &
                                       ": " & CountryLookup.Project3D.GeneralInfo.d
                        End If
                        myLen = (195.0R) * Math.Sqrt(a.ux(2) ^ 2) / Math.Max(Math.Abs(uxMax), Math.Abs(uxMin))
                        myAng = Math.Atan2(0.0R, a.ux(2))
                        GraphDrawing2.DrawLeader(g, myP(2).X + myLen * Math.Cos(myAng), myP(2).Y + myLen * Math.Sin(myAng), myLen, myAng, 93.0R, 0.0R, mystring, Pens.Red, myFont)
                    End If

                ElseIf DISP_ARR0WS_TYPE = 3 Then
                    ' Mode 3 shows only the vertical components, scaled by the largest absolute uz
                    ' alone.
                    Dim mystring As String = ""
                    Dim myFont As Font = UnitConversions.TitleFont
                    Dim myLen As Double
                    Dim myAng As Double
                    If a.uz(0) <> 0.0R Then
                        If DISP_ARROW_SHOWVALS Then
                            mystring = Math.Round(Math.Sqrt(a.uz(0) ^ 2), 3) &
                                       ": " & CountryLookup.Project3D.GeneralInfo.d
                        End If
                        myLen = (195.0R) * Math.Sqrt(a.uz(0) ^ 2) / Math.Max(Math.Abs(uzMax), Math.Abs(uzMin))
                        ' Atan2 with a zero x argument gives -pi/2 for a positive uz, which points
                        ' up on screen, and pi/2 for a negative one.
                        myAng = Math.Atan2(-a.uz(0), 0.0R)
                        GraphDrawing2.DrawLeader(g, myP(0).X + myLen * Math.Cos(myAng), myP(0).Y + myLen * Math.Sin(myAng), myLen, myAng, 93.0R, 0.0R, mystring, Pens.Red, myFont)
                    End If
                    If a.uz(1) <> 0.0R Then
                        If DISP_ARROW_SHOWVALS Then
                            mystring = Math.Round(Math.Sqrt(a.uz(1) ^ 2), 3) &
                                       ": " & CountryLookup.Project3D.GeneralInfo.d
                        End If
                        myLen = (195.0R) * Math.Sqrt(a.uz(1) ^ 2) / Math.Max(Math.Abs(uzMax), Math.Abs(uzMin))
                        myAng = Math.Atan2(-a.uz(1), 0.0R)
                        GraphDrawing2.DrawLeader(g, myP(1).X + myLen * Math.Cos(myAng), myP(1).Y + myLen * Math.Sin(myAng), myLen, myAng, 93.0R, 0.0R, mystring, Pens.Red, myFont)
                    End If
                    If a.uz(2) <> 0.0R Then
                        If DISP_ARROW_SHOWVALS Then
                            mystring = Math.Round(Math.Sqrt(a.uz(2) ^ 2), 3) &
                                       ": " & CountryLookup.Project3D.GeneralInfo.d
                        End If
                        myLen = (195.0R) * Math.Sqrt(a.uz(2) ^ 2) / Math.Max(Math.Abs(uzMax), Math.Abs(uzMin))
                        myAng = Math.Atan2(-a.uz(2), 0.0R)
                        GraphDrawing2.DrawLeader(g, myP(2).X + myLen * Math.Cos(myAng), myP(2).Y + myLen * Math.Sin(myAng), myLen, myAng, 93.0R, 0.0R, mystring, Pens.Red, myFont)
                    End If
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Draws the zero pore-pressure line across one active element as a dark blue polyline, using
    ''' the edge points that isolineWaterTableInTriangle collects.
    ''' </summary>
    Friend Sub DrawWatertable(ByRef a As ResultTriangle,
                            ByRef pen As Pen,
                            ByRef g As Graphics,
                            ByRef myScale As GraphDrawing2.GraphSettings,
                            ByRef X0 As Integer,
                            ByRef Y0 As Integer,
                            ByRef myAnalysis As ProjectInfoHelper.ProjectInfo2,
                            Optional ByVal drawLine As Boolean = True)

        If a.active Then
            ' Create points that define polygon.
            Dim X As New List(Of Double)
            Dim Y As New List(Of Double)

            ' Define the path.
            Dim pp1 As New GraphicsPath
            Dim PenWT As New Pen(Color.DarkBlue, 1.0R)

            ' Add the polygon.
            If isolineWaterTableInTriangle(a, X, Y) Then
                ' A single point, where the line only touches a corner, draws nothing. Two or more
                ' points are projected with the same pixel mapping as DrawTriangle.
                If X.Count > 1 Then
                    Dim myP(X.Count - 1) As Point
                    For i = 0 To X.Count - 1

                        myP(i).X = X0 + (X(i) - myScale.Xmin) * myScale.XScale
                        myP(i).Y = Y0 + (myScale.Ymax - Y(i)) * myScale.YScale
                    Next

                    ' Closing the figure joins the last point back to the first; with the usual
                    ' two edge crossings, this just retraces the same segment.
                    pp1.AddLines(myP)
                    pp1.CloseFigure()
                    g.DrawPath(PenWT, pp1)

                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Treats the nodal PressureUn values as linear over the triangle, finds the line where they
    ''' equal sipU, and appends that line's crossings with the three edges to x and y. It returns
    ''' False and adds nothing when all three pressures are equal, or when all are strictly on one
    ''' side of the level. Otherwise it returns True, even if no point was added. Each line is
    ''' handed to LineToLineIntersec either as a vertical line x = b or as y = m x + c.
    ''' </summary>
    Friend Function isolineWaterTableInTriangle(ByVal a As ResultTriangle, ByRef x As List(Of Double), ByRef y As List(Of Double))


        Dim nx1 As Double = a.Nodei.X
        Dim nx2 As Double = a.SecondNode.X
        Dim nx3 As Double = a.nodek.X

        Dim ny1 As Double = a.Nodei.Y
        Dim ny2 As Double = a.SecondNode.Y
        Dim ny3 As Double = a.nodek.Y

        Dim P1 As Double = a.PressureUn(0)
        Dim P2 As Double = a.PressureUn(1)
        Dim P3 As Double = a.PressureUn(2)

        ' The pressure level being traced; every formula below subtracts it, so changing it moves
        ' the traced line to another pressure.
        Dim sipU As Double = 0.0R

        If (P1 = P2 And P2 = P3) Then

            Return False
        ElseIf (P1 > sipU And P2 > sipU And P3 > sipU) Then

            Return False
        ElseIf (P1 < sipU And P2 < sipU And P3 < sipU) Then

            Return False
        Else

            Dim am, bm, cm, Y0 As Double
            ' Equal pressures at nodes 1 and 3 make the zero line parallel to edge 1–3, so a
            ' single point on it is enough: the zero on edge 3–2.
            If P1 = P3 Then
                ' am is the fraction of the way from node 3 towards node 2 where the pressure
                ' reaches sipU; P3 = 10 and P2 = -10 give 0.5, the midpoint of the edge.
                am = (sipU - P3) / (P2 - P3)
                'Y = bm x  +cm
                If nx1 = nx3 Then
                    'triange pareth sto y
                    cm = nx3 - am * nx3 + am * nx2
                    ' cm is the x of that zero point. With edge 1–3 vertical, the zero line is x =
                    ' cm, and the vertical-line overload tests it against each edge.
                    LineToLineIntersec(nx1, ny1, nx2, ny2, cm, x, y)
                    LineToLineIntersec(nx2, ny2, nx3, ny3, cm, x, y)
                    LineToLineIntersec(nx3, ny3, nx1, ny1, cm, x, y)
                    Return True
                ElseIf ny1 = ny3 Then
                    ' With edge 1–3 horizontal, the zero line is y = bm, passed as slope 0 (Y0)
                    ' and intercept bm.
                    bm = ny3 - am * ny3 + am * ny2

                    Y0 = 0.0R
                    LineToLineIntersec(nx1, ny1, nx2, ny2, Y0, bm, x, y)
                    Y0 = 0.0R
                    LineToLineIntersec(nx2, ny2, nx3, ny3, Y0, bm, x, y)
                    Y0 = 0.0R
                    LineToLineIntersec(nx3, ny3, nx1, ny1, Y0, bm, x, y)
                    Return True
                Else
                    ' Otherwise the line takes the slope dm of edge 1–3 and the intercept cdm that
                    ' makes it pass through the zero point on edge 3–2, giving y = dm x + cdm.
                    Dim dm = (ny1 - ny3) / (nx1 - nx3)
                    Dim cdm = -(ny1 - ny3) / (nx1 - nx3) * (nx3 - am * nx3 + am * nx2) + ny3 - am * ny3 + am * ny2
                    LineToLineIntersec(nx1, ny1, nx2, ny2, dm, cdm, x, y)
                    LineToLineIntersec(nx2, ny2, nx3, ny3, dm, cdm, x, y)
                    LineToLineIntersec(nx3, ny3, nx1, ny1, dm, cdm, x, y)
                    Return True
                End If
            ElseIf P2 = P3 Then
                ' The same construction applies when nodes 2 and 3 are equal: the line is parallel
                ' to edge 2–3 and passes through the zero on edge 3–1, at fraction am from node 3.
                am = (sipU - P3) / (P1 - P3)
                'Y = bm x  +cm
                If nx2 = nx3 Then
                    'triange pareth sto y
                    cm = nx3 - am * nx3 + am * nx1
                    LineToLineIntersec(nx1, ny1, nx2, ny2, cm, x, y)
                    LineToLineIntersec(nx2, ny2, nx3, ny3, cm, x, y)
                    LineToLineIntersec(nx3, ny3, nx1, ny1, cm, x, y)
                    Return True
                ElseIf ny2 = ny3 Then
                    bm = ny3 - am * ny3 + am * ny1

                    Y0 = 0.0R
                    LineToLineIntersec(nx1, ny1, nx2, ny2, Y0, bm, x, y)
                    Y0 = 0.0R
                    LineToLineIntersec(nx2, ny2, nx3, ny3, Y0, bm, x, y)
                    Y0 = 0.0R
                    LineToLineIntersec(nx3, ny3, nx1, ny1, Y0, bm, x, y)
                    Return True
                Else
                    Dim dm = (ny2 - ny3) / (nx2 - nx3)
                    Dim cdm = -(ny2 - ny3) / (nx2 - nx3) * (nx3 - am * nx3 + am * nx1) + ny3 - am * ny3 + am * ny1
                    LineToLineIntersec(nx1, ny1, nx2, ny2, dm, cdm, x, y)
                    LineToLineIntersec(nx2, ny2, nx3, ny3, dm, cdm, x, y)
                    LineToLineIntersec(nx3, ny3, nx1, ny1, dm, cdm, x, y)
                    Return True
                End If

            Else
                ' General case: writing the pressure as P3 + s(P1 - P3) + t(P2 - P3) and solving
                ' for sipU gives the line as the base point (EdXy, EdYy), on the line of edge 3–1,
                ' plus t times the direction (EdXm, EdYm). P1 differs from P3 in this branch, so
                ' the divisions are defined.
                Dim EdXm = (nx1 - nx3) * (P3 - P2) / (P1 - P3) + (nx2 - nx3)
                Dim EdXy = (nx3 - (P3 - sipU) * (nx1 - nx3) / (P1 - P3))
                Dim EdYm = (ny1 - ny3) * (P3 - P2) / (P1 - P3) + (ny2 - ny3)
                Dim EdYy = (ny3 - (P3 - sipU) * (ny1 - ny3) / (P1 - P3))

                ' A zero x direction makes the line vertical at x = EdXy.
                If EdXm = 0.0R Then
                    Y0 = EdXy


                    LineToLineIntersec(nx1, ny1, nx2, ny2, Y0, x, y)
                    LineToLineIntersec(nx2, ny2, nx3, ny3, Y0, x, y)
                    LineToLineIntersec(nx3, ny3, nx1, ny1, Y0, x, y)
                    Return True
                ElseIf EdYm = 0.0R Then

                    ' A zero y direction makes the line horizontal at y = EdYy.
                    bm = EdYy

                    Y0 = 0.0R
                    LineToLineIntersec(nx1, ny1, nx2, ny2, Y0, bm, x, y)
                    Y0 = 0.0R
                    LineToLineIntersec(nx2, ny2, nx3, ny3, Y0, bm, x, y)
                    Y0 = 0.0R
                    LineToLineIntersec(nx3, ny3, nx1, ny1, Y0, bm, x, y)
                    Return True
                Else
                    ' Otherwise the slope EdYm/EdXm and the intercept EdYy - slope·EdXy give y = m
                    ' x + c.
                    LineToLineIntersec(nx1, ny1, nx2, ny2, EdYm / EdXm, EdYy - (EdYm * EdXy) / EdXm, x, y)
                    LineToLineIntersec(nx2, ny2, nx3, ny3, EdYm / EdXm, EdYy - (EdYm * EdXy) / EdXm, x, y)
                    LineToLineIntersec(nx3, ny3, nx1, ny1, EdYm / EdXm, EdYy - (EdYm * EdXy) / EdXm, x, y)
                    Return True
                End If

            End If
        End If

    End Function

    ''' <summary>
    ''' Intersects the edge (x1,y1)–(x2,y2) with the vertical line x = b and adds the results
    ''' through checkaddonlynewXY. Coordinates are compared after rounding to 8 decimals, to absorb
    ''' floating-point noise.
    ''' </summary>
    Friend Sub LineToLineIntersec(ByRef x1 As Double, ByRef y1 As Double,
                                  ByRef x2 As Double, ByRef y2 As Double,
                                  ByRef b As Double, ByRef X As List(Of Double), ByRef Y As List(Of Double))

        ' A vertical edge meets x = b only if it lies on that line, and then both endpoints are
        ' added.
        If Math.Round(x2, 8) = Math.Round(x1, 8) Then
            If Math.Round(x2, 8) = Math.Round(b, 8) Then
                checkaddonlynewXY(X, Y, x1, y1)
                checkaddonlynewXY(X, Y, x2, y2)
            End If


        Else
            ' A horizontal edge meets the line at (b, y1).
            If Math.Round(y2, 8) = Math.Round(y1, 8) Then
                'periptosh pou einai kathetos stos y
                checkaddonlynewXY(X, Y, b, y1)

            Else
                ' For any other edge, d and c are the slope and intercept of the edge's line,
                ' evaluated at x = b; an edge from (0,0) to (2,4) with b = 1 adds (1, 2).
                Dim d = (y2 - y1) / (x2 - x1)
                Dim c = y1 - x1 * (y2 - y1) / (x2 - x1)
                checkaddonlynewXY(X, Y, b, d * b + c)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Intersects the edge (x1,y1)–(x2,y2) with the line y = m x + c, keeps only points within the
    ''' edge's extent, and adds them without duplicates. Comparisons use 8-decimal rounding.
    ''' </summary>
    Friend Sub LineToLineIntersec(ByRef x1 As Double, ByRef y1 As Double,
                                  ByRef x2 As Double, ByRef y2 As Double,
                                  ByRef m As Double, ByRef c As Double,
                                  ByRef X As List(Of Double), ByRef Y As List(Of Double))

        ' A vertical edge is cut at x1; the point counts only if its y lies between the y values
        ' of the two endpoints.
        If Math.Round(x2, 8) = Math.Round(x1, 8) Then

            Dim newx = x1
            Dim newy = m * x1 + c
            If (Math.Round(newy, 8) >= Math.Round(Math.Min(y1, y2), 8)) And (Math.Round(newy, 8) <= Math.Round(Math.Max(y1, y2), 8)) Then
                X.Add(newx)
                Y.Add(newy)
                checkaddonlynewXY(X, Y, newx, newy)
            End If


        Else
            ' A horizontal edge against a line of slope 0 either coincides with it, which adds
            ' both endpoints, or never meets it.
            If Math.Round(y2, 8) = Math.Round(y1, 8) And Math.Round(m, 8) = 0.0R Then
                'periptosh pou einai kathetos stos y
                If Math.Round(y1 - x1 * (y2 - y1) / (x2 - x1), 8) = Math.Round(c, 8) Then
                    checkaddonlynewXY(X, Y, x1, y1)
                    checkaddonlynewXY(X, Y, x2, y2)

                End If
            Else
                ' atoym and btoyc are the slope and intercept of the edge's own line.
                Dim atoym As Double = (y2 - y1) / (x2 - x1)
                Dim btoyc As Double = y1 - x1 * (y2 - y1) / (x2 - x1)

                ' For parallel lines, only a coincident line adds anything, and then it adds both
                ' endpoints.
                If Math.Round(m, 8) = Math.Round(atoym, 8) Then
                    If Math.Round(c, 8) = Math.Round(btoyc, 8) Then
                        checkaddonlynewXY(X, Y, x1, y1)
                        checkaddonlynewXY(X, Y, x2, y2)
                    End If

                Else
                    ' Intersection of the two lines. For the line y = x and an edge from (0,2) to
                    ' (2,0), with slope -1 and intercept 2, this gives x = 1 and y = 1.
                    Dim newx = (btoyc - c) / (m - atoym)

                    Dim newy = m * (btoyc - c) / (m - atoym) + c


                    ' The point is kept only when x falls within the edge's x range, which on a
                    ' non-vertical edge also places it on the segment.
                    If (Math.Round(newx, 8) >= Math.Round(Math.Min(x1, x2), 8)) And (newx <= Math.Round(Math.Max(x1, x2), 8)) Then
                        checkaddonlynewXY(X, Y, newx, newy)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends (xp, yp) unless an equal point, compared at 8 decimals, is already stored, so a
    ''' corner shared by two edges is recorded once. Both lists are extended together, which keeps
    ''' xi and yi in step.
    ''' </summary>
    Public Sub checkaddonlynewXY(ByRef xi As List(Of Double), ByRef yi As List(Of Double), ByRef xp As Double, ByRef yp As Double)
        For i = 0 To xi.Count - 1
            If Math.Round(xi(i), 8) = Math.Round(xp, 8) Then
                If Math.Round(yi(i), 8) = Math.Round(yp, 8) Then
                    Exit Sub
                End If
            End If
        Next
        xi.Add(xp)
        yi.Add(yp)

    End Sub

    ''' <summary>
    ''' Outline-only counterpart of DrawTriangle for gravity wall elements. It draws a black outline
    ''' and ID labels when drawLine is set, and a MediumAquamarine displaced outline in deformation
    ''' mode. It has no fill, no arrows and no check for tiny elements.
    ''' </summary>
    Friend Sub DrawTriangleStructural(ByRef a As ResultTriangle,
                            ByRef pen As Pen,
                            ByRef g As Graphics,
                            ByRef myScale As GraphDrawing2.GraphSettings,
                            ByRef X0 As Integer,
                            ByRef Y0 As Integer,
                            ByRef myAnalysis As ProjectInfoHelper.ProjectInfo2,
                            Optional ByVal drawLine As Boolean = True)

        If a.active Then
            ' Create points that define polygon.
            Dim myP(2) As Point

            myP(0).X = X0 + (a.Nodei.X - myScale.Xmin) * myScale.XScale
            myP(0).Y = Y0 + (myScale.Ymax - a.Nodei.Y) * myScale.YScale
            myP(1).X = X0 + (a.SecondNode.X - myScale.Xmin) * myScale.XScale
            myP(1).Y = Y0 + (myScale.Ymax - a.SecondNode.Y) * myScale.YScale
            myP(2).X = X0 + (a.nodek.X - myScale.Xmin) * myScale.XScale
            myP(2).Y = Y0 + (myScale.Ymax - a.nodek.Y) * myScale.YScale

            ' Define the path.
            Dim p As New GraphicsPath

            ' Add the polygon.
            Dim PP As New Point()
            PP.X = CInt((myP(0).X + myP(1).X + myP(2).X) / 3.0R)
            PP.Y = CInt((myP(0).Y + myP(1).Y + myP(2).Y) / 3.0R)
            Dim dy = Math.Max(Math.Max(myP(0).Y, myP(1).Y), myP(2).Y) - Math.Min(Math.Min(myP(0).Y, myP(1).Y), myP(2).Y)
            Dim dx = Math.Max(Math.Max(myP(0).X, myP(1).X), myP(2).X) - Math.Min(Math.Min(myP(0).X, myP(1).X), myP(2).X)
            p.AddLines(myP)
            p.CloseFigure()

            If (drawLine) Then
                ' The outline is black whatever pen is passed in.
                g.DrawPath(Pens.Black, p)
                If ELEIDS_VISIBLE Then
                    Dim myBrush As New SolidBrush(Color.SlateGray)
                    Dim myFont As New Font("", 5)
                    Dim MyBrush2 = New SolidBrush(Color.SlateGray)
                    g.DrawString(CStr(a.triangleid), myFont, MyBrush2, CSng(PP.X), CSng(PP.Y - 5))
                End If

                If NODEIDS_VISIBLE Then
                    Dim myBrush As New SolidBrush(Color.Black)
                    Dim myFont As New Font("", 5)
                    Dim MyBrush2 = New SolidBrush(Color.Black)
                    g.DrawString(CStr(a.Nodei.ID), myFont, MyBrush2, CSng(myP(0).X), CSng(myP(0).Y + 5))
                    g.DrawString(CStr(a.SecondNode.ID), myFont, MyBrush2, CSng(myP(1).X), CSng(myP(1).Y + 5))
                    g.DrawString(CStr(a.nodek.ID), myFont, MyBrush2, CSng(myP(2).X), CSng(myP(2).Y + 5))

                    g.DrawString(CStr(a.LNodeId), myFont, MyBrush2, CSng((myP(0).X + myP(1).X) / 2.0R), CSng((myP(0).Y + myP(1).Y) / 2.0R + 60))
                    g.DrawString(CStr(a.MNodeId), myFont, MyBrush2, CSng((myP(1).X + myP(2).X) / 2.0R), CSng((myP(1).Y + myP(2).Y) / 2.0R + 60))
                    g.DrawString(CStr(a.NNodeId), myFont, MyBrush2, CSng((myP(0).X + myP(2).X) / 2.0R), CSng((myP(2).Y + myP(0).Y) / 2.0R + 60))

                End If
            End If
            ' Uses the same exaggeration factor as DrawTriangle, so wall elements and soil
            ' elements deform at one scale. The labels were drawn before this step, so here they
            ' stay at the undeformed corners.
            If RESULT_VISIBLE = RES_DEFORMATION Then
                Dim dumfactor = scaleCoef / Math.Max(Math.Max(uxMax, Math.Abs(uxMin)), Math.Max(uzMax, Math.Abs(uzMin)))
                myP(0).X = X0 + (a.Nodei.X + dumfactor * a.ux(0) - myScale.Xmin) * myScale.XScale
                myP(0).Y = Y0 + (myScale.Ymax - (a.Nodei.Y + dumfactor * a.uz(0))) * myScale.YScale
                myP(1).X = X0 + (a.SecondNode.X + dumfactor * a.ux(1) - myScale.Xmin) * myScale.XScale
                myP(1).Y = Y0 + (myScale.Ymax - (a.SecondNode.Y + dumfactor * a.uz(1))) * myScale.YScale
                myP(2).X = X0 + (a.nodek.X + dumfactor * a.ux(2) - myScale.Xmin) * myScale.XScale
                myP(2).Y = Y0 + (myScale.Ymax - (a.nodek.Y + dumfactor * a.uz(2))) * myScale.YScale

                ' Define the path.
                Dim pp1 As New GraphicsPath

                ' Add the polygon.
                pp1.AddLines(myP)
                pp1.CloseFigure()

                g.DrawPath(Pens.MediumAquamarine, pp1)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Draws one wall's deformed line for stage column j. Each level i of RES.EL becomes a point at
    ''' x = RES.x + X plus the scaled DisplacementDx(i, j), and at elevation EL(i) plus the scaled
    ''' SoilStressAq(i, j). The path is left open and stroked in light grey.
    ''' </summary>
    Friend Sub DrawWall(ByRef a As WallAnalysis.WallSolver, ByRef X As Double, ByRef j As Integer, ByRef pen As Pen, ByRef g As Graphics, ByRef myScale As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef myAnalysis As ProjectInfoHelper.ProjectInfo2)

        ' Same factor as the triangle deformation, so the wall line matches the displaced mesh.
        Dim dumfactor = scaleCoef / Math.Max(Math.Max(uxMax, Math.Abs(uxMin)), Math.Max(uzMax, Math.Abs(uzMin)))

        ' One point per entry of RES.EL, so DisplacementDx and SoilStressAq need at least that
        ' many rows.
        Dim myP(a.RES.EL.GetUpperBound(0)) As Point
        For i = 0 To a.RES.EL.GetUpperBound(0)
            myP(i).X = X0 + (a.RES.x + X + dumfactor * a.DisplacementDx(i, j) - myScale.Xmin) * myScale.XScale
            myP(i).Y = Y0 + (myScale.Ymax - (a.RES.EL(i) + dumfactor * a.SoilStressAq(i, j))) * myScale.YScale
        Next

        ' Define the path.
        Dim pp1 As New GraphicsPath

        ' Add the polygon.
        pp1.AddLines(myP)


        Dim PenWT As New Pen(Color.LightGray, 1.5R)
        g.DrawPath(PenWT, pp1)


    End Sub

    ''' <summary>
    ''' Draws a vertical colour legend of nINT bands, each MyH / nINT pixels tall, running down from
    ''' MyY. Labels step from VAL1 at the top towards VAL2, and VAL2 is printed at the bottom edge.
    ''' Band colours come from getColor over 0 to 1, forward for codes 1 and 18 and reversed
    ''' otherwise, so they match the element fills when VAL1 is the range maximum. Fsize is the
    ''' label font size and rounding the number of decimals shown.
    ''' </summary>
    Public Sub DrawShadeMeasur(ByRef g As Graphics, ByRef MyX As Integer, ByRef MyY As Integer, ByRef MyW As Integer, ByRef MyH As Integer, ByRef VAL1 As Double, ByRef VAL2 As Double, ByRef nINT As Integer, ByRef myTitle As String, ByRef Fsize As Single, ByRef R1 As Integer, ByRef R2 As Integer, ByRef G1 As Integer, ByRef G2 As Integer, ByRef B1 As Integer, ByRef B2 As Integer, ByVal rounding As Integer)
        Dim myPen As New Pen(Color.Black)
        Dim myBrush As New SolidBrush(Color.Red)
        Dim myFont As New Font("", Fsize)
        Dim myBrush2 As New SolidBrush(Color.Black)

        Dim step_value As Double
        myBrush.Color = Color.FromArgb(R1, G1, B1)
        Dim myString As String

        Dim dX, dY, X As Integer
        Dim i As Integer
        Dim Y As Integer
        ' Label step: VAL1 = 100, VAL2 = 0 and nINT = 10 give -10, so the band tops read 100, 90 …
        ' 10 and the bottom edge reads 0.
        step_value = (VAL2 - VAL1) / nINT


        ' Any drawing error stops the rest of the legend without raising.
        Try
            Dim R, Gr, B As Integer
            Dim NUM As Integer


            NUM = nINT
            dX = MyX
            dY = MyW

            Dim dTextPos As Integer
            dTextPos = MyX + MyW + 5
            Dim dr, dg, db As Double
            dr = (R2 - R1) / NUM
            dg = (G2 - G1) / NUM
            db = (B2 - B1) / NUM
            ' Band height in whole pixels; the 150-pixel default height over 10 bands gives 15.
            X = CInt(MyH / NUM)
            Dim drawstep As Integer = 1
            ' When a band is less than 26 pixels tall but still positive, 60 / X exceeds 2, so the
            ' minimum fixes the step at 2 and only every second band is labelled.
            If X < 26 * 1 Then
                drawstep = CInt(Math.Min(2.0R, ((8.75R * 3.0R * 20.0R) / 8.75R) / X))
            End If
            ' Starting one below the step ensures the first band gets a label.
            Dim drawstepcounter As Integer = drawstep - 1
            'Code for a gradient that like spectrum
            ' +++++++++++++++++++
            For i = 0 To NUM - 1
                R = (R1 + dr * i)
                B = (B1 + db * i)
                Gr = (G1 + dg * i)

                ' Band i takes the ramp position 1 - i/(NUM-1), so the top band is at 1 and the
                ' bottom band at 0. Codes 1 and 18 are the two contour modes whose element fills
                ' use the forward ramp.
                Y = MyY + X * i
                If (RESULT_VISIBLE = 1) Or (RESULT_VISIBLE = 18) Then
                    myBrush.Color = getColor(1.0R - i / (NUM - 1), 0, 1)
                Else
                    myBrush.Color = getColor(1.0R - i / (NUM - 1), 0, 1, True)
                End If
                g.FillRectangle(myBrush, dX, Y, dY, X)
                g.DrawRectangle(myPen, dX, Y, dY, X)
                ' Each label marks the top edge of its band; with rounding = 2, a value of 12.3456
                ' shows as 12.35.
                myString = Math.Round(VAL1 + i * step_value, rounding)

                drawstepcounter += 1
                If drawstepcounter = drawstep Then
                    g.DrawString(myString, myFont, myBrush2, dTextPos, Y - 5)
                    g.DrawLine(myPen, dX + dY, Y, dX + dY + 5, Y)
                    drawstepcounter = 0
                End If
            Next

            'End
            myString = Math.Round(VAL2, rounding)
            ' The final label closes the scale at the bottom edge, and the title sits 20 pixels
            ' above the bar.
            g.DrawString(myString, myFont, myBrush2, dTextPos, MyY + MyH - 5)
            g.DrawString(myTitle, myFont, myBrush2, MyX - 5, MyY - 20)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Legend for the yield mode: five 6-pixel circles in the colours DrawTriangle uses for states
    ''' 1 to 5, each with its name 5 pixels to the right. The vertical offsets from MyY are fixed at
    ''' 0, 12, 70, 81 and 175 pixels.
    ''' </summary>
    Public Sub DrawYieldingTable(ByRef g As Graphics, ByRef MyX As Integer, ByRef MyY As Integer)
        Dim myPen As New Pen(Color.Black)
        Dim myFont As New Font("", 5 * 1)
        Dim myBrush2 As New SolidBrush(Color.Black)


        Dim mydiam As Integer = 6
        Dim leftpoint As Integer = MyX
        Dim uppoint As Integer = MyY
        Dim b As Brush
        b = Brushes.DarkRed


        g.FillEllipse(b, leftpoint, uppoint, mydiam, mydiam)
        g.DrawEllipse(Pens.Black, leftpoint, uppoint, mydiam, mydiam)
        g.DrawString("Tension", myFont, myBrush2, leftpoint + 5, uppoint - 5)

        b = Brushes.Aquamarine

        g.FillEllipse(b, leftpoint, uppoint + 12, mydiam, mydiam)
        g.DrawEllipse(Pens.Black, leftpoint, uppoint + 12, mydiam, mydiam)
        g.DrawString("Compression", myFont, myBrush2, leftpoint + 5, uppoint + 12 - 5)

        b = Brushes.Blue
        g.FillEllipse(b, leftpoint, uppoint + 7 * 10 * 1, mydiam, mydiam)
        g.DrawEllipse(Pens.Black, leftpoint, uppoint + 7 * 10 * 1, mydiam, mydiam)
        g.DrawString("Cohesion", myFont, myBrush2, leftpoint + 5, uppoint + 7 * 10 * 1 - 5)

        b = Brushes.Yellow
        g.FillEllipse(b, leftpoint, uppoint + 81, mydiam, mydiam)
        g.DrawEllipse(Pens.Black, leftpoint, uppoint + 81, mydiam, mydiam)
        g.DrawString("Mobilisation", myFont, myBrush2, leftpoint + 5, uppoint + 81 - 5)

        b = Brushes.Magenta
        g.FillEllipse(b, leftpoint, uppoint + 7 * 25 * 1, mydiam, mydiam)
        g.DrawEllipse(Pens.Black, leftpoint, uppoint + 7 * 25 * 1, mydiam, mydiam)
        g.DrawString("Turning ", myFont, myBrush2, leftpoint + 5, uppoint + 7 * 25 * 1 - 5)
    End Sub
    ''' <summary>
    ''' Outlines every triangle of each active gravity wall group through DrawTriangleStructural,
    ''' with MESH_VISIBLE as the outline flag.
    ''' </summary>
    Friend Sub DrawFEMresultsStruct(ByRef a As SummaryTableBuilder.DesignSection, ByRef i As Integer, ByRef pen As Pen, ByRef g As Graphics, ByRef d As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef myAnalysis As ProjectInfoHelper.ProjectInfo2, ByRef myleft As Integer, ByRef mytop As Integer)


        For k = 0 To gravityWallList.Count - 1
            If gravityWallList(k).active Then
                For j = 0 To gravityWallList(k).TriangleList.Count - 1
                    DrawTriangleStructural(gravityWallList(k).TriangleList(j), pen, g, d, X0, Y0, myAnalysis, MESH_VISIBLE)
                Next
            End If
        Next


    End Sub
    ''' <summary>
    ''' Draws a full stage plot. Order matters: the triangles are filled first, so the water table
    ''' lines, deformed walls and legend are painted over them. a and i pick the section and stage,
    ''' and myleft and mytop place the legend. rectwidthi, scalei and dyi are the legend's bar
    ''' width, total height and font size.
    ''' </summary>
    Friend Sub DrawFEMresults(ByRef a As SummaryTableBuilder.DesignSection, ByRef i As Integer, ByRef pen As Pen, ByRef g As Graphics, ByRef d As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef myAnalysis As ProjectInfoHelper.ProjectInfo2, ByRef myleft As Integer, ByRef mytop As Integer,
                            Optional rectwidthi As Integer = 15,
                            Optional scalei As Integer = 150,
                            Optional dyi As Integer = 8)

        '+++++++++++++++++++++++++++++++++++
        For j = 0 To TriangleList.Count - 1
            DrawTriangle(TriangleList(j), pen, g, d, X0, Y0, myAnalysis, MESH_VISIBLE)
        Next
        ' Water table lines are drawn only for stages whose water data mode is 7, and they are
        ' drawn for every active element, not only those with activeWater.
        If a.Stages(i).WaterData.Mode = 7 Then
            For j = 0 To TriangleList.Count - 1
                DrawWatertable(TriangleList(j), pen, g, d, X0, Y0, myAnalysis, True)
            Next
        End If

        'ending section

        '+++++++++++++++++++++++
        If RESULT_VISIBLE = RES_DEFORMATION Then

            ' Each ExtraData.i entry indexes a wall. Its line is offset by half the wall width and
            ' drawn with the stage index i as the result column.
            For k = 0 To a.ExtraData.i.n - 1
                Dim myWall = a.Walls(a.ExtraData.i(k).Index).Settings
                Dim myX0 = a.Walls(a.ExtraData.i(k).Index).MyWall.WallWidth / 2.0R
                DrawWall(myWall, myX0, i, pen, g, d, X0, Y0, myAnalysis)
            Next
        End If

        ' The legend is chosen by literal RES_ code, and codes 0 and 9 draw none. VAL1 is the
        ' range maximum, so the top band matches the colour of the maximum's fill.
        Select Case RESULT_VISIBLE
            Case 3
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, SxxMax, SxxMin, 10, GeometryHelpers.ConfigTextFour & "Normal x (kPa)  " & myAnalysis.Grade, dyi, 255, 0, 0, 0, 0, 255, 2)
            Case 4
                ' Vertical stresses, water pressures and flows are labelled with negated values.
                ' The Math.Max with 0 keeps the top label at or below zero.
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, -Math.Max(0.0R, SzztotMax), -SzztotMin, 10, GeometryHelpers.ConfigTextFour & "Total Normal y (kPa)  " & myAnalysis.Grade, dyi, 255, 0, 0, 0, 0, 255, 2)
            Case 5
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, -Math.Max(0.0R, SzzMax), -SzzMin, 10, GeometryHelpers.ConfigTextFour & "Effective Normal y (kPa)  " & myAnalysis.Grade, dyi, 255, 0, 0, 0, 0, 255, 2)
            Case 6
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, Math.Max(0.0R, SxzMax), SxzMin, 10, GeometryHelpers.ConfigTextSeventeen & "Shear Tx-y (kPa)  " & myAnalysis.Grade, dyi, 255, 0, 0, 0, 0, 255, 2)
            Case 1

                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, uxMax, uxMin, 10, "x-displacement (mm)  " & myAnalysis.Finish, dyi, 255, 0, 0, 0, 0, 255, 5)
            Case 2
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, uzMax, uzMin, 10, "y-displacement (mm)  " & myAnalysis.Finish, dyi, 255, 0, 0, 0, 0, 255, 5)
            Case 18
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, uMax, uMin, 10, "Displacement (mm)  " & myAnalysis.Finish, dyi, 255, 0, 0, 0, 0, 255, 5)
            Case 7
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, -PressureMax, -PressureMin, 10, "water pressure (kPa)  " & myAnalysis.Grade, dyi, 255, 0, 0, 0, 0, 255, 2)
            Case 8
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, HeadMax, HeadMin, 10, "water head (kPa)  " & myAnalysis.Panel, dyi, 255, 0, 0, 0, 0, 255, 2)

            Case 11
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, -PexcesMax, -PexcesMin, 10, "Excess water pressure (kPa)  " & myAnalysis.Grade, dyi, 255, 0, 0, 0, 0, 255, 2)

            Case 12
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, -qxMax, -qxMin, 10, "horizontal Flow (m3/s)  " & myAnalysis.Panel, dyi, 255, 0, 0, 0, 0, 255, 2)
            Case 13
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, -qyMax, -qyMin, 10, "vertical Flow (m3/s)  " & myAnalysis.Panel, dyi, 255, 0, 0, 0, 0, 255, 2)
            Case 14
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, -qabsMax, -qabsMin, 10, "absolute Flow (m3/s)  " & myAnalysis.Panel, dyi, 255, 0, 0, 0, 0, 255, 2)

            ' Yield mode uses the fixed state legend instead of a colour bar.
            Case 10
                DrawYieldingTable(g, myleft, mytop)
            Case 19
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, lodeAngleMax, lodeAngleMin, 10, "Lode angle ()  ", dyi, 255, 0, 0, 0, 0, 255, 2)

            Case 20
                DrawShadeMeasur(g, myleft, mytop, rectwidthi, scalei, 1.0R, 0.0R, 10, "Failure Ratio ()  ", dyi, 255, 0, 0, 0, 0, 255, 2)

        End Select
        Dim myFont As New Font("", 60)
        Dim MyBrush2 = New SolidBrush(Color.Black)
        ' The strength label uses a 60-point font and is projected to pixels in the same way as
        ' the nodes.
        If Show_CiPhi Then
            Dim myx As Double = (a.ExtraData.coorE + a.ExtraData.coorw) / 2
            Dim myY As Double = a.ExtraData.coors
            myx = X0 + (myx - d.Xmin) * d.XScale
            myY = Y0 + (d.Ymax - myY) * d.YScale

            ' When the stage's ip is 2, the label prints the stage's cc value after "c:"; any
            ' other value prints a fixed caption.
            If a.Stages(i).ip = 2 Then
                g.DrawString("c:" & CStr(a.Stages(i).cc), myFont, MyBrush2, CSng(myx), CSng(myY))
            Else
                g.DrawString("c'/'ğ'':", myFont, MyBrush2, CSng(myx), CSng(myY))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Maps a, between b (range start) and c (range end), onto a 0–1020 ramp: 0–255 runs blue to
    ''' cyan, 255–510 cyan to green, 510–765 green to yellow and 765–1020 yellow to red. With d set
    ''' to True, the position is measured from c, which reverses the ramp. The parameters are
    ''' untyped, so the arithmetic is late-bound.
    ''' </summary>
    Friend Function getColor(ByVal a, ByVal b, ByVal c, Optional ByVal d = False)

        Dim myColorMax = 1020
        Dim num As Color
        num = New Color()

        ' A zero-width range is widened to 1 to avoid dividing by zero. A value equal to b then
        ' gives blue, or red when the ramp is reversed.
        Dim myColorStep As Double = (c - b)
        If myColorStep = 0.0R Then
            myColorStep = 1.0R
        End If
        ' Example: b = 0, c = 100 and a = 25 give 255 (cyan), and a = 50 gives 510 (green).
        ' Reversed, a = 25 gives 765 (yellow).
        Dim MyColorI = (a - b) * myColorMax / myColorStep
        If d Then
            MyColorI = (myColorStep - (a - b)) * myColorMax / myColorStep
        End If
        ' Values outside b..c give a component below 0 or above 255, and Color.FromArgb then
        ' throws ArgumentException; the Catch blocks in DrawTriangle absorb it.
        If MyColorI <= 255 Then
            num = Color.FromArgb(0, Int(MyColorI), 255)
        ElseIf MyColorI <= 510 Then
            num = Color.FromArgb(0, 255, 255 - Int(MyColorI - 255))
        ElseIf MyColorI <= 765 Then
            num = Color.FromArgb(Int(MyColorI - 510), 255, 0)
        Else
            num = Color.FromArgb(255, 255 - Int(MyColorI - 765), 0)
        End If

        Return num

    End Function
    ''' <summary>
    ''' Builds a result diagram along the sample points (sx, sy). Each point is looked up in the
    ''' first active element that contains it, the interpolated value for code numbi is collected
    ''' into mline, and Draw_Along_PointsSingle draws the result. A point outside every active
    ''' element adds nothing, and a numbi value not listed here, including 0, draws nothing.
    ''' </summary>
    Friend Sub plotSectionResults(ByVal sx As List(Of Double), ByVal sy As List(Of Double), ByVal numbi As Integer, ByRef g As Graphics, ByRef d As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer)
        Dim mline As New List(Of Double)
        For i = 0 To sx.Count - 1
            For j = 0 To TriangleList.Count - 1
                If TriangleList(j).active Then
                    If TriangleList(j).PointInTriangle(sx(i), sy(i)) Then
                        Dim ed1, x1, x2, x3, s1, pressure As Double
                        ' GetValuesAtPoint returns its outputs in the order ed1, s1, pressure, x2,
                        ' x1, x3. The branches below take ed1 for normal x, s1 for effective y, x2
                        ' for shear, x1 and x3 for the two displacements, and pressure plus s1 for
                        ' total y.
                        TriangleList(j).GetValuesAtPoint(sx(i), sy(i), ed1, s1, pressure, x2, x1, x3)
                        If numbi = 0 Then

                            Exit For
                        ElseIf numbi = RES_DX Then
                            mline.Add(x1)
                            Exit For
                        ElseIf numbi = RES_DZ Then
                            mline.Add(x3)
                            Exit For
                        ElseIf numbi = RES_SIGMAXX Then
                            mline.Add(ed1)
                            Exit For
                        ElseIf numbi = RES_SIGMAZZ_EFF Then
                            mline.Add(s1)
                            Exit For
                        ElseIf numbi = RES_SHEAR_T Then
                            mline.Add(x2)
                            Exit For
                        ElseIf numbi = RES_WATER_U Then
                            mline.Add(pressure)
                            Exit For
                        ElseIf numbi = RES_SIGMAZZ_TOT Then
                            mline.Add(pressure + s1)
                            Exit For
                        End If
                        Exit For
                    End If
                End If
            Next
        Next
        ' mymax starts at 3, so when every value is smaller than 3 in size, the diagram scales as
        ' if the peak were 3. With a peak of 50 kPa, 359 / 50 ≈ 7.18 pixels per kPa, and the peak
        ' is drawn 359 pixels from the line.
        Dim mymax As Double = 3.0R
        For j = 0 To mline.Count - 1
            mymax = Math.Max(Math.Abs(mline(j)), mymax)
        Next
        If mymax <> 0 Then
            If numbi <> 0 Then
                '   giati einai pedio (ASH  FLOW)
                If numbi = RES_DX Then
                    ' Displacements use ground layer style 10 and the displacement unit text, and
                    ' the vertical one gets the larger 2831 factor. Stresses and pressure use
                    ' style 0 with the general unit name.
                    Draw_Along_PointsSingle(sx, sy, mline, g, d, 359.0R / mymax, X0, Y0, UnitConversions.GroundLayers(10).FillBrush, UnitConversions.GroundLayers(10).LinePen, 0.0R, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 2, CountryLookup.Project3D.GeneralInfo.d, True)
                ElseIf numbi = RES_DZ Then
                    Draw_Along_PointsSingle(sx, sy, mline, g, d, 2831.0R / mymax, X0, Y0, UnitConversions.GroundLayers(10).FillBrush, UnitConversions.GroundLayers(10).LinePen, 0.0R, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 2, CountryLookup.Project3D.GeneralInfo.d, True)
                ElseIf numbi = RES_SIGMAXX Then
                    Draw_Along_PointsSingle(sx, sy, mline, g, d, 359.0R / mymax, X0, Y0, UnitConversions.GroundLayers(0).FillBrush, UnitConversions.GroundLayers(0).LinePen, 0.0R, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 2, CountryLookup.Project3D.GeneralInfo.UnitName, True)
                ElseIf numbi = RES_SIGMAZZ_EFF Then
                    Draw_Along_PointsSingle(sx, sy, mline, g, d, 359.0R / mymax, X0, Y0, UnitConversions.GroundLayers(0).FillBrush, UnitConversions.GroundLayers(0).LinePen, 0.0R, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 2, CountryLookup.Project3D.GeneralInfo.UnitName, True)
                ElseIf numbi = RES_SHEAR_T Then
                    Draw_Along_PointsSingle(sx, sy, mline, g, d, 359.0R / mymax, X0, Y0, UnitConversions.GroundLayers(0).FillBrush, UnitConversions.GroundLayers(0).LinePen, 0.0R, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 2, CountryLookup.Project3D.GeneralInfo.UnitName, True)
                ElseIf numbi = RES_WATER_U Then
                    Draw_Along_PointsSingle(sx, sy, mline, g, d, 359.0R / mymax, X0, Y0, UnitConversions.GroundLayers(0).FillBrush, UnitConversions.GroundLayers(0).LinePen, 0.0R, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 2, CountryLookup.Project3D.GeneralInfo.UnitName, True)
                ElseIf numbi = RES_SIGMAZZ_TOT Then
                    Draw_Along_PointsSingle(sx, sy, mline, g, d, 359.0R / mymax, X0, Y0, UnitConversions.GroundLayers(0).FillBrush, UnitConversions.GroundLayers(0).LinePen, 0.0R, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 2, CountryLookup.Project3D.GeneralInfo.UnitName, True)


                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fills the area between a baseline through the sample points and an offset curve placed, for
    ''' each sample, value times scale_method pixels away from it. The offset points along the angle
    ''' rad_to, a quarter turn from the angle that GeometryHelpers.FindAnglefromX returns for the
    ''' last and first points. The shape is then outlined, arrows can be added, and extreme values
    ''' are labelled. rsc shifts the baseline itself, in model units.
    ''' </summary>
    Friend Sub Draw_Along_PointsSingle(ByVal plistX As List(Of Double), ByVal plistY As List(Of Double), ByVal plist As List(Of Double),
                                        ByRef g As Graphics, ByVal d As GraphDrawing2.GraphSettings, ByVal scale_method As Double, ByVal X0 As Double, ByVal Y0 As Double, ByRef arrow_color As SolidBrush,
                                        ByVal arrow_pen As Pen, ByRef rsc As Double, ByVal dyi As Integer, ByVal mys As String,
                                        Optional plotdim As Boolean = False, Optional dashunits As Integer = 100)

        Dim myFont As New Font("", 5, FontStyle.Regular)
        Dim MyBrush3 = New SolidBrush(Color.Black)
        Dim MyBrush2 = New SolidBrush(Color.Black)
        Dim scale = d.XScale
        Dim Scaly = d.YScale
        Dim Points_number As Integer
        Dim path As New GraphicsPath
        ' An empty value list throws at the first index, which leaves the diagram undrawn.
        Try

            Points_number = plist.Count - 1
            ' Only the first and last points set the direction, so every sample is offset along
            ' the same angle.
            Dim rad_to = GeometryHelpers.FindAnglefromX(plistX(Points_number), plistY(Points_number), plistX(0), plistY(0)) + 0.5R * Math.PI
            Dim k As Integer
            Dim y1 As Integer
            Dim y2 As Integer
            Dim x1 As Integer
            Dim x2 As Integer
            k = 0
            ' Start on the baseline at the first point. Value offsets are already in pixels, while
            ' rsc is in model units and is multiplied by the axis scales.
            y2 = CInt(Y0 + (d.Ymax - plistY(k)) * Scaly + rsc * Math.Sin(rad_to) * Scaly)
            x2 = CInt(X0 + (plistX(k) - d.Xmin) * scale - rsc * Math.Cos(rad_to) * scale)
            For k = 0 To Points_number
                ' Each step adds a segment to the next offset point. The x term is subtracted and
                ' the y term added because screen y runs downward.
                y1 = CInt(Y0 + (d.Ymax - plistY(k)) * Scaly + plist(k) * scale_method * Math.Sin(rad_to) + rsc * Math.Sin(rad_to) * Scaly)
                x1 = CInt(X0 + (plistX(k) - d.Xmin) * scale - plist(k) * scale_method * Math.Cos(rad_to) - rsc * Math.Cos(rad_to) * scale)
                path.AddLine(x2, y2, x1, y1)
                x2 = x1
                y2 = y1
            Next
            'ulast point
            k = Points_number
            ' Drop back from the last offset point to the baseline.
            y2 = CInt(Y0 + (d.Ymax - plistY(k)) * Scaly + rsc * Math.Sin(rad_to) * Scaly)
            x2 = CInt(X0 + (plistX(k) - d.Xmin) * scale - rsc * Math.Cos(rad_to) * scale)

            path.AddLine(x1, y1, x2, y2)
            Dim ult As Integer
            ' Baseline points from the second-last back to the second are added as zero-length
            ' segments. CloseFigure then joins back to the first baseline point, which completes
            ' the polygon.
            For k = 1 To Points_number - 1
                y1 = CInt(Y0 + (d.Ymax - plistY(Points_number - k)) * Scaly + rsc * Math.Sin(rad_to) * Scaly)
                x1 = CInt(X0 + (plistX(Points_number - k) - d.Xmin) * scale - rsc * Math.Cos(rad_to) * scale)
                y2 = CInt(Y0 + (d.Ymax - plistY(Points_number - k)) * Scaly + rsc * Math.Sin(rad_to) * Scaly)
                x2 = CInt(X0 + (plistX(Points_number - k) - d.Xmin) * scale - rsc * Math.Cos(rad_to) * scale)
                path.AddLine(x1, y1, x2, y2)
            Next
            path.CloseFigure()

            ' ult is at least 288 and is passed, with ShowGridNumbers and the layer colour, to
            ' GraphDrawing2.ReturnColor to produce the fill colour.
            ult = CInt(Math.Max(UnitConversions.CutoffDepth, 32.0R * 9.0R))


            MyBrush3.Color = GraphDrawing2.ReturnColor(UnitConversions.ShowGridNumbers, ult, arrow_color.Color)
            g.FillPath(MyBrush3, path)
            g.DrawPath(arrow_pen, path)
            ' Draws arrows from selected offset points back to the baseline, roughly dashunits
            ' pixels apart.
            If plotdim Then

                Dim r = Math.Sqrt((plistX(Points_number) - plistX(0)) ^ 2 * d.XScale ^ 2 + (plistY(Points_number) - plistY(0)) ^ 2 * d.YScale ^ 2)
                ' The sample stride comes from the pixel length r of the line. For example, 101
                ' points over 500 pixels with dashunits = 100 give CInt(20.2) = 20, so every 20th
                ' sample gets an arrow. A stride of 1 or less draws no arrows, and zero values are
                ' skipped.
                Dim ipl = CInt((Points_number + 1) * dashunits / r)
                If ipl > 1 Then
                    For iit = 0 To Points_number Step ipl
                        y1 = CInt(Y0 + (d.Ymax - plistY(iit)) * Scaly + plist(iit) * scale_method * Math.Sin(rad_to) + rsc * Math.Sin(rad_to) * Scaly)
                        x1 = CInt(X0 + (plistX(iit) - d.Xmin) * scale - plist(iit) * scale_method * Math.Cos(rad_to) - rsc * Math.Cos(rad_to) * scale)
                        y2 = CInt(Y0 + (d.Ymax - plistY(iit)) * Scaly + rsc * Math.Sin(rad_to) * Scaly)
                        x2 = CInt(X0 + (plistX(iit) - d.Xmin) * scale - rsc * Math.Cos(rad_to) * scale)
                        If plist(iit) <> 0.0R Then

                            GraphDrawing2.Draw_Arrow_FromToGR(g, 1, 5, x1, y1, x2, y2, "", False, arrow_pen.Color, UnitConversions.TitleFont)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception

        End Try
        ' Extreme-value labels depend on the ShowMeshLines setting and are attempted even when the
        ' drawing above failed.
        If UnitConversions.ShowMeshLines Then


            PlotValuesLocalMaxMin(plistX, plistY, g, d, scale_method, X0, Y0, rsc, plist, dyi, mys)
        End If

    End Sub

    ''' <summary>
    ''' Labels the largest positive value and the most negative value at their offset points, using
    ''' the same placement formula as Draw_Along_PointsSingle. numDecimal sets the rounding, and
    ''' myaddon is appended as the unit.
    ''' </summary>
    Friend Sub PlotValuesLocalMaxMin(ByVal plistX As List(Of Double), ByVal plistY As List(Of Double),
                                ByRef g As Graphics, ByRef d As GraphDrawing2.GraphSettings,
                                ByVal scale_method As Double, ByVal X0 As Double, ByVal Y0 As Double, ByRef rsc As Double, ByRef plist As List(Of Double), numDecimal As Integer, ByRef myaddon As String)


        Dim scalex = d.XScale
        Dim scaley = d.YScale

        ' tmax and tmin start at zero, so an index stays -1 when no value is above 0 (for the
        ' maximum) or below 0 (for the minimum), and that label is skipped. On ties, the first
        ' occurrence is kept.
        Dim datapiimax = -1 'h thesh  pou brhke megisto
        Dim datapiimin = -1
        Dim datapiiY, datapiiX As Integer
        Dim tmax, tmin As Double


        Try

            Dim Points_number = plistY.Count - 1

            Dim rad_to = GeometryHelpers.FindAnglefromX(plistX(Points_number), plistY(Points_number), plistX(0), plistY(0)) + 0.5R * Math.PI

            For i = 0 To Points_number

                If plist(i) > tmax Then
                    tmax = plist(i)
                    datapiimax = i
                End If

                If plist(i) < tmin Then
                    tmin = plist(i)
                    datapiimin = i
                End If
            Next

            If datapiimin >= 0 Then
                Dim i = datapiimin
                datapiiY = CInt(Y0 + (d.Ymax - plistY(i)) * scaley + plist(i) * scale_method * Math.Sin(rad_to) + rsc * Math.Sin(rad_to) * scaley)
                datapiiX = CInt(X0 + (plistX(i) - d.Xmin) * scalex - plist(i) * scale_method * Math.Cos(rad_to) - rsc * Math.Cos(rad_to) * scalex)
                Dim myString = CStr(Math.Round(plist(i), numDecimal)) & myaddon
                g.DrawString(myString, UnitConversions.TitleFont, Brushes.Black, datapiiX, datapiiY)
            End If

            If datapiimax >= 0 Then
                Dim i = datapiimax
                datapiiY = CInt(Y0 + (d.Ymax - plistY(i)) * scaley + plist(i) * scale_method * Math.Sin(rad_to) + rsc * Math.Sin(rad_to) * scaley)
                datapiiX = CInt(X0 + (plistX(i) - d.Xmin) * scalex - plist(i) * scale_method * Math.Cos(rad_to) - rsc * Math.Cos(rad_to) * scalex)
                Dim myString = CStr(Math.Round(plist(i), numDecimal)) & myaddon
                g.DrawString(myString, UnitConversions.TitleFont, Brushes.Black, datapiiX, datapiiY)
            End If

        Catch ex As Exception

        End Try



    End Sub

End Class
