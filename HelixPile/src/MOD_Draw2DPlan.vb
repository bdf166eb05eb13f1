''' <summary>
''' Draws the plan view of footings, piles, nodes, beams, wheels and node perimeters onto a GDI+
''' Graphics surface, and holds the module-level node and perimeter arrays that several routines
''' read directly. World coordinates become pixels through one pattern: screen X = origin + (X -
''' Xmin) * scale and screen Y = origin + (Ymax - Y) * scale, so world Y grows upward on screen.
''' Plan_Scales or SetPlan_ZoomReasonableScale must fill the window in GraphSettings before any
''' drawing routine reads it. A perimeter is a list of node indices whose IsVAR flag picks between
''' the fixed-node array and the layered-node array, and the routines that build, reverse, measure,
''' test or trim perimeters handle N1, IsVAR and OFF as parallel arrays. DrawNode3D rebuilds each
''' node's DetectPath while drawing, and DetectNodes3D later tests the mouse point against those
''' paths, so a draw pass must come before node picking.
''' </summary>
Module MOD_Draw2DPlan

    ''' <summary>
    ''' One entry per vertex across N1, OFF and IsVAR, all kept the same length. N1(i) is an index
    ''' into the fixed-node array when IsVAR(i) is False, and into the layered-node array when it is
    ''' True.
    ''' </summary>
    Public Structure Perimeter3D
        Dim Name As String
        Dim N1() As Integer
        ''' <summary>
        ''' Only sized, reversed and trimmed alongside N1 here; offsets applied while drawing or
        ''' measuring come from the MyOffset argument instead.
        ''' </summary>
        Dim OFF() As Double 'Offset Type: OUTSIDE PERIMETER =  OFF > 0, INSIDE PERIMETER= OFF < 0
        Dim IsVAR() As Boolean
        ''' <summary>
        ''' Perimeter3D_ReturnLength and PassPerimeter3D_ToPoints add the segment from the last
        ''' vertex back to the first only when this is False, and it is also passed on to
        ''' Offset_Path.
        ''' </summary>
        Dim IsOpen As Boolean
    End Structure
    ''' <summary>
    ''' Fixed nodes read by index from perimeter entries whose IsVAR is False;
    ''' SetPlan_ZoomReasonableScale and Draw_ProjectPlan use this array directly rather than taking
    ''' it as an argument.
    ''' </summary>
    Public NODES() As NodeTools.NODE
    ''' <summary>
    ''' Nodes carrying one Z value per layer, read by index from perimeter entries whose IsVAR is
    ''' True.
    ''' </summary>
    Public NODES_VAR() As GeometryHelpers.NodeWithLayers
    Public Perimeters3D() As Perimeter3D
    ''' <summary>
    ''' Gates the results checks in DrawPlan_Results and Frame3D_ResultsAreVisible.
    ''' </summary>
    Public Frame3DisCalculated As Boolean
    Public D3_Levels() As Double
    Public D3_CurrentLevel As Integer
    Public D3_ShowAllLevels As Boolean = False
    Public D3_ShowBlackWhite As Boolean = False

    ''' <summary>
    ''' Re-centres the window on Xc, Yc, then draws project footings, design-section footings and
    ''' the axes, each stage inside its own Try so an exception in one stage does not stop the later
    ''' ones. SCL is ByRef and comes back to the caller.
    ''' </summary>
    Public Sub DrawPlan(ByRef g As Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyN As Integer, ByRef F As List(Of FootingModule.Footing), ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MySP() As ModMain.Support, ByRef Xc As Double, ByRef Yc As Double, ByRef SCLP As Double, ByRef SCL As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef ShowLoads As Boolean, ByRef ShowName As Boolean, ByRef DS As SummaryTableBuilder.DesignSection, ByRef OptDrawBlackWhite As Boolean, ByVal OptDrawMesh As Boolean, ByRef MySlabFEMresults As Integer, ByRef LAT_RES As Integer)
        Dim myXP As Double, myYP As Double
        Dim myColor As Color = Color.Empty
        ' Must run first: every footing draw and the axes read the window limits and scales it
        ' writes into MyG.
        Call Plan_Scales(MyG, Xc, Yc, SCLP, MyWidth, MyHeight)
        ' SCL is SCLP divided by a unit factor: with SCLP 24, unit system 1 gives SCL 2 and unit
        ' system 2 gives 0.24; any other system divides by MyI.ConvLD.
        Select Case MyI.UnitSystem
            Case 1 : SCL = SCLP / 12
            Case 2 : SCL = SCLP / 100
            Case Else : SCL = SCLP / MyI.ConvLD
        End Select
        Dim I As Integer
        'Draw the project footings
        Try
            If F IsNot Nothing Then
                ' A Nothing list is skipped by the guard above; an exception from one footing ends
                ' this whole loop, but the design-section stage still runs.
                For I = 0 To F.Count - 1
                    myXP = F(I).CenterX : myYP = F(I).CenterY
                    ' Culling tests only the footing centre, so a footing whose centre lies just
                    ' outside the window is skipped even if part of it would be visible.
                    If myXP >= MyG.Xmin And myXP <= MyG.Xmax And myYP <= MyG.Ymax And myYP >= MyG.Ymin Then
                        F(I).DrawPlan(g, Color.LightGray, MyN, MyG, MyXo, MyYo, SCLP, ShowLoads, ShowName, MyI, OptDrawMesh, MySlabFEMresults, DS, LAT_RES, LateralPileDrawing.DrawingSettings.ShowEnvelope, FootingModule.Footing.ShowSecondaryRebar, FootingModule.Footing.ShowMainRebar, LateralPileDrawing.DrawingSettings.NoSelection, FootingModule.Footing.ShowBotRebarNames, LateralPileDrawing.DrawingSettings.UseMetricUnits)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        'Draw the design section footings
        Try
            ' Design-section footings are drawn with no window test, unlike the project footings
            ' above.
            If DS.Footings IsNot Nothing Then
                For I = 0 To DS.Footings.Count - 1
                    myXP = DS.Footings(I).CenterX : myYP = DS.Footings(I).CenterY
                    DS.Footings(I).DrawPlan(g, Color.LightGray, MyN, MyG, MyXo, MyYo, SCLP, ShowLoads, ShowName, MyI, OptDrawMesh, MySlabFEMresults, DS, LAT_RES, LateralPileDrawing.DrawingSettings.ShowEnvelope, FootingModule.Footing.ShowSecondaryRebar, FootingModule.Footing.ShowMainRebar, LateralPileDrawing.DrawingSettings.NoSelection, FootingModule.Footing.ShowBotRebarNames, LateralPileDrawing.DrawingSettings.UseMetricUnits)
                Next
            End If
        Catch ex As Exception

        End Try
        Try
            DrawGraphAxesGR(g, MyWidth, MyHeight, MyXo, MyYo, MyG, MyFontMedium, MyFontMedium)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Derives the world window from a centre point and a pixel scale. Example: width 800 px,
    ''' height 600 px, SCLP 20 gives WX 40 and WY 30; with Xc 100 and Yc 50 the window is X 80..120
    ''' and Y 35..65.
    ''' </summary>
    Public Sub Plan_Scales(ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xc As Double, ByRef Yc As Double, ByRef SCLP As Double, ByRef MyWidth As Integer, ByRef MyHeight As Integer)
        Dim WX As Double = MyWidth / SCLP
        Dim WY As Double = MyHeight / SCLP
        MyG.Xmax = Xc + WX / 2.0
        MyG.Xmin = MyG.Xmax - WX
        MyG.Ymin = Yc - WY / 2.0
        MyG.Ymax = MyG.Ymin + WY

        ' Continuing the example, MinValue becomes 4 and Offset 3, then MaxValue 2 and Spacing
        ' 1.5, each derived from the window size.
        MyG.MinValue = (MyG.Xmax - MyG.Xmin) / 10
        MyG.Offset = (MyG.Ymax - MyG.Ymin) / 10
        MyG.ShowBorder = True
        MyG.ShowFill = True
        MyG.YLabel = "Y"
        MyG.XLabel = "X"
        ' Both axes get the same scale, so plan shapes keep their proportions on screen.
        MyG.XScale = SCLP
        MyG.YScale = SCLP
        MyG.MaxValue = MyG.MinValue / 2
        MyG.Spacing = MyG.Offset / 2
    End Sub
    ''' <summary>
    ''' Draws a circular section around pixel centre Xc, Yc: first the shear ring as a full circle,
    ''' then every longitudinal bar of every layer. Section lengths are turned into pixels by
    ''' multiplying by CONVD and then by SCLP.
    ''' </summary>
    Public Sub Draw_CIRCOLreinf(ByRef g As Graphics, ByVal Xc As Integer, ByVal Yc As Integer, ByRef S As ConcreteSection, ByRef CONVD As Double, ByRef SCLP As Double, ByRef SCLR As Double)
        Dim X() As Double, Y() As Double, N As Integer, C As Double, I As Integer, J As Integer, CX As Integer, CY As Integer, D As Integer, myPEN As Pen

        ' The ring is drawn only when there is shear steel and the pen width, held in an Integer,
        ' rounds to at least one pixel; a width under half a pixel rounds to zero and is skipped.
        If S.ShearRebar.SteelArea > 0 Then
            D = S.ShearRebar.Diameter * SCLP * CONVD
            If D > 0 Then
                ' Ring centreline diameter is the section height less twice the first layer's
                ' centre cover, plus one bar and one tie diameter. Example: Height 500,
                ' CentreCoord 50, bar 20, tie 10 gives J 430 and radius C 215.
                C = (S.Height - 2 * S.RStop(0).CentreCoord + S.RStop(0).Bar.Diameter + S.ShearRebar.Diameter) / 2
                J = S.Height - 2 * S.RStop(0).CentreCoord + S.RStop(0).Bar.Diameter + S.ShearRebar.Diameter
                myPEN = New Pen(Color.DarkGray, D)
                ' DrawArc takes a bounding box, so its top-left corner sits one radius left of and
                ' above the centre; the circle's symmetry lets X and Y use the same offset.
                CX = Xc - C * CONVD * SCLP
                CY = Yc - C * CONVD * SCLP
                J = J * CONVD * SCLP
                g.DrawArc(myPEN, CX, CY, J, J, 0, 360)
            End If
        End If

        ' Each layer's bar positions come from CONC_COL_DetRebarXY, given Position2 and the layer
        ' radius, which is half the height less twice that layer's centre cover.
        For I = 0 To S.RStop.GetUpperBound(0)
            N = S.RStop(I).Position2
            C = (S.Height - 2 * S.RStop(I).CentreCoord) / 2
            Call MOD_Concrete.CONC_COL_DetRebarXY(X, Y, N, C)
            For J = 0 To X.GetUpperBound(0)
                ' X is subtracted and Y is added here, the reverse of the plan mapping for both
                ' axes, so the bar pattern appears turned 180 degrees relative to plan
                ' orientation.
                CX = Xc - X(J) * CONVD * SCLP
                CY = Yc + Y(J) * CONVD * SCLP
                ' Each bar has its own Try, so a bar that fails to draw does not stop the
                ' remaining bars.
                Try : MOD_Concrete.Draw_Rebar(g, S.RStop(I).Bar, CX, CY, SCLR, Color.Black) : Catch : End Try
            Next
        Next
    End Sub
    ''' <summary>
    ''' Fills and outlines a Width by Height rectangle centred on Xc, Yc and turned by THETArad
    ''' about that centre, using the window scales stored in MyG.
    ''' </summary>
    Public Sub DrawPlan_Rect(ByRef g As Graphics, ByRef Width As Double, ByRef Height As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef THETArad As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByVal Xo As Double, ByVal Yo As Double, ByRef MyPen As Pen, ByRef MyB As Brush)

        Dim I As Integer
        Dim SCLX As Double
        Dim SCLY As Double
        Dim XP(3) As Double
        Dim YP(3) As Double
        Dim XPI(3) As Integer
        Dim YPI(3) As Integer

        ' Culling uses the centre only; note that a centre exactly on Xmax is kept while one
        ' exactly on Ymax is dropped.
        If Xc > MyG.Xmax Then Exit Sub
        If Xc < MyG.Xmin Then Exit Sub
        If Yc >= MyG.Ymax Then Exit Sub
        If Yc < MyG.Ymin Then Exit Sub

        SCLX = MyG.XScale
        SCLY = MyG.YScale
        Dim myGRP As New Drawing2D.GraphicsPath

        'Calculate the final beam coordinates NOT TAKING INTO ACCOUNT BETA' ANGLE
        XP(0) = Xc + Width * 0.5
        ' Corners before rotation: 0 top-right, 1 top-left, 2 bottom-left, 3 bottom-right, so
        ' walking 0 to 3 traces the outline once.
        XP(1) = Xc - Width * 0.5
        XP(2) = XP(1)
        XP(3) = XP(0)
        YP(0) = Yc + Height * 0.5
        YP(1) = YP(0)
        YP(2) = YP(0) - Height
        YP(3) = YP(2)

        'Rotate the beam
        Rotate_CoordinatesMult(XP, YP, Xc, Yc, THETArad)

        'Transform to screen coordinates
        For I = 0 To 3
            ' Example: Xo 10, Xmin 80, XScale 20 puts world X 85 at pixel 110; with Ymax 65 world
            ' Y 60 lands 100 px below Yo.
            XPI(I) = Xo + (XP(I) - MyG.Xmin) * SCLX
            YPI(I) = Yo + (MyG.Ymax - YP(I)) * SCLY
        Next
        ' The closing edge 3 to 0 goes in first and edges 0-1, 1-2, 2-3 follow, so the four
        ' segments form one connected loop.
        myGRP.AddLine(XPI(3), YPI(3), XPI(0), YPI(0))
        For I = 1 To 3
            myGRP.AddLine(XPI(I - 1), YPI(I - 1), XPI(I), YPI(I))
        Next

        ' Filling before stroking keeps the outline on top of the fill.
        g.FillPath(MyB, myGRP)
        g.DrawPath(MyPen, myGRP)

    End Sub
    ''' <summary>
    ''' Draws a disc seen edge-on as two 12-sided faces set Thick apart along X, with Z on the
    ''' vertical screen axis, then joins matching vertices of the faces. Culling compares Zc, not
    ''' Yc, against the vertical window limits.
    ''' </summary>
    Public Sub Draw_WheelSection(ByRef g As Graphics, ByRef Diameter As Double, ByRef Thick As Double, ByRef OpenDiam As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef Zc As Double, ByRef THETArad As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByVal Xo As Double, ByVal Yo As Double, ByRef MyPen As Pen, ByRef MyB As Brush)
        Dim SCLX As Double, SCLY As Double
        Dim XPE1() As Double, YPE1() As Double 'End 1 (Upper Side)
        Dim XPE2() As Double, YPE2() As Double 'End 2 (Lower Side)
        Dim ZP() As Double 'End 2 (Lower Side)
        Dim XPI1() As Integer, YPI1() As Integer  'End 1 (Upper Side)
        Dim XPI2() As Integer, YPI2() As Integer  'End2 (Lower Side)
        Dim ZPI() As Integer 'End2 (Lower Side)
        Dim R As Double
        Dim NDIVS As Integer
        Dim DTHETA As Double
        Dim i As Integer
        Dim j As Integer

        If Xc > MyG.Xmax Then Exit Sub
        If Xc < MyG.Xmin Then Exit Sub
        If Zc >= MyG.Ymax Then Exit Sub
        If Zc < MyG.Ymin Then Exit Sub

        SCLX = MyG.XScale
        SCLY = MyG.YScale

        Dim GrpPath1 As New Drawing2D.GraphicsPath()
        Dim GrpPath2 As New Drawing2D.GraphicsPath()

        ' Twelve divisions give a 30 degree step; the loop below makes 13 points, and point 12
        ' falls on point 0 because angle 2*pi repeats angle 0.
        R = Diameter * 0.5
        NDIVS = 12
        DTHETA = 2.0 * Math.PI / NDIVS

        'Calculate the initial wheel coordinates
        ReDim Preserve XPE1(NDIVS), YPE1(NDIVS), XPE2(NDIVS), YPE2(NDIVS), ZP(NDIVS)
        ' ReDim Preserve on arrays not yet allocated just creates them with indices 0..NDIVS.
        ReDim Preserve XPI1(NDIVS), XPI2(NDIVS), YPI1(NDIVS), YPI2(NDIVS), ZPI(NDIVS)
        For i = 0 To NDIVS
            XPE1(i) = Xc + Thick * 0.5
            ' Both faces share the same Y and Z profile; only X differs by the thickness, so
            ' corresponding vertices line up for the joining lines.
            YPE1(i) = Yc + R * Math.Cos(DTHETA * i)
            XPE2(i) = Xc - Thick * 0.5
            YPE2(i) = Yc + R * Math.Cos(DTHETA * i)
            ' Z runs from Zc to Zc + 2R, so Zc is the lowest point of the disc: with R 1 and Zc 0,
            ' Z spans 0 to 2.
            ZP(i) = Zc + R + R * Math.Sin(DTHETA * i)
        Next

        'Rotate the wheel
        Rotate_CoordinatesMult(XPE1, YPE1, Xc, Yc, THETArad)
        ' Only plan X and Y are rotated about Xc, Yc; Z is untouched. The rotated Y values are
        ' used afterwards only for the depth test.
        Rotate_CoordinatesMult(XPE2, YPE2, Xc, Yc, THETArad)

        'Transform to screen coordinates
        For i = 0 To NDIVS
            ' The vertical pixel uses Z rather than plan Y, so the disc is shown as an elevation
            ' of its edge.
            XPI1(i) = Xo + (XPE1(i) - MyG.Xmin) * SCLX
            XPI2(i) = Xo + (XPE2(i) - MyG.Xmin) * SCLX
            ZPI(i) = Yo + (MyG.Ymax - ZP(i)) * SCLY
        Next

        ' Edges join consecutive points; the edge added after the loop runs from point 12 back to
        ' point 0, which coincide.
        For i = 0 To NDIVS - 1
            j = i + 1
            GrpPath1.AddLine(XPI1(i), ZPI(i), XPI1(j), ZPI(j))
            GrpPath2.AddLine(XPI2(i), ZPI(i), XPI2(j), ZPI(j))
        Next
        i = NDIVS
        GrpPath1.AddLine(XPI1(i), ZPI(i), XPI1(0), ZPI(0))
        GrpPath2.AddLine(XPI2(i), ZPI(i), XPI2(0), ZPI(0))

        ' Painter's order: the face whose first rotated point has the larger Y is filled first,
        ' the joining lines next, and the other face last so it sits on top. When both first
        ' points share Y, the Else branch draws face 1 first.
        If YPE2(0) > YPE1(0) Then
            g.FillPath(MyB, GrpPath2)
            g.DrawPath(MyPen, GrpPath2)
            For i = 0 To NDIVS
                g.DrawLine(MyPen, XPI1(i), ZPI(i), XPI2(i), ZPI(i))
            Next
            g.FillPath(MyB, GrpPath1)
            g.DrawPath(MyPen, GrpPath1)
        Else
            g.FillPath(MyB, GrpPath1)
            g.DrawPath(MyPen, GrpPath1)
            For i = 0 To NDIVS
                g.DrawLine(MyPen, XPI1(i), ZPI(i), XPI2(i), ZPI(i))
            Next
            g.FillPath(MyB, GrpPath2)
            g.DrawPath(MyPen, GrpPath2)
        End If

    End Sub
    ''' <summary>
    ''' Same rectangle geometry as DrawPlan_Rect, but the four edges are appended to the caller's
    ''' GRP instead of being painted. GRP must already exist; a rectangle whose centre is outside
    ''' the window adds nothing.
    ''' </summary>
    Public Sub PassDrawPlan_RectToGRP(ByRef GRP As Drawing2D.GraphicsPath, ByRef Width As Double, ByRef Height As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef THETArad As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByVal Xo As Double, ByVal Yo As Double)

        Dim I As Integer
        Dim SCLX As Double
        Dim SCLY As Double
        Dim XP(3) As Double
        Dim YP(3) As Double
        Dim XPI(3) As Integer
        Dim YPI(3) As Integer

        If Xc > MyG.Xmax Then Exit Sub
        If Xc < MyG.Xmin Then Exit Sub
        If Yc >= MyG.Ymax Then Exit Sub
        If Yc < MyG.Ymin Then Exit Sub


        SCLX = MyG.XScale
        SCLY = MyG.YScale
        'Calculate the final beam coordinates NOT TAKING INTO ACCOUNT BETA' ANGLE
        XP(0) = Xc + Width * 0.5
        XP(1) = Xc - Width * 0.5
        XP(2) = XP(1)
        XP(3) = XP(0)
        YP(0) = Yc + Height * 0.5
        YP(1) = YP(0)
        YP(2) = YP(0) - Height
        YP(3) = YP(2)

        'Rotate the beam
        Rotate_CoordinatesMult(XP, YP, Xc, Yc, THETArad)

        'Transform to screen coordinates
        For I = 0 To 3
            XPI(I) = Xo + (XP(I) - MyG.Xmin) * SCLX
            YPI(I) = Yo + (MyG.Ymax - YP(I)) * SCLY
        Next
        GRP.AddLine(XPI(3), YPI(3), XPI(0), YPI(0))
        For I = 1 To 3
            GRP.AddLine(XPI(I - 1), YPI(I - 1), XPI(I), YPI(I))
        Next

    End Sub
    ''' <summary>
    ''' Same wheel geometry as Draw_WheelSection, but both face outlines are appended to grp instead
    ''' of being painted; no joining lines and no depth order are produced.
    ''' </summary>
    Public Sub PassDraw_WheelSectionToGRP(ByRef grp As Drawing2D.GraphicsPath, ByRef Diameter As Double, ByRef Thick As Double, ByRef OpenDiam As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef Zc As Double, ByRef THETArad As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByVal Xo As Double, ByVal Yo As Double)
        Dim SCLX As Double, SCLY As Double
        Dim XPE1() As Double, YPE1() As Double 'End 1 (Upper Side)
        Dim XPE2() As Double, YPE2() As Double 'End 2 (Lower Side)
        Dim ZP() As Double 'End 2 (Lower Side)
        Dim XPI1() As Integer, YPI1() As Integer  'End 1 (Upper Side)
        Dim XPI2() As Integer, YPI2() As Integer  'End2 (Lower Side)
        Dim ZPI() As Integer 'End2 (Lower Side)
        Dim R As Double
        Dim NDIVS As Integer
        Dim DTHETA As Double
        Dim i As Integer
        Dim j As Integer

        If Xc > MyG.Xmax Then Exit Sub
        If Xc < MyG.Xmin Then Exit Sub
        If Zc >= MyG.Ymax Then Exit Sub
        If Zc < MyG.Ymin Then Exit Sub

        SCLX = MyG.XScale
        SCLY = MyG.YScale

        Dim GrpPath1 As New Drawing2D.GraphicsPath()
        Dim GrpPath2 As New Drawing2D.GraphicsPath()

        R = Diameter * 0.5
        NDIVS = 12
        DTHETA = 2.0 * Math.PI / NDIVS

        'Calculate the initial wheel coordinates
        ReDim Preserve XPE1(NDIVS), YPE1(NDIVS), XPE2(NDIVS), YPE2(NDIVS), ZP(NDIVS)
        ReDim Preserve XPI1(NDIVS), XPI2(NDIVS), YPI1(NDIVS), YPI2(NDIVS), ZPI(NDIVS)
        For i = 0 To NDIVS
            XPE1(i) = Xc + Thick * 0.5
            YPE1(i) = Yc + R * Math.Cos(DTHETA * i)
            XPE2(i) = Xc - Thick * 0.5
            YPE2(i) = Yc + R * Math.Cos(DTHETA * i)
            ZP(i) = Zc + R + R * Math.Sin(DTHETA * i)
        Next

        'Rotate the wheel
        Rotate_CoordinatesMult(XPE1, YPE1, Xc, Yc, THETArad)
        Rotate_CoordinatesMult(XPE2, YPE2, Xc, Yc, THETArad)

        'Transform to screen coordinates
        For i = 0 To NDIVS
            XPI1(i) = Xo + (XPE1(i) - MyG.Xmin) * SCLX
            XPI2(i) = Xo + (XPE2(i) - MyG.Xmin) * SCLX
            ZPI(i) = Yo + (MyG.Ymax - ZP(i)) * SCLY
        Next

        For i = 0 To NDIVS - 1
            j = i + 1
            GrpPath1.AddLine(XPI1(i), ZPI(i), XPI1(j), ZPI(j))
            GrpPath2.AddLine(XPI2(i), ZPI(i), XPI2(j), ZPI(j))
        Next
        i = NDIVS
        GrpPath1.AddLine(XPI1(i), ZPI(i), XPI1(0), ZPI(0))
        GrpPath2.AddLine(XPI2(i), ZPI(i), XPI2(0), ZPI(0))

        ' With connect False each face stays a separate figure rather than being linked to the
        ' previous figure by an extra line.
        grp.AddPath(GrpPath1, False)
        grp.AddPath(GrpPath2, False)

    End Sub

    ''' <summary>
    ''' Hit-tests every node's DetectPath at pixel MyX, MyY, marks each node's IsEnabled as hit or
    ''' not, and returns the hit indices in ascending order. The result is Nothing when STR is
    ''' Nothing or nothing was hit. ChangeHasOccured is only ever set to True here, so the caller
    ''' must clear it beforehand.
    ''' </summary>
    Public Function DetectNodes3D(ByRef STR() As NodeTools.NODE, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Array
        Dim N As Integer
        Dim J As Integer
        Dim SELARR() As Integer
        Dim SELARR_Bool() As Boolean
        If STR Is Nothing Then Return Nothing
        N = STR.GetUpperBound(0)
        ' Snapshot of the earlier enabled state, compared at the end to report whether the
        ' selection changed.
        ReDim SELARR_Bool(N)
        Dim Nsel As Integer = -1
        If N >= 0 Then
            'First select the ones that are already selected
            For J = 0 To N
                SELARR_Bool(J) = STR(J).DetectPath.IsEnabled
                ' Every node is disabled before testing, so only the nodes hit by this point end
                ' up enabled.
                STR(J).DetectPath.IsEnabled = False
            Next
            'Check for detected nodes
            For J = 0 To N
                ' A node whose test throws is treated as not hit, and the scan carries on.
                Try
                    If STR(J).DetectPath.IsDetected(MyX, MyY) Then
                        ' The result grows by one slot per hit: hits at nodes 2 and 5 give {2, 5}.
                        Nsel += 1
                        ReDim Preserve SELARR(Nsel)
                        SELARR(Nsel) = J
                        STR(J).DetectPath.IsEnabled = True
                    End If
                Catch ex As Exception

                End Try
            Next

            ' Stops at the first node whose enabled state differs from the snapshot; one
            ' difference is enough to report a change.
            For J = 0 To N
                If SELARR_Bool(J) <> STR(J).DetectPath.IsEnabled Then ChangeHasOccured = True : Exit For
            Next
        End If

        Return SELARR

    End Function
    ''' <summary>
    ''' Selects what lies under MouseCur in priority order, piles first and then footing base soil.
    ''' A pile sets SEL_T 2 with SEL_N the footing and SEL_i the pile; a footing sets SEL_T 1 with
    ''' SEL_N the footing; no hit leaves SEL_T at -1. The first hit found wins.
    ''' </summary>
    Public Sub DetectPlan_MouseDown(ByRef MyN As Integer, ByRef X As Double, ByRef Y As Double, ByRef myI As ProjectInfoHelper.ProjectInfo2, ByRef SEL_T As Integer, ByRef SEL_N As Integer, ByRef SEL_i As Integer, ByRef SEL_j As Integer, ByVal LaunchDialogs As Boolean, ByVal nSectionCur1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MouseCur As Point)

        SEL_T = -1
        Dim J As Integer, I As Integer

        '-----------------------------------------------------------------------------
        'FIRST DETECT THE FOOTINGS OF THE CURRENT DESIGN SECTION (DS)
        '-----------------------------------------------------------------------------
        Try
            ' If DS.Footings is Nothing or a detection path throws, the exception is caught and
            ' this pass ends without a selection.
            For I = 0 To DS.Footings.Count - 1
                For J = 0 To DS.Footings(I).Piles.Count - 1
                    If DS.Footings(I).Piles(J).Element.MyPile.DetectPathPlan.IsDetected(MouseCur.X, MouseCur.Y) Then
                        SEL_T = 2
                        SEL_i = J
                        SEL_j = -1
                        SEL_N = I
                        Exit Sub
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
        ' Base soil is tested only after every pile, so a pile lying inside a footing's outline
        ' takes precedence.
        Try
            For I = 0 To DS.Footings.Count - 1
                If DS.Footings(I).BaseSoil.IsDetected(MouseCur.X, MouseCur.Y) Then
                    SEL_T = 1
                    SEL_i = -1 : SEL_j = -1 : SEL_N = I
                    Exit Sub
                End If
            Next
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Resets NN to four fixed nodes on a 30 by 30 square at height Z0. With X0 = Y0 = 0 the
    ''' corners are (0,0), (0,30), (30,30), (30,0), named N0 to N3 with Index equal to position.
    ''' </summary>
    Public Sub SetDefault_NODES(ByRef NN() As NodeTools.NODE, ByRef X0 As Double, ByRef Y0 As Double, ByVal Z0 As Double)

        ReDim NN(3)
        With NN(0)
            .IsSurface = False
            .Name = "N" & 0
            .Index = 0
            .X = X0
            .Y = Y0
            .Z = Z0
        End With
        With NN(1)
            .IsSurface = False
            .Name = "N" & 1
            .Index = 1
            .X = X0
            .Y = Y0 + 30
            .Z = Z0
        End With
        With NN(2)
            .IsSurface = False
            .Name = "N" & 2
            .Index = 2
            .X = X0 + 30
            ' Corners copy coordinates from earlier nodes, so shared edges line up exactly.
            .Y = NN(1).Y
            .Z = Z0
        End With
        With NN(3)
            .IsSurface = False
            .Name = "N" & 3
            .Index = 3
            .X = NN(2).X
            .Y = NN(0).Y
            .Z = Z0
        End With

    End Sub
    ''' <summary>
    ''' Resets NN to four layered nodes at the corners of the rectangle from (X0, Y0) to (X1, Y1),
    ''' in the same corner order as SetDefault_NODES, each with nS + 1 layer heights all equal to
    ''' Z0.
    ''' </summary>
    Public Sub SetDefault_NODES_VAR(ByRef NN() As GeometryHelpers.NodeWithLayers, ByRef X0 As Double, ByRef Y0 As Double, ByRef Z0 As Double, ByRef X1 As Double, ByRef Y1 As Double, ByVal nS As Integer)
        Dim I As Integer
        ReDim NN(3)
        With NN(0)
            .Name = "NV" & 0
            .X = X0
            .Y = Y0
            ' ReDim .Z(nS) makes indices 0..nS, so nS 2 gives three layers.
            ReDim .Z(nS)
        End With
        With NN(1)
            .Name = "NV" & 1
            .X = X0
            .Y = Y1
            ReDim .Z(nS)
        End With
        With NN(2)
            .Name = "NV" & 2
            .X = X1
            .Y = Y1
            ReDim .Z(nS)
        End With
        With NN(3)
            .Name = "NV" & 3
            .X = X1
            .Y = Y0
            ReDim .Z(nS)
        End With
        For I = 0 To nS
            NN(0).Z(I) = Z0
            NN(1).Z(I) = Z0
            NN(2).Z(I) = Z0
            NN(3).Z(I) = Z0
        Next

    End Sub
    ''' <summary>
    ''' Builds a perimeter that visits every layered node in array order, with IsVAR True and offset
    ''' 0 on every vertex, sized from the node array's upper bound.
    ''' </summary>
    Public Sub SetDefault_PER(ByRef P As Perimeter3D, ByRef NN() As GeometryHelpers.NodeWithLayers)
        Dim I As Integer
        Dim nxy As Integer = NN.GetUpperBound(0)
        ReDim P.IsVAR(nxy), P.N1(nxy), P.OFF(nxy)
        For I = 0 To nxy
            P.Name = "Project Perimeter"
            P.IsVAR(I) = True
            P.N1(I) = I
            P.OFF(I) = 0
        Next

    End Sub
    ''' <summary>
    ''' Fixed-node overload: identical except IsVAR is False; the element type of NN selects which
    ''' overload runs.
    ''' </summary>
    Public Sub SetDefault_PER(ByRef P As Perimeter3D, ByRef NN() As NodeTools.NODE)
        Dim I As Integer
        Dim nxy As Integer = NN.GetUpperBound(0)
        ReDim P.IsVAR(nxy), P.N1(nxy), P.OFF(nxy)
        For I = 0 To nxy
            P.Name = "Project Perimeter"
            P.IsVAR(I) = False
            P.N1(I) = I
            P.OFF(I) = 0
        Next

    End Sub
    Public Function Lnodes3D(ByRef N1 As NodeTools.NODE, ByRef N2 As NodeTools.NODE) As Double
        Return Math.Sqrt((N2.X - N1.X) ^ 2 + (N2.Y - N1.Y) ^ 2 + (N2.Z - N1.Z) ^ 2)
    End Function
    ''' <summary>
    ''' Re-centres the window, draws every footing in F without window culling, then the global
    ''' NODES array, then the axes when ShowAxes is set. The three fonts are created on each call.
    ''' </summary>
    Public Sub Draw_ProjectPlan(ByRef g As Graphics, ByVal MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef F As List(Of FootingModule.Footing), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyHeight As Integer, ByRef MyWidth As Integer, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Xc As Double, ByRef Yc As Double, ByRef SCLP As Double, ByVal ShowLoads As Boolean, ByVal ShowName As Boolean, ByRef MyCurrentLevel As Integer, ByRef OptShowAll As Boolean, ByRef MyDrawResults() As Boolean, ByRef OptDrawBlackWhite As Boolean, ByRef OptShowStrutNames As Boolean, ByRef OptShowSections As Boolean, ByRef OptDrawMesh As Boolean, ByVal MySlabFEMresults As Integer, ByRef LAT_RES As Integer)
        Dim MyFontNodes As New Font("Verdana", 7)
        Dim MyFont As New Font("Verdana", 9)
        Dim MyFontL As New Font("Verdana", 11)
        Call Plan_Scales(MyG, Xc, Yc, SCLP, MyWidth, MyHeight)
        '-----------------------------------------------------------------------------
        'DRAW THE FOOTINGS OF THE CURRENT DESIGN SECTION (DS)
        '-----------------------------------------------------------------------------
        Try
            Dim I As Integer, myXP As Double, myYP As Double
            ' A Nothing F throws inside the Try, so footings are skipped while node drawing still
            ' runs.
            For I = 0 To F.Count - 1
                myXP = F(I).CenterX : myYP = F(I).CenterY
                F(I).DrawPlan(g, Color.LightGray, MyN, MyG, MyXo, MyYo, SCLP, ShowLoads, ShowName, MyI, OptDrawMesh, MySlabFEMresults, DS, LAT_RES, LateralPileDrawing.DrawingSettings.ShowEnvelope, FootingModule.Footing.ShowSecondaryRebar, FootingModule.Footing.ShowMainRebar, LateralPileDrawing.DrawingSettings.NoSelection, FootingModule.Footing.ShowBotRebarNames, LateralPileDrawing.DrawingSettings.UseMetricUnits)
            Next
        Catch ex As Exception

        End Try
        ' Also refreshes each node's detection path, which DetectNodes3D depends on; DrawNodes3D
        ' returns at once if NODES is Nothing.
        DrawNodes3D(NODES, g, MyG, MyXo, MyYo)
        Try
            If ModMain.ShowAxes = True Then DrawGraphAxesGR(g, MyWidth, MyHeight, MyXo, MyYo, MyG, MyFont, MyFont)
        Catch ex As Exception

        End Try

    End Sub
    Public Sub DrawNodes3D(ByRef N() As NodeTools.NODE, ByRef g As Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXo As Integer, ByRef MyYo As Integer)
        If N Is Nothing Then Exit Sub
        Dim I As Integer
        For I = 0 To N.GetUpperBound(0)
            DrawNode3D(N(I), g, MyG, MyXo, MyYo)
        Next
    End Sub
    ''' <summary>
    ''' Draws one node marker and label at its plan position. Because N is ByRef, the new detection
    ''' path is stored in the caller's node itself.
    ''' </summary>
    Public Sub DrawNode3D(ByRef N As NodeTools.NODE, ByRef g As Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXo As Integer, ByRef MyYo As Integer)

        Dim XPc As Integer
        Dim YPc As Integer
        Dim MyText As String

        XPc = MyXo + (N.X - MyG.Xmin) * MyG.XScale
        YPc = MyYo + (MyG.Ymax - N.Y) * MyG.YScale

        ' A fresh PathShape is made on every draw and DrawSimpleMark writes the marker outline
        ' into its Path, so hit-testing follows the node's latest screen position.
        N.DetectPath = New PathDetection.PathShape(0, 0, 0, 0)
        DrawSimpleMark(g, XPc, YPc, 4, True, 10, Pens.Green, Brushes.Yellow, N.DetectPath.Path)
        MyText = N.Name
        ' With Show_XY set the label gains coordinates rounded to three decimals, e.g. "N1
        ' (12.346, 0.5)".
        If Show_XY Then MyText = MyText & " (" & Math.Round(N.X, 3) & ", " & Math.Round(N.Y, 3) & ")"
        XPc = XPc + 5
        g.DrawString(MyText, MyFontMedium, Brushes.Black, XPc, YPc)

    End Sub
    ''' <summary>
    ''' Draws a steel beam in plan from NN1 to NN2: an outer rectangle as wide as the section's
    ''' visible width at angle BETA, plus two inner lines, all built along +X from NN1 and then
    ''' rotated to the beam direction. GRPD receives a copy of the outer outline.
    ''' </summary>
    Public Sub DrawPlan_Beam(ByRef g As Graphics, ByRef MyBM As SteelBeamXml.SteelBeamSection, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCLP As Double, ByRef SCL As Double, ByRef NN1 As NodeTools.NODE, ByRef NN2 As NodeTools.NODE, ByRef BETA As Double, ByRef C_Off As Double, ByRef AutoC_off As Boolean, ByRef THETA1 As Double, ByRef THETA2 As Double, ByRef GRPD As Drawing2D.GraphicsPath, ByRef MyFillBrush As Brush)

        Dim MyPenREF As New Pen(Color.DimGray)
        Dim I As Integer, XPI1 As Integer, YPI1 As Integer, XPI2 As Integer, YPI2 As Integer
        Dim MyPEN As New Pen(Color.Black)
        Dim MySolidBrush As New SolidBrush(Color.LightGray)
        Dim TANTHETA As Double
        Dim XP() As Double, YP() As Double
        Dim BETArad As Double = BETA * Math.PI / 180.0
        Dim LBEAM As Double, Alpha2 As Double
        Dim THETA1rad As Double = THETA1 * Math.PI / 180.0
        Dim THETA2rad As Double = THETA2 * Math.PI / 180.0
        Dim Bf As Double, Tw As Double

        '*** DETERMINE THE TRUE BEAM WIDTH WITH BETA
        If MyBM.Type = 0 Or MyBM.Type = 3 Then
            ' Visible width blends depth and flange width by BETA: D|sin| + bf|cos|. Example: D
            ' 300, bf 150, BETA 30 gives 150 + 129.9 = 279.9. At 90 the inner lines are solid; at
            ' other angles they are dashed.
            If BETA = 90 Then
                'WE ARE LOOKING AT THE WEAK AXIS
                Bf = MyBM.D : Tw = MyBM.D - 2 * MyBM.tf
                MyPEN.DashStyle = Drawing2D.DashStyle.Solid
            ElseIf BETA = 0 Then
                Bf = MyBM.bf : Tw = MyBM.tw
                MyPEN.DashStyle = Drawing2D.DashStyle.Dash
            Else
                Bf = MyBM.D * Math.Abs(Math.Sin(BETArad)) + MyBM.bf * Math.Abs(Math.Cos(BETArad))
                Tw = Bf - 2 * MyBM.tw
                MyPEN.DashStyle = Drawing2D.DashStyle.Dash
            End If
        ElseIf MyBM.Type = 1 Then
            ' This section type uses D for the width at every BETA, with the inner lines set in by
            ' the wall thickness tP.
            Bf = MyBM.D : Tw = MyBM.D - 2 * MyBM.tP
            MyPEN.DashStyle = Drawing2D.DashStyle.Dash
        ElseIf MyBM.Type = 2 Then
            If BETA = 90 Then
                'WE ARE LOOKING AT THE WEAK AXIS
                Bf = MyBM.D : Tw = MyBM.D - 2 * MyBM.tw
                MyPEN.DashStyle = Drawing2D.DashStyle.Solid
            ElseIf BETA = 0 Then
                Bf = MyBM.bf : Tw = MyBM.bf - 2 * MyBM.tw
                MyPEN.DashStyle = Drawing2D.DashStyle.Dash
            Else
                Bf = MyBM.D * Math.Abs(Math.Sin(BETArad)) + MyBM.bf * Math.Abs(Math.Cos(BETArad))
                Tw = Bf - 2 * MyBM.tw
                MyPEN.DashStyle = Drawing2D.DashStyle.Dash
            End If
        End If
        ' Half-widths in plan units: Bf * SCL / SCLP / 2. When SCL came from DrawPlan with unit
        ' system 1 the ratio is 1/12, so Bf 12 gives a half-width of 0.5.
        Dim Dim_SCALED As Double = Bf * (SCL / SCLP / 2.0)
        Dim Tw_SCALED As Double = Tw * (SCL / SCLP / 2.0)

        LBEAM = Math.Sqrt((NN1.X - NN2.X) ^ 2 + (NN1.Y - NN2.Y) ^ 2)
        ReDim XP(7), YP(7)
        Dim XPI(7) As Integer
        Dim YPI(7) As Integer
        Dim OFF As Double

        'DETERMINE LENGTH OFF (VARIABLE)
        If AutoC_off = True Then
            ' With AutoC_off the beam shifts by a full half-width toward the sign of C_Off,
            ' putting one long edge on the node line; a C_Off of exactly 0 leaves OFF at 0.
            If C_Off > 0 Then OFF = Dim_SCALED
            If C_Off < 0 Then OFF = -Dim_SCALED
        Else
            OFF = C_Off
        End If
        'Calculate the final beam coordinates NOT TAKING INTO ACCOUNT BETA' ANGLE
        XP(0) = NN1.X
        ' Points 0 to 3 are the outer rectangle, top edge first; points 4 to 7 are the ends of the
        ' two inner lines at plus and minus Tw_SCALED.
        XP(1) = NN1.X + LBEAM
        XP(2) = XP(1)
        XP(3) = XP(0)
        XP(4) = XP(0)
        XP(5) = XP(1)
        XP(6) = XP(1)
        XP(7) = XP(0)
        YP(0) = NN1.Y + Dim_SCALED + OFF
        YP(1) = YP(0)
        YP(2) = NN1.Y - Dim_SCALED + OFF
        YP(3) = YP(2)
        YP(4) = NN1.Y - Tw_SCALED + OFF
        YP(5) = YP(4)
        YP(6) = NN1.Y + Tw_SCALED + OFF
        YP(7) = YP(6)

        'APPLY THETA1 AND THETA2 CORRECTIONS
        If THETA1rad <> 0 Then
            ' End angles skew each end by half-width times tan(theta). Example: THETA1 45 and
            ' half-width 0.5 move point 0 by -0.5 and point 3 by +0.5 along X, giving a mitred
            ' end.
            TANTHETA = Math.Tan(THETA1rad)
            XP(0) += -Dim_SCALED * TANTHETA
            XP(3) += Dim_SCALED * TANTHETA
            XP(4) += Tw_SCALED * TANTHETA
            XP(7) += -Tw_SCALED * TANTHETA
        End If
        If THETA2rad <> 0 Then
            TANTHETA = Math.Tan(THETA2rad)
            XP(1) += -Dim_SCALED * TANTHETA
            XP(2) += Dim_SCALED * TANTHETA
            XP(5) += Tw_SCALED * TANTHETA
            XP(6) += -Tw_SCALED * TANTHETA
        End If
        'FIND THE BEAM ANGLE WITH X
        Alpha2 = FindAnglefromX(NN2.X, NN2.Y, NN1.X, NN1.Y)

        'ROTATE COORDINATES ALONG NNODE1
        If Alpha2 <> 0 Then Rotate_CoordinatesMult(XP, YP, NN1.X, NN1.Y, Alpha2)

        'CONVERT TO SCREEN COORDINATES
        Dim GRP As New Drawing2D.GraphicsPath
        ' FindAnglefromX measures the NN1 to NN2 direction and the points are rotated about NN1
        ' only when it is not zero; pixels then use SCLP directly, which equals MyG.XScale once
        ' Plan_Scales has run.
        For I = 0 To XP.GetUpperBound(0)
            XPI(I) = Xo + SCLP * (XP(I) - MyG.Xmin)
            YPI(I) = Yo + SCLP * (MyG.Ymax - YP(I))
        Next

        For I = 0 To 2
            GRP.AddLine(XPI(I), YPI(I), XPI(I + 1), YPI(I + 1))
        Next
        ' The outer outline takes edges 0-1, 1-2, 2-3 and then 3 back to 0.
        XPI1 = XPI(0) : YPI1 = YPI(0) : XPI2 = XPI(3) : YPI2 = YPI(3)
        GRP.AddLine(XPI2, YPI2, XPI1, YPI1)
        g.FillPath(MyFillBrush, GRP)
        g.DrawPath(Pens.Black, GRP)
        ' The inner lines use MyPEN, whose dash style was chosen above; the outer outline always
        ' uses a plain black pen.
        g.DrawLine(MyPEN, XPI(7), YPI(7), XPI(6), YPI(6))
        g.DrawLine(MyPEN, XPI(4), YPI(4), XPI(5), YPI(5))
        ' GRPD is replaced with a new path holding only the outer outline, so the inner lines are
        ' not part of it.
        GRPD = New Drawing2D.GraphicsPath
        GRPD.AddPath(GRP, False)

    End Sub
    ''' <summary>
    ''' Concrete counterpart of DrawPlan_Beam with the same width, offset, end-angle and rotation
    ''' steps, but only the outer rectangle is drawn and kept.
    ''' </summary>
    Public Sub DrawPlan_ConcreteBeam(ByRef g As Graphics, ByRef MyBM As ConcreteSection, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef SCLP As Double, ByRef SCL As Double, ByRef NN1 As NodeTools.NODE, ByRef NN2 As NodeTools.NODE, ByRef BETA As Double, ByRef C_off As Double, ByRef AutoC_Off As Boolean, ByRef THETA1 As Double, ByRef THETA2 As Double, ByRef MyGRP As Drawing2D.GraphicsPath, ByRef MyBR As Brush)

        Dim MyPenREF As New Pen(Color.DimGray)
        Dim I As Integer, XPI1 As Integer, YPI1 As Integer, XPI2 As Integer, YPI2 As Integer
        Dim MyPEN As New Pen(Color.Black)
        Dim MySolidBrush As New SolidBrush(Color.LightGray)
        Dim TANTHETA As Double
        Dim XP() As Double, YP() As Double
        Dim BETArad As Double = BETA * Math.PI / 180.0
        Dim LBEAM As Double, Alpha2 As Double
        Dim cW As Double, TW As Double
        Dim THETA1rad As Double = THETA1 * Math.PI / 180.0
        Dim THETA2rad As Double = THETA2 * Math.PI / 180.0

        '*** DETERMINE THE TRUE BEAM WIDTH WITH BETA
        If (BETA = 90) Then
            'WE ARE LOOKING AT THE WEAK AXIS
            cW = MyBM.Height : TW = MyBM.Height - 2 * MyBM.FlangeThickness
            MyPEN.DashStyle = Drawing2D.DashStyle.Solid
        ElseIf (BETA = 0) Then
            cW = MyBM.FlangeWidth : TW = MyBM.WebThickness
            MyPEN.DashStyle = Drawing2D.DashStyle.Dash
        Else
            ' Same projected-width blend as the steel beam, using the section height and flange
            ' width.
            cW = MyBM.Height * Math.Abs(Math.Sin(BETArad)) + MyBM.FlangeWidth * Math.Abs(Math.Cos(BETArad))
            TW = cW - 2 * MyBM.WebThickness
            MyPEN.DashStyle = Drawing2D.DashStyle.Dash
        End If

        ' Half-width in plan units, scaled by SCL / SCLP / 2 as for steel beams.
        Dim DIMB_SCALED As Double = cW * (SCL / SCLP / 2.0)
        Dim TW_SCALED As Double = TW * (SCL / SCLP / 2.0)

        LBEAM = Math.Sqrt((NN1.X - NN2.X) ^ 2 + (NN1.Y - NN2.Y) ^ 2)
        ReDim XP(3), YP(3)
        Dim XPI(3) As Integer
        Dim YPI(3) As Integer
        Dim OFF As Double

        'DETERMINE LENGTH OFF (VARIABLE)
        If AutoC_Off = True Then
            If C_off > 0 Then OFF = DIMB_SCALED
            If C_off < 0 Then OFF = -DIMB_SCALED
        Else
            OFF = C_off
        End If
        'Calculate the final beam coordinates NOT TAKING INTO ACCOUNT BETA' ANGLE
        XP(0) = NN1.X
        XP(1) = NN1.X + LBEAM
        XP(2) = XP(1)
        XP(3) = XP(0)
        YP(0) = NN1.Y + DIMB_SCALED + OFF
        YP(1) = YP(0)
        YP(2) = NN1.Y - DIMB_SCALED + OFF
        YP(3) = YP(2)

        'APPLY THETA1 AND THETA2 CORRECTIONS
        If THETA1rad <> 0 Then
            TANTHETA = Math.Tan(THETA1rad)
            XP(0) += -DIMB_SCALED * TANTHETA
            XP(3) += DIMB_SCALED * TANTHETA
        End If
        If THETA2rad <> 0 Then
            TANTHETA = Math.Tan(THETA2rad)
            XP(1) += -DIMB_SCALED * TANTHETA
            XP(2) += DIMB_SCALED * TANTHETA
        End If
        'FIND THE BEAM ANGLE WITH X
        Alpha2 = FindAnglefromX(NN2.X, NN2.Y, NN1.X, NN1.Y)

        'ROTATE COORDINATES ALONG NNODE1
        If Alpha2 <> 0 Then Rotate_CoordinatesMult(XP, YP, NN1.X, NN1.Y, Alpha2)

        'CONVERT TO SCREEN COORDINATES
        Dim GRP As New Drawing2D.GraphicsPath
        ' Pixels use SCLP, matching MyG.XScale after Plan_Scales.
        For I = 0 To XP.GetUpperBound(0)
            XPI(I) = Xo + SCLP * (XP(I) - MyG.Xmin)
            YPI(I) = Yo + SCLP * (MyG.Ymax - YP(I))
        Next

        For I = 0 To 2
            GRP.AddLine(XPI(I), YPI(I), XPI(I + 1), YPI(I + 1))
        Next
        XPI1 = XPI(0) : YPI1 = YPI(0) : XPI2 = XPI(3) : YPI2 = YPI(3)
        GRP.AddLine(XPI2, YPI2, XPI1, YPI1)
        g.FillPath(MyBR, GRP)
        g.DrawPath(Pens.Black, GRP)
        ' An existing path is reset and reused so the caller keeps the same object; only a Nothing
        ' path is replaced.
        If MyGRP Is Nothing Then
            MyGRP = New Drawing2D.GraphicsPath
        Else
            MyGRP.Reset()
        End If

        MyGRP.AddPath(GRP, False)

    End Sub
    ''' <summary>
    ''' Builds the perimeter outline through Perimeter3D_GenerateGraphicsPath, strokes it in black
    ''' and fills it with MyColor; any exception is swallowed and leaves the drawing as it was.
    ''' </summary>
    Public Sub DrawPlan_PerimeterSurface(ByRef g As Graphics, ByRef PER As Perimeter3D, ByRef NN() As NodeTools.NODE, ByRef NV() As GeometryHelpers.NodeWithLayers, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCLP As Double, ByRef MyColor As Color, ByRef MyOffset As Double)
        Dim N As Integer
        N = PER.N1.GetUpperBound(0)
        Dim MyGRP As New Drawing2D.GraphicsPath
        Dim MySolidBrush As New SolidBrush(MyColor)

        Try
            ' The path object created above is replaced inside the call, which assigns a new
            ' GraphicsPath to its ByRef argument.
            Perimeter3D_GenerateGraphicsPath(PER, NN, NV, MyG, MyI, Xo, Yo, SCLP, MyGRP, MyOffset)
            g.DrawPath(Pens.Black, MyGRP)
            g.FillPath(MySolidBrush, MyGRP)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Resolves each perimeter vertex to plan X and Y, optionally offsets the polyline, converts it
    ''' to pixels with SCLP and appends the edges to GRP. GRP is replaced at the start, so after an
    ''' exception the caller gets an empty or partial path rather than Nothing.
    ''' </summary>
    Public Sub Perimeter3D_GenerateGraphicsPath(ByRef PER As Perimeter3D, ByRef NN() As NodeTools.NODE, ByRef NV() As GeometryHelpers.NodeWithLayers, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCLP As Double, ByRef GRP As Drawing2D.GraphicsPath, ByRef MyOffset As Double)
        Dim i As Integer
        Dim nxy As Integer = PER.N1.GetUpperBound(0)
        Dim XP(nxy) As Double
        Dim YP(nxy) As Double

        GRP = New Drawing2D.GraphicsPath

        Try
            Dim X() As Integer
            Dim Y() As Integer

            ReDim X(nxy), Y(nxy)
            For i = 0 To nxy
                ' IsVAR picks the source array for each vertex; N1 must index inside whichever
                ' array is chosen.
                If PER.IsVAR(i) = False Then
                    XP(i) = NN(PER.N1(i)).X
                    YP(i) = NN(PER.N1(i)).Y
                Else
                    XP(i) = NV(PER.N1(i)).X
                    YP(i) = NV(PER.N1(i)).Y
                End If
            Next
            ' The offset is applied in place, with input and output the same arrays.
            If MyOffset <> 0 Then Offset_Path(XP, YP, XP, YP, MyOffset, PER.IsOpen)

            i = 0
            X(i) = Xo + (XP(i) - MyG.Xmin) * SCLP
            Y(i) = Yo + (MyG.Ymax - YP(i)) * SCLP

            For i = 1 To nxy
                X(i) = Xo + (XP(i) - MyG.Xmin) * SCLP
                Y(i) = Yo + (MyG.Ymax - YP(i)) * SCLP
                GRP.AddLine(X(i - 1), Y(i - 1), X(i), Y(i))
            Next
            ' The closing edge is always added here, whatever IsOpen holds.
            GRP.AddLine(X(nxy), Y(nxy), X(0), Y(0))
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Total plan length of the perimeter after the optional offset. Example: a 30 by 30 square
    ''' gives 120 closed and 90 open. After an exception the sum reached so far is returned.
    ''' </summary>
    Public Function Perimeter3D_ReturnLength(ByRef PER As Perimeter3D, ByRef NN() As NodeTools.NODE, ByRef NV() As GeometryHelpers.NodeWithLayers, ByRef MyOffset As Double) As Double
        Dim I As Integer, N As Integer = PER.N1.GetUpperBound(0), MyL As Double
        Dim XP(N) As Double
        Dim YP(N) As Double
        Try
            Dim X(N) As Integer
            Dim Y(N) As Integer
            For I = 0 To N
                If PER.IsVAR(I) = False Then
                    XP(I) = NN(PER.N1(I)).X
                    YP(I) = NN(PER.N1(I)).Y
                Else
                    XP(I) = NV(PER.N1(I)).X
                    YP(I) = NV(PER.N1(I)).Y
                End If
            Next
            ' Offsetting first means the length is measured along the offset line, not the node
            ' line.
            If MyOffset <> 0 Then Offset_Path(XP, YP, XP, YP, MyOffset, PER.IsOpen)
            For I = 1 To N
                MyL += Math.Sqrt((XP(I) - XP(I - 1)) ^ 2 + (YP(I) - YP(I - 1)) ^ 2)
            Next
            ' Only closed perimeters add the last-to-first segment.
            If PER.IsOpen = False Then
                I = N : MyL += Math.Sqrt((XP(I) - XP(0)) ^ 2 + (YP(I) - YP(0)) ^ 2)
            End If
        Catch ex As Exception

        End Try
        Return MyL

    End Function
    ''' <summary>
    ''' Walks the perimeter vertices and sums AreaUnderLineSegment for each edge between them.
    ''' </summary>
    Public Function Perimeter3D_IsClockWise(ByRef PER As Perimeter3D, ByRef NN() As NodeTools.NODE, ByRef NV() As GeometryHelpers.NodeWithLayers) As Boolean
        Dim N As Integer
        Dim i As Integer, X As Double, Y As Double, Xplus1 As Double, Yplus1 As Double
        Dim myA As Double
        Dim myIsClock As Boolean = True

        N = PER.N1.GetUpperBound(0)

        ' A single-vertex perimeter returns True at once.
        If N = 0 Then Return True

        i = 0
        If PER.IsVAR(i) = False Then
            X = NN(PER.N1(i)).X
            Y = NN(PER.N1(i)).Y
        Else
            X = NV(PER.N1(i)).X
            Y = NV(PER.N1(i)).Y
        End If

        For i = 1 To N - 1
            If PER.IsVAR(i) = False Then
                Xplus1 = NN(PER.N1(i)).X
                Yplus1 = NN(PER.N1(i)).Y
            Else
                Xplus1 = NV(PER.N1(i)).X
                Yplus1 = NV(PER.N1(i)).Y
            End If
            ' Each step adds the edge from the previous vertex to vertex i and then advances the
            ' previous vertex.
            myA = myA + AreaUnderLineSegment(X, Y, Xplus1, Yplus1)
            X = Xplus1
            Y = Yplus1
        Next
        If myA >= 0 Then myIsClock = True
        Return myIsClock
    End Function
    ''' <summary>
    ''' Reverses the vertex order of a perimeter, optionally after a Yes/No prompt; answering No
    ''' leaves it unchanged.
    ''' </summary>
    Public Sub Perimeter3D_ReverseOrder(ByRef PER As Perimeter3D, Optional ByVal AskB As Boolean = False, Optional ByVal AddDescribe As String = "")
        If AskB Then
            Dim MyS As String = "Would you like to reverse the order of perimeter nodes?"
            If AddDescribe <> "" Then MyS = AddDescribe & vbCrLf & MyS
            If MsgBox(MyS, MsgBoxStyle.YesNo, MyProgName & ": Reverse node order?") = MsgBoxResult.No Then Exit Sub
        End If

        If PER.N1 Is Nothing Then Exit Sub
        ' All three parallel arrays are reversed together, so each vertex keeps its own flag and
        ' offset.
        Array_ReverseOrder(PER.N1)
        Array_ReverseOrder(PER.IsVAR)
        Array_ReverseOrder(PER.OFF)
    End Sub
    ''' <summary>
    ''' Copies perimeter vertices into XP, YP, ZP. Fixed nodes give their Z; layered nodes give
    ''' layer MyN, clamped to their last layer, so MyN 5 on layers 0..3 reads layer 3. Any error
    ''' jumps to L0 and leaves the arrays partly filled.
    ''' </summary>
    Public Sub PassPerimeter3D_ToPoints(ByRef MyN As Integer, ByRef PER As Perimeter3D, ByRef NN() As NodeTools.NODE, ByRef NV() As GeometryHelpers.NodeWithLayers, ByRef XP() As Double, ByRef YP() As Double, ByRef ZP() As Double)
        On Error GoTo L0
        Dim I As Integer, N As Integer = PER.N1.GetUpperBound(0)
        Dim N2 As Integer
        ' The arrays are resized to one slot per vertex; ReDim Preserve keeps any earlier values
        ' in the overlapping slots.
        ReDim Preserve XP(N), YP(N), ZP(N)

        For I = 0 To N
            If PER.IsVAR(I) = False Then
                XP(I) = NN(PER.N1(I)).X
                YP(I) = NN(PER.N1(I)).Y
                ZP(I) = NN(PER.N1(I)).Z
            Else
                N2 = Math.Min(MyN, NV(PER.N1(I)).Z.GetUpperBound(0))
                XP(I) = NV(PER.N1(I)).X
                YP(I) = NV(PER.N1(I)).Y
                ZP(I) = NV(PER.N1(I)).Z(N2)
            End If
        Next
        ' Closed perimeters get the first point repeated at index N + 1, so consumers see an
        ' explicit closing segment.
        If PER.IsOpen = False Then
            ReDim Preserve XP(N + 1), YP(N + 1), ZP(N + 1)
            XP(N + 1) = XP(0) : YP(N + 1) = YP(0) : ZP(N + 1) = ZP(0)
        End If
L0:
    End Sub
    ''' <summary>
    ''' Sets a vertical step of -15, or -4 when the unit system is above 1, and lowers YY by that
    ''' step for each enabled result flag. Example: flags 8 and 3 on in unit system 1 give YY -30.
    ''' MyDrawResults must reach index 28.
    ''' </summary>
    Public Sub DrawPlan_Results(ByRef MyN As Integer, ByRef g As Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef MyDrawResults() As Boolean, ByRef OptShowAll As Boolean, ByRef MyCurrentLevel As Integer)
        Dim YY As Double = 0, DY As Double = -15

        If MyI.UnitSystem > 1 Then DY = -4
        'DRAW THE CALCULATION RESULTS ONLY IF THE FRAME HAS BEEN CALCULATED
        If Frame3DisCalculated Then
            If Show_Ratio_Combined Or Show_Ratio_Moment Or Show_Ratio_Shear Then
                Dim LA As Boolean = True
            End If
        End If

        If MyDrawResults(8) = True Then YY += DY
        If MyDrawResults(3) = True Then YY += DY
        If MyDrawResults(28) = True Then YY += DY
        If MyDrawResults(9) = True Then YY += DY
        If MyDrawResults(10) = True Then YY += DY
        If MyDrawResults(13) = True Then YY += DY

    End Sub
    ''' <summary>
    ''' Returns True only when the frame is calculated and a ratio display or one of flags 8, 3, 28,
    ''' 9 or 13 is on; otherwise control falls out and the function returns the Boolean default,
    ''' False.
    ''' </summary>
    Public Function Frame3D_ResultsAreVisible(ByRef MyDrawResults() As Boolean) As Boolean
        If Frame3DisCalculated Then
            If Show_Ratio_Combined Or Show_Ratio_Moment Or Show_Ratio_Shear Then Return True
            If MyDrawResults(8) = True Then Return True
            If MyDrawResults(3) = True Then Return True
            If MyDrawResults(28) = True Then Return True
            If MyDrawResults(9) = True Then Return True
            If MyDrawResults(13) = True Then Return True
        End If
    End Function
    ''' <summary>
    ''' Fits the window to the bounding box of perimeter nodes taken from the global NODES array,
    ''' adds a margin and picks one scale for both axes, centring the axis that has spare room.
    ''' Every perimeter node read must be a fixed-node index.
    ''' </summary>
    Public Sub SetPlan_ZoomReasonableScale(ByRef MyG As GraphDrawing2.GraphSettings, ByRef PER() As Perimeter3D, ByRef MyWidth As Double, ByRef MyHeight As Integer, ByRef MyXo As Integer, ByRef MyYo As Integer)
        Dim MyXmin As Double, MyYmin As Double, MyXmax As Double, MyYmax As Double
        Dim MyXcent As Double, MyYcent As Double, DELTA As Double

        Dim N, i, j As Integer

        ' The box is seeded from the first node of PER(1), or of PER(0) when that is the only
        ' perimeter, and then grown over the nodes of PER(1) onward.
        N = Math.Min(1, PER.GetUpperBound(0))
        MyXmin = NODES(PER(N).N1(0)).X : MyXmax = NODES(PER(N).N1(0)).X
        MyYmin = NODES(PER(N).N1(0)).Y : MyYmax = NODES(PER(N).N1(0)).Y
        For i = 1 To PER.GetUpperBound(0)
            For j = 0 To PER(i).N1.GetUpperBound(0)
                MyXmin = Math.Min(MyXmin, NODES(PER(i).N1(j)).X) : MyXmax = Math.Max(MyXmax, NODES(PER(i).N1(j)).X)
                MyYmin = Math.Min(MyYmin, NODES(PER(i).N1(j)).Y) : MyYmax = Math.Max(MyYmax, NODES(PER(i).N1(j)).Y)
            Next
        Next

        ' Margin of 10 plan units each side, or 3 when the unit system is above 1.
        DELTA = 10
        If MOD_3D_Project.GeneralInfo().UnitSystem > 1 Then DELTA = 3
        MyYcent = (MyYmax + MyYmin) / 2 : MyXcent = (MyXmax + MyXmin) / 2
        MyXmin = MyXmin - DELTA : MyXmax = MyXmax + DELTA
        MyYmin = MyYmin - DELTA : MyYmax = MyYmax + DELTA


        ' Pixel space is Width - Xo by Height - Yo. Example: nodes 0..30 in both axes become
        ' -10..40 with the margin; 800 by 600 px then gives ScaleX 16 and SCALEy 12.
        Dim ScaleX As Double = (MyWidth - MyXo) / (MyXmax - MyXmin)
        Dim SCALEy As Double = (MyHeight - MyYo) / (MyYmax - MyYmin)

        ' The smaller scale wins so the whole box fits. In the example, 12 is used, Y keeps
        ' -10..40 and X is centred on 15 with half-span 800 / 12 / 2, about 33.3, giving
        ' -18.3..48.3.
        If ScaleX <= SCALEy Then
            MyG.XScale = ScaleX : MyG.YScale = ScaleX
            MyG.Xmax = MyXmax : MyG.Xmin = MyXmin
            MyG.Ymax = MyYcent + 0.5 * (MyHeight - MyYo) / ScaleX : MyG.Ymin = MyYcent - 0.5 * (MyHeight - MyYo) / ScaleX
        Else
            MyG.XScale = SCALEy : MyG.YScale = SCALEy
            MyG.Ymax = MyYmax : MyG.Ymin = MyYmin
            MyG.Xmax = MyXcent + 0.5 * (MyWidth - MyXo) / SCALEy : MyG.Xmin = MyXcent - 0.5 * (MyWidth - MyXo) / SCALEy
        End If


    End Sub
    ''' <summary>
    ''' Largest stage count over all design sections; if DesignSections is Nothing or a call throws,
    ''' the maximum reached so far is returned, 0 if none.
    ''' </summary>
    Public Function GEN3D_MaxNoOfStages() As Integer
        Dim MaxStages As Integer, N As Integer
        Try
            For N = 0 To MOD_3D_Project.DesignSections.GetUpperBound(0)
                MaxStages = Math.Max(MaxStages, MOD_3D_Project.DesignSections(N).GetNumberOfStages())
            Next
        Catch ex As Exception

        End Try
9490:
        Return MaxStages
    End Function
    ''' <summary>
    ''' Multiplies X, Y and Z by U.L and, when DoRound is set, rounds to U.h decimals. Example: L 2,
    ''' h 1 turns X 1.26 into 2.52 and then 2.5.
    ''' </summary>
    Public Sub Node_ModifyUnits(ByRef N As NodeTools.NODE, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        N.X *= U.L : N.Y *= U.L : N.Z *= U.L
        If DoRound Then
            N.X = Math.Round(N.X, U.h) : N.Y = Math.Round(N.Y, U.h) : N.Z = Math.Round(N.Z, U.h)
        End If
    End Sub
    ''' <summary>
    ''' Layered version: scales X, Y and every Z layer by U.L, then optionally rounds them; a
    ''' Nothing Z array is skipped in both passes.
    ''' </summary>
    Public Sub NodeVAR_ModifyUnits(ByRef N As GeometryHelpers.NodeWithLayers, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        Dim I As Integer
        N.X *= U.L : N.Y *= U.L
        If N.Z IsNot Nothing Then
            For I = 0 To N.Z.GetUpperBound(0)
                N.Z(I) *= U.L
            Next
        End If
        If DoRound Then
            N.X = Math.Round(N.X, U.h) : N.Y = Math.Round(N.Y, U.h)
            If N.Z IsNot Nothing Then
                For I = 0 To N.Z.GetUpperBound(0)
                    N.Z(I) = Math.Round(N.Z(I), U.h)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the single-perimeter version to each perimeter; PER(I) is passed ByRef, so the
    ''' changes land in the array.
    ''' </summary>
    Public Sub Perimeter3D_CheckForDeletedNode(ByRef NodeDELindx As Integer, ByRef IsVAR As Boolean, ByRef PER() As Perimeter3D)
        Dim I As Integer
        If PER Is Nothing Then Exit Sub
        For I = 0 To PER.GetUpperBound(0)
            Perimeter3D_CheckForDeletedNode(NodeDELindx, IsVAR, PER(I))
        Next
    End Sub
    ''' <summary>
    ''' Keeps a perimeter consistent after a node is removed from one node array: vertices of the
    ''' same kind (IsVAR) that point at the deleted node are dropped, and higher indices of that
    ''' kind shift down by one. Example: deleting fixed node 2 turns fixed N1 {0,2,3,2} into {0,3}
    ''' and then {0,2}.
    ''' </summary>
    Public Sub Perimeter3D_CheckForDeletedNode(ByRef NodeDELindx As Integer, ByRef IsVAR As Boolean, ByRef PER As Perimeter3D)
        Dim i As Integer
        If PER.N1 Is Nothing Then Exit Sub
        Dim ListaIndex As New ArrayList
        For i = 0 To PER.N1.GetUpperBound(0)
            If PER.IsVAR(i) = IsVAR Then
                If PER.N1(i) = NodeDELindx Then ListaIndex.Add(i)
            End If
        Next
        If ListaIndex.Count > 0 Then
            ' Removal runs from the highest position down so the positions still waiting stay
            ' valid.
            ListaIndex.Sort()
            For i = ListaIndex.Count - 1 To 0 Step -1
                Dim J As Integer = ListaIndex.Item(i)
                Array_RemoveItem(PER.IsVAR, J) : Array_RemoveItem(PER.N1, J) : Array_RemoveItem(PER.OFF, J)
            Next
        End If

        If PER.N1 IsNot Nothing Then
            For i = 0 To PER.N1.GetUpperBound(0)
                If PER.IsVAR(i) = IsVAR Then
                    ' Only entries of the same kind are renumbered; indices into the other node
                    ' array are unaffected by this deletion.
                    If PER.N1(i) > NodeDELindx Then PER.N1(i) -= 1
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Point-in-polygon test in plan. A perimeter with no vertex array or fewer than three vertices
    ''' counts every point as inside.
    ''' </summary>
    Public Function PointIsWithinPerimeter(ByRef PER As Perimeter3D, ByRef NN() As NodeTools.NODE, ByRef NV() As GeometryHelpers.NodeWithLayers, ByRef X As Double, ByRef Y As Double) As Boolean
        Dim N As Integer
        Dim i As Integer

        If PER.N1 Is Nothing Then Return True

        N = PER.N1.GetUpperBound(0)

        If N < 2 Then Return True
        Dim MyList As New List(Of GraphDrawing2.DataPoint)
        Dim PtemP As GraphDrawing2.DataPoint
        For i = 0 To N
            If PER.IsVAR(i) = True Then
                PtemP.X = NV(PER.N1(i)).X
                PtemP.Y = NV(PER.N1(i)).Y
            Else
                PtemP.X = NN(PER.N1(i)).X
                PtemP.Y = NN(PER.N1(i)).Y
            End If
            MyList.Add(PtemP)
        Next

        ' The first vertex is appended again so PointInPolygon receives an explicitly closed ring,
        ' e.g. a triangle becomes four points.
        i = 0
        If PER.IsVAR(i) = True Then
            PtemP.X = NV(PER.N1(i)).X
            PtemP.Y = NV(PER.N1(i)).Y
        Else
            PtemP.X = NN(PER.N1(i)).X
            PtemP.Y = NN(PER.N1(i)).Y
        End If
        MyList.Add(PtemP)

        Return PointInPolygon(MyList, X, Y)

    End Function
    ''' <summary>
    ''' Draws a closed polyline through the slab points using the window scales in MyG; fewer than
    ''' two points draw nothing.
    ''' </summary>
    Public Sub DrawClosedNodePathPlan(ByRef L As List(Of SlabReinforcement.SlabPoint), ByRef g As Graphics, ByRef xo As Integer, ByRef yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyPEN As Pen)
        Dim J As Integer
        If L.Count <= 1 Then Exit Sub

        Dim GRP As New Drawing2D.GraphicsPath
        Dim X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer

        X1 = xo + (L.Item(0).X - MyG.Xmin) * MyG.XScale
        Y1 = yo + (MyG.Ymax - L.Item(0).Y) * MyG.YScale
        For J = 1 To L.Count - 1
            X2 = xo + (L.Item(J).X - MyG.Xmin) * MyG.XScale
            Y2 = yo + (MyG.Ymax - L.Item(J).Y) * MyG.YScale
            GRP.AddLine(X1, Y1, X2, Y2)
            X1 = X2 : Y1 = Y2
        Next
        ' CloseFigure adds the edge from the last point back to the first, so the list need not
        ' repeat its first point.
        GRP.CloseFigure()
        g.DrawPath(MyPEN, GRP)
    End Sub

End Module
