' Draws a design section's surface lines and filled soil bands, shades the area between an
' excavation stage line and a surface, and builds summary rows of per-section soil-code and wall
' factor settings. The drawing routines turn LabelSeries X/Z lists into Double arrays and pass
' them, with the origin MyXo/MyYo and the section's first soil layer and ground profile, to
' GraphDrawing2.DrawDataSeries and FillDataSeries. The two table builders grow caller-owned ByRef
' arrays one row at a time, keeping the columns of S and the four Row* index arrays aligned so
' each row maps back to a design section and stage. Draw_SoilCodeTableOnSide picks one of two
' code-case table generators and renders the result with GraphDrawing2.DrawTableGR.
Partial Module MOD_DesignSection

    ''' <summary>
    ''' Copies one surface line's X and Z values into Double arrays and draws them as a series, with
    ''' Z as the vertical coordinate. ValuesZ must have at least as many entries as ValuesX, since
    ''' both are read up to ValuesX's upper bound.
    ''' </summary>
    Public Sub DrawLayerSurface(ByRef target As Object, ByRef MyS As SurfaceLineModule.LabelSeries, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, MyXo As Integer, MyYo As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyFont As Font)
        Dim MyX() As Double
        Dim MyY() As Double
        Dim i As Integer
        Dim [iN] As Integer
        ' iN is an upper bound, not a count, and is passed on as such; for example, three points
        ' give iN = 2.
        [iN] = MyS.ValuesX.GetUpperBound(0)
        ReDim MyX([iN])
        ReDim MyY([iN])
        Dim SI As Integer = DS.CurrentStage
        For i = 0 To [iN]
            MyX(i) = CDbl(MyS.ValuesX(i))
            MyY(i) = CDbl(MyS.ValuesZ(i))
        Next

        ' Axis placement comes from DS.SoilLayers(0) and DS.GroundProfile together with the
        ' MyXo/MyYo origin.
        GraphDrawing2.DrawDataSeries(target, MyXo, MyYo, DS.SoilLayers(0), DS.GroundProfile, MyX, MyY, [iN], MyFont)
    End Sub
    ''' <summary>
    ''' Fills each band between consecutive surface lines MyS(i) and MyS(i + 1) with the color of
    ''' the sleeve mapped to layer i, then outlines the same polygon. i runs from 1 to the upper
    ''' bound of DS.Surfaces minus 1, so MyS(0) is never a band top. With fewer than three entries
    ''' in DS.Surfaces nothing is drawn, and MyS must reach index DS.Surfaces.GetUpperBound(0).
    ''' </summary>
    Public Sub DrawFillArea(ByRef g As Graphics, ByRef target As Object, MyS() As SurfaceLineModule.LabelSeries, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, MyXo As Integer, MyYo As Integer, MyB As BoringHelpers.Boring, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyFont As Font)

        ' =================== INITIALIZE ===================
        Dim i As Integer
        Dim k As Integer
        Dim ix As Integer
        Dim ix2 As Integer
        Dim [iN] As Integer
        Dim MyX() As Double = New Double() {0}
        Dim MyY() As Double = New Double() {0}
        Dim SI As Integer = DS.CurrentStage
        Dim ScaleX As Double
        Dim ScaleY As Double
        Dim SP As Integer
        Dim ST As Integer
        ' ==================================================

        ' =================== Draw Layer Surfaces ===================
        For i = 1 To DS.Surfaces.GetUpperBound(0) - 1

            ix = MyS(i).ValuesX.GetUpperBound(0)
            ix2 = MyS(i + 1).ValuesX.GetUpperBound(0)
            ' The polygon holds ix + 1 top points plus ix2 + 1 bottom points, so its upper bound
            ' is ix + ix2 + 1. For example, 4 top and 3 bottom points give iN = 6.
            [iN] = ix + ix2 + 1
            ReDim MyX([iN]), MyY([iN])
            'First points
            For k = 0 To ix
                MyX(k) = CDbl(MyS(i).ValuesX(k))
                MyY(k) = CDbl(MyS(i).ValuesZ(k))
            Next
            'Add in reverse for bottom layer
            For k = 0 To ix2
                ' The lower line is appended back to front. When both lines run in the same X
                ' direction, the polygon goes out along the top and back along the bottom, so its
                ' outline does not cross itself.
                MyX(ix + 1 + k) = CDbl(MyS(i + 1).ValuesX(ix2 - k))
                MyY(ix + 1 + k) = CDbl(MyS(i + 1).ValuesZ(ix2 - k))
            Next

            ' The fill is drawn before the outline so the border stays visible. The color is found
            ' through MyB.MyLayerIndex(i), which maps band i to a sleeve in Project3D.
            FillDataSeries(g, target, MyXo, MyYo, DS.SoilLayers(0), DS.GroundProfile, MyX, MyY, [iN], MOD_3D_Project.Project3D.Sleeves(MyB.MyLayerIndex(i)).Color)
            GraphDrawing2.DrawDataSeries(target, MyXo, MyYo, DS.SoilLayers(0), DS.GroundProfile, MyX, MyY, [iN], MyFont)
        Next

    End Sub

    ''' <summary>
    ''' Shades, segment by segment, the region between the stage's left excavation line and surface
    ''' line MyS. A strip where the excavation line is above the surface gets MyBackFillColor, a
    ''' strip below it is painted white, and a strip whose lines cross is split at the crossing into
    ''' one triangle of each color. First the excavation points are sorted by X, then each surface X
    ''' lying strictly between two of them is inserted, and then the surface height is interpolated
    ''' at every station. This gives both lines the same X stations.
    ''' </summary>
    Public Sub DrawExcavationSurface(ByRef g As Graphics, ByRef target As Object, MyST As StageListHelpers.StageSettings, MyS As SurfaceLineModule.LabelSeries, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, MyXo As Integer, MyYo As Integer, MyBackFillColor As Color)
        Dim i As Integer
        Dim k As Integer
        Dim iNT As Integer
        Dim i1 As Integer = MyST.LeftSurface.GetUpperBound(0)
        Dim i2 As Integer = MyS.ValuesX.GetUpperBound(0)
        Dim Ax As Double
        Dim Az As Double
        Dim MyXT() As Double = New Double(i1) {}
        Dim MyZT() As Double = New Double(i1) {}
        Dim MyZS() As Double = New Double(i1) {}
        Dim MyError As String
        Dim ik As Integer
        Dim ik2 As Integer
        Dim ScaleX As Double
        Dim ScaleY As Double
        Dim Xlz As Integer
        Dim Xhz As Integer
        Dim Yz As Integer
        Dim XminX As Integer
        Dim YminY As Integer
        Dim XScalKoeficient As Integer
        Dim YScalKoeficient As Integer
        Dim PenLine As Pen
        Dim PenSurface As Pen
        Dim gr As Drawing2D.GraphicsPath
        Dim aX1 As Double
        Dim aY1 As Double
        Dim dx1 As Double
        Dim dy1 As Double
        Dim SI As Integer
        Dim SLZ As Double
        Dim CLZ As Double
        Dim XminA As Double
        Dim YminA As Double
        Dim Xl As Integer
        Dim Yl As Integer
        Dim Xr As Integer
        Dim Yr As Integer
        Dim Xrr As Integer
        Dim Yrr As Integer
        Dim Xll As Integer
        Dim Yll As Integer
        Dim Xs As Integer
        Dim Ys As Integer
        Dim BrushWhite As SolidBrush
        Dim tmpS As String
        Dim tmpSX As Double
        Dim tmpSY As Double
        Dim tmpSL As Double
        '===========================================SORT X ASC===================================================================================
        For i = 0 To i1
            ' LeftSurface's Y is treated as elevation, the same axis as the surface line's
            ' ValuesZ.
            MyXT(i) = MyST.LeftSurface(i).X
            MyZT(i) = MyST.LeftSurface(i).Y
        Next
        iNT = i1
        k = iNT
        For i = 0 To iNT
            tmpS = tmpS & MyXT(i) & " , " & MyZT(i) & " , " & MyZS(i) & vbNewLine
        Next

        tmpS = ""

        ' An exchange sort into ascending X. X and Z are swapped together so each point stays
        ' intact.
        For i = 0 To k - 1
            For ik = i + 1 To k
                If (MyXT(ik) < MyXT(i)) Then
                    Ax = MyXT(i)
                    Az = MyZT(i)
                    MyXT(i) = MyXT(ik)
                    MyZT(i) = MyZT(ik)
                    MyXT(ik) = Ax
                    MyZT(ik) = Az
                End If
            Next
        Next

        ' Add middle X points in Surface
        For i = 0 To i2
            ' A surface X is inserted only if it lies strictly inside an excavation interval. X
            ' values equal to an existing station or outside the excavation range add nothing, so
            ' no duplicate stations appear.
            Ax = CDbl(MyS.ValuesX(i))
            For ik = 0 To iNT - 1
                If (Ax > MyXT(ik) And Ax < MyXT(ik + 1)) Then
                    iNT = iNT + 1
                    ' MyZS grows with the other two arrays so its bound matches the station count
                    ' iNT used in the loops below.
                    ReDim Preserve MyXT(iNT), MyZT(iNT), MyZS(iNT)

                    ' Shifts entries from ik + 1 upward by one slot to open a gap at ik + 1 for
                    ' the new station.
                    For ik2 = iNT To ik + 1 Step -1
                        MyXT(ik2) = MyXT(ik2 - 1)
                        MyZT(ik2) = MyZT(ik2 - 1)
                    Next
                    MyXT(ik + 1) = Ax
                    Try
                        ' After the shift, the old right neighbour sits at ik + 2, so the slope
                        ' spans the points on either side of the new station. For example, (0, 10)
                        ' and (4, 2) give a slope of -2, and inserting Ax = 1 gives Z = 8.
                        Az = (MyZT(ik + 2) - MyZT(ik)) / (MyXT(ik + 2) - MyXT(ik))
                    Catch
                        Az = 0
                    End Try
                    MyZT(ik + 1) = MyZT(ik) + Az * (Ax - MyXT(ik))
                    ' Only one insertion is made per surface point. The next surface point rescans
                    ' the enlarged, still sorted array.
                    Exit For
                End If
            Next
        Next


        'Add middle Z points in Surface
        For i = 0 To iNT
            tmpS = tmpS & MyXT(i) & " , " & MyZT(i) & " , " & MyZS(i) & vbNewLine
        Next

        tmpS = ""

        For i = 0 To iNT
            ' Outside the surface's X range, the surface height is held at its end value. These
            ' comparisons treat ValuesX(0) as the left end and ValuesX(i2) as the right end, so
            ' ValuesX must be ascending.
            If (MyXT(i) <= MyS.ValuesX(0)) Then
                MyZS(i) = MyS.ValuesZ(0)
            ElseIf (MyXT(i) >= MyS.ValuesX(i2)) Then
                MyZS(i) = MyS.ValuesZ(i2)
            Else
                For ik = 0 To i2 - 1
                    ' The half-open interval [x(ik), x(ik+1)) makes a station on a shared vertex
                    ' match exactly one segment. For example, a surface from (0, 5) to (10, 15)
                    ' gives Z = 9 at a station X of 4.
                    If (MyXT(i) >= MyS.ValuesX(ik) And MyXT(i) < MyS.ValuesX(ik + 1)) Then
                        Try
                            Az = (MyS.ValuesZ(ik + 1) - MyS.ValuesZ(ik)) / (MyS.ValuesX(ik + 1) - MyS.ValuesX(ik))
                        Catch
                            Az = 0
                        End Try
                        MyZS(i) = MyS.ValuesZ(ik) + Az * (MyXT(i) - MyS.ValuesX(ik))
                        Exit For
                    End If
                Next
            End If

        Next
        For i = 0 To iNT
            tmpS = tmpS & MyXT(i) & " , " & MyZT(i) & " , " & MyZS(i) & vbNewLine
        Next

        tmpS = tmpS

        '=============================== Draw Back Fill Area Between Excavation Line and App Extension ========================================
        gr = New Drawing2D.GraphicsPath
        SI = 0
        BrushWhite = New SolidBrush(Color.Black)

        ' With the grid shown, the default scales are replaced by the plot area: the target size
        ' minus the origin and fixed margins of 40 and 50 pixels. target is late bound, so it must
        ' expose Width and Height.
        ScaleX = MyG.XScale
        ScaleY = MyG.YScale
        PenLine = New Pen(Color.Red)
        PenLine.Width = 3
        PenSurface = New Pen(Color.Red)
        PenSurface.Width = 3


        If (MyG.ShowGrid) Then
            ScaleX = (target.Width - MyXo - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            ScaleY = (target.Height - MyYo - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        ' A reversed X axis flips the sign and measures from Xmax, so Xmax lands on MyXo and
        ' larger X moves left.
        If Not (MyG.ReverseXAxis) Then
            XScalKoeficient = 1
            XminA = MyG.Xmin
        Else
            XScalKoeficient = -1
            XminA = MyG.Xmax

        End If

        ' When DrawCurve is set, Y is measured from Ymax with a negative coefficient. Ymax then
        ' sits at MyYo and higher Z plots higher on screen; otherwise higher Z plots lower.
        If Not (MyG.DrawCurve) Then
            YScalKoeficient = 1
            YminA = MyG.Ymin
        Else
            YScalKoeficient = -1
            YminA = MyG.Ymax

        End If

        gr.AddLine(0, 0, 1, 1)
        For i = 0 To iNT - 1
            ' Segment i to i + 1 forms a quadrilateral. The excavation points (Xl, Yl)-(Xr, Yr)
            ' form one side, and the surface points at the same pixel X, (Xll, Yll)-(Xrr, Yrr),
            ' form the other.
            Xl = CInt(MyXo + (MyXT(i) - XminA) * XScalKoeficient * ScaleX)
            Yl = CInt(MyYo + (MyZT(i) - YminA) * YScalKoeficient * ScaleY)
            Xr = CInt(MyXo + (MyXT(i + 1) - XminA) * XScalKoeficient * ScaleX)
            Yr = CInt(MyYo + (MyZT(i + 1) - YminA) * YScalKoeficient * ScaleY)
            Xrr = Xr
            Yrr = CInt(MyYo + (MyZS(i + 1) - YminA) * YScalKoeficient * ScaleY)
            Xll = Xl
            Yll = CInt(MyYo + (MyZS(i) - YminA) * YScalKoeficient * ScaleY)
            ' The path is reset for each segment, so every fill covers only its own quadrilateral
            ' or triangles.
            gr.Reset()
            ' The above/below tests use model Z rather than pixels, so the color choice does not
            ' depend on the axis direction.
            If (MyZT(i) >= MyZS(i) And MyZT(i + 1) >= MyZS(i + 1)) Then
                BrushWhite.Color = MyBackFillColor
                gr.AddLine(Xl, Yl, Xr, Yr)
                gr.AddLine(Xr, Yr, Xrr, Yrr)
                gr.AddLine(Xrr, Yrr, Xll, Yll)
                gr.AddLine(Xll, Yll, Xl, Yl)
                g.FillPath(BrushWhite, gr)
            ElseIf (MyZT(i) <= MyZS(i) And MyZT(i + 1) <= MyZS(i + 1)) Then
                BrushWhite.Color = Color.White
                gr.AddLine(Xl, Yl, Xr, Yr)
                gr.AddLine(Xr, Yr, Xrr, Yrr)
                gr.AddLine(Xrr, Yrr, Xll, Yll)
                gr.AddLine(Xll, Yll, Xl, Yl)
                g.FillPath(BrushWhite, gr)
            Else
                Try
                    ' These are the pixel-space slopes of both segments. The segments share the
                    ' same X ends, so when their order swaps, the crossing lies between Xl and Xr.
                    aX1 = CDbl(Yr - Yl) / CDbl(Xr - Xl)
                Catch
                    aX1 = 0
                End Try
                Try
                    aY1 = CDbl(Yrr - Yll) / CDbl(Xrr - Xll)
                Catch
                    aY1 = 0
                End Try
                Try
                    ' Setting Yl + a1(x - Xl) = Yll + a2(x - Xll) gives the crossing x. For
                    ' example, an excavation line from (0, 0) to (10, 10) and a surface from (0,
                    ' 10) to (10, 0) give a1 = 1, a2 = -1, x = -10 / -2 = 5 and y = 5. Both values
                    ' are stored as Integer pixels.
                    Xs = (Yl - Yll - (Xl * aX1) + (Xll * aY1)) / (aY1 - aX1)
                    Ys = Yl + aX1 * (Xs - Xl)
                Catch
                    Xs = (Xl + Xr) / 2
                    Ys = (Yl + Yr) / 2
                End Try

                ' The excavation line starts on or above the surface and ends below it. The left
                ' triangle up to the crossing gets the backfill color, and the right triangle is
                ' painted white.
                If (MyZT(i) >= MyZS(i) And MyZT(i + 1) < MyZS(i + 1)) Then
                    BrushWhite.Color = MyBackFillColor
                    gr.AddLine(Xl, Yl, Xs, Ys)
                    gr.AddLine(Xs, Ys, Xll, Yll)
                    gr.AddLine(Xll, Yll, Xl, Yl)
                    g.FillPath(BrushWhite, gr)
                    gr.Reset()
                    gr.AddLine(Xs, Ys, Xr, Yr)
                    gr.AddLine(Xr, Yr, Xrr, Yrr)
                    gr.AddLine(Xrr, Yrr, Xs, Ys)
                    BrushWhite.Color = Color.White
                    g.FillPath(BrushWhite, gr)


                ElseIf (MyZT(i) < MyZS(i) And MyZT(i + 1) >= MyZS(i + 1)) Then
                    ' This is the mirror case: the excavation line starts below and ends on or
                    ' above the surface, so the left triangle is white and the right one is
                    ' backfill.
                    BrushWhite.Color = Color.White
                    gr.AddLine(Xl, Yl, Xs, Ys)
                    gr.AddLine(Xs, Ys, Xll, Yll)
                    gr.AddLine(Xll, Yll, Xl, Yl)
                    g.FillPath(BrushWhite, gr)

                    BrushWhite.Color = MyBackFillColor
                    gr.Reset()
                    gr.AddLine(Xs, Ys, Xr, Yr)
                    gr.AddLine(Xr, Yr, Xrr, Yrr)
                    gr.AddLine(Xrr, Yrr, Xs, Ys)
                    g.FillPath(BrushWhite, gr)
                End If

            End If

        Next

        gr.Dispose()
        BrushWhite.Dispose()
        PenLine.Dispose()
        PenSurface.Dispose()
    End Sub

    ''' <summary>
    ''' Builds one row per design section whose soil-code choice is the same in every stage, or one
    ''' row per stage when any stage differs. S holds the section name (optionally prefixed by its
    ''' index), the stage label, the code column name and the case name. The Row* arrays hold code,
    ''' case, section and stage for each row, with -1 as the stage meaning all stages. Any exception
    ''' ends the build silently, and rows already added stay in the outputs.
    ''' </summary>
    Public Sub GenerateSoilCodeTableAllDesignSections(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef S(,) As String, ByRef IncludeIntegerDS As Boolean, ByRef RowCodeIndex() As Integer, ByRef RowCaseIndex() As Integer, ByRef RowDSindex() As Integer, ByRef RowStageIndex() As Integer)
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim iStage As Integer
        Dim CodeIndex As Integer
        Dim CaseIndex As Integer
        Dim CodeIndex_cur As Integer
        Dim CaseIndex_curr As Integer
        Dim iStage_cur As Integer
        Dim tmpS As String
        Dim BDiff As Boolean = False

        ' iStage_cur is the index of the last row written, and -1 means none yet. ReDim Preserve
        ' can only resize the last dimension of S, which is why rows are S's second index.
        iStage_cur = -1
        ' ========================== Define Row Index ===============================
        Try
            For i = 0 To DS.GetUpperBound(0)
                ' Sections that use multiple codes get one fixed row with code -2 and case -1,
                ' which marks the user-defined mode rather than a column index.
                If (DS(i).Stages(0).UseMultipleCodes) Then
                    CodeIndex = -2
                    CaseIndex = -1
                    CodeIndex_cur = -2

                    iStage_cur = iStage_cur + 1
                    ReDim Preserve S(3, iStage_cur), RowCodeIndex(iStage_cur), RowCaseIndex(iStage_cur), RowDSindex(iStage_cur), RowStageIndex(iStage_cur)
                    RowCodeIndex(iStage_cur) = CodeIndex
                    RowCaseIndex(iStage_cur) = CaseIndex
                    RowDSindex(iStage_cur) = i
                    RowStageIndex(iStage_cur) = -1
                    tmpS = DS(i).Name
                    If (IncludeIntegerDS) Then
                        tmpS = CStr(i) & ": " & tmpS
                    End If
                    S(0, iStage_cur) = tmpS
                    S(1, iStage_cur) = "All Stages"
                    S(2, iStage_cur) = "User Defined Multiple Cases"
                    S(3, iStage_cur) = "None"
                Else

                    ' Detect Same across all stages
                    ' Include Stage 0 to find differences
                    CodeIndex = -1
                    CaseIndex = -1
                    iStage = 0
                    If (DS(i).Stages(iStage).SoilCode_Use) Then
                        CodeIndex = DS(i).Stages(iStage).SoilCode_Index
                        CaseIndex = DS(i).Stages(iStage).SoilCode_Case
                    End If
                    BDiff = False
                    For iStage = 0 To DS(i).Stages.Count - 1
                        CodeIndex_cur = -1
                        CaseIndex_curr = -1
                        If (DS(i).Stages(iStage).SoilCode_Use) Then
                            CodeIndex_cur = DS(i).Stages(iStage).SoilCode_Index
                            CaseIndex_curr = DS(i).Stages(iStage).SoilCode_Case
                        End If
                        If (CodeIndex_cur <> CodeIndex) Then
                            BDiff = True
                            Exit For
                        End If
                        If (CaseIndex_curr <> CaseIndex) Then
                            BDiff = True
                            Exit For
                        End If
                    Next
                    If Not (BDiff) Then
                        iStage_cur = iStage_cur + 1
                        ReDim Preserve S(3, iStage_cur), RowCodeIndex(iStage_cur), RowCaseIndex(iStage_cur), RowDSindex(iStage_cur), RowStageIndex(iStage_cur)
                        RowCodeIndex(iStage_cur) = CodeIndex
                        RowCaseIndex(iStage_cur) = CaseIndex
                        RowDSindex(iStage_cur) = i
                        RowStageIndex(iStage_cur) = -1
                        tmpS = DS(i).Name
                        If (IncludeIntegerDS) Then
                            tmpS = CStr(i) & ": " & tmpS
                        End If
                        S(0, iStage_cur) = tmpS
                        S(1, iStage_cur) = "All Stages"
                        'Find All Soil Codes Per Case

                        If (CodeIndex >= 0) Then
                            S(2, iStage_cur) = SoilCodeDefaults.Columns(CodeIndex).Name
                            S(3, iStage_cur) = SoilCodeDefaults.Columns(CodeIndex).Cases(CaseIndex).Name
                        Else
                            S(2, iStage_cur) = "Service Design"
                            S(3, iStage_cur) = "Service"
                        End If
                    Else
                        'Different soil codes
                        For iStage = 0 To DS(i).Stages.Count - 1
                            iStage_cur = iStage_cur + 1
                            ReDim Preserve S(3, iStage_cur), RowCodeIndex(iStage_cur), RowCaseIndex(iStage_cur), RowDSindex(iStage_cur), RowStageIndex(iStage_cur)
                            RowDSindex(iStage_cur) = i
                            RowStageIndex(iStage_cur) = iStage
                            tmpS = DS(i).Name
                            If (IncludeIntegerDS) Then
                                tmpS = CStr(i) & ": " & tmpS
                            End If
                            S(0, iStage_cur) = tmpS
                            S(1, iStage_cur) = CStr(iStage) & ": " & DS(i).Stages(iStage).Name
                            CodeIndex = -1
                            CaseIndex = -1
                            If (DS(i).Stages(iStage).SoilCode_Use) Then
                                CodeIndex = DS(i).Stages(iStage).SoilCode_Index
                                CaseIndex = DS(i).Stages(iStage).SoilCode_Case
                            End If
                            If (CodeIndex >= 0) Then
                                S(2, iStage_cur) = SoilCodeDefaults.Columns(CodeIndex).Name
                                S(3, iStage_cur) = SoilCodeDefaults.Columns(CodeIndex).Cases(CaseIndex).Name
                            Else
                                S(2, iStage_cur) = "Service Design"
                                S(3, iStage_cur) = "Service"
                            End If
                        Next
                    End If

                End If
            Next
        Catch ex As Exception

        End Try
        ' ==============================================================================


    End Sub
    ''' <summary>
    ''' Uses the same row layout as the soil-code table, but compares a section's stages on
    ''' UseWallFS and FS_STR_Wall. RowCodeIndex receives CInt of UseWallFS, which in VB is -1 for
    ''' True and 0 for False; RowCaseIndex is not assigned here. Exceptions end the build silently,
    ''' leaving any rows already added.
    ''' </summary>
    Public Sub GenerateSteelCodeTableAllDesignSections(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef S(,) As String, ByRef IncludeIntegerDS As Boolean, ByRef RowCodeIndex() As Integer, ByRef RowCaseIndex() As Integer, ByRef RowDSindex() As Integer, ByRef RowStageIndex() As Integer)
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim iStage As Integer
        Dim iStage_cur As Integer
        Dim tmpS As String
        Dim BDiff As Boolean = False

        iStage_cur = -1

        ' ========================== Define Row Index ===============================
        Try
            Dim Steel_Ignore As Boolean
            Dim Steel_Ignore_prev As Boolean
            Dim FS_STR_index As Integer
            Dim FS_STR_index_prev As Integer
            Dim tmpS2 As String
            Dim tmpS3 As String
            Dim BDiff2 As Boolean

            For i = 0 To DS.GetUpperBound(0)

                ' Detect Same across all stages
                ' Include Stage 0 to find differences
                Steel_Ignore = True
                FS_STR_index = 1
                iStage = 0
                ' Stage 0 supplies the reference values. The loop below starts at stage 0 as well
                ' and stops at the first stage whose UseWallFS or FS_STR_Wall differs.
                Steel_Ignore = DS(i).Stages(iStage).UseWallFS
                FS_STR_index = DS(i).Stages(iStage).FS_STR_Wall

                BDiff = False
                For iStage = 0 To DS(i).Stages.Count - 1
                    Steel_Ignore_prev = DS(i).Stages(iStage).UseWallFS
                    FS_STR_index_prev = DS(i).Stages(iStage).FS_STR_Wall
                    If (Steel_Ignore <> Steel_Ignore_prev) Then
                        BDiff = True
                        Exit For
                    End If
                    If (FS_STR_index_prev <> FS_STR_index) Then
                        BDiff = True
                        Exit For
                    End If
                Next
                If Not (BDiff) Then
                    iStage_cur = iStage_cur + 1
                    ReDim Preserve S(3, iStage_cur), RowCodeIndex(iStage_cur), RowCaseIndex(iStage_cur), RowDSindex(iStage_cur), RowStageIndex(iStage_cur)
                    RowCodeIndex(iStage_cur) = CInt(Steel_Ignore)
                    RowDSindex(iStage_cur) = i
                    RowStageIndex(iStage_cur) = -1
                    tmpS = DS(i).Name
                    If (IncludeIntegerDS) Then
                        tmpS = CStr(i) & ": " & tmpS
                    End If
                    S(0, iStage_cur) = tmpS
                    S(1, iStage_cur) = "All Stages"

                    ' When UseWallFS is True, CInt gives -1 and the row reads Service Design /
                    ' Service. When it is False, 0 selects the name of SoilCodeDefaults column 0,
                    ' and S(3) for that row is not set.
                    If (CInt(Steel_Ignore) >= 0) Then
                        S(2, iStage_cur) = SoilCodeDefaults.Columns(CInt(Steel_Ignore)).Name
                    Else
                        S(2, iStage_cur) = "Service Design"
                        S(3, iStage_cur) = "Service"
                    End If
                Else
                    ' One row per stage, each using that stage's UseWallFS for the code column.
                    For iStage = 0 To DS(i).Stages.Count - 1
                        iStage_cur = iStage_cur + 1
                        ReDim Preserve S(3, iStage_cur), RowCodeIndex(iStage_cur), RowCaseIndex(iStage_cur), RowDSindex(iStage_cur), RowStageIndex(iStage_cur)
                        RowDSindex(iStage_cur) = i
                        RowStageIndex(iStage_cur) = iStage
                        tmpS = DS(i).Name
                        If (IncludeIntegerDS) Then
                            tmpS = CStr(i) & ": " & tmpS
                        End If
                        S(0, iStage_cur) = tmpS
                        S(1, iStage_cur) = CStr(iStage) & ": " & DS(i).Stages(iStage).Name
                        Steel_Ignore = DS(i).Stages(iStage).UseWallFS
                        RowCodeIndex(iStage_cur) = CInt(Steel_Ignore)
                        If (CInt(Steel_Ignore) >= 0) Then
                            S(2, iStage_cur) = SoilCodeDefaults.Columns(CInt(Steel_Ignore)).Name
                        Else
                            S(2, iStage_cur) = "Service Design"
                            S(3, iStage_cur) = "Service"
                        End If
                    Next
                End If


            Next
        Catch ex As Exception

        End Try
        ' ==============================================================================


    End Sub
    ''' <summary>
    ''' Builds a string table for case CaseIndex of code set SC and draws it at (XoT, ZoT) under the
    ''' title General Code. Cases without extended AASHTO definitions, when IsActive6 is off, use
    ''' the plain vertical generator with the section's load factors. Otherwise the deep-foundation
    ''' generator receives the first anchor's pile type, its loads, stage MyN's shaft friction
    ''' method and a redundancy flag. Any exception skips the drawing.
    ''' </summary>
    Public Sub Draw_SoilCodeTableOnSide(ByRef g As Graphics, ByRef SC As SoilCodeDefaults.SoilCodeSet, ByRef CaseIndex As Integer, ByRef XoT As Integer, ByRef ZoT As Integer, ByRef TableWidth As Integer, ByRef FontSizeT As Integer, MyFontTitle As Font, MyFontCells As Font, ByRef UseFillColorB As Boolean, ByRef MyFillColor As Color, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer)
        Dim tmpS(,) As String
        Dim SC2 As SoilCodeDefaults.SoilCodeSet
        Dim HideAASHTO As Boolean
        Dim HideEurocode As Boolean
        Dim UseAASHTOdefs As Boolean
        Dim CF As SoilCodeDefaults.AdditionalLoad
        Dim BIncludeQR As Boolean
        Dim RedundencyCases As Boolean
        Dim pileType_In_GTswo As Integer
        Try

            UseAASHTOdefs = True
            CF = Nothing

            ' CF is a clone of SC.Factors at DS.DesignIndex, taken only when that index is within
            ' range; otherwise Nothing is passed on.
            If (DS.DesignIndex >= 0) Then
                If Not (SC.Factors Is Nothing) Then
                    If (DS.DesignIndex <= SC.Factors.Count - 1) Then
                        CF = SC.Factors(DS.DesignIndex).Clone()
                    End If
                End If
            End If


            If Not (SC.Cases(CaseIndex).UseExtendedAASHTOdefinitions) And Not (SC.IsActive6) Then
                GenerateSoilCodeCaseTableVertical(tmpS, SC.Cases(CaseIndex), True, SC.Name, HideAASHTO, UseAASHTOdefs, HideEurocode, False, False, False, False, CF)
            Else
                ' The pile type of the first anchor selects which entry of SC.Reinforcements is
                ' passed.
                pileType_In_GTswo = DS.Anchors3(0).MyPile.ReturnAASHTOpileType()
                ' Redundancy flag: mode 0 takes it from the first anchor's pile, and mode 1 sets
                ' it when the first footing has exactly one pile. Any other mode leaves the
                ' Boolean at its default of False.
                Select Case DS.DeepFNDanalysisMode
                    Case 0
                        RedundencyCases = DS.Anchors3(0).MyPile.IsNotRedundant
                    Case 1
                        If (DS.Footings(0).Piles.Count = 1) Then
                            RedundencyCases = True
                        End If
                    Case 2
                End Select

                GenerateSoilCodeCaseTableVerticalAASHTO_DeepFND(tmpS, SC.Cases(CaseIndex), True, SC.Name, ShowAllFactors, DS.Anchors3(0).MyLoads, MyN, SC.Reinforcements(pileType_In_GTswo), pileType_In_GTswo, DS.Stages(MyN).GeneralInfo.Shaft_Friction_Method, RedundencyCases)
            End If


            ' The upper bound of tmpS's second dimension is passed as the range end, so the whole
            ' generated table is drawn.
            GraphDrawing2.DrawTableGR(g, True, 0, tmpS.GetUpperBound(1), 0, XoT, ZoT, tmpS, False, "General Code", FontSizeT, TableWidth, MyFontTitle, MyFontCells, UseFillColorB, MyFillColor)

        Catch ex As Exception
        End Try
    End Sub

End Module
