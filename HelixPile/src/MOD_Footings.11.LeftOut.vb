' Geometry queries, hit-test paths and report output for a footing (pile cap) and its piles. All
' of it works from the cap's plan outline from GeneratePathPTS, the cap position x, y, z, rotation
' THETA, thickness T and the Piles list. ReturnListOfIntersectsAtY finds where a horizontal
' section line crosses the outline; those sorted crossings set the side-view detection rectangles
' and the side-view drawing extents. ReturnListOfInterectionsAlongLinePath finds crossings along a
' rotated line, and ReturnMinMaxPTSatVector reduces them to an ordered pair of end points. The
' table builders return string grids in which column 0 holds headings, column 1 holds units or
' sub-headings, and data columns start at index 2.
Partial Module MOD_Footings
    Partial Public Class Footing

        ''' <summary>
        ''' Maps a load group's local X,Y into plan coordinates: it rotates the point by THETA
        ''' (degrees, converted to radians) about the local origin, then shifts it by the footing
        ''' position. Example with THETA = 0: L at (2, 3) and the footing at (10, 5) gives (12, 8).
        ''' </summary>
        Public Function GetLoadGroupPlanCoordianate(ByRef L As LoadGroup) As SlabReinforcement.SlabPoint

            Dim mynode As New SlabReinforcement.SlabPoint
            mynode.X = L.X
            mynode.Y = L.Y

            ' At zero rotation the trigonometric call is skipped, so the local values pass through
            ' unchanged.
            If Me.THETA <> 0 Then
                Rotate_Coordinates(mynode.X, mynode.Y, 0, 0, ToRadians(Me.THETA))
            End If
            mynode.X += x
            mynode.Y += y

            Return mynode

        End Function
        ''' <summary>
        ''' Returns the X values where the horizontal line y = yView crosses the closed cap outline,
        ''' sorted ascending. Consecutive pairs (0,1), (2,3)… bound the stretches of solid cap,
        ''' which is how GenerateDetectionPathSideView reads them.
        ''' </summary>
        Public Function ReturnListOfIntersectsAtY(ByRef yView As Double) As List(Of Double)

            Dim ListX As New List(Of Double)
            Dim PTX() As Double
            Dim PTY() As Double
            GeneratePathPTS(PTX, PTY, True, True)

            Dim n As Integer
            n = PTX.Count
            ' Appends a copy of the first vertex so the edge from the last vertex back to the
            ' start is also tested for crossings.
            ReDim Preserve PTX(n)
            ReDim Preserve PTY(n)
            PTX(n) = PTX(0)
            PTY(n) = PTY(0)

            Dim PtxOut() As Double
            Dim PtyOut() As Double
            ' The test segment runs at height yView from far left to far right of the cap centre,
            ' so it reaches past any outline edge. Crossing coordinates come back in PtxOut and
            ' PtyOut.
            Path_Segment_Intersect_List(PTX, PTY, Me.x - 100000, yView, Me.x + 10000, yView, PtxOut, PtyOut)

            ListX.AddRange(PtxOut)
            If PtxOut.Count > 1 Then
                'remove sim combinations
                For i = PtxOut.Count - 1 To 1 Step -1
                    ' Neighbouring hits that match to 6 decimals in both X and Y are counted once,
                    ' as when the line passes through a vertex shared by two edges. For example,
                    ' 2.0000001 and 2.0000004 both round to 2.0. The loop runs backwards so
                    ' RemoveAt does not shift the indices still to be checked.
                    If Math.Round(PtxOut(i), 6) = Math.Round(PtxOut(i - 1), 6) And Math.Round(PtyOut(i), 6) = Math.Round(PtyOut(i - 1), 6) Then
                        ListX.RemoveAt(i)
                    End If
                Next
                ' Any remaining duplicates are removed, and the values are sorted so that each
                ' pair reads left to right.
                ListRemoveDuplicates(ListX)
                If ListX.Count > 1 Then
                    ListX.Sort()
                End If
            End If


            Return ListX
        End Function


        ''' <summary>
        ''' Returns the points where a line through PTREF at angle ANGradref (radians) crosses the
        ''' cap outline. The line reaches 100000 units each way so it spans the whole cap.
        ''' </summary>
        Public Function ReturnListOfInterectionsAlongLinePath(ByRef PTREF As NodeTools.NODE, ByRef ANGradref As Double) As List(Of SlabReinforcement.SlabPoint)

            Dim ptx() As Double
            Dim pty() As Double

            GeneratePathPTS(ptx, pty, True, False)

            Dim nn As Integer
            nn = ptx.Count

            Dim mylist As New List(Of SlabReinforcement.SlabPoint)
            'Generate long line covering all
            Dim MyDist As Double = 100000
            ' End points lie on both sides of PTREF along the direction (cos, sin). Example: PTREF
            ' (0,0) at angle 0 gives (-100000, 0) to (100000, 0).
            Dim X1 As Double = PTREF.X - (MyDist * Math.Cos(ANGradref))
            Dim Y1 As Double = PTREF.Y - (MyDist * Math.Sin(ANGradref))
            Dim X2 As Double = PTREF.X + (MyDist * Math.Cos(ANGradref))
            Dim Y2 As Double = PTREF.Y + (MyDist * Math.Sin(ANGradref))

            Path_Segment_Intersect_List(ptx, pty, X1, Y1, X2, Y2, mylist)

            If mylist.Count > 1 Then
                ' Walks back from the second-to-last point to index 1 and drops a point whose X
                ' and Y match its predecessor to 3 decimals. Going backwards keeps the remaining
                ' indices valid after each RemoveAt.
                For i = mylist.Count - 2 To 1 Step -1
                    If Math.Round(mylist(i).X, 3) = Math.Round(mylist(i - 1).X, 3) AndAlso Math.Round(mylist(i).Y, 3) = Math.Round(mylist(i - 1).Y, 3) Then
                        mylist.RemoveAt(i)
                    End If
                Next
            End If

            Return mylist

        End Function


        ''' <summary>
        ''' Rebuilds the side-view hit regions for the section at yView. The cap becomes one
        ''' rectangle per pair of crossings, running from z to z+T. Piles within the design
        ''' section's view width get their own path; all other piles have their path cleared.
        ''' </summary>
        Public Sub GenerateDetectionPathSideView(ByRef DSindex As Integer, ByRef yView As Double, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyN As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyViewInfo As ProjectInfoHelper.ProjectInfo2, ByRef DS As MOD_DesignSection.DesignSection, ByRef SCLLoad As Double)

            'Helix/Pile/Anchor detectin path side view

            If Me.DetectPath Is Nothing Then
                ' The cap path object is created once and then reused; resetting GRP on every call
                ' stops shapes from earlier views from piling up.
                Me.DetectPath = New DetectionPath(DSindex, 0, 0, 0) 'Type 0->pile cap, 1-> pile
            End If
            Me.DetectPath.GRP.Reset()

            'Generate pile cap detection path
            Dim ListX As New List(Of Double)
            'Define the segments of the pile cap alont Y view
            ListX = ReturnListOfIntersectsAtY(yView)

            ' With no crossing the method returns before the pile loop, so pile paths keep
            ' whatever they held before.
            If ListX.Count = 0 Then Exit Sub
            Dim yy1 As Integer
            Dim yy2 As Integer
            ' World-to-screen Y flips the axis: screen = Yo + (Ymax − world)·YScale. Example:
            ' Ymax=10, z=2, T=1, YScale=20, Yo=0 gives yy1=140 (cap top) and yy2=160 (cap bottom).
            yy1 = Yo + (MyG.Ymax - (Me.z + Me.T)) * MyG.YScale
            yy2 = Yo + (MyG.Ymax - Me.z) * MyG.YScale

            Dim PTH As New GraphicsPath
            'THE MAIN Pile Cap
            For j = 0 To ListX.Count - 1 Step 2
                Dim gp As New GraphicsPath 'Contains 4 points rectangle
                ' World-to-screen X: Xo + (world − Xmin)·XScale.
                Dim x1 As Integer = Xo + (ListX(j) - MyG.Xmin) * MyG.XScale
                Dim x2 As Integer = Xo + (ListX(j + 1) - MyG.Xmin) * MyG.XScale
                'y1
                gp.AddLine(x1, yy1, x2, yy1)
                gp.AddLine(x2, yy1, x2, yy2)
                gp.AddLine(x2, yy2, x1, yy2)
                gp.CloseFigure()
                PTH.AddPath(gp, False)
            Next
            Me.DetectPath.GRP.AddPath(PTH, False)

            'Define the segments of the Pile body
            Dim n_pile As Integer ' counter

            n_pile = -1
            For Each item In Piles
                n_pile = n_pile + 1
                If item.MyPile.MyPile.DetectPath Is Nothing Then
                    item.MyPile.MyPile.DetectPath = New DetectionPath(nDesignSection, 1, n_pile, 0)   ' type=1 - pile
                End If

                ' A pile is drawn when its plan Y lies within ±ViewWidth/2 of the section line.
                ' Example: yView=0 and ViewWidth=4 include piles with Y from −2 to 2.
                If item.MyPile.MyPile.Y >= yView - DS.ViewWidth / 2 And item.MyPile.MyPile.Y <= yView + DS.ViewWidth / 2 Then
                    item.MyPile.MyPile.DetectPath.GenerateFromSupport(item.MyPile.MyPile, MyN, MyG, MyViewInfo, item.MyPile.MyPile.DetectPath, Xo, Yo, SCLLoad, DS)
                Else
                    item.MyPile.MyPile.DetectPath.GRP.Reset()
                End If
            Next

        End Sub

        ''' <summary>
        ''' Rebuilds the plan-view hit regions. The cap outline becomes one closed polygon in screen
        ''' coordinates, and each non-helical pile takes the outline stored in its DET entry.
        ''' </summary>
        Public Sub GenerateDetectionPathTopView(ByRef DSindex As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyN As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyViewInfo As ProjectInfoHelper.ProjectInfo2, ByRef DS As MOD_DesignSection.DesignSection, ByRef SCLLoad As Double)


            'Helix/Pile/Anchor detectin path plan view

            If Me.DetectPathPlan Is Nothing Then
                Me.DetectPathPlan = New DetectionPath(DSindex, 0, 0, 0) 'Type 0->pile cap, 1-> pile
            End If
            ' The existing path is cleared rather than replaced, so holders of DetectPathPlan keep
            ' the same object.
            Me.DetectPathPlan.GRP.Reset()


            'Generate pile cap detection path
            Dim PTX() As Double
            Dim PTY() As Double
            'Define the outline of the pile cap
            GeneratePathPTS(PTX, PTY, True, False)

            ' If no outline points are produced, there is nothing to hit-test and piles are left
            ' untouched.
            If PTX Is Nothing Then Exit Sub

            Dim gp As New GraphicsPath
            ' Starts at vertex 0. Each loop pass adds the edge to the next vertex and carries that
            ' vertex forward as the new start.
            Dim x1 As Integer = Xo + (PTX(0) - MyG.Xmin) * MyG.XScale
            Dim x2 As Integer
            Dim y1 As Integer = Yo + (MyG.Ymax - PTY(0)) * MyG.YScale
            Dim y2 As Integer

            For j = 1 To PTX.GetUpperBound(0)
                x2 = Xo + (PTX(j) - MyG.Xmin) * MyG.XScale
                y2 = Yo + (MyG.Ymax - PTY(j)) * MyG.YScale
                gp.AddLine(x1, y1, x2, y2)
                x1 = x2
                y1 = y2
            Next
            ' Closes the polygon from the last vertex back to vertex 0, since the outline here is
            ' not given a repeated end point.
            gp.CloseFigure()
            Me.DetectPathPlan.GRP.AddPath(gp, False)

            'Define the segments of the Pile body
            Dim npile As Integer ' counter
            npile = -1
            For Each item In Piles
                npile = npile + 1
                If item.MyPile.MyPile.DetectPathPlan Is Nothing Then
                    item.MyPile.MyPile.DetectPathPlan = New DetectionPath(nDesignSection, 2, npile, 0)   ' type=2 - pile plan drawing
                End If

                ' Non-helical piles have their plan path rebuilt from DET.Outline. Helical piles'
                ' plan paths are left as they are.
                If item.MyPile.MyPile.IsHelical = False Then
                    item.MyPile.MyPile.DetectPathPlan.GRP.Reset()
                    If Not item.DET.Outline Is Nothing Then
                        item.MyPile.MyPile.DetectPathPlan.GRP.AddPath(item.DET.Outline, False)
                    End If
                Else
                    If Not item.DET.Outline Is Nothing Then
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Returns the two outermost crossings of the cap outline along a line through the cap
        ''' centre at AngREF degrees. They are ordered so the first lies further back along that
        ''' direction. Returns Nothing when there are no crossings, and returns a single crossing
        ''' together with a copy of it.
        ''' </summary>
        Public Overloads Function ReturnMinMaxPTSatVector(ByRef AngREF As Double) As List(Of SlabReinforcement.SlabPoint)

            'In this function we have to compute the pts PTSATVECTOR to compute vertical line distance 
            'and then define if the column is opposite or just on one side

            Dim PTSATVECTOR As List(Of SlabReinforcement.SlabPoint)
            PTSATVECTOR = ReturnListOfInterectionsAlongLinePath(New NodeTools.NODE With {.X = Me.x, .Y = Me.y}, ToRadians(AngREF))
            If PTSATVECTOR.Count = 0 Then
                Return Nothing
            ElseIf PTSATVECTOR.Count = 1 Then
                PTSATVECTOR.Add(PTSATVECTOR(0).Clone)
                Return PTSATVECTOR
            End If

            'find the two farthest points
            Dim id1, id2 As Integer
            Dim MaxDist As Double
            Dim d As Double
            ' Compares every pair of points to find the farthest-apart pair. MaxDist starts at 0,
            ' and the strict greater-than keeps the first pair found when distances tie.
            For i = 0 To PTSATVECTOR.Count - 2
                For j = i + 1 To PTSATVECTOR.Count - 1
                    d = Node_DistancePlan(PTSATVECTOR(i), PTSATVECTOR(j))
                    If d > MaxDist Then
                        id1 = i
                        id2 = j
                        MaxDist = d
                    End If
                Next
            Next
            ' Puts the pair in list order before the direction check.
            If id2 < id1 Then SwapValues(id1, id2)

            'DO FINAL SORT ID1->Main direction or(MIN-Y)->(MAX,Y)
            Dim PTSATVECTORreverse As New List(Of SlabReinforcement.SlabPoint)
            PTSATVECTORreverse.Add(PTSATVECTOR(id1).Clone)
            PTSATVECTORreverse.Add(PTSATVECTOR(id2).Clone)
            Dim ang2 As Double = ToRadians(AngREF)

            Dim PTrotated As New List(Of SlabReinforcement.SlabPoint)
            PTrotated.Add(PTSATVECTOR(id1).Clone)
            PTrotated.Add(PTSATVECTOR(id2).Clone)
            If AngREF <> 0 Then
                ' Copies of the two points are rotated by −AngREF about the cap centre so the line
                ' lies along X. Their X offsets then give their order along the direction.
                Rotate_CoordinatesMult(PTrotated, Me.x, Me.y, -AngREF)
            End If

            ' Signed offsets along the line. Example at AngREF=0 with centre x=5: points at x=8
            ' and x=2 give DMIN=3 and DMAX=−3, so the pair is swapped and x=2 comes first.
            Dim DMIN As Double = (PTrotated(0).X - Me.x)
            Dim DMAX As Double = (PTrotated(1).X - Me.x)
            If DMIN <= DMAX Then
                Return PTSATVECTORreverse
            Else
                ' Swaps the two entries by inserting a clone of the second at the front and then
                ' removing the old second, which has moved to index 2.
                PTSATVECTORreverse.Insert(0, PTSATVECTORreverse(1).Clone)
                PTSATVECTORreverse.RemoveAt(2)
                Return PTSATVECTORreverse
            End If


        End Function

        ''' <summary>
        ''' Maps Shape codes 0–5 to display names; any other code yields "Not defined".
        ''' </summary>
        Public Function ReturnShapeDescription() As String
            Select Case Me.Shape
                Case 0
                    Return "Rectangular"
                Case 1
                    Return "Circular"
                Case 4
                    Return "Octagonal"
                Case 3
                    Return "Hexagonal"
                Case 2
                    Return "Triangular"
                Case 5
                    Return "User defined"
            End Select
            Return "Not defined"
        End Function

        ''' <summary>
        ''' Builds an 8-row input table with heading and unit columns followed by one column per
        ''' pile. Numeric values are rounded to 3 decimals and stored as strings.
        ''' </summary>
        Public Function GeneratePileInputTable(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String(,)

            Dim numberofColumns As Integer = Piles.Count
            Dim Output(7, numberofColumns + 1) As String

            Dim j As Integer
            j = 0
            Output(0, j) = "Pile"
            Output(1, j) = "Pile"
            Output(2, j) = "Pile"
            Output(3, j) = "Pile"
            Output(4, j) = "Local x"
            Output(5, j) = "Local y"
            Output(6, j) = "Local " & GREEK_ALPHA
            Output(7, j) = "Vertical " & GREEK_ALPHA

            j = 1
            Output(0, j) = "Number"
            Output(1, j) = "Name"
            Output(2, j) = "Section"
            Output(3, j) = "Length (" & MyI.UnitL & ")"
            Output(4, j) = "(" & MyI.UnitL & ")"
            Output(5, j) = "(" & MyI.UnitL & ")"
            Output(6, j) = "(deg)"
            Output(7, j) = "(deg)"

            For n = 0 To numberofColumns - 1
                j = j + 1
                ' Piles are numbered from 1 in the report.
                Output(0, j) = n + 1
                Output(1, j) = Piles(n).MyPile.MyPile.Name
                Output(2, j) = Piles(n).GetPileName
                Output(3, j) = Math.Round(Piles(n).MyPile.MyPile.GetLength(), 3)
                Output(4, j) = Math.Round(Piles(n).localX, 3)
                Output(5, j) = Math.Round(Piles(n).localY, 3)
                Output(6, j) = Math.Round(Piles(n).localROT, 3)
                Output(7, j) = Math.Round(Piles(n).MyPile.MyPile.Angle, 3)
            Next

            Return Output

        End Function


        ''' <summary>
        ''' Draws the plan view fitted to MyWidth × MyHeight. The outline's bounding box is padded
        ''' by Deltax: 5 units, or 1.5 when UnitSystem is above 1. The scale is the smaller of the
        ''' two axis ratios, so the whole cap fits without distortion. Example: a 40-wide, 20-high
        ''' padded box in 800×600 gives min(20, 30) = 20.
        ''' </summary>
        Public Sub DrawReportPlan(ByRef MyN As Integer, ByRef g As System.Drawing.Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef DS As MOD_DesignSection.DesignSection,
                Optional OptDrawMesh As Boolean = False, Optional MySlabFEMresults As Integer = 0, Optional LAT_RES As Integer = 0)


            Dim MyGraph As New GraphDrawing2.GraphSettings
            Dim NewScale As Double

            Dim Deltax As Double = 5
            If MOD_3D_Project.GeneralInfo.UnitSystem > 1 Then Deltax = 1.5
            Dim MyXvalues() As Double
            Dim Myyvalues() As Double
            GeneratePathPTS(MyXvalues, Myyvalues, True, False)

            MyGraph.Xmax = Array_FindMax(MyXvalues) + Deltax
            MyGraph.Xmin = Array_FindMin(MyXvalues) - Deltax
            MyGraph.Ymax = Array_FindMax(Myyvalues) + Deltax
            MyGraph.Ymin = Array_FindMin(Myyvalues) - Deltax

            ' The view is centred on the average of the outline vertices, not on the bounding-box
            ' midpoint.
            Dim x As Double = GetAverage(MyXvalues)
            Dim y As Double = GetAverage(Myyvalues)

            NewScale = Math.Min(MyWidth / (MyGraph.Xmax - MyGraph.Xmin), MyHeight / (MyGraph.Ymax - MyGraph.Ymin))


            MOD_Draw2DPlan.Plan_Scales(MyGraph, x, y, NewScale, MyWidth, MyHeight)
            DrawPlan(g, System.Drawing.Color.LightGray, MyN, MyGraph, 0, 0, NewScale, True, True, MOD_3D_Project.Project3D.GeneralInfo, OptDrawMesh, MySlabFEMresults, DS, LAT_RES,
                    False, False, False, 0, False, LateralPileDrawing.DrawingSettings.UseMetricUnits)
        End Sub
        ''' <summary>
        ''' Uses the same fitting as DrawReportPlan, but with a yellow fill and the strip,
        ''' reinforcement, result and name options passed through to DrawPlan.
        ''' </summary>
        Public Sub DrawReportPlanReinforcements(ByRef MyN As Integer, ByRef g As System.Drawing.Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef DS As MOD_DesignSection.DesignSection,
                Optional OptDrawMesh As Boolean = False, Optional MySlabFEMresults As Integer = 0, Optional LAT_RES As Integer = 0,
                                                Optional ShowStrips As Boolean = False, Optional ShowTopR As Boolean = False, Optional ShowBotR As Boolean = False, Optional SlabResultVis As Integer = 0, Optional ShowRnames As Boolean = False)

            Dim MyGraph As New GraphDrawing2.GraphSettings
            Dim NewScale As Double

            Dim Deltax As Double = 5
            If MOD_3D_Project.GeneralInfo.UnitSystem > 1 Then Deltax = 1.5
            Dim MyXvalues() As Double
            Dim Myyvalues() As Double
            GeneratePathPTS(MyXvalues, Myyvalues, True, False)

            MyGraph.Xmax = Array_FindMax(MyXvalues) + Deltax
            MyGraph.Xmin = Array_FindMin(MyXvalues) - Deltax
            MyGraph.Ymax = Array_FindMax(Myyvalues) + Deltax
            MyGraph.Ymin = Array_FindMin(Myyvalues) - Deltax

            Dim x As Double = GetAverage(MyXvalues)
            Dim y As Double = GetAverage(Myyvalues)

            NewScale = Math.Min(MyWidth / (MyGraph.Xmax - MyGraph.Xmin), MyHeight / (MyGraph.Ymax - MyGraph.Ymin))


            MOD_Draw2DPlan.Plan_Scales(MyGraph, x, y, NewScale, MyWidth, MyHeight)
            DrawPlan(g, System.Drawing.Color.LightYellow, MyN, MyGraph, 0, 0, NewScale, False, True, MOD_3D_Project.Project3D.GeneralInfo, OptDrawMesh, MySlabFEMresults, DS, LAT_RES,
                     ShowStrips, ShowBotR, ShowTopR, SlabResultVis, ShowRnames,
                     LateralPileDrawing.DrawingSettings.UseMetricUnits
                     )
        End Sub

        ''' <summary>
        ''' Draws the side elevation of the section midway between yMin and yMax, then overlays
        ''' lateral results and axial reactions when stage MyN is active.
        ''' </summary>
        Public Sub DrawReportSideView(ByRef MyN As Integer, ByRef g As System.Drawing.Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef yMin As Double, ByRef yMax As Double, ByRef DS As MOD_DesignSection.DesignSection, ByRef MyDrawResults() As Boolean, ByVal OptShowYY As Boolean)

            Dim MyI As ProjectInfoHelper.ProjectInfo2 = DS.ProjectInfo
            Dim Myg As GraphDrawing2.GraphSettings
            Dim Xmin As Double 'Left
            Dim Xmax As Double ' Right
            Dim xc As Integer
            Dim yc As Integer
            Dim IsComb As Boolean


            'Define X Extent
            '************Find the pile cap extends
            Dim ListX As New List(Of Double)
            ListX = ReturnListOfIntersectsAtY(0.5 * (yMin + yMax))

            If ListX.Count = 0 Then Exit Sub

            ' The crossings are already sorted, so the first and last give the cap's left and
            ' right limits. The swap is only a guard.
            Xmin = ListX(0)
            Xmax = ListX(ListX.Count - 1)
            If Xmin > Xmax Then
                Dim tmp As Double
                tmp = Xmin
                Xmin = Xmax
                Xmax = tmp
            End If


            'Define X extent
            Myg.Xmin = Xmin - Math.Max(Me.T, 1) * 2
            Myg.Xmax = Xmax + Math.Max(Me.T, 1) * 2


            'Define Y extent
            Myg.Ymax = Me.z + Math.Max(Me.T * 3, Me.T + Me.L * 2)
            Myg.Ymin = Me.z

            For Each item In Piles
                ' The lowest drawn level is the deepest pile tip (z − pile length), then a further
                ' 3T below.
                Myg.Ymin = Math.Min(Myg.Ymin, Me.z - item.MyPile.MyPile.GetLength)
            Next
            Myg.Ymin = Myg.Ymin - Me.T * 3
            '*************************************************

            Myg.XScale = MyWidth / (Myg.Xmax - Myg.Xmin)
            ' X and Y are scaled separately so the drawing fills the box; the elevation is not
            ' kept to a uniform scale.
            Myg.YScale = MyHeight / (Myg.Ymax - Myg.Ymin)
            Myg.DrawCurve = True


            Draw(g, Myg, MyN, xc, yc, MyI, True, yMin, yMax, True, DS)

            ' Results are overlaid only when stage MyN is active for this footing.
            If Me.IsActive(MyN) Then
                IsComb = True
                'draw resutls FOR PILE CAP
                Dim LIST_PILES_PLAN_VIEW As New List(Of GraphDrawing2.GraphSettings)
                Dim LIST_ANGLES_PLAN_VIEW As New List(Of Integer)
                ' The inset shape is one tenth of the drawing width and half as tall.
                Dim Shapex As Integer = (MyWidth / 10)
                Dim Shapey As Integer = (Shapex / 2)
                ' OPTION : Draw Helical pile results
                Dim MyLog As Integer = 0
                ' OptShowYY is passed to the results drawing as the flag value 1.
                If OptShowYY Then MyLog = 1
                LateralPileDrawing.DrawingSettings.DrawLateralAnalysisResultsPileCapBase(g, MyN, MyDrawResults, Myg, xc, yc, Shapex, Shapey, Me, LIST_PILES_PLAN_VIEW, LIST_ANGLES_PLAN_VIEW, yMin, yMax, MyLog)
                ' Result flag 26 switches on the axial reaction arrows, which are drawn at a scale
                ' worked out from the design section and graph settings.
                If MyDrawResults(26) And IsComb = True Then
                    Dim SCLLoad As Double = LateralPileDrawing.DrawingSettings.DetermineLoadDrawingScale(DS, MyN, Myg)
                    LateralPileDrawing.DrawingSettings.DrawAxialLoadReaction(g, MyN, Myg, xc, yc, Me, SCLLoad, yMin, yMax)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Builds a load table with one column per stage index from 0 to the upper bound of
        ''' IsActive. Forces are rounded to RoundF and moments to RoundM. Inactive stages show "No"
        ''' and "N/A".
        ''' </summary>
        Public Function GenerateSingleLoadSummary(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String(,)

            ' The upper bound is used, not the count, so the last stage is included. The +2 leaves
            ' room for the heading and unit columns.
            Dim numberofColumns As Integer = Me.IsActive.GetUpperBound(0)
            Dim a(7, numberofColumns + 2) As String


            a(0, 0) = "Stage"
            a(0, 1) = "Number"

            a(1, 0) = "Load is"
            a(1, 1) = "Active"

            a(2, 0) = "Axial load"
            a(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"

            a(3, 0) = "F.xx"
            a(3, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"

            a(4, 0) = "F.yy"
            a(4, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"

            a(5, 0) = "M.xx"
            a(5, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"

            a(6, 0) = "M.yy"
            a(6, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"

            a(7, 0) = "T"
            a(7, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"


            Dim i, j As Integer

            For i = 0 To numberofColumns
                j = i + 2
                ' Stages are labelled from 0 here, while piles in GeneratePileInputTable are
                ' numbered from 1.
                a(0, j) = CStr(i)
                If Me.IsActive(i) Then
                    a(1, j) = "Yes"
                    a(2, j) = Math.Round(Me.P(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    a(3, j) = Math.Round(Me.Vx(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    a(4, j) = Math.Round(Me.Vy(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    a(5, j) = Math.Round(Me.Mx(i), MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                    a(6, j) = Math.Round(Me.Myy(i), MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                    a(7, j) = Math.Round(Me.Torsion(i), MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                Else
                    a(1, j) = "No"
                    a(2, j) = "N/A"
                    a(3, j) = "N/A"
                    a(4, j) = "N/A"
                    a(5, j) = "N/A"
                    a(6, j) = "N/A"
                    a(7, j) = "N/A"
                End If
            Next

            Return a

        End Function

        ''' <summary>
        ''' Builds a 9-row results table for stage MyN with one column per pile, or returns Nothing
        ''' when there are no piles.
        ''' </summary>
        Public Function GeneratePileStageSummary(ByRef MyN As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String(,)

            Dim numberofColumns As Integer = Me.Piles.Count - 1

            If numberofColumns < 0 Then Return Nothing
            Dim a(8, numberofColumns + 2) As String

            Dim i As Integer
            i = 0
            a(0, i) = "Pile"
            a(1, i) = "Axial"
            a(2, i) = "Fxx"
            a(3, i) = "Fyy"
            a(4, i) = "Mmax.xx"
            a(5, i) = "Mmax.yy"
            a(6, i) = GREEK_DELTA & "z"
            a(7, i) = GREEK_DELTA & "x"
            a(8, i) = GREEK_DELTA & "y"

            i = i + 1

            a(0, i) = "Name"
            a(1, i) = "(" & MyI.UnitF & ")"
            a(2, i) = "(" & MyI.UnitF & ")"
            a(3, i) = "(" & MyI.UnitF & ")"
            a(4, i) = "(" & MyI.UnitM & ")"
            a(5, i) = "(" & MyI.UnitM & ")"
            a(6, i) = "(" & MyI.UnitD & ")"
            a(7, i) = "(" & MyI.UnitD & ")"
            a(8, i) = "(" & MyI.UnitD & ")"

            For j = 0 To numberofColumns
                i = i + 1

                a(0, i) = Me.Piles(j).MyPile.MyPile.Name
                ' axial Load
                If Math.Abs(Me.Piles(j).MyPile.MyRes.Fx(MyN)) >= Math.Abs(Me.Piles(j).MyPile.MyRes.FxTension(MyN)) Then
                    ' The axial row shows whichever of Fx and FxTension has the larger magnitude,
                    ' keeping its sign; a tie goes to Fx. Example: Fx=−12 and FxTension=15 give
                    ' 15.
                    a(1, i) = Math.Round(Me.Piles(j).MyPile.MyRes.Fx(MyN), MyI.RoundF)
                Else
                    a(1, i) = Math.Round(Me.Piles(j).MyPile.MyRes.FxTension(MyN), MyI.RoundF)
                End If

                ' Fxx
                a(2, i) = Math.Round(Me.Piles(j).MyPile.MyRes.StressPoints(MyN).PYpileRES(0).VBOT_XX, MyI.RoundF)
                ' Fyy
                a(3, i) = Math.Round(Me.Piles(j).MyPile.MyRes.StressPoints(MyN).PYpileRES(0).VBOT_YY, MyI.RoundF)
                ' mx,my,T
                a(4, i) = Math.Round(Me.Piles(j).MyPile.MyRes.StressPoints(MyN).Mxmax, MyI.RoundF)
                a(5, i) = Math.Round(Me.Piles(j).MyPile.MyRes.StressPoints(MyN).Mymax, MyI.RoundF)
                ' displacement z,x,y
                a(6, i) = Math.Round(Me.Piles(j).MyPile.MyRes.StressPoints(MyN).PYpileRES(0).DZ, MyI.RoundDX)
                ' Displacement rows 6–8, like the shear rows 2–3, read element 0 of the stage's
                ' PYpileRES and use the displacement rounding RoundDX.
                a(7, i) = Math.Round(Me.Piles(j).MyPile.MyRes.StressPoints(MyN).PYpileRES(0).DX, MyI.RoundDX)
                a(8, i) = Math.Round(Me.Piles(j).MyPile.MyRes.StressPoints(MyN).PYpileRES(0).DY, MyI.RoundDX)

            Next


            Return a


        End Function


        ''' <summary>
        ''' Builds a 7-row table for stage MyN of each pile's predicted group values: side, end
        ''' bearing, and the two lateral directions. It also lists the free and total lengths, all
        ''' rounded to 3 decimals. Returns Nothing when there are no piles.
        ''' </summary>
        Public Function GeneratePileStageGroupFactorSummary(ByRef MyN As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String(,)

            Dim numberofColumns As Integer = Me.Piles.Count - 1

            If numberofColumns < 0 Then Return Nothing
            ' Rows 0–6 hold the pile name, the four predicted values and the two lengths. Columns
            ' 0 and 1 hold headings.
            Dim a(6, numberofColumns + 2) As String

            Dim i As Integer
            i = 0
            a(0, i) = "Pile"
            a(1, i) = "Axial Side"
            a(2, i) = "End Bearing"
            a(3, i) = "Lateral"
            a(4, i) = "Lateral"
            a(5, i) = "Lfree"
            a(6, i) = "Ltotal"

            i = i + 1

            a(0, i) = "Name"
            a(1, i) = "Pred.side"
            a(2, i) = "Pred.b"
            a(3, i) = "Pxx"
            a(4, i) = "Pyy"
            a(5, i) = "(" & MyI.UnitL & ")"
            a(6, i) = "(" & MyI.UnitL & ")"

            For j = 0 To numberofColumns
                i = i + 1

                a(0, i) = Me.Piles(j).MyPile.MyPile.Name
                'Predicted pile side load
                a(1, i) = Math.Round(Me.Piles(j).MyPile.MyRes.Pz_Group.Pred(MyN), 3)
                'Predicted Axial End-bearing
                a(2, i) = Math.Round(Me.Piles(j).MyPile.MyRes.Pz_Bearing_Group.Pred(MyN), 3)
                'Predicted Lateral Resistance- Monotonic Direction
                a(3, i) = Math.Round(Me.Piles(j).MyPile.MyRes.Px_Group.Pred(MyN), 3)
                'Predicted Lateral Resistance- Cyclic Direction
                a(4, i) = Math.Round(Me.Piles(j).MyPile.MyRes.Py_Group.Pred(MyN), 3)
                'Lfree
                a(5, i) = Math.Round(Me.Piles(j).MyPile.Lfree, 3)
                'Ltotal
                a(6, i) = Math.Round(Me.Piles(j).MyPile.MyPile.GetLength, 3)
            Next


            Return a


        End Function

    End Class
End Module
