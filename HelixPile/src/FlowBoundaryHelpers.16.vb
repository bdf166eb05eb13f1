' Converts groundwater heads held on a grid of FlowNode values (first index a column ordered by X,
' second a row running from the top row 0 downward) into pressure-like Cross values, reads them
' back at points or along wall faces, and refines the grid by inserting columns and rows.
' PlaceU_FiniteDifferenceFlow writes Cross on every node; U_FlowNetXYZ and U_Wall_FlowNet only
' read it, so it must run on the final grid before them. The insertion routines all go through
' Insert_GWProw or Insert_Column_InGWParray, or move column X values in place, and replace GW
' through ByRef. ImportHeadFromFEM instead reads a head from a list of result triangles.
Partial Module FlowBoundaryHelpers
    ''' <summary>
    ''' Scans the triangles in list order and returns the head from the first active one that
    ''' contains (X, Y); later overlapping triangles are never consulted.
    ''' </summary>
    Public Function ImportHeadFromFEM(nt As List(Of HelixPile.ResultTriangle), ByRef X As Double, ByRef Y As Double)
        For I = 0 To nt.Count - 1
            If nt.Item(I).active = True Then
                If nt.Item(I).PointInTriangle(X, Y) Then
                    ImportHeadFromFEM = nt.Item(I).GetHeadAtPoint(X, Y)
                    Exit Function
                End If
            End If
        Next
        ' When no active triangle contains the point, the point's own Y is returned as the head.
        ImportHeadFromFEM = Y
    End Function
    ''' <summary>
    ''' ito 2001 page 320
    '''  flow net solution
    ''' assume y head to be equal to potential energy
    ''' </summary>
    Public Sub PlaceU_FiniteDifferenceFlow(ByRef GW(,) As FlowNode, ByRef iFlowNetSolution As Integer, ByRef H As ProjectInfoHelper.ProjectInfo2, ByRef Lining As FlowSettings)
        ' Sets Cross on each node to (H − Y) × Lining.Height / r for active nodes and to zero for
        ' inactive ones. For example, with iFlowNetSolution = 3 and H.Gap = 0.98, r = 1, so a node
        ' with H = 12, Y = 10 and Lining.Height = 10 gets Cross = 2 × 10 / 1 = 20.
        Dim I, J, Lp As Integer
        Dim r As Double = 86400.0 ' m/d
        ' Case 1 keeps the default divisor, and values of 2 or less other than 1 fall through to
        ' it as well. From 3 upward the divisor is 0.98 / H.Gap. A Gap of zero gives an infinite
        ' Double divisor and so zero Cross everywhere, not an exception.
        Select Case iFlowNetSolution
            Case 1
                r = 86400 ' m/d
            Case Is >= 3 ' user defined
                r = 0.98 / H.Gap
        End Select
        Dim nX As Integer
        nX = GW.GetUpperBound(0)
        Lp = GW.GetUpperBound(1)
        For I = 0 To nX
            For J = 0 To Lp
                If GW(I, J).IsActive = True Then
                    GW(I, J).Cross = (GW(I, J).H - GW(I, J).Y) * Lining.Height / r
                Else
                    GW(I, J).Cross = 0
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' ito 2001 page 320
    '''  flow net solution
    ''' assume y head to be equal to potential energy
    ''' </summary>
    Public Function U_FlowNetXYZ(Layer As Integer, ByRef GW(,) As FlowNode, ByRef MyWall As WallAnalysis.RetainingWall, ByRef SO As AnalysisOptions, ByRef X As Double, ByRef Y As Double, ByRef iFlowNetSolution As Integer, ByRef H As ProjectInfoHelper.ProjectInfo2, ByRef Lining As FlowSettings) As Double
        ' Returns the Cross value at (X, Y). Inside the grid's X range it interpolates first along
        ' X between two columns and then along Y between two rows. Outside the range it uses the
        ' first or last column alone. Above the grid it falls back to a hydrostatic column
        ' measured from the surface, and below the grid to the bottom row's head.
        Dim nX As Integer
        nX = GW.GetUpperBound(0)
        Dim iY, I, Lp As Integer
        Lp = GW.GetUpperBound(1)
        Dim u2, u1, Y_GW2, h2, h1 As Double
        Dim Y_Surface As Double
        ' Stays zero whenever no branch assigns a value, for example for points above the surface.
        U_FlowNetXYZ = 0
        Dim r As Double = 86400.0 ' m/d
        Select Case iFlowNetSolution
            Case 1
                r = 86400 ' m/d
            Case Is >= 3 ' user defined
                r = 0.98 / H.Gap
        End Select
        ' Left of or at the wall the surface elevation is SO.Z, to the right it is
        ' SO.PrimaryValue. A custom water line overrides both.
        If X <= MyWall.X Then Y_Surface = SO.Z Else Y_Surface = SO.PrimaryValue
        If SO.UseWaterLine = True Then
            Y_Surface = SO.CustomSurface.Y_Surface(X)
        End If
        ' Three X regions are handled: strictly between the first and last columns, at or left of
        ' the first column, and at or right of the last column.
        If X > GW(0, 0).X And X < GW(nX, 0).X Then
            For I = 0 To nX - 1
                ' At an X equal to a shared column both neighbouring pairs bracket X; the first
                ' pair reached decides, because every inner path exits.
                If X >= GW(I, 0).X And X <= GW(I + 1, 0).X Then
                    ' Y_GW2 is the grid top interpolated at X. The bottom test that follows uses
                    ' the left column's bottom node only.
                    Y_GW2 = GeometryHelpers.Find_VALinBetweenX(X, GW(I, 0).X, GW(I, 0).Y, GW(I + 1, 0).X, GW(I + 1, 0).Y)
                    If Y <= Y_GW2 And Y >= GW(I, Lp).Y Then
                        For iY = 0 To Lp - 1
                            u1 = GeometryHelpers.Find_VALinBetweenX(X, GW(I, iY).X, GW(I, iY).Y, GW(I + 1, iY).X, GW(I + 1, iY).Y)
                            u2 = GeometryHelpers.Find_VALinBetweenX(X, GW(I, iY + 1).X, GW(I, iY + 1).Y, GW(I + 1, iY + 1).X, GW(I + 1, iY + 1).Y)
                            ' u1 and u2 are the upper and lower row elevations at X; the first row
                            ' pair enclosing Y supplies h1 and h2.
                            If Y <= u1 And Y >= u2 Then
                                h1 = GeometryHelpers.Find_VALinBetweenX(X, GW(I, iY).X, GW(I, iY).Cross, GW(I + 1, iY).X, GW(I + 1, iY).Cross)
                                h2 = GeometryHelpers.Find_VALinBetweenX(X, GW(I, iY + 1).X, GW(I, iY + 1).Cross, GW(I + 1, iY + 1).X, GW(I + 1, iY + 1).Cross)
                                ' Points above the surface get zero even inside the grid band.
                                If Y > Y_Surface Then Exit Function
                                ' Any exception raised by the final interpolation yields zero
                                ' instead of propagating.
                                Try
                                    U_FlowNetXYZ = GeometryHelpers.Find_VALinBetweenX(Y, u1, h1, u2, h2)
                                Catch ex As Exception
                                    U_FlowNetXYZ = 0
                                End Try
                                Exit Function
                            End If
                        Next
                    Else
                        ' Above the grid top but below the surface the pressure is hydrostatic.
                        ' With Y_Surface = 10, Y = 7, Lining.Height = 10 and r = 1 it is 3 × 10 /
                        ' 1 = 30.
                        If Y > Y_GW2 Then
                            If Y < Y_Surface Then
                                U_FlowNetXYZ = (Y_Surface - Y) * Lining.Height / r
                            End If
                        Else
                            ' Below the grid bottom the bottom row's H, interpolated at X, acts as
                            ' the head. Exit For ends the column scan so no later pair overwrites
                            ' it.
                            If Y < GW(I, Lp).Y Then
                                h1 = GeometryHelpers.Find_VALinBetweenX(X, GW(I, Lp).X, GW(I, Lp).H, GW(I + 1, Lp).X, GW(I + 1, Lp).H)
                                U_FlowNetXYZ = (h1 - Y) * Lining.Height / r
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        ElseIf X <= GW(0, 0).X Then
            ' Left of the grid only column 0 is used, interpolating along Y. Both bounding nodes
            ' must be active, otherwise the result is zero.
            If Y <= GW(0, 0).Y And Y >= GW(0, Lp).Y Then
                For iY = 0 To Lp - 1
                    If Y <= GW(0, iY).Y And Y > GW(0, iY + 1).Y Then
                        If GW(0, iY).IsActive = True And GW(0, iY + 1).IsActive = True Then
                            U_FlowNetXYZ = GeometryHelpers.Find_VALinBetweenX(Y, GW(0, iY).Y, GW(0, iY).Cross, GW(0, iY + 1).Y, GW(0, iY + 1).Cross)
                        Else
                            U_FlowNetXYZ = 0
                        End If
                        Exit For
                    End If
                Next
            Else
                ' Above column 0 the surface-based hydrostatic value applies. Below its bottom the
                ' bottom node's H is used directly, without interpolation.
                If Y > GW(0, 0).Y Then
                    If Y < Y_Surface Then
                        U_FlowNetXYZ = (Y_Surface - Y) * Lining.Height / r
                    Else
                        U_FlowNetXYZ = 0
                    End If
                Else
                    If Y < GW(0, Lp).Y Then
                        h1 = GW(0, Lp).H
                        U_FlowNetXYZ = (h1 - Y) * Lining.Height / r
                    End If
                End If
            End If
        Else
            ' Mirrors the left-edge logic using the last column nX.
            If X >= GW(nX, 0).X Then
                If Y <= GW(nX, 0).Y And Y >= GW(nX, Lp).Y Then
                    For iY = 0 To Lp - 1
                        If Y <= GW(nX, iY).Y And Y > GW(nX, iY + 1).Y Then
                            If GW(nX, iY).IsActive = True And GW(nX, iY + 1).IsActive = True Then
                                U_FlowNetXYZ = GeometryHelpers.Find_VALinBetweenX(Y, GW(nX, iY).Y, GW(nX, iY).Cross, GW(nX, iY + 1).Y, GW(nX, iY + 1).Cross)
                            Else
                                U_FlowNetXYZ = 0
                            End If
                            Exit For
                        End If
                    Next
                Else
                    If Y > GW(nX, 0).Y Then
                        If Y < Y_Surface Then
                            U_FlowNetXYZ = (Y_Surface - Y) * Lining.Height / r
                        Else
                            U_FlowNetXYZ = 0
                        End If
                    Else
                        If Y < GW(nX, Lp).Y Then
                            h1 = GW(nX, Lp).H
                            U_FlowNetXYZ = (h1 - Y) * Lining.Height / r
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' ito 2001 page 320
    '''  flow net solution
    ''' assume y head to be equal to potential energy
    ''' </summary>
    Public Sub U_Wall_FlowNet(Layer As Integer, ByRef GW(,) As FlowNode, ByRef SO As AnalysisOptions, ByRef NNC As WallAnalysis.WallSolver, ByRef iFlowNetSolution As Integer, ByRef ProjInfo As SummaryTableBuilder.DesignSection, ByRef iSurcharge As Integer, ByRef MyWall As WallAnalysis.RetainingWall, ByRef Lining As FlowSettings, ByRef MyFEMWall As CountryLookup.ProjectModel)
        ' Fills NNC.WaterPressureO from the grid column at the wall's left face and
        ' NNC.WaterPressureP from the column at the right face, both for stage Layer. Each segment
        ' between grid rows down to the wall bottom row i0 is interpolated linearly. Ponded water
        ' above the stage surfaces is then overlaid, and pressures above the surface are zeroed
        ' when lining flags are set. The scans over NNC.RES.EL stop at the first elevation below a
        ' segment, so they rely on node elevations listed from the top down.
        Dim nY As Integer
        Dim iY, I As Integer, i1, i2, i0, i3 As Integer
        Dim dY2, dY3, Yw_GW1 As Double, Y_GW1, h1 As Double
        Dim Ys_GW1 As Double
        Dim Y_Surface_Right As Double, Y_Surface_Left As Double
        Dim WT2, WB2 As Double, WL2 As Double
        Dim r As Double = 86400.0 ' m/d
        Dim ny2 As Integer
        Y_Surface_Left = SO.Z
        Y_Surface_Right = SO.PrimaryValue
        Dim WallXL, WallXR, WallWidth As Double
        WallXL = MyWall.X
        ' The right face X for the surface lookup comes from the first point of the stage's right
        ' surface, not from the wall width.
        WallXR = ProjInfo.Walls(iSurcharge).Stages(Layer).RightSurface(0).X
        If SO.UseWaterLine = True Then
            Y_Surface_Left = SO.CustomSurface.Y_Surface(MyWall.X)
            Y_Surface_Right = SO.CustomSurface.Y_Surface(WallXR)
        End If
        ' The right-face column is looked for at MyWall.X plus this section width.
        WallWidth = MyFEMWall.Walls(MyWall.MyWallIndex).GetSectionWidth
        WT2 = ProjInfo.Walls(iSurcharge).Stages(Layer).WallTopActive
        WB2 = ProjInfo.Walls(iSurcharge).Stages(Layer).WallBottomActive
        WL2 = WT2 - WB2

        ' A zero active length means the stage defines no active span, so the wall's own top and
        ' length are used. For example, Top = 5 and L = 12 give WB2 = −7.
        If WL2 = 0 Then
            WT2 = MyWall.Top
            WL2 = MyWall.L
            WB2 = MyWall.Top - WL2
        End If
        Select Case iFlowNetSolution
            Case 1
                r = 86400 ' m/d
            Case Is >= 3 ' user defined
                r = 0.98 / ProjInfo.ProjectInfo.Gap
        End Select
        ' Despite its name, nY is the column upper bound here and ny2 the row upper bound.
        nY = GW.GetUpperBound(0)
        ny2 = GW.GetUpperBound(1)
        For I = 0 To nY
            ' Columns are matched to the face positions after rounding to 15 decimals; if several
            ' match, the last one wins.
            If Math.Round(GW(I, 0).X, 15) = Math.Round(MyWall.X, 15) Then
                i1 = I
            End If
            If Math.Round(GW(I, 0).X, 15) = Math.Round(MyWall.X + WallWidth, 15) Then
                i2 = I
            End If
        Next
        ' Zero doubles as "not found", so the fallback takes the first column within ±1 of the
        ' left face.
        If i1 = 0 Then
            For I = 0 To nY
                If GW(I, 0).X >= MyWall.X - 1 And GW(I, 0).X <= MyWall.X + 1 Then
                    i1 = I
                    Exit For
                End If
            Next
        End If
        ' Same ±1 fallback for the right-face column.
        If i2 = 0 Then
            For I = 0 To nY
                If GW(I, 0).X >= MyWall.X + WallWidth - 1 And GW(I, 0).X <= MyWall.X + WallWidth + 1 Then
                    i2 = I
                    Exit For
                End If
            Next
        End If
        ' Row i0 is the row at the wall bottom elevation (WT2 − WL2), matched to 3 decimals on the
        ' left-face column. The same row index is then used for the right face.
        For I = 0 To ny2
            If Math.Round(GW(i1, I).Y, 3) = Math.Round((WT2 - WL2), 3) Then
                i0 = I
            End If
        Next
        If i0 = 0 Then

            For I = 0 To ny2
                If GW(i1, I).Y >= WT2 - WL2 - 1 And GW(i1, I).Y <= WT2 - WL2 + 1 Then
                    i0 = I
                    Exit For
                End If
            Next
        End If
        ' For each segment, h1 is the slope of Cross over elevation and the pressure is Cross_top
        ' + slope × (EL − dY2). With rows at 10 and 8 holding 20 and 40, the slope is −10, so a
        ' node at 9 gets 30.
        For iY = 0 To i0 - 1
            dY2 = GW(i1, iY).Y
            dY3 = GW(i1, iY + 1).Y
            If GW(i1, iY).IsActive = True And GW(i1, iY + 1).IsActive = True Then
                h1 = (GW(i1, iY + 1).Cross - GW(i1, iY).Cross) / (dY3 - dY2)
                Yw_GW1 = GW(i1, iY).Cross
                ' i3 lets the next segment resume where this one stopped. Backing off by one
                ' re-checks a node lying exactly on the shared row.
                For I = i3 To NNC.GetNd()
                    If NNC.RES.EL(I) <= dY2 And NNC.RES.EL(I) >= dY3 Then
                        NNC.WaterPressureO(I, Layer) = Yw_GW1 + h1 * (NNC.RES.EL(I) - dY2)
                    End If
                    If NNC.RES.EL(I) < dY3 Then
                        i3 = Math.Max(0, I - 1)
                        Exit For
                    End If
                Next
                ' The final solver node receives the wall-bottom row's Cross directly.
                If iY + 1 = i0 Then NNC.WaterPressureO(NNC.GetNd(), Layer) = GW(i1, iY + 1).Cross
            Else
                ' Segments touching an inactive node zero the solver nodes inside them.
                For I = i3 To NNC.GetNd()
                    If NNC.RES.EL(I) <= dY2 And NNC.RES.EL(I) >= dY3 Then
                        NNC.WaterPressureO(I, Layer) = 0
                    End If
                    If NNC.RES.EL(I) < dY3 Then
                        Exit For
                    End If
                Next
            End If

        Next
        ' Ys_GW1 is the last point of wall 0's stage left surface. Water standing above it
        ' overwrites nodes from the top down to that level with hydrostatic pressure clamped at
        ' zero. For example, a surface at 10 and a node at 6 with Height 10 and r 1 give 40.
        Ys_GW1 = ProjInfo.Walls(0).Stages(Layer).LeftSurface(ProjInfo.Walls(0).Stages(Layer).LeftSurface.GetUpperBound(0)).Y

        If Y_Surface_Left > Ys_GW1 Then
            Y_GW1 = Y_Surface_Left
            For I = 0 To NNC.NodeCount()
                If NNC.RES.EL(I) < Ys_GW1 Then Exit For
                NNC.WaterPressureO(I, Layer) = Math.Max((Lining.Height * (Y_GW1 - NNC.RES.EL(I)) / r), 0)
            Next
        End If
        ' The right-face pass restarts the resume index from the top.
        i3 = 0
        For iY = 0 To i0 - 1
            dY2 = GW(i2, iY).Y
            dY3 = GW(i2, iY + 1).Y
            If GW(i2, iY).IsActive = True And GW(i2, iY + 1).IsActive = True Then
                h1 = (GW(i2, iY + 1).Cross - GW(i2, iY).Cross) / (dY3 - dY2)
                Yw_GW1 = GW(i2, iY).Cross
                For I = i3 To NNC.NodeCount()
                    If NNC.RES.EL(I) <= dY2 And NNC.RES.EL(I) >= dY3 Then
                        NNC.WaterPressureP(I, Layer) = Yw_GW1 + h1 * (NNC.RES.EL(I) - dY2)
                    End If
                    If NNC.RES.EL(I) < dY3 Then
                        Exit For
                    End If
                Next
                ' The final solver node on the right face receives the bottom row's Cross.
                If iY + 1 = i0 Then NNC.WaterPressureP(NNC.NodeCount(), Layer) = GW(i2, iY + 1).Cross
            Else
                For I = i3 To NNC.NodeCount()
                    If NNC.RES.EL(I) <= dY2 And NNC.RES.EL(I) >= dY3 Then
                        NNC.WaterPressureP(I, Layer) = 0
                    End If
                    If NNC.RES.EL(I) < dY3 Then
                        i3 = Math.Max(0, I - 1)
                        Exit For
                    End If
                Next
            End If
        Next

        ' Right-side ponding is measured against the first point of wall 0's stage right surface.
        If Y_Surface_Right > ProjInfo.Walls(0).Stages(Layer).RightSurface(0).Y Then
            Y_GW1 = Y_Surface_Right
            For I = 0 To NNC.NodeCount()
                If NNC.RES.EL(I) < ProjInfo.Walls(0).Stages(Layer).RightSurface(0).Y Then Exit For
                NNC.WaterPressureP(I, Layer) = Math.Max((Lining.Height * (Y_GW1 - NNC.RES.EL(I)) / r), 0)
            Next

        End If
        ' With lining enabled, the stage flags fm and fn of the wall picked by iSurcharge zero the
        ' left and right pressures above the respective surface. iSurcharge values other than 0
        ' and 1 change nothing.
        If SO.UseLining = True Then
            Select Case iSurcharge
                Case 0
                    If ProjInfo.Walls(0).Stages(Layer).fm = True Then
                        For I = 0 To NNC.NodeCount()
                            If NNC.RES.EL(I) > Y_Surface_Left Then NNC.WaterPressureO(I, Layer) = 0
                        Next

                    End If
                    If ProjInfo.Walls(0).Stages(Layer).fn = True Then
                        For I = 0 To NNC.NodeCount()
                            If NNC.RES.EL(I) > Y_Surface_Right Then NNC.WaterPressureP(I, Layer) = 0
                        Next
                    End If
                Case 1
                    If ProjInfo.Walls(1).Stages(Layer).fm = True Then
                        For I = 0 To NNC.NodeCount()
                            If NNC.RES.EL(I) > Y_Surface_Left Then NNC.WaterPressureO(I, Layer) = 0
                        Next

                    End If
                    If ProjInfo.Walls(1).Stages(Layer).fn = True Then
                        For I = 0 To NNC.NodeCount()
                            If NNC.RES.EL(I) > Y_Surface_Right Then NNC.WaterPressureP(I, Layer) = 0
                        Next
                    End If
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Adds a grid column at each custom surface point X, rounded to 2 decimals, that falls
    ''' strictly between two columns. Points within the span of the left wall, or of the right wall
    ''' when one is used, are skipped. After an insertion the Do loop rescans. The same X then
    ''' matches the new column by equality and leaves through Exit Do, which ends the repeat.
    ''' </summary>
    Public Sub InsertPointsForCustomWaterSurface(ByRef GW(,) As FlowNode, ByRef CS As SurfaceLineModule.SurfaceLine, ByRef ProjInfo As SummaryTableBuilder.DesignSection, ByRef iLayer As Integer)
        Dim nX, i, iY, iCH As Integer
        Dim dx As Double
        For iY = 0 To CS.Points.GetUpperBound(0)
            Do
                nX = GW.GetUpperBound(0)
                dx = Math.Round(CS.Points(iY).X, 2)
                If dx >= ProjInfo.Walls(0).MyWall.X And dx <= ProjInfo.Walls(0).Stages(iLayer).RightSurface(0).X Then Continue For
                If ProjInfo.UseRightWall = True Then
                    If dx >= ProjInfo.Walls(1).MyWall.X And dx <= ProjInfo.Walls(1).Stages(iLayer).RightSurface(1).X Then Continue For
                End If
                ' Only column pairs up to index nX − 2 are tested, so points beyond them add no
                ' column.
                For i = 0 To nX - 3
                    If Math.Round(GW(i, 0).X, 2) = dx Then Exit For
                    If GW(i, 0).X < dx And dx < GW(i + 1, 0).X Then
                        iCH = i + 1
                        Insert_Column_InGWParray(GW, iCH, dx)

                        Continue Do
                    End If

                Next
                Exit Do
            Loop

        Next

    End Sub
    ''' <summary>
    ''' Aligns grid columns to each interior stage-surface point; the first and last points are not
    ''' used. A point within WallDistance of the column on its left moves that column to it. A point
    ''' within WallDistance of the column on its right moves that one. Otherwise a new column is
    ''' inserted. With columns at 4.0 and 6.0 and WallDistance 0.98, 4.5 moves the first column, 5.3
    ''' moves the second and 5.0 is inserted. Any exception stops the remaining points without being
    ''' reported.
    ''' </summary>
    Public Sub InsertPointsForStageSurface(ByRef GW(,) As FlowNode, ByRef CS() As GraphDrawing2.DataPoint, ByRef iDirection As Integer, Optional ByRef IndexWall As Integer = -1)
        Dim i, iY, iCH As Integer
        Dim WallDistance As Double
        WallDistance = 0.98
        ' iDirection above 1 narrows the snapping distance to 0.5.
        If iDirection > 1 Then WallDistance = 0.5
        If IndexWall < 0 Then
            Try
                For iY = 1 To CS.GetUpperBound(0) - 1
                    Do
                        ' The scan starts at column 1 because each step compares with the column
                        ' before it.
                        For i = 1 To GW.GetUpperBound(0) - 1
                            If Math.Round(GW(i, 0).X, 3) = Math.Round(CS(iY).X, 3) Then Exit For
                            If CS(iY).X > GW(i - 1, 0).X And CS(iY).X < GW(i, 0).X Then
                                If CS(iY).X < GW(i - 1, 0).X + WallDistance Then
                                    If i < 1 Then Continue Do
                                    iCH = i - 1
                                    For j = 0 To GW.GetUpperBound(1)
                                        GW(iCH, j).X = CS(iY).X
                                    Next
                                    Continue Do
                                End If
                                If CS(iY).X > GW(i, 0).X - WallDistance Then
                                    iCH = i
                                    For j = 0 To GW.GetUpperBound(1)
                                        GW(iCH, j).X = CS(iY).X
                                    Next
                                    Continue Do
                                End If

                                Insert_Column_InGWParray(GW, i, CS(iY).X)

                                Continue Do

                            End If

                        Next
                        Exit Do
                    Loop

                Next

            Catch ex As Exception

            End Try

        Else
            ' When IndexWall is given, the column at that index is never moved. IndexWall is kept
            ' pointing at the same column as insertions shift indices, and it is returned to the
            ' caller through ByRef.
            Try
                For iY = 1 To CS.GetUpperBound(0) - 1
                    Do
                        For i = 1 To GW.GetUpperBound(0) - 1
                            If Math.Round(GW(i, 0).X, 3) = Math.Round(CS(iY).X, 3) Then Exit For
                            If CS(iY).X > GW(i - 1, 0).X And CS(iY).X < GW(i, 0).X Then
                                If CS(iY).X < GW(i - 1, 0).X + WallDistance Then
                                    If i < 1 Then Continue Do
                                    iCH = i - 1
                                    ' Snapping would move the wall column, so a column is inserted
                                    ' after it instead, leaving IndexWall unchanged.
                                    If iCH = IndexWall Then
                                        Insert_Column_InGWParray(GW, i, CS(iY).X)
                                        Continue Do
                                    End If
                                    For j = 0 To GW.GetUpperBound(1)
                                        GW(iCH, j).X = CS(iY).X
                                    Next
                                    Continue Do
                                End If
                                If CS(iY).X > GW(i, 0).X - WallDistance Then
                                    iCH = i
                                    If iCH <> IndexWall Then
                                        For j = 0 To GW.GetUpperBound(1)
                                            GW(iCH, j).X = CS(iY).X
                                        Next
                                        Continue Do
                                    Else
                                        ' Inserting at the wall column's own index pushes that
                                        ' column one place right, hence the increment.
                                        Insert_Column_InGWParray(GW, i, CS(iY).X)
                                        IndexWall += 1
                                        Continue Do
                                    End If

                                End If
                                Insert_Column_InGWParray(GW, i, CS(iY).X)
                                ' Any insertion at or before the wall column shifts it by one.
                                If i <= IndexWall Then
                                    IndexWall += 1
                                End If
                                Continue Do

                            End If

                        Next
                        Exit Do
                    Loop

                Next

            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' For each boring layer from index 3 onward whose EL lies strictly inside column 0's vertical
    ''' extent, it inserts a row just above and just below EL. The offset is the double read at
    ''' resource index 69. Each row is added only if it also falls strictly inside the extent.
    ''' </summary>
    Public Sub WaterFlow_InsertBoundaryPointsAtLayers(ByRef R As BoringHelpers.Boring, ByRef GW(,) As FlowNode, ByRef H As ProjectInfoHelper.ProjectInfo2)
        Dim Y2, Y1, Y_Layer, SoilInterfacePressureDistance As Double
        Dim ny As Double = GW.GetUpperBound(1)
        SoilInterfacePressureDistance = BinaryResources.GetDouble(69)
        Y1 = GW(0, 0).Y
        Y2 = GW(0, ny).Y
        If R.Layers.Count - 1 > 1 Then
            For iL = 3 To R.Layers.Count - 1
                If R.Layers(iL).EL >= Y1 Then Continue For
                If R.Layers(iL).EL <= Y2 Then Continue For
                ' With EL = 5 and an offset d, the candidate rows are 5 + d and 5 − d.
                ' Insert_GWProw ignores one that coincides with an existing row.
                Y_Layer = R.Layers(iL).EL + SoilInterfacePressureDistance
                If Y_Layer < Y1 And Y_Layer > Y2 Then
                    'insert row
                    Insert_GWProw(GW, Y_Layer)
                End If
                Y_Layer = R.Layers(iL).EL - SoilInterfacePressureDistance
                If Y_Layer < Y1 And Y_Layer > Y2 Then
                    'insert row
                    Insert_GWProw(GW, Y_Layer)
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Inserts a row at the midpoint of each consecutive pair of layer elevations for layers 1
    ''' through Count − 3. Midpoints on or outside the grid's top or bottom are skipped.
    ''' </summary>
    Public Sub WaterFlow_InsertBoundaryPointsAtMidLayer(ByRef R As BoringHelpers.Boring, ByRef GW(,) As FlowNode, ByRef H As ProjectInfoHelper.ProjectInfo2)
        If R.Layers.Count = 1 Then Exit Sub
        Dim Y2, Y1, Y_Layer As Double
        Dim ny As Double = GW.GetUpperBound(1)
        Y1 = GW(0, 0).Y
        Y2 = GW(0, ny).Y
        Dim iL As Integer
        For iL = 1 To R.Layers.Count - 3
            ' Math.Round rounds to a whole number with ties to even, so elevations 10 and 7 give
            ' 8.5, which becomes 8.
            Y_Layer = Math.Round(0.5 * (R.Layers(iL).EL + R.Layers(iL + 1).EL))
            If Y_Layer >= Y1 Then Continue For
            If Y_Layer <= Y2 Then Continue For
            'insert row
            Insert_GWProw(GW, Y_Layer)



        Next

    End Sub
    ''' <summary>
    ''' Adds one row at elevation Y2 to GW. Rows must run downward in Y in column 0. If no pair of
    ''' rows there strictly straddles Y2, for example because Y2 equals an existing row or lies
    ''' outside the grid, nothing changes.
    ''' </summary>
    Public Sub Insert_GWProw(ByRef GW(,) As FlowNode, ByRef Y2 As Double)
        Dim I, J, idx As Integer
        Dim nX, nY As Integer
        Dim Y1, Y2_ As Double
        idx = -1
        I = 0
        nX = GW.GetUpperBound(0)
        nY = GW.GetUpperBound(1)

        For J = 0 To nY - 1
            Y1 = GW(I, J).Y
            Y2_ = GW(I, J + 1).Y
            If Y1 > Y2 And Y2_ < Y2 Then
                idx = J + 1
                Exit For
            End If
        Next
        If idx < 1 Then Exit Sub
        ' The new array keeps the column count and has one more row.
        Dim nC(nX, nY + 1) As FlowNode
        For I = 0 To idx - 1
            For J = 0 To nX
                nC(J, I) = GW(J, I)
            Next
        Next
        ' Rows at and below idx move down one place, leaving row idx for the new elevation.
        For I = idx + 1 To nY + 1
            For J = 0 To nX
                nC(J, I) = GW(J, I - 1)
            Next
        Next
        I = idx
        ' Only X and Y are set on the new row. X is taken from row 0 of the same column, and no
        ' other field is filled from neighbouring rows.
        For J = 0 To nX
            nC(J, I).Y = Y2
            nC(J, I).X = nC(J, 0).X
        Next

        ReDim GW(nX, nY + 1)
        ' Assigning through ByRef makes the caller's GW refer to the enlarged array.
        GW = nC
        Exit Sub


    End Sub
End Module
