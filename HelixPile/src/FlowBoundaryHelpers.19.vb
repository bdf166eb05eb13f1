' Sets and reads groundwater heads on a rectangular grid of flow nodes for a layout with two
' walls, then moves those values onto the wall points. Set_FullFlowNodes_2WALLS fills each node's
' H and Cohesion in column bands: a constant level before the first wall, a linear ramp across a
' wall's span, a constant between the walls and another beyond the second. U_Wall_FlowNet_2WALLS
' reads the Cross values of the grid columns at each wall's left and right edges and interpolates
' them onto the wall points, writing the left face into WaterPressureO and the right face into
' WaterPressureP for stage pn. U_FlowNetXYZ_2WALLS answers a single picked point from the same
' grid, with a hydrostatic value above or below it. Wall 0 is paired with Wall_s2w_u and NCL_U,
' and wall 1 with Wall_s2w_d and NCL_D.
Partial Friend Module FlowBoundaryHelpers

    'THIS SUB SETS THE BC'S FOR THE FULL FLOW .... BUT ONLY ALONG THE NODES WHICH ARE PART OF THE S2W ... THE GENERAL SUB ONLY SETS THE BC's FOR NODES WHICH ARE PART OF THE FLOW DOMAIN THROUGHOUT
    Public Sub Set_FullFlowNodes_2WALLS(ByVal pn As Integer, ByRef FSN(,) As FlowNode, ByRef NCL_U As AnalysisOptions, ByRef NCL_D As AnalysisOptions, ByRef DomainMapMain() As Integer, ByVal rs As Integer, ByVal re As Integer, ByVal rsu As Integer, ByVal reu As Integer, ByVal rsd As Integer, ByVal red As Integer, ByVal GUraydirection As Boolean, ByVal GUwayDir As Boolean)
        '-------------------------------------------------------------------------------------------
        Dim cc, rr, CHI, CHA As Integer
        '--------------------------------------------------------------
        Dim ZU, ZD, XD As Double
        '------------------------------------------------------------------------------------------
        ZU = NCL_U.Z
        ' ZD comes from the upstream options' PrimaryValue, not from NCL_D. It ends the first
        ' wall's ramp, is the constant between the walls and starts the second wall's ramp, while
        ' XD from NCL_D is the level beyond the second wall.
        ZD = NCL_U.PrimaryValue
        XD = NCL_D.PrimaryValue
        '-----------------------------------------------------------------------------------------------------------------------------------------------------------------
        CHI = FSN.GetUpperBound(0)
        ' CHI and CHA are the last column and last row indices; every loop below stops at CHI - 1
        ' and CHA - 1, so the last column and last row are never assigned here.
        CHA = FSN.GetUpperBound(1)
        '------------------------------------------------------------------------------------------------------------------------------------
        Dim slopeX As Double

        'SETTING BC'S FOR NODES WHICH DO NOT HAVE AN XY NCLINE FOR EITHER ENDS OF THE WALLS
        rr = rs - 1
        ' With GUraydirection False the first wall gets no ramp, so the constant ZU band runs
        ' through column re instead of stopping at rs - 1.
        If GUraydirection = False Then rr = re
        ' VB evaluates the To limit once on entry, so reusing rr as the inner counter does not
        ' change how many columns this loop visits.
        For cc = 1 To rr
            ' Each column starts at the row given by DomainMapMain, clamped to at least 1, so row
            ' 0 and the rows above that start keep whatever they held.
            For rr = System.Math.Max(DomainMapMain(cc), 1) To CHA - 1
                FSN(cc, rr).H = ZU
                FSN(cc, rr).Cohesion = ZU
                'STORE INITIAL DATA FOR ALL NODES WHICH ARE NOT COVERED BY EITHER ENDS OF THE WALLS 04/07/2018
                Call Set_StandardGWTboundary(FSN, cc, rr, 0)
            Next
        Next
        'SETTING THE BC BASED ON NCLINE FOR THE U/S WALL
        If GUraydirection = True Then
            ' Linear ramp of head across the first wall's span, measured along row rsu, from ZU at
            ' column rs to ZD at column re. Example: ZU = 10, ZD = 6, X = 0 at rs and 4 at re give
            ' slopeX = -1, so a node at X = 1 gets H = 9. The two X values must differ.
            slopeX = (ZD - ZU) / (FSN(re, rsu).X - FSN(rs, rsu).X)
            For cc = rs To re
                ' Only rows below rsu take the ramp; in these columns the rows from DomainMapMain
                ' down to rsu are not written by this step.
                For rr = rsu + 1 To CHA - 1
                    FSN(cc, rr).H = ZU + slopeX * (FSN(cc, rr).X - FSN(rs, rsu).X)
                    FSN(cc, rr).Cohesion = FSN(cc, rr).H
                    Call Set_StandardGWTboundary(FSN, cc, rr, 0)
                Next rr
            Next cc
        End If

        ' rr here is only the upper column limit for the middle band: through reu when the second
        ' wall has a ramp, otherwise through rsd.
        rr = reu
        If GUwayDir = False Then rr = rsd


        'SETTING BC's FOR ALL NODES WHICH ARE NOT COVERED BY EITHER ENDS OF THE WALLS
        For cc = re + 1 To rr
            For rr = System.Math.Max(DomainMapMain(cc), 1) To CHA - 1
                'SUPPLYING BC
                FSN(cc, rr).H = ZD
                FSN(cc, rr).Cohesion = ZD
                'STORING INITIAL DATA FOR ALL NODES WHICH ARE NOT COVERED BY EITHER ENDS OF THE WALLS
                Call Set_StandardGWTboundary(FSN, cc, rr, 0)
            Next
        Next
        'Set values for the NCLINE for the d/s wall
        If GUwayDir = True Then
            ' Same ramp scheme for the second wall, along row red, from ZD at column reu to XD at
            ' column rsd.
            slopeX = (XD - ZD) / (FSN(rsd, red).X - FSN(reu, red).X)
            For cc = reu To rsd
                For rr = red + 1 To CHA - 1
                    FSN(cc, rr).H = ZD + slopeX * (FSN(cc, rr).X - FSN(reu, red).X)
                    FSN(cc, rr).Cohesion = FSN(cc, rr).H
                    Call Set_StandardGWTboundary(FSN, cc, rr, 0)
                Next
            Next
        End If

        'SETTING BC's FOR THE NODES BEYOND THE D/S WALL
        For cc = reu + BinaryResources.GetInt(3) To CHI - 1
            For rr = System.Math.Max(DomainMapMain(cc), 1) To CHA - 1
                FSN(cc, rr).H = XD
                FSN(cc, rr).Cohesion = XD
                Call Set_StandardGWTboundary(FSN, cc, rr, 0)
            Next
        Next

        'DO NOT COMENT THIS LINE FOR THE DEBUGGING
        cc = cc


    End Sub


    ''' <summary>
    ''' Returns the pore pressure at the picked point (xloc, yloc) for stage pn. Inside the mesh it
    ''' interpolates node Cross values; above or below the mesh it uses a hydrostatic value. The
    ''' water level ZD is taken from Water_EL at xloc.
    ''' </summary>
    Public Function U_FlowNetXYZ_2WALLS(ByVal pn As Integer, ByRef Nodes(,) As FlowNode, ByRef NCL_D As AnalysisOptions, ByRef DeepPoint As FlowSettings, ByRef xloc As Double, ByRef yloc As Double, ByRef Test_Int As Integer, ByRef GN As ProjectInfoHelper.ProjectInfo2, ByRef Soils As SummaryTableBuilder.DesignSection) As Double
        '----------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim rr, cc, CHI, CHA, FoundIT As Integer
        Dim slopeY, YHD, ZD, GWRootY, NodeHeadu, NodeHeadd As Double
        ''--------------------------------------------------------------------------------------------------------------------------------------------------------
        CHI = Nodes.GetUpperBound(0)
        CHA = Nodes.GetUpperBound(1)

        ' Default result, kept whenever no branch below assigns one, for example for a point
        ' inside the mesh but above ZD.
        U_FlowNetXYZ_2WALLS = BinaryResources.GetDouble(8)

        'BY DEFAULT SET THE STEEPNESS
        Dim steep As Double = BinaryResources.GetDouble(86)

        ' Test_Int = 1 keeps the default, so only the second test actually changes steep.
        If Test_Int = 1 Then
            steep = BinaryResources.GetDouble(86)
        ElseIf Test_Int >= BinaryResources.GetInt(3) Then
            steep = BinaryResources.GetDouble(9) / GN.Gap
        End If

        '------------------------------------------------------------------------------------------------------------------------------------

        ZD = Water_EL(pn, xloc, Soils, FoundIT, Soils.Walls(0).Stages(pn))

        '*****************************************************************************************************************************************

        'IF THE USER CLICKED ON A POINT BETWEEN THE U/S AND D/S WALLS CONTROL PLANE
        If xloc > Nodes(0, 0).X And xloc < Nodes(CHI, 0).X Then
            ' Scans for the column pair whose row-0 X values bracket xloc; row 0 is the mesh top
            ' and row CHA its bottom, as the range test below relies on.
            For cc = 0 To CHI - 1
                '---------------------------------------------------------------------------------------------------------------------------
                '     X-COORD BETWEEN THE COL'S
                '---------------------------------------------------------------------------------------------------------------------------
                If xloc >= Nodes(cc, 0).X And xloc <= Nodes(cc + 1, 0).X Then
                    ' slopeY is the mesh top surface evaluated at xloc between the two columns'
                    ' row-0 nodes.
                    slopeY = GeometryHelpers.Find_VALinBetweenX(xloc, Nodes(cc, 0).X, Nodes(cc, 0).Y, Nodes(cc + 1, 0).X, Nodes(cc + 1, 0).Y)
                    If yloc <= slopeY And yloc >= Nodes(cc, CHA).Y Then
                        '--------------------------------------------------------------------------------
                        '   MAIN LOOP PARAMETER WHICH CATCHES THE VERT AND HORIZ AND
                        '   PERFORMS THE INTERPOLATION BETWEEN THE FOUND POINTS OF THE
                        '    RECTANGLE IN PLACE
                        '-----------------------------------------------------------------------------------
                        'THIS LOOP FOR THE HEAD
                        For rr = 0 To CHA - 1
                            ' GWRootY and YHD are the Y of rows rr and rr + 1 evaluated at xloc;
                            ' together they bound the band that may hold yloc.
                            GWRootY = GeometryHelpers.Find_VALinBetweenX(xloc, Nodes(cc, rr).X, Nodes(cc, rr).Y, Nodes(cc + 1, rr).X, Nodes(cc + 1, rr).Y)
                            YHD = GeometryHelpers.Find_VALinBetweenX(xloc, Nodes(cc, rr + 1).X, Nodes(cc, rr + 1).Y, Nodes(cc + 1, rr + 1).X, Nodes(cc + 1, rr + 1).Y)
                            If yloc <= GWRootY And yloc >= YHD Then
                                ' Cross is first evaluated at xloc on both bounding rows, then
                                ' evaluated again in Y at yloc, giving a two-step value inside the
                                ' cell.
                                NodeHeadu = GeometryHelpers.Find_VALinBetweenX(xloc, Nodes(cc, rr).X, Nodes(cc, rr).Cross, Nodes(cc + 1, rr).X, Nodes(cc + 1, rr).Cross)
                                NodeHeadd = GeometryHelpers.Find_VALinBetweenX(xloc, Nodes(cc, rr + 1).X, Nodes(cc, rr + 1).Cross, Nodes(cc + 1, rr + 1).X, Nodes(cc + 1, rr + 1).Cross)
                                ' A point above the stage water level returns the default even
                                ' when it lies inside the mesh.
                                If yloc > ZD Then Exit Function
                                ' Any exception raised by the vertical step falls back to the
                                ' default value.
                                Try
                                    U_FlowNetXYZ_2WALLS = GeometryHelpers.Find_VALinBetweenX(yloc, GWRootY, NodeHeadu, YHD, NodeHeadd)
                                Catch ex As Exception
                                    U_FlowNetXYZ_2WALLS = BinaryResources.GetDouble(8)
                                End Try
                                Exit Function
                            End If
                        Next
                    ElseIf yloc > slopeY Then
                        ' Above the mesh top the value is hydrostatic: depth below ZD times the
                        ' groundwater Height, divided by steep; at or above ZD the default stays.
                        ' Example: ZD = 12, yloc = 10, Height = 9.81 and steep = 1 give 19.62.
                        If yloc < ZD Then
                            U_FlowNetXYZ_2WALLS = (ZD - yloc) * Soils.Walls(0).GroundWater.Height / steep
                        End If
                    ElseIf yloc < Nodes(cc, CHA).Y Then
                        ' Below the mesh the bottom row's H, not its Cross, evaluated at xloc,
                        ' takes the place of ZD in the same hydrostatic formula.
                        NodeHeadu = GeometryHelpers.Find_VALinBetweenX(xloc, Nodes(cc, CHA).X, Nodes(cc, CHA).H, Nodes(cc + 1, CHA).X, Nodes(cc + 1, CHA).H)
                        U_FlowNetXYZ_2WALLS = (NodeHeadu - yloc) * Soils.Walls(0).GroundWater.Height / steep
                        Exit For
                    End If
                End If
            Next
        ElseIf xloc <= Nodes(0, 0).X Then
            ' Left of the mesh the first column is used directly, with no horizontal step.
            If yloc <= Nodes(0, 0).Y And yloc >= Nodes(0, CHA).Y Then
                For rr = 0 To CHA - 1
                    ' Bands include their top and exclude their bottom, so a point exactly at the
                    ' bottom node matches no band and keeps the default.
                    If yloc <= Nodes(0, rr).Y And yloc > Nodes(0, rr + 1).Y Then
                        ' Both bounding nodes must be active; otherwise the matched band returns
                        ' the default.
                        If Nodes(0, rr).IsActive And Nodes(0, rr + 1).IsActive Then
                            U_FlowNetXYZ_2WALLS = GeometryHelpers.Find_VALinBetweenX(yloc, Nodes(0, rr).Y, Nodes(0, rr).Cross, Nodes(0, rr + 1).Y, Nodes(0, rr + 1).Cross)
                            Exit For
                        End If
                        U_FlowNetXYZ_2WALLS = BinaryResources.GetDouble(8)
                        Exit For
                    End If
                Next rr
            ElseIf yloc > Nodes(0, 0).Y Then
                If yloc < ZD Then
                    U_FlowNetXYZ_2WALLS = (ZD - yloc) * Soils.Walls(0).GroundWater.Height / steep
                Else
                    U_FlowNetXYZ_2WALLS = BinaryResources.GetDouble(8)
                End If
            ElseIf yloc < Nodes(0, CHA).Y Then
                ' Below the first column the bottom node's H is used as the water level, again
                ' without a horizontal step.
                NodeHeadu = Nodes(0, CHA).H
                U_FlowNetXYZ_2WALLS = (NodeHeadu - yloc) * Soils.Walls(0).GroundWater.Height / steep
            End If


        ElseIf xloc >= Nodes(CHI, 0).X Then
            ' Right of the mesh mirrors the left branch on the last column CHI.
            If yloc <= Nodes(CHI, 0).Y And yloc >= Nodes(CHI, CHA).Y Then
                For rr = 0 To CHA - 1
                    If yloc <= Nodes(CHI, rr).Y And yloc > Nodes(CHI, rr + 1).Y Then
                        If Nodes(CHI, rr).IsActive And Nodes(CHI, rr + 1).IsActive Then
                            U_FlowNetXYZ_2WALLS = GeometryHelpers.Find_VALinBetweenX(yloc, Nodes(CHI, rr).Y, Nodes(CHI, rr).Cross, Nodes(CHI, rr + 1).Y, Nodes(CHI, rr + 1).Cross)
                            Exit For
                        End If
                        U_FlowNetXYZ_2WALLS = BinaryResources.GetDouble(8)
                        Exit For
                    End If
                Next rr
            ElseIf yloc > Nodes(CHI, 0).Y Then
                If yloc < ZD Then
                    U_FlowNetXYZ_2WALLS = (ZD - yloc) * Soils.Walls(0).GroundWater.Height / steep
                Else
                    U_FlowNetXYZ_2WALLS = BinaryResources.GetDouble(8)
                End If
            ElseIf yloc < Nodes(CHI, CHA).Y Then
                NodeHeadu = Nodes(CHI, CHA).H
                U_FlowNetXYZ_2WALLS = (NodeHeadu - yloc) * Soils.Walls(0).GroundWater.Height / steep
            End If

        End If

    End Function

    'IF THE S2W IS ON AN INTERIOR PORTION OF THE FLOW DOMAIN
    Public Sub U_Wall_FlowNet_2WALLS(ByVal pn As Integer, ByRef nodes(,) As FlowNode, ByRef NCL_U As AnalysisOptions, ByRef NCL_D As AnalysisOptions, ByRef Wall_s2w_u As StageListHelpers.StageSettings, ByRef Wall_s2w_d As StageListHelpers.StageSettings, ByRef Test_Int As Integer, ByRef GN As ProjectInfoHelper.ProjectInfo2, ByRef Soils As SummaryTableBuilder.DesignSection)
        '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim GWRootY, YHU, YHD, MaxV, WallTop As Double
        ' QCC and QCD are the grid columns at a wall's left edge (RES.x) and right edge (RES.x
        ' plus wall width), QCYu is the row on QCC at the wall bottom, and QCYd is the wall-point
        ' index where each band's scan starts.
        Dim cc, rr, ss, CHI, CHA, QCYu, QCYd As Integer
        Dim QCD, QCC As Integer
        Dim ZU, ZD, XU, XD As Double
        Dim slopeY, YHDown, Headdwn As Double
        Dim TopLeft, TopRight As Double
        '-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
        'Set the slope of the GWT
        Dim steep As Double = BinaryResources.GetDouble(86)

        ' As in U_FlowNetXYZ_2WALLS, steep changes only when Test_Int reaches the resource integer
        ' at index 3.
        If Test_Int = 1 Then
            steep = BinaryResources.GetDouble(86)
        ElseIf Test_Int >= BinaryResources.GetInt(3) Then
            steep = BinaryResources.GetDouble(9) / GN.Gap
        End If

        CHI = nodes.GetUpperBound(0)
        CHA = nodes.GetUpperBound(1)
        ' The first wall's faces are filled only when it exists; the second wall repeats the same
        ' steps with Walls(1).
        If Wall_s2w_u.HasWall = True Then
            '*************************************************************************
            'SET THE GWT FOR THE PARTS OF THE NODES UNDER THE U/S WALL OF THE WEIR
            '*************************************************************************
            WallTop = Wall_s2w_u.WallTopActive
            '-----------------------------------------------------------------------------------------------
            YHD = Wall_s2w_u.WallBottomActive
            '-----------------------------
            For cc = 0 To CHI
                ' Exact match after rounding to the digit count at resource index 15; with no Exit
                ' For, the last matching column wins.
                If Math.Round(nodes(cc, 0).X, BinaryResources.GetInt(15)) = Math.Round(Soils.Walls(0).Settings.RES.x, BinaryResources.GetInt(15)) Then QCC = cc
                If Math.Round(nodes(cc, 0).X, BinaryResources.GetInt(15)) = Math.Round(Soils.Walls(0).Settings.RES.x + Soils.Walls(0).MyWall.WallWidth(), BinaryResources.GetInt(15)) Then QCD = cc
            Next
            ' Zero doubles as not found, so an edge at column 0 also goes through this tolerance
            ' search, which takes the first column within the resource tolerance at index 1 of the
            ' edge.
            If QCC = 0 Then
                For cc = 0 To CHI
                    If nodes(cc, 0).X >= Soils.Walls(0).Settings.RES.x - BinaryResources.GetDouble(1) _
                    And nodes(cc, 0).X <= Soils.Walls(0).Settings.RES.x + BinaryResources.GetDouble(1) Then
                        QCC = cc
                        Exit For
                    End If
                Next cc
            End If
            If QCD = 0 Then
                For cc = 0 To CHI
                    If nodes(cc, 0).X >= Soils.Walls(0).Settings.RES.x + Soils.Walls(0).MyWall.WallWidth() - BinaryResources.GetDouble(1) _
                    And nodes(cc, 0).X <= Soils.Walls(0).Settings.RES.x + Soils.Walls(0).MyWall.WallWidth() + BinaryResources.GetDouble(1) Then
                        QCD = cc
                        Exit For
                    End If
                Next cc
            End If
' Finds QCYu, the row on column QCC at the wall bottom YHD. A tolerance hit jumps back to this
' label and reruns the exact search; QCYu is then no longer 0, so the If is skipped and the While
' exits, keeping the first tolerance match.
donegwt:
            While (True)
                For rr = 0 To CHA
                    If Math.Round(nodes(QCC, rr).Y, BinaryResources.GetInt(3)) = Math.Round(YHD, BinaryResources.GetInt(3)) Then QCYu = rr
                Next
                If QCYu = 0 Then
                    For rr = 0 To CHA
                        If nodes(QCC, rr).Y >= YHD - BinaryResources.GetDouble(1) _
                        And nodes(QCC, rr).Y <= YHD + BinaryResources.GetDouble(1) Then
                            QCYu = rr
                            GoTo donegwt
                        End If
                    Next rr
                End If
                Exit While
            End While
            ' Walks the grid bands on column QCC from the top row down to the wall bottom and
            ' spreads each band's Cross linearly over the wall points whose elevation lies in it.
            ' Each scan stops at the first point below the band, so the wall points must fall in
            ' elevation as ss rises.
            For rr = 0 To QCYu - 1
                If nodes(QCC, rr).IsActive And nodes(QCC, rr + 1).IsActive Then
                    '----------------------------------------------------------------------------------------------------------------------------------
                    YHU = nodes(QCC, rr).Y
                    '---------------------------
                    YHDown = nodes(QCC, rr + 1).Y
                    '-------------------------
                    slopeY = (nodes(QCC, rr + 1).Cross - nodes(QCC, rr).Cross) / (YHDown - YHU)
                    ' A point's value is Headdwn + slopeY * (EL - YHU). Example: YHU = 10, YHDown
                    ' = 8, Cross 20 at the top and 40 at the bottom give slopeY = -10, so a point
                    ' at EL = 9 gets 30.
                    Headdwn = nodes(QCC, rr).Cross
                    '--------------------------
                    For ss = QCYd To Soils.Walls(0).Settings.GetNd()
                        If Soils.Walls(0).Settings.RES.EL(ss) <= YHU And Soils.Walls(0).Settings.RES.EL(ss) >= YHDown Then
                            Soils.Walls(0).Settings.WaterPressureO(ss, pn) = Headdwn + slopeY * (Soils.Walls(0).Settings.RES.EL(ss) - YHU)
                        End If
                        If Soils.Walls(0).Settings.RES.EL(ss) < YHDown Then
                            ' The next band resumes one point above the first point below this
                            ' band, so a point on the shared boundary is checked again and earlier
                            ' points are not rescanned.
                            QCYd = System.Math.Max(0, ss - 1)
                            Exit For
                        End If
                    Next ss
                    ' On the last band the last wall point is set to the wall-bottom node's Cross,
                    ' so it gets the grid value even when no elevation falls exactly on YHDown.
                    If rr + 1 = QCYu Then
                        Soils.Walls(0).Settings.WaterPressureO(Soils.Walls(0).Settings.GetNd(), pn) = nodes(QCC, rr + 1).Cross
                    End If

                Else
                    ' Inactive band: wall points inside it get the default value, and QCYd is not
                    ' advanced.
                    For ss = QCYd To Soils.Walls(0).Settings.GetNd()
                        If Soils.Walls(0).Settings.RES.EL(ss) <= YHU And Soils.Walls(0).Settings.RES.EL(ss) >= YHDown Then
                            Soils.Walls(0).Settings.WaterPressureO(ss, pn) = BinaryResources.GetDouble(8)
                        End If
                        If Soils.Walls(0).Settings.RES.EL(ss) < YHDown Then Exit For
                    Next
                End If
            Next rr
            ' MaxV, the Y of LeftSurface's last point, is used as the top of the left face here
            ' and in the lining step below.
            MaxV = Wall_s2w_u.LeftSurface(Wall_s2w_u.LeftSurface.GetUpperBound(0)).Y
            If NCL_U.Z > MaxV Then
                GWRootY = NCL_U.Z
                For cc = 0 To Soils.Walls(0).Settings.GetNd()
                    If Soils.Walls(0).Settings.RES.EL(cc) < MaxV Then Exit For
                    ' From the top point down to MaxV the left pressure is Gap times Height times
                    ' the depth below NCL_U.Z, floored at the default value; the loop stops at the
                    ' first point below MaxV.
                    Soils.Walls(0).Settings.WaterPressureO(cc, pn) = System.Math.Max(GN.Gap * Soils.Walls(0).GroundWater.Height * (GWRootY - Soils.Walls(0).Settings.RES.EL(cc)), BinaryResources.GetDouble(8))
                Next
            End If
        End If

        '************************************************************************************************************************
        'THE FOLLOWING SECTION OF CODE COMPUTES THE PRESSURE HEAD
        '************************************************************************************************************************
        'Reset the index for the rectangle control plane identification
        QCYd = 0
        ' Same band walk on the right-edge column QCD, writing WaterPressureP. It also runs when
        ' the first wall is absent; QCYu is then still 0 and the loop body is skipped.
        For rr = 0 To QCYu - 1
            'SET OF THE PRESSURE HEAD BELOW THE RECTANGULAR REGION
            YHU = nodes(QCD, rr).Y
            YHDown = nodes(QCD, rr + 1).Y
            '-----------------------------------------------------------------------
            If nodes(QCD, rr).IsActive And nodes(QCD, rr + 1).IsActive Then
                slopeY = (nodes(QCD, rr + 1).Cross - nodes(QCD, rr).Cross) / (YHDown - YHU)
                Headdwn = nodes(QCD, rr).Cross
                ' Active bands never advance QCYd here, so each one rescans from the same start
                ' index; only an inactive band moves it, and only while it is still 0.
                For ss = QCYd To Soils.Walls(0).Settings.GetNd()
                    If Soils.Walls(0).Settings.RES.EL(ss) <= YHU And Soils.Walls(0).Settings.RES.EL(ss) >= YHDown Then
                        Soils.Walls(0).Settings.WaterPressureP(ss, pn) = Headdwn + slopeY * (Soils.Walls(0).Settings.RES.EL(ss) - YHU)
                    End If
                    If Soils.Walls(0).Settings.RES.EL(ss) < YHDown Then
                        Exit For
                    End If
                Next ss
                '**************************************************************************************************
                If rr + 1 = QCYu Then 'this is very important or u'll introduce an error
                    Soils.Walls(0).Settings.WaterPressureP(Soils.Walls(0).Settings.GetNd(), pn) = nodes(QCD, rr + 1).Cross
                End If
                '***************************************************************************************************
            Else
                For ss = QCYd To Soils.Walls(0).Settings.GetNd()
                    If Soils.Walls(0).Settings.RES.EL(ss) <= YHU And Soils.Walls(0).Settings.RES.EL(ss) >= YHDown Then
                        Soils.Walls(0).Settings.WaterPressureP(ss, pn) = BinaryResources.GetDouble(8)
                    End If
                    If Soils.Walls(0).Settings.RES.EL(ss) < YHDown And QCYd = 0 Then
                        QCYd = System.Math.Max(0, ss - 1)
                        Exit For
                    End If
                Next
            End If

        Next rr
        ' Right face above its top, taken as RightSurface(0).Y: depth below NCL_U.PrimaryValue
        ' times Height, divided by steep and floored at the default. Example: level 12, EL 10,
        ' Height 9.81 and steep 1 give 19.62.
        If NCL_U.PrimaryValue > Wall_s2w_u.RightSurface(0).Y Then
            GWRootY = NCL_U.PrimaryValue
            For cc = 0 To Soils.Walls(0).Settings.GetNd()
                If Soils.Walls(0).Settings.RES.EL(cc) < Wall_s2w_u.RightSurface(0).Y Then Exit For
                Soils.Walls(0).Settings.WaterPressureP(cc, pn) = System.Math.Max(Soils.Walls(0).GroundWater.Height * (GWRootY - Soils.Walls(0).Settings.RES.EL(cc)) / steep, BinaryResources.GetDouble(8))
            Next
        End If
        'END OF U_WALL FLOWNET

        If Wall_s2w_d.HasWall = True Then
            '************************************************************************************************************************
            'REPEAT THIS PROCESS AND SET THE VALUE OF THE PRESSURE HEAD FOR THE D/S WALL
            '************************************************************************************************************************
            YHD = Wall_s2w_d.WallBottomActive
            ' Indices are reset so that columns and scan positions found for the first wall cannot
            ' carry over to the second.
            QCC = 0
            QCD = 0
            QCYd = 0
            For cc = 0 To CHI
                ' Rounding here uses the digit count at resource index 3 instead of index 15 used
                ' for the first wall.
                If Math.Round(nodes(cc, 0).X, BinaryResources.GetInt(3)) = Math.Round(Soils.Walls(1).Settings.RES.x, BinaryResources.GetInt(3)) Then QCC = cc
                If Math.Round(nodes(cc, 0).X, BinaryResources.GetInt(3)) = Math.Round(Soils.Walls(1).Settings.RES.x + Soils.Walls(1).MyWall.WallWidth(), BinaryResources.GetInt(3)) Then QCD = cc
            Next
            If QCC = 0 Then
                For cc = 0 To CHI
                    If nodes(cc, 0).X >= Soils.Walls(1).Settings.RES.x - BinaryResources.GetDouble(1) _
                    And nodes(cc, 0).X <= Soils.Walls(1).Settings.RES.x + BinaryResources.GetDouble(1) Then
                        QCC = cc
                        Exit For
                    End If
                Next cc
            End If

            If QCD = 0 Then
                For cc = 0 To CHI
                    If nodes(cc, 0).X >= Soils.Walls(1).Settings.RES.x + Soils.Walls(1).MyWall.WallWidth() - BinaryResources.GetDouble(1) _
                    And nodes(cc, 0).X <= Soils.Walls(1).Settings.RES.x + Soils.Walls(1).MyWall.WallWidth() + BinaryResources.GetDouble(1) Then
                        QCD = cc
                        Exit For
                    End If
                Next cc
            End If
            ' QCYu is reset on entry; a tolerance hit leaves the While directly, keeping the first
            ' row within tolerance of the second wall's bottom, as the label jump does for the
            ' first wall.
            While (True)
                QCYu = 0
                For rr = 0 To CHA
                    If Math.Round(nodes(QCC, rr).Y, BinaryResources.GetInt(3)) = Math.Round(YHD, BinaryResources.GetInt(3)) Then QCYu = rr
                Next
                If QCYu = 0 Then
                    For rr = 0 To CHA
                        If nodes(QCC, rr).Y >= YHD - BinaryResources.GetDouble(1) _
                        And nodes(QCC, rr).Y <= YHD + BinaryResources.GetDouble(1) Then
                            QCYu = rr
                            Exit While
                        End If
                    Next rr
                End If
                Exit While
            End While

            '*****************************************************************************
            For rr = 0 To QCYu - 1
                YHU = nodes(QCC, rr).Y
                YHDown = nodes(QCC, rr + 1).Y

                If nodes(QCC, rr).IsActive And nodes(QCC, rr + 1).IsActive Then
                    slopeY = (nodes(QCC, rr + 1).Cross - nodes(QCC, rr).Cross) / (YHDown - YHU)
                    Headdwn = nodes(QCC, rr).Cross

                    For ss = QCYd To Soils.Walls(1).Settings.GetNd()
                        If Soils.Walls(1).Settings.RES.EL(ss) <= YHU And Soils.Walls(1).Settings.RES.EL(ss) >= YHDown Then
                            Soils.Walls(1).Settings.WaterPressureO(ss, pn) = Headdwn + slopeY * (Soils.Walls(1).Settings.RES.EL(ss) - YHU)
                        End If
                        If Soils.Walls(1).Settings.RES.EL(ss) < YHDown Then
                            QCYd = System.Math.Max(0, ss - 1)
                            Exit For
                        End If
                    Next ss
                    If rr + 1 = QCYu Then
                        Soils.Walls(1).Settings.WaterPressureO(Soils.Walls(1).Settings.GetNd(), pn) = nodes(QCC, rr + 1).Cross
                    End If

                Else
                    For ss = QCYd To Soils.Walls(1).Settings.GetNd()
                        If Soils.Walls(1).Settings.RES.EL(ss) <= YHU And Soils.Walls(1).Settings.RES.EL(ss) >= YHDown Then
                            Soils.Walls(1).Settings.WaterPressureO(ss, pn) = BinaryResources.GetDouble(8)
                        End If
                        If Soils.Walls(1).Settings.RES.EL(ss) < YHDown Then
                            Exit For
                        End If
                    Next ss
                End If

            Next rr
            ' Above the second wall's left-face top the value is hydrostatic from NCL_D.Z and is
            ' divided by steep, floored at the default.
            MaxV = Wall_s2w_d.LeftSurface(Wall_s2w_d.LeftSurface.GetUpperBound(0)).Y
            If NCL_D.Z > MaxV Then
                GWRootY = NCL_D.Z
                For cc = 0 To Soils.Walls(1).Settings.GetNd()
                    If Soils.Walls(1).Settings.RES.EL(cc) < MaxV Then Exit For
                    Soils.Walls(1).Settings.WaterPressureO(cc, pn) = System.Math.Max(Soils.Walls(0).GroundWater.Height * (GWRootY - Soils.Walls(1).Settings.RES.EL(cc)) / steep, BinaryResources.GetDouble(8))
                Next
            End If
            '************************************************************************************************************************
            'THE FOLLOWING SECTION OF CODE COMPUTES THE PRESSURE HEAD
            '************************************************************************************************************************
            'Reset the index for the rectangle control plane identification
            QCYd = 0
            For rr = 0 To QCYu - 1
                'SET OF THE PRESSURE HEAD BELOW THE RECTANGULAR REGION
                YHU = nodes(QCD, rr).Y
                YHDown = nodes(QCD, rr + 1).Y
                If nodes(QCD, rr).IsActive And nodes(QCD, rr + 1).IsActive Then
                    slopeY = (nodes(QCD, rr + 1).Cross - nodes(QCD, rr).Cross) / (YHDown - YHU)
                    ' GWRootY is reused here as the top-of-band Cross, in the role Headdwn plays
                    ' in the other band loops.
                    GWRootY = nodes(QCD, rr).Cross
                    For ss = QCYd To Soils.Walls(1).Settings.GetNd()
                        'Set the values for the nodes within the code
                        If Soils.Walls(1).Settings.RES.EL(ss) <= YHU And Soils.Walls(1).Settings.RES.EL(ss) >= YHDown Then
                            Soils.Walls(1).Settings.WaterPressureP(ss, pn) = GWRootY + slopeY * (Soils.Walls(1).Settings.RES.EL(ss) - YHU)
                        End If
                        If Soils.Walls(1).Settings.RES.EL(ss) < YHDown Then
                            Exit For
                        End If
                    Next ss
                    If rr + 1 = QCYu Then
                        Soils.Walls(1).Settings.WaterPressureP(Soils.Walls(1).Settings.GetNd(), pn) = nodes(QCD, rr + 1).Cross
                    End If

                Else
                    For ss = QCYd To Soils.Walls(1).Settings.GetNd()
                        If Soils.Walls(1).Settings.RES.EL(ss) <= YHU And Soils.Walls(1).Settings.RES.EL(ss) >= YHDown Then
                            Soils.Walls(1).Settings.WaterPressureP(ss, pn) = BinaryResources.GetDouble(8)
                        End If
                        If Soils.Walls(1).Settings.RES.EL(ss) < YHDown And QCYd = 0 Then
                            QCYd = System.Math.Max(0, ss - 1)
                            Exit For
                        End If
                    Next ss
                End If
                'END OF THE PRESSURE HEAD SECTION
                '---------------------------------------------------------------------------------------------------------------------------------------------
            Next rr
            ' Right face of the second wall above RightSurface(0).Y, hydrostatic from
            ' NCL_D.PrimaryValue and floored at the default.
            If NCL_D.PrimaryValue > Wall_s2w_d.RightSurface(0).Y Then
                GWRootY = NCL_D.PrimaryValue
                For cc = 0 To Soils.Walls(1).Settings.GetNd()
                    If Soils.Walls(1).Settings.RES.EL(cc) < Wall_s2w_d.RightSurface(0).Y Then Exit For
                    Soils.Walls(1).Settings.WaterPressureP(cc, pn) = System.Math.Max(Soils.Walls(0).GroundWater.Height * (GWRootY - Soils.Walls(1).Settings.RES.EL(cc)) / steep, BinaryResources.GetDouble(8))
                Next
            End If
            'END OF THE D/S WALL
        End If

        'LINED WALLS: NO PRESSURE ABOVE THE TOP OF THE LINING
        If NCL_U.UseLining Then
            ' The lining step covers both walls but is switched only by NCL_U.UseLining. It runs
            ' last, so the default it writes above a lined face's top replaces any hydrostatic
            ' value set earlier.
            TopLeft = Wall_s2w_u.LeftSurface(Wall_s2w_u.LeftSurface.GetUpperBound(0)).Y
            TopRight = Wall_s2w_u.RightSurface(0).Y
            ZU = NCL_U.Z
            ZD = NCL_U.PrimaryValue
            XU = Soils.Walls(0).Settings.RES.x
            XD = Wall_s2w_u.RightSurface(0).X
            If NCL_U.UseWaterLine Then
                NCL_U.CustomSurface.Y_Surface(Soils.Walls(0).Settings.RES.x)
                NCL_U.CustomSurface.Y_Surface(XD)
            End If
            ' LeftLined clears WaterPressureO and RightLined clears WaterPressureP, matching the
            ' left-edge and right-edge columns those arrays were filled from.
            If Wall_s2w_u.LeftLined Then
                For cc = 0 To Soils.Walls(0).Settings.GetNd()
                    If Soils.Walls(0).Settings.RES.EL(cc) > TopLeft Then
                        Soils.Walls(0).Settings.WaterPressureO(cc, pn) = BinaryResources.GetDouble(8)
                    End If
                Next
            End If
            If Wall_s2w_u.RightLined Then
                For cc = 0 To Soils.Walls(0).Settings.GetNd()
                    If Soils.Walls(0).Settings.RES.EL(cc) > TopRight Then
                        Soils.Walls(0).Settings.WaterPressureP(cc, pn) = BinaryResources.GetDouble(8)
                    End If
                Next
            End If
            ZU = NCL_D.Z
            ZD = NCL_D.PrimaryValue
            XU = Soils.Walls(1).Settings.RES.x
            XD = Wall_s2w_d.RightSurface(0).X
            If NCL_U.UseWaterLine Then
                NCL_U.CustomSurface.Y_Surface(Soils.Walls(1).Settings.RES.x)
                NCL_U.CustomSurface.Y_Surface(XD)
            End If
            ' The second wall's face tops come from its own surfaces, the same points that bound
            ' its hydrostatic steps above.
            TopLeft = Wall_s2w_d.LeftSurface(Wall_s2w_d.LeftSurface.GetUpperBound(0)).Y
            TopRight = Wall_s2w_d.RightSurface(0).Y
            If Wall_s2w_d.LeftLined Then
                For cc = 0 To Soils.Walls(1).Settings.GetNd()
                    If Soils.Walls(1).Settings.RES.EL(cc) > TopLeft Then
                        Soils.Walls(1).Settings.WaterPressureO(cc, pn) = BinaryResources.GetDouble(8)
                    End If
                Next
            End If
            If Wall_s2w_d.RightLined Then
                For cc = 0 To Soils.Walls(1).Settings.GetNd()
                    If Soils.Walls(1).Settings.RES.EL(cc) > TopRight Then
                        Soils.Walls(1).Settings.WaterPressureP(cc, pn) = BinaryResources.GetDouble(8)
                    End If
                Next
            End If
        End If

        '----------------------------------------------------------------------------------------------------
    End Sub

End Module
