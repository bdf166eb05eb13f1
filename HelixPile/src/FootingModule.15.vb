Imports System.Drawing.Drawing2D

Partial Friend Module FootingModule

    Partial Public Class Footing


        Public Sub GetPositiveLoadingDirections(ByRef ar0 As Int32, ByRef cg0 As SummaryTableBuilder.DesignSection, ByRef bo0 As Int32, ByRef ad0 As Int32, ByRef ao0 As Int32)
            ' This early sign is replaced by the final axial check at the end of the method.
            If GetLoadAxial(ar0, False) < 0 Then
                bo0 = -1
            End If
            ' Load groups are recalculated for all stages before the X and Y sums read them.
            If LoadType = 1 Then
                Dim lg1 As Loads.LoadGroup
                For Each lg1 In MyLoads
                    lg1.CalculateAllLoadsAllStages(cg0, -1)
                Next
            End If
            Dim an0 As Double = 0
            Dim ap0 As Double = 0
            ' A failure while summing X, including the side-wall term, counts as zero, which
            ' yields the direction +1.
            Try
                an0 = GetLoadX(ar0, True)
            Catch ex As Exception
                an0 = 0
            End Try
            ' Zero counts as positive, so each flag is always either 1 or -1.
            If an0 >= 0 Then
                ad0 = 1
            Else
                ad0 = -1
            End If
            Try
                ap0 = GetLoadY(ar0, True)
            Catch ex As Exception
                ap0 = 0
            End Try
            If ap0 >= 0 Then
                ao0 = 1
            Else
                ao0 = -1
            End If
            ' The axial sign leaves out side-wall loads, unlike the X and Y signs.
            If GetLoadAxial(ar0, False) >= 0 Then
                bo0 = 1
            Else
                bo0 = -1
            End If
        End Sub
        ''' <summary>
        ''' An exception in any group ends the loop and is discarded, so groups after the failing
        ''' one are not recalculated.
        ''' </summary>
        Public Sub CalculateAllLoads(ByRef cg0 As SummaryTableBuilder.DesignSection)
            Try

                Dim lg1 As Loads.LoadGroup
                For Each lg1 In MyLoads
                    lg1.CalculateAllLoadsAllStages(cg0, -1)
                Next
            Catch ex As Exception

            End Try
        End Sub
        ' this funciotn should generate pathe points for outer perimter
        Public Sub GeneratePathPTS(ByRef X6() As Double, ByRef Y6() As Double, ByVal AC2grids As Boolean, Optional ACID2 As Boolean = False)
            ' Shape codes select the outline. 0 is a rectangle, 1 an 81-point circle and 2 a
            ' triangle or six-point outline. 3 has six points, 4 has eight points, and 5 takes the
            ' user perimeter. Points are relative to the footing centre unless AC2grids is set.
            ' Any other shape leaves the arrays unset, which some callers test for.
            Select Case Shape

                Case 0

                    ' Corners run (-w/2,-h/2), (-w/2,h/2), (w/2,h/2), (w/2,-h/2) without repeating
                    ' the first.
                    ReDim X6(3)
                    ReDim Y6(3)
                    X6(0) = -BaseWidthX / 2
                    X6(1) = X6(0)
                    X6(2) = BaseWidthX / 2
                    X6(3) = X6(2)
                    Y6(0) = -BaseWidthY / 2
                    Y6(1) = BaseWidthY / 2
                    Y6(2) = Y6(1)
                    Y6(3) = Y6(0)
                Case 1
                    ' Points 0 to 80 give 81 points spaced 2π/81 apart, starting at (-Radius, 0).
                    ' The last point stops one step short of the first.
                    Dim npts1 As Integer = 80

                    ReDim Y6(npts1)
                    ReDim X6(npts1)
                    Dim al11 As Double
                    For n1 As Integer = 0 To npts1
                        al11 = (n1 * 2 * Math.PI) / (npts1 + 1)
                        X6(n1) = -Radius * Math.Cos(al11)
                        Y6(n1) = Radius * Math.Sin(al11)
                    Next
                Case 2
                    ' The vertices (-W/3, ±H/2) and (2W/3, 0) put the triangle's centroid at the
                    ' origin, because the x values average (-W/3 - W/3 + 2W/3)/3 = 0.
                    If Eccentricity = 0 Then
                        ReDim X6(2)
                        ReDim Y6(2)
                        X6(0) = -BaseWidthX / 3
                        X6(1) = X6(0)
                        X6(2) = BaseWidthX * 2 / 3
                        Y6(0) = -BaseWidthY / 2
                        Y6(1) = BaseWidthY / 2
                        Y6(2) = 0
                    Else
                        ' Example with W = 3, H = 2 and Eccentricity 0.5: X = -1, -0.5, 2, 2,
                        ' -0.5, -1 and Y = 1, 1, 0.25, -0.25, -1, -1.
                        ReDim X6(5)
                        ReDim Y6(5)

                        X6(0) = -BaseWidthX / 3
                        X6(1) = X6(0) + Eccentricity
                        X6(2) = BaseWidthX * 2 / 3
                        X6(3) = X6(2)
                        X6(4) = X6(1)
                        X6(5) = X6(0)
                        Y6(0) = BaseWidthY / 2
                        Y6(1) = BaseWidthY / 2
                        Y6(2) = Eccentricity / 2
                        Y6(3) = -Eccentricity / 2
                        Y6(4) = -Y6(1)
                        Y6(5) = Y6(4)
                    End If
                Case 3
                    ' Six points at 60° steps starting at (-Radius, 0). Case 4 uses eight points
                    ' at 45° steps.
                    Dim npts1 As Integer = 5

                    ReDim Y6(npts1)
                    ReDim X6(npts1)
                    Dim al11 As Double
                    For n1 As Integer = 0 To npts1
                        al11 = (n1 * 2 * Math.PI) / (npts1 + 1)
                        X6(n1) = -Radius * Math.Cos(al11)
                        Y6(n1) = Radius * Math.Sin(al11)
                    Next
                Case 4
                    Dim npts1 As Integer = 7

                    ReDim Y6(npts1)
                    ReDim X6(npts1)
                    Dim al11 As Double
                    For n1 As Integer = 0 To npts1
                        al11 = (n1 * 2 * Math.PI) / (npts1 + 1)
                        X6(n1) = -Radius * Math.Cos(al11)
                        Y6(n1) = Radius * Math.Sin(al11)
                    Next
                Case 5
                    ' Copies the user points as they are, so UserPerimeter must be set for this
                    ' shape.
                    Dim npts1 As Integer = UserPerimeter.Points.Count() - 1
                    ReDim X6(npts1)
                    ReDim Y6(npts1)
                    For n1 As Integer = 0 To npts1
                        X6(n1) = UserPerimeter.Points(n1).X
                        Y6(n1) = UserPerimeter.Points(n1).Y
                    Next
            End Select
            ' Appends the first point only when the outline is not already closed, so a rectangle
            ' goes from 4 to 5 points.
            If ACID2 = True Then
                Dim i2 As Int32 = X6.GetUpperBound(0)
                If X6(0) <> X6(i2) Or Y6(i2) <> Y6(0) Then
                    i2 += 1
                    ReDim Preserve X6(i2)
                    ReDim Preserve Y6(i2)
                    X6(i2) = X6(0)
                    Y6(i2) = Y6(0)
                End If
            End If
            ' Rotation about the origin by THETA must come before the shift to the centre, so that
            ' the result is in global coordinates.
            If AC2grids AndAlso X6 IsNot Nothing Then
                Rotate_CoordinatesMult(X6, Y6, 0, 0, ToRadians(THETA))
                Move_Coordinates(X6, Y6, CenterX, CenterY)
            End If
        End Sub
        ' Retruns Footing xmin Value
        Public Function ReturnMinX() As Double
            Dim XF1() As Double
            Dim YF1() As Double
            ' The minimum and maximum are taken from the global, rotated outline.
            GeneratePathPTS(XF1, YF1, True, False)
            ReturnMinX = Array_FindMin(XF1)
        End Function
        ' Retruns Footing xmax Value
        Public Function ReturnMaxX() As Double
            Dim XF1() As Double
            Dim YF1() As Double
            GeneratePathPTS(XF1, YF1, True, False)
            ReturnMaxX = Array_FindMax(XF1)
        End Function
        ' Retruns Footing area
        Public Function ReturnPlanArea(ByVal ReduceAreaByPileArea As Boolean, ByRef GF1 As CountryLookup.ProjectModel) As Double
            Dim XF1() As Double
            Dim YF1() As Double
            ' Uses the local outline; rotation and translation would not change the area anyway.
            GeneratePathPTS(XF1, YF1, False, False)

            ReturnPlanArea = Region_Area(XF1, YF1, True)
            If ReduceAreaByPileArea = True Then
                ReturnPlanArea = ReturnPlanArea - TotalPileArea(GF1)
            End If
            ' Removing pile areas can drive the value negative, so it is floored at 0.
            ReturnPlanArea = Math.Max(ReturnPlanArea, 0)
        End Function
        ' retruns total area of piles in this footing
        Public Function TotalPileArea(ByRef GF1 As CountryLookup.ProjectModel) As Double
            Dim fd3 As FootingPile
            For Each fd3 In Piles
                ' With no piles the sum keeps its default of 0, so ReturnPlanArea is not reduced.
                TotalPileArea += fd3.Element.MyPile.GetDiameterBasic(0, GF1.GeneralInfo) * Math.PI / 4
            Next
        End Function
        ' retruns hte global coordinate of a node on the footing plan point is either a load group or anything else
        Public Function GetLoadGroupPlanCoordianate(ByRef lg3 As Loads.LoadGroup) As SlabReinforcement.SlabPoint
            ' Maps the group's local X and Y to global coordinates with the same rotate-then-shift
            ' order as ResetPileXYZ. For example, THETA 0, centre (10,5) and group (1,2) give
            ' (11,7).
            GetLoadGroupPlanCoordianate = New SlabReinforcement.SlabPoint
            GetLoadGroupPlanCoordianate.X = lg3.X
            GetLoadGroupPlanCoordianate.Y = lg3.Y
            If THETA <> 0 Then
                Rotate_Coordinates(GetLoadGroupPlanCoordianate.X, GetLoadGroupPlanCoordianate.Y, 0, 0, ToRadians(THETA))
            End If
            GetLoadGroupPlanCoordianate.X += CenterX
            GetLoadGroupPlanCoordianate.Y += CenterY
        End Function

        ''' <summary>
        ''' Intersects the global outline with a horizontal segment at YBar that runs from CenterX -
        ''' 314 to CenterX + 236. It returns the distinct crossing x values in ascending order, so
        ''' consecutive pairs bound the solid slices used by the side view.
        ''' </summary>
        Public Function ReturnListOfIntersectsAtY(ByRef YBar As Double) As List(Of Double)
            Dim xF1() As Double
            Dim yF1() As Double
            ReturnListOfIntersectsAtY = New List(Of Double)
            ' The outline arrives already closed by ACID2, and the first point is appended once
            ' more below.
            GeneratePathPTS(xF1, yF1, True, True)
            Dim npts0 As Int32 = xF1.Count()
            ReDim Preserve xF1(npts0)
            ReDim Preserve yF1(npts0)
            xF1(npts0) = xF1(0)
            yF1(npts0) = yF1(0)
            Dim Xresults() As Double
            Dim Yresults() As Double
            Path_Segment_Intersect_List(xF1, yF1, CenterX - 314, YBar, CenterX + 236, YBar, Xresults, Yresults)

            ReturnListOfIntersectsAtY.AddRange(Xresults)
            If Xresults.Count() > 1 Then
                ' Walking from the end means each RemoveAt only shifts entries already visited.
                ' The indices below n therefore stay aligned between Xresults and the list.
                For n = Xresults.Count() - 1 To 1 Step -1
                    If Math.Round(Xresults(n), 6) = Math.Round(Xresults(n - 1), 6) And Math.Round(Yresults(n), 6) = Math.Round(Yresults(n - 1), 6) Then
                        ReturnListOfIntersectsAtY.RemoveAt(n)
                    End If
                Next
                ' Drops any remaining repeated x values that were not adjacent, then sorts so the
                ' entries pair up as entry and exit points.
                ListRemoveDuplicates(ReturnListOfIntersectsAtY)
                If ReturnListOfIntersectsAtY.Count() > 1 Then ReturnListOfIntersectsAtY.Sort()
            End If

        End Function
        ' this functions returns a  list of interesction points betwwen a footing plan and any poitn and direction 
        Public Function ReturnListOfInterectionsAlongLinePath(ByRef P7 As NodeTools.Node, ByRef A8 As Double) As List(Of SlabReinforcement.SlabPoint)
            ' Builds a line through P7 that runs 314 each way along A8, which is in radians
            ' because it goes straight into Math.Cos and Math.Sin. The open global outline is
            ' intersected with this line. Neighbouring hits that agree to 3 decimals are collapsed
            ' into one.
            Dim IntersectionPoints As New List(Of SlabReinforcement.SlabPoint)
            Dim FDpolygonPTSX() As Double
            Dim FDpolygonPTSY() As Double
            Dim npts1 As Int32

            GeneratePathPTS(FDpolygonPTSX, FDpolygonPTSY, True, False)
            npts1 = FDpolygonPTSX.Count()
            Dim lf As Double = 314
            Dim i4 = P7.X - (lf * Math.Cos(A8))
            Dim v1 = P7.Y - (lf * Math.Sin(A8))
            Dim v5 = P7.X + (lf * Math.Cos(A8))
            Dim v7 = P7.Y + (lf * Math.Sin(A8))
            Path_Segment_Intersect_List(FDpolygonPTSX, FDpolygonPTSY, i4, v1, v5, v7, IntersectionPoints)
            If IntersectionPoints.Count() > 1 Then
                For i5 = IntersectionPoints.Count() - 2 To 1 Step -1
                    If Math.Round(IntersectionPoints(i5).X, 3) = Math.Round(IntersectionPoints(i5 - 1).X, 3) AndAlso Math.Round(IntersectionPoints(i5).Y, 3) = Math.Round(IntersectionPoints(i5 - 1).Y, 3) Then
                        IntersectionPoints.RemoveAt(i5)
                    End If
                Next
            End If
            Return IntersectionPoints
        End Function
        ''' <summary>
        ''' Each entry is copied into a newly constructed Footing, so the returned list holds none
        ''' of the instances in bs0.
        ''' </summary>
        Public Shared Function CloneList(ByRef bs0 As List(Of Footing)) As List(Of Footing)
            CloneList = New List(Of Footing)
            Dim i1 As Footing
            For Each i1 In bs0
                Dim bs1 As New Footing(False)
                i1.Copy(bs1, True, False)
                CloneList.Add(bs1)
            Next
        End Function
        ''' <summary>
        ''' Rebuilds the side-view hit path at YBar. Each pair of slice x values becomes a rectangle
        ''' spanning BaseElevation+Thickness to BaseElevation in screen units, where screen x = im2
        ''' + (x - Xmin)·XScale. For example, Xmin 0, XScale 10, im2 50 and x 3 give 80. Piles are
        ''' mapped only when at least one slice exists.
        ''' </summary>
        Public Sub GenerateDetectionPathSideView(ByRef fa1 As Int32, ByRef YBar As Double, ByRef DR1 As GraphDrawing2.GraphSettings, ByVal ViewFlag As Int32, ByVal im2 As Int32, ByVal iLL As Int32, ByRef GF1 As ProjectInfoHelper.ProjectInfo2, ByRef Elev1 As SummaryTableBuilder.DesignSection, ByRef np1 As Double)
            If DetectionSideView Is Nothing Then DetectionSideView = New PathDetection.PathShape(fa1, 0, 0, 0)
            DetectionSideView.Path.Reset()
            ' generateing footing path
            Dim FoundationslicesList As New List(Of Double)
            FoundationslicesList = ReturnListOfIntersectsAtY(YBar)
            Dim bl4, bl5 As Int32
            Dim GPfooting As GraphicsPath
            If FoundationslicesList.Count <> 0 Then
                bl4 = (iLL + (DR1.Ymax - (BaseElevation + Thickness)) * DR1.YScale)
                bl5 = (iLL + (DR1.Ymax - BaseElevation) * DR1.YScale)

                GPfooting = New GraphicsPath
                ' Stepping by 2 pairs each entry with its exit; with an odd count the last value
                ' is left unpaired.
                For intr4 = 0 To FoundationslicesList.Count - 2 Step 2
                    Dim GPfootingPart As New GraphicsPath
                    Dim LOC41 As Int32 = (im2 + (FoundationslicesList(intr4) - DR1.Xmin) * DR1.XScale)
                    Dim LOC42 As Int32 = (im2 + (FoundationslicesList(intr4 + 1) - DR1.Xmin) * DR1.XScale)
                    GPfootingPart.AddLine(LOC41, bl4, LOC42, bl4)
                    GPfootingPart.AddLine(LOC42, bl4, LOC42, bl5)
                    GPfootingPart.AddLine(LOC42, bl5, LOC41, bl5)
                    GPfootingPart.CloseFigure()
                    GPfooting.AddPath(GPfootingPart, False)
                Next
                DetectionSideView.Path.AddPath(GPfooting, False)

                Dim fd3 = -1

                For Each FD4 As FootingPile In Piles
                    fd3 += 1

                    ' Each pile's shape is created on first use and is tagged with the pile's
                    ' position in Piles.
                    If FD4.Element.MyPile.Details Is Nothing Then FD4.Element.MyPile.Details = New PathDetection.PathShape(UnitConversions.SelectedLoadCase, 1, fd3, 0)

                    ' Piles whose global Y lies within half the view width of YBar, ends included,
                    ' get a fresh outline; all others have their path cleared.
                    If FD4.Element.MyPile.Y >= YBar - Elev1.ViewWidth / 2 And FD4.Element.MyPile.Y <= YBar + Elev1.ViewWidth / 2 Then
                        'Start Maping Piles
                        FD4.Element.MyPile.Details.GenerateFromSupport(FD4.Element.MyPile, ViewFlag, DR1, GF1, FD4.Element.MyPile.Details, im2, iLL, np1, Elev1)
                    Else
                        FD4.Element.MyPile.Details.Path.Reset()
                    End If
                Next

            End If
        End Sub
        ''' <summary>
        ''' Rebuilds the top-view hit path by chaining the global outline vertices in screen units
        ''' and closing the figure. Non-helical piles then get their bottom-end path refilled from
        ''' the concrete section outline. Helical piles keep whatever bottom-end path they already
        ''' had.
        ''' </summary>
        Public Sub GenerateDetectionPathTopView(ByRef fa1 As Integer, ByRef sf1 As GraphDrawing2.GraphSettings, ByVal ViewFlag As Int32, ByVal im2 As Int32, ByVal iLL As Int32, ByRef GF1 As ProjectInfoHelper.ProjectInfo2, ByRef Elev1 As SummaryTableBuilder.DesignSection, ByRef np1 As Double)
            If BaseSoil Is Nothing Then BaseSoil = New PathDetection.PathShape(fa1, 0, 0, 0)
            BaseSoil.Path.Reset()


            Dim FDpolygonPTSX() As Double
            Dim FDpolygonPTSY() As Double
            Dim bl4, bl5, bl2, bl3 As Int32
            Dim GPfooting As GraphicsPath
            GeneratePathPTS(FDpolygonPTSX, FDpolygonPTSY, True, False)
            ' An unrecognised shape leaves the arrays unset, so nothing is drawn.
            If FDpolygonPTSX Is Nothing Then Return
            GPfooting = New GraphicsPath
            bl4 = (im2 + (FDpolygonPTSX(0) - sf1.Xmin) * sf1.XScale)
            bl5 = (iLL + (sf1.Ymax - FDpolygonPTSY(0)) * sf1.YScale)
            For intr4 = 1 To FDpolygonPTSX.GetUpperBound(0)
                bl2 = (im2 + (FDpolygonPTSX(intr4) - sf1.Xmin) * sf1.XScale)
                bl3 = (iLL + (sf1.Ymax - FDpolygonPTSY(intr4)) * sf1.YScale)
                GPfooting.AddLine(bl4, bl5, bl2, bl3)
                bl4 = bl2
                bl5 = bl3
            Next
            GPfooting.CloseFigure()
            BaseSoil.Path.AddPath(GPfooting, False)
            Dim fd3 As Int32 = -1
            For Each FD4 As FootingPile In Piles
                fd3 = fd3 + 1
                If FD4.Element.MyPile.BottomEnd Is Nothing Then FD4.Element.MyPile.BottomEnd = New PathDetection.PathShape(UnitConversions.SelectedLoadCase, 2, fd3, 0)

                If Not FD4.Element.MyPile.IsHelical Then

                    FD4.Element.MyPile.BottomEnd.Path.Reset()
                    If Not FD4.ConcreteSectionDrawer.Outline Is Nothing Then FD4.Element.MyPile.BottomEnd.Path.AddPath(FD4.ConcreteSectionDrawer.Outline, False)
                End If
            Next


        End Sub

        ''' <summary>
        ''' AC0 is in degrees. Returns the two outline hits farthest apart on the line through the
        ''' centre, or Nothing when there are no hits. A single hit is returned together with a
        ''' clone of itself. If all hits coincide, MaxDistance stays 0 and both entries are hit 0.
        ''' </summary>
        Public Function ReturnMinMaxPTSatVector(ByRef AC0 As Double) As List(Of SlabReinforcement.SlabPoint)
            Dim Mult1 As Double
            Dim MaxDistance As Double
            Dim m1, n1 As Int32
            Dim ResultSet1 As List(Of SlabReinforcement.SlabPoint)
            Dim ResultSet2 As List(Of SlabReinforcement.SlabPoint)
            Dim p7_ As New NodeTools.Node(False)
            p7_.X = CenterX
            p7_.Y = CenterY
            Dim a8 As Double = ToRadians(AC0)
            ResultSet1 = ReturnListOfInterectionsAlongLinePath(p7_, a8)
            If ResultSet1.Count() = 0 Then Return Nothing
            If ResultSet1.Count() = 1 Then
                ResultSet1.Add(ResultSet1(0).Clone)
                Return ResultSet1
            End If
            ' Compares every pair of hits by plan distance to find the widest span.
            For ig1 = 0 To ResultSet1.Count() - 2
                For jg1 = ig1 + 1 To ResultSet1.Count() - 1
                    Mult1 = Node_DistancePlan(ResultSet1(ig1), ResultSet1(jg1))
                    If Mult1 > MaxDistance Then
                        m1 = ig1
                        n1 = jg1
                        MaxDistance = Mult1

                    End If
                Next
            Next
            If n1 < m1 Then SwapValues(m1, n1)
            ResultSet2 = New List(Of SlabReinforcement.SlabPoint)
            ResultSet2.Add(ResultSet1(m1).Clone())
            ResultSet2.Add(ResultSet1(n1).Clone())
            a8 = ToRadians(AC0)
            Dim ResultSet3 As New List(Of SlabReinforcement.SlabPoint)
            ResultSet3.Add(ResultSet1(m1).Clone())
            ResultSet3.Add(ResultSet1(n1).Clone)
            ' Rotates copies of the pair by -AC0 about the centre. The point with the smaller
            ' resulting x offset is placed first.
            If AC0 <> 0 Then
                Rotate_CoordinatesMult(ResultSet3, CenterX, CenterY, -AC0)
            End If
            Dim x1 As Double = ResultSet3(0).X - CenterX
            Dim x2 As Double = ResultSet3(1).X - CenterX
            If x1 <= x2 Then
                Return ResultSet2
            Else
                ' Swaps the order by inserting a clone of the second point at the front and
                ' removing the old second, which now sits at index 2.
                ResultSet2.Insert(0, ResultSet2(1).Clone())
                ResultSet2.RemoveAt(2)
                Return ResultSet2
            End If
        End Function
        ''' <summary>
        ''' Returns "" for shape codes other than 0 to 5.
        ''' </summary>
        Function ReturnShapeDescription() As String
            ReturnShapeDescription = ""
            Select Case Shape

                Case 0
                    ReturnShapeDescription = "Fixed Rectangle"
                Case 1
                    ReturnShapeDescription = "Free Rectangle"
                Case 4
                    ReturnShapeDescription = "Freehand"
                Case 3
                    ReturnShapeDescription = "Free Circle"
                Case 2
                    ReturnShapeDescription = "Fixed Circle"
                Case 5
                    ReturnShapeDescription = "User Defined"
            End Select
        End Function
        ''' <summary>
        ''' The table has 8 columns and Count+2 rows: row 0 holds headers, row 1 holds units, and
        ''' each pile follows. For 3 piles the rows are 0 to 4. Numbers are converted to strings on
        ''' assignment, rounded to 3 decimals.
        ''' </summary>
        Public Function GeneratePileInputTable(ByRef GF1 As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim i6 As Int32 = Piles.Count()
            Dim PileTable As String(,) = New String(7, i6 + 1) {}
            ' j starts at its default of 0 for the header row.
            Dim j As Int32

            PileTable(1, j) = "Row #"
            PileTable(0, j) = "Footing"
            PileTable(3, j) = "Pile Name"
            PileTable(2, j) = "Length"
            PileTable(4, j) = "Local X"

            PileTable(5, j) = "Local Y"
            PileTable(6, j) = "Local Rot " + GeometryHelpers.ConfigTextSeven

            PileTable(7, j) = "Inclination " + GeometryHelpers.ConfigTextSeven
            j = 1

            PileTable(1, j) = "Unit"
            PileTable(0, j) = "Type"
            PileTable(3, j) = "Database"
            PileTable(2, j) = "Length [" + GF1.Panel + "]"
            PileTable(4, j) = "Length [" + GF1.Panel + "]"
            PileTable(5, j) = "Length [" + GF1.Panel + "]"
            PileTable(6, j) = "Angle"
            PileTable(7, j) = "Angle"
            For LocalIndex = 0 To i6 - 1

                j += 1
                ' The Row # column numbers piles from 1 in list order.
                PileTable(1, j) = LocalIndex + 1
                PileTable(0, j) = Piles(LocalIndex).Element.MyPile.Name
                PileTable(3, j) = Piles(LocalIndex).GetPileName
                PileTable(2, j) = Math.Round(Piles(LocalIndex).Element.MyPile.GetLength(), 3)
                PileTable(4, j) = Math.Round(Piles(LocalIndex).localX, 3)
                PileTable(5, j) = Math.Round(Piles(LocalIndex).localY, 3)
                PileTable(6, j) = Math.Round(Piles(LocalIndex).localROT, 3)
                PileTable(7, j) = Math.Round(Piles(LocalIndex).Element.MyPile.Angle, 3)

            Next
            Return PileTable
        End Function

        ''' <summary>
        ''' Pads the global outline's bounds by 1, or by 3 when UnitSystem is above 1. It then takes
        ''' the smaller of the width and height screen ratios so that both fit. For example, a
        ''' padded 12 by 8 on a 600 by 300 area gives min(50, 37.5) = 37.5. The plain average of the
        ''' outline points is passed to Plan_Scales as the centre.
        ''' </summary>
        Public Sub DrawReportPlan(ByRef fa1 As Int32, ByRef g As Graphics, ByRef ScreenNumberC As Int32, ByRef ScreenNumberRWOS As Int32, ByRef Elev1 As SummaryTableBuilder.DesignSection, Optional ByVal ReferenceLoadingCheck As Boolean = False, Optional ByVal LoadGroupIndex As Int32 = 0, Optional ByVal FootingSlectedIndex As Int32 = 0)
            ' Plan Dimpnsioning
            Dim bm3 As GraphDrawing2.GraphSettings
            Dim Scale1 As Double

            Dim PtsX(), Ptsy() As Double
            Dim AddedDistance As Double = 1
            If CountryLookup.GeneralInfo().UnitSystem > 1 Then AddedDistance = 3
            GeneratePathPTS(PtsX, Ptsy, True, False)

            bm3.Xmax = Array_FindMax(PtsX) + AddedDistance
            bm3.Xmin = Array_FindMin(PtsX) - AddedDistance
            bm3.Ymax = Array_FindMax(Ptsy) + AddedDistance
            bm3.Ymin = Array_FindMin(Ptsy) - AddedDistance
            Dim XBarV As Double = GetAverage(PtsX)
            Dim Ybarv As Double = GetAverage(Ptsy)
            ' A zero-width or zero-height outline is avoided by the padding, which keeps both
            ' denominators positive.
            Scale1 = Math.Min(ScreenNumberC / (bm3.Xmax - bm3.Xmin), ScreenNumberRWOS / (bm3.Ymax - bm3.Ymin))
            PlanRenderer2.Plan_Scales(bm3, XBarV, Ybarv, Scale1, ScreenNumberC, ScreenNumberRWOS)
            DrawPlan(g, Color.LightGray, fa1, bm3, 0, 0, Scale1, True, True, CountryLookup.Project3D.GeneralInfo, ReferenceLoadingCheck, LoadGroupIndex, Elev1, FootingSlectedIndex, False, False, False, 0, False, LateralPileDrawing.DrawingSettings.UseMetricUnits)
        End Sub
        ''' <summary>
        ''' Uses the same sizing as DrawReportPlan. It draws in light yellow with the eighth
        ''' DrawPlan argument False and passes the reinforcement, block, pile-selection and grouping
        ''' options straight through.
        ''' </summary>
        Public Sub DrawReportPlanReinforcements(ByRef fa1 As Int32, ByRef g As Graphics, ByRef ScreenNumberC As Int32, ByRef ScreenNumberRWOS As Int32, ByRef Elev1 As SummaryTableBuilder.DesignSection, Optional ByVal ReferenceLoadingCheck As Boolean = False, Optional ByVal LoadGroupIndex As Int32 = 0, Optional ByVal FootingSlectedIndex As Int32 = 0, Optional ByVal Drawbottomrft As Boolean = False, Optional ByVal drawtoprft As Boolean = False, Optional ByVal AC2block1 As Boolean = False, Optional ByVal enablepileselection As Int32 = 0, Optional ByVal pilegrouningFlag As Boolean = False)
            ' Plan Dimpnsioning
            Dim bm3 As GraphDrawing2.GraphSettings
            Dim Scale1 As Double

            Dim PtsX(), Ptsy() As Double
            Dim AddedDistance As Double = 1
            If CountryLookup.GeneralInfo().UnitSystem > 1 Then AddedDistance = 3
            GeneratePathPTS(PtsX, Ptsy, True, False)
            bm3.Xmax = Array_FindMax(PtsX) + AddedDistance
            bm3.Xmin = Array_FindMin(PtsX) - AddedDistance
            bm3.Ymax = Array_FindMax(Ptsy) + AddedDistance
            bm3.Ymin = Array_FindMin(Ptsy) - AddedDistance
            Dim XBarV As Double = GetAverage(PtsX)
            Dim Ybarv As Double = GetAverage(Ptsy)
            Scale1 = Math.Min(ScreenNumberC / (bm3.Xmax - bm3.Xmin), ScreenNumberRWOS / (bm3.Ymax - bm3.Ymin))
            PlanRenderer2.Plan_Scales(bm3, XBarV, Ybarv, Scale1, ScreenNumberC, ScreenNumberRWOS)
            DrawPlan(g, Color.LightYellow, fa1, bm3, 0, 0, Scale1, False, True, CountryLookup.Project3D.GeneralInfo, ReferenceLoadingCheck, LoadGroupIndex, Elev1, FootingSlectedIndex, Drawbottomrft, AC2block1, drawtoprft, enablepileselection, pilegrouningFlag, LateralPileDrawing.DrawingSettings.UseMetricUnits)
        End Sub


    End Class

End Module
