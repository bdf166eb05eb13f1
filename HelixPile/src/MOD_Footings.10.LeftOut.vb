' Extends the Footing class with bearing-capacity depth and inclination factors, pile-layout
' builders, plan geometry and per-stage load totals. Piles keep their positions as localX and
' localY relative to the footing origin (x, y), rotated by THETA. ResetPileXYZ turns these into
' global X, Y, Z, so the layout builders that set only local positions need it called afterwards.
' The reverse path, in AddPile with global coordinates, derives local values from a global point.
' GeneratePathPTS builds the footing outline that the extent and area functions measure, and the
' load getters add up loads for a stage index according to LoadingMode.
Partial Module MOD_Footings
    Partial Public Class Footing
        ''' <summary>
        ''' FR is a friction angle in degrees, converted to radians. MyCase values other than 0 and
        ''' 1 return 1. In case 0, a ratio Df/B up to 1 is used directly and a larger one through
        ''' its arctangent. For example, FR = 30 and Df/B = 0.5 give 1 + 2 × 0.5 × 0.577 × 0.25 ≈
        ''' 1.144.
        ''' </summary>
        Public Function FOOT_Fqd(ByVal MyCase As Integer, ByRef B As Double, ByRef Df As Double, ByVal FR As Double) As Double
            Dim F As Double
            F = 1
            Dim ANGLE As Double
            ANGLE = FR * Math.PI / 180
            Select Case MyCase
                Case 0
                    ' With B = 0 and Df > 0 the ratio is +Infinity, so case 0 takes the arctangent
                    ' branch and stays finite (the arctangent is π/2), while case 1 becomes
                    ' infinite.
                    If Df / B <= 1 Then
                        F = 1 + 2 * (Df / B) * Math.Tan(ANGLE) * (1 - Math.Sin(ANGLE)) ^ 2
                    Else
                        F = 1 + 2 * Math.Atan(Df / B) * Math.Tan(ANGLE) * (1 - Math.Sin(ANGLE)) ^ 2
                    End If
                ' For example, FR = 30 and Df/B = 1 give 1 + 0.1 × tan(60°) ≈ 1.173. Below 10
                ' degrees the simpler 1 + 0.2·Df/B is used instead.
                Case 1
                    If FR < 10 Then
                        F = 1 + 0.2 * Df / B
                    Else
                        ANGLE = 45 + FR / 2
                        ANGLE *= (Math.PI / 180)
                        F = 1 + 0.1 * (Df / B) * Math.Tan(ANGLE)
                    End If
            End Select
            Return F
        End Function
        ''' <summary>
        ''' Case 0 and FR below 10 give 1. In case 1 with FR of 10 or more, the formula is the same
        ''' as in FOOT_Fqd, so both factors are equal there.
        ''' </summary>
        Public Function FOOT_Fgd(ByVal MyCase As Integer, ByRef B As Double, ByRef Df As Double, ByVal FR As Double) As Double
            Dim F As Double
            F = 1
            Dim ANGLE As Double
            ANGLE = FR * Math.PI / 180
            Select Case MyCase
                Case 0
                    F = 1
                Case 1
                    If FR < 10 Then
                        F = 1
                    Else
                        ANGLE = 45 + FR / 2
                        ANGLE *= (Math.PI / 180)
                        F = 1 + 0.1 * (Df / B) * Math.Tan(ANGLE)
                    End If
            End Select
            Return F
        End Function
        ''' <summary>
        ''' Both cases give (1 - Bdeg/90)^2, and any other case gives 1. For example, Bdeg = 10
        ''' gives about 0.790. Squaring keeps the result non-negative even when Bdeg is above 90.
        ''' </summary>
        Public Function FOOT_Fci(ByVal MyCase As Integer, ByRef Bdeg As Double) As Double
            Dim F As Double = 1
            Select Case MyCase
                Case 0
                    F = (1 - Bdeg / 90) ^ 2
                Case 1
                    F = (1 - Bdeg / 90) ^ 2
            End Select
            Return F
        End Function
        ''' <summary>
        ''' Same formula as FOOT_Fci, so Bdeg = 10 also gives about 0.790 here.
        ''' </summary>
        Public Function FOOT_Fqi(ByVal MyCase As Integer, ByRef Bdeg As Double) As Double
            Dim F As Double = 1
            Select Case MyCase
                Case 0
                    F = (1 - Bdeg / 90) ^ 2
                Case 1
                    F = (1 - Bdeg / 90) ^ 2
            End Select
            Return F
        End Function
        ''' <summary>
        ''' Checking FR &gt; 0 avoids dividing by zero, and FR of 0 or less returns 1. For example,
        ''' Bdeg = 10 and FR = 30 give (2/3)^2 ≈ 0.444.
        ''' </summary>
        Public Function FOOT_Fgi(ByVal MyCase As Integer, ByRef Bdeg As Double, ByVal FR As Double) As Double
            Dim F As Double = 1
            If FR > 0 Then
                Select Case MyCase
                    Case 0
                        F = (1 - Bdeg / FR) ^ 2
                    Case 1
                        F = (1 - Bdeg / FR) ^ 2
                End Select
            End If
            Return F
        End Function
        ''' <summary>
        ''' Passes the wall result's point and its axis angle, converted from radians to degrees, to
        ''' GetTransformedCoordinates and keeps only the x component.
        ''' </summary>
        Public Function GetProjectedXCoordinateToDSlocalXaxis(ByRef Wres As WallResults) As Double
            Dim Vx As New Vertex
            Dim xP, yP As Double
            xP = Wres.x
            yP = Wres.y
            Return GetTransformedCoordinates(xP, yP, GeometryHelpers.DEG(Wres.RES.xAxisRAD)).x
        End Function
        ''' <summary>
        ''' i is Piles.Count - 1, so the name is "P" followed by Count + 1; with 3 piles the new one
        ''' is "P4". The name is set again after Copy because copying the last pile brings its name
        ''' along.
        ''' </summary>
        Public Sub AddPile()
            ' Create a new instance of class pile
            Dim tempFP As New FootingPile
            ' Calculate and store values to class MyPile
            Dim i As Integer = Piles.Count - 1
            tempFP.MyPile.MyPile.Name = "P" & i + 2
            tempFP.MyPile.MyPile.Type = Pile.PileType.FootingPile
            tempFP.MyPile.MyPile.GeneralType = Pile.PileGeneralType.RCPile
            tempFP.MyPile.MyPile.Angle = 90
            If Piles.Count > 0 Then
                ' Copy properties of the last pile to the new instance
                Piles.Item(i).Copy(tempFP)
                tempFP.MyPile.MyPile.Name = "P" & i + 2
            Else
                ' Set default properties
                Dim Lp As Double = 30
                ' Default pile length is 30, or 10 when UnitSystem is above 1.
                If MOD_3D_Project.GeneralInfo().UnitSystem > 1 Then Lp = 10
                Dim LS As New Lsection(Lp, 0)
                tempFP.MyPile.MyPile.Li.Add(LS)
            End If
            ' Reset the detailed section
            tempFP.ResetDetailedSection()
            ' Add new instance to the list of piles
            Piles.Add(tempFP)
        End Sub
        ''' <summary>
        ''' Same as the plain overload, but the first pile is copied from the design section's first
        ''' support, so DS.Supports must hold at least one item.
        ''' </summary>
        Public Sub AddPile(ByRef DS As MOD_DesignSection.DesignSection)
            ' Create a new instance of class pile
            Dim tempFP As New FootingPile
            ' Calculate and store values to class MyPile
            Dim i As Integer = Piles.Count - 1
            tempFP.MyPile.MyPile.Name = "P" & i + 2
            tempFP.MyPile.MyPile.Type = Pile.PileType.FootingPile
            tempFP.MyPile.MyPile.GeneralType = Pile.PileGeneralType.RCPile
            tempFP.MyPile.MyPile.Angle = 90
            If Piles.Count > 0 Then
                ' Copy properties of the last pile to the new instance
                Piles.Item(i).Copy(tempFP)
                tempFP.MyPile.MyPile.Name = "P" & i + 2
            Else
                ' Copy properties from the design section to the new instance
                DS.Supports(0).Copy(tempFP.MyPile, False, True)
                tempFP.MyPile.MyPile.Name = "P" & i + 2
            End If
            ' Reset the detailed section
            tempFP.ResetDetailedSection()
            ' Add new instance to the list of piles
            Piles.Add(tempFP)
        End Sub
        ''' <summary>
        ''' Copies the template pile, resets its detailed section, and places it at the given global
        ''' point with the footing's z. It then derives localX and localY from that point, using the
        ''' footing origin x, y and THETA with the flag True. This keeps the local values consistent
        ''' for later ResetPileXYZ calls.
        ''' </summary>
        Public Sub AddPile(ByRef xGlob As Double, ByRef yGlob As Double, ByRef tempPile As FootingPile)
            ' Create a new instance of class pile
            Dim tempFP As New FootingPile
            ' Copy properties
            tempPile.Copy(tempFP)
            tempFP.ResetDetailedSection()
            tempFP.MyPile.MyPile.X = xGlob
            tempFP.MyPile.MyPile.Y = yGlob
            tempFP.MyPile.MyPile.Z = z
            Dim xa(0), ya(0) As Double
            xa(0) = xGlob
            ya(0) = yGlob
            TransformCoordinatesXref(xa, ya, x, y, THETA, True)
            tempFP.localX = xa(0)
            tempFP.localY = ya(0)
            ' Counted before the Add, so the new pile gets the number Count + 1.
            Dim i As Integer = Piles.Count + 1
            tempFP.MyPile.MyPile.Name = "P" & i
            Piles.Add(tempFP)
        End Sub
        ''' <summary>
        ''' Rotates each pile's local offset by THETA about the origin, then moves it to the footing
        ''' origin (x, y). For example, with THETA = 0, local (2, -1) and footing at (10, 5), the
        ''' pile goes to (12, 4). The plan angle becomes THETA plus the pile's own localROT.
        ''' </summary>
        Public Sub ResetPileXYZ()
            Dim i As Integer
            Dim xgl, ygl As Double
            If Piles.Count = 0 Then Exit Sub
            For i = 0 To Piles.Count - 1
                Dim ang As Double = GeometryHelpers.ToRadians(THETA)
                xgl = Piles(i).localX
                ygl = Piles(i).localY
                ' With THETA = 0 the rotation would change nothing, so it is skipped.
                If THETA <> 0 Then
                    GeometryHelpers.Rotate_Coordinates(xgl, ygl, 0, 0, ang)
                End If
                Piles(i).MyPile.MyPile.X = x + xgl
                Piles(i).MyPile.MyPile.Y = y + ygl
                Piles(i).MyPile.MyPile.Z = z
                Piles(i).MyPile.MyPile.AnglePlan = THETA + Piles(i).localROT
                Piles(i).ResetDetailedSection()
            Next
        End Sub
        Public Sub ResetPileDetailedSection()
            Dim i As Integer
            For i = 0 To Piles.Count - 1
                Piles(i).ResetDetailedSection()
            Next
        End Sub
        ''' <summary>
        ''' When OptConsiderYlims is set, only piles whose global Y lies within y1min to y1Max (both
        ''' ends included) are drawn. THETA is passed so each pile can draw in the footing's
        ''' orientation.
        ''' </summary>
        Public Sub DrawSideViewPiles(ByRef g As Graphics, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyN As Integer, ByVal Xo As Double, ByVal Yo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef NHsections As List(Of Object), ByRef HA() As Helical_Anchor, ByVal ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font, ByRef ResultOpt As Integer, ByRef OptConsiderYlims As Boolean, ByRef y1min As Double, ByRef y1Max As Double, ByVal ShowPileNames As Boolean)
            Dim i As Integer
            If OptConsiderYlims Then
                For i = 0 To Piles.Count - 1
                    If Piles.Item(i).MyPile.MyPile.Y >= y1min And Piles.Item(i).MyPile.MyPile.Y <= y1Max Then
                        Piles.Item(i).DrawSide(g, MyG, MyN, Xo, Yo, MyI, NHsections, HA, ShowTransparentB, TranLevel, MyFont, ResultOpt, THETA, ShowPileNames)
                    End If
                Next
            Else
                For i = 0 To Piles.Count - 1
                    Piles.Item(i).DrawSide(g, MyG, MyN, Xo, Yo, MyI, NHsections, HA, ShowTransparentB, TranLevel, MyFont, ResultOpt, THETA, ShowPileNames)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Indices up to the last IsActive entry are listed when active and not above nStages.
        ''' Stages beyond the array take the last entry's flag. For example, IsActive = {T, F, T}
        ''' and nStages = 4 give 0, 2, 3, 4. nStages is an Object, so the comparisons are
        ''' late-bound.
        ''' </summary>
        Public Function ReturnListOfActiveStages(ByVal nStages As Object) As List(Of Integer)
            Dim MyList As New List(Of Integer)
            Dim i As Integer
            Dim Ub As Integer
            Ub = IsActive.GetUpperBound(0)
            For i = 0 To Ub
                If i <= nStages AndAlso IsActive(i) Then
                    MyList.Add(i)
                End If
            Next
            If nStages > Ub And IsActive(Ub) Then
                For i = Ub + 1 To nStages
                    MyList.Add(i)
                Next
            End If
            Return MyList
        End Function
        ''' <summary>
        ''' True when any footing corner lies in the strip that runs from MinusZone on one side to
        ''' PlusZone on the other, measured perpendicular to the wall direction THETAdeg. Otherwise
        ''' it is True when a segment along the wall crosses the footing outline.
        ''' </summary>
        Public Function IsWithinZone(ByRef xWall As Double, ByRef yWall As Double, ByRef THETAdeg As Double, ByRef PlusZone As Double, ByRef MinusZone As Double) As Boolean
            Dim PointA, PointB As SlabReinforcement.SlabPoint
            PointA = OffSetNode(xWall, yWall, 0, PlusZone, THETAdeg + 90, 0)
            PointB = OffSetNode(xWall, yWall, 0, -MinusZone, THETAdeg + 90, 0)
            Dim MyNodes As List(Of SlabReinforcement.SlabPoint)
            Dim ang As Double
            MyNodes = ReturnPlanNodeList(0)
            ang = GeometryHelpers.ToRadians(THETAdeg)
            For i As Integer = 0 To MyNodes.Count - 1
                If PointIsWithinStrip(PointA, PointB, ang, MyNodes(i)) Then Return True
            Next
            MyNodes.Add(MyNodes(0))
            Dim xW(1), yW(1), ixA() As Double, ixB() As Double
            ' The segment reaches 1000 units either side of the wall point along THETAdeg.
            xW(0) = xWall - 1000 * Math.Cos(GeometryHelpers.ToRadians(THETAdeg))
            xW(1) = xWall + 1000 * Math.Cos(GeometryHelpers.ToRadians(THETAdeg))
            yW(0) = yWall - 1000 * Math.Sin(GeometryHelpers.ToRadians(THETAdeg))
            yW(1) = yWall + 1000 * Math.Sin(GeometryHelpers.ToRadians(THETAdeg))
            Dim MyNodes2 As List(Of Vertex)
            MyNodes2 = ReturnPlanVertexList(0)
            ' Repeating a clone of the first vertex closes the outline, so the closing edge is
            ' tested too.
            MyNodes2.Add(MyNodes2(0).Clone)
            If Path_Segment_Intersect_List(MyNodes2, xW(0), yW(0), xW(1), yW(1), ixA, ixB) = False Then
                Return False
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' Always returns the Bx × By rectangle corners, whatever Shape is. They run
        ''' counter-clockwise from (+Bx/2, -By/2) and are then rotated by THETA about the footing
        ''' origin.
        ''' </summary>
        Public Function ReturnPlanNodeList(ByRef MyN As Integer) As List(Of SlabReinforcement.SlabPoint)
            Dim MyList As New List(Of SlabReinforcement.SlabPoint)
            MyList.Add(New SlabReinforcement.SlabPoint With {.X = x + Bx / 2, .Y = y - By / 2, .Z = z})
            MyList.Add(New SlabReinforcement.SlabPoint With {.X = x + Bx / 2, .Y = y + By / 2, .Z = z})
            MyList.Add(New SlabReinforcement.SlabPoint With {.X = x - Bx / 2, .Y = y + By / 2, .Z = z})
            MyList.Add(New SlabReinforcement.SlabPoint With {.X = x - Bx / 2, .Y = y - By / 2, .Z = z})
            GeometryHelpers.Rotate_CoordinatesMult(MyList, x, y, GeometryHelpers.ToRadians(THETA))
            Return MyList
        End Function
        Public Function ReturnPlanVertexList(ByRef MyN As Integer) As List(Of Vertex)
            Dim MyNode As New List(Of SlabReinforcement.SlabPoint)
            MyNode = ReturnPlanNodeList(MyN)
            GeometryHelpers.Rotate_CoordinatesMult(MyNode, x, y, GeometryHelpers.ToRadians(THETA))
            ' Each node becomes a Vertex at the footing's z.
            Dim MyL As New List(Of Vertex)
            For i As Integer = 0 To MyNode.Count - 1
                MyL.Add(New Vertex With {.x = MyNode(i).X, .y = MyNode(i).Y, .z = z})
            Next
            Return MyL
        End Function
        ''' <summary>
        ''' Returns -1 when no stage is active.
        ''' </summary>
        Public Function GetFirstActiveStage() As Integer
            Dim i As Integer
            Dim Ub As Integer
            Ub = IsActive.GetUpperBound(0)
            For i = 0 To Ub
                If IsActive(i) Then
                    Return i
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Expresses the footing origin (x, y) in the frame set by the given point and angle, using
        ''' the flag False. z is left at its default.
        ''' </summary>
        Public Function GetTransformedCoordinates(ByRef xwall As Double, ByRef yWall As Double, ByRef THETAdeg As Double) As Vertex
            Dim xW(0), yW(0) As Double
            xW(0) = x
            yW(0) = y
            GeometryHelpers.TransformCoordinatesXref(xW, yW, xwall, yWall, THETAdeg, False)
            Return New Vertex With {.x = xW(0), .y = yW(0)}
        End Function
        ''' <summary>
        ''' Clears the existing piles and lays out an nX × nY grid centred on the footing origin.
        ''' temp_x is half the span. For example, nX = 3 and STEP_X = 2 give pX = 2, 0, -2. Only
        ''' local positions are set, so ResetPileXYZ is needed for global coordinates. A count of 0
        ''' or less leaves the list empty.
        ''' </summary>
        Public Sub GenerateRectPileCap(ByRef nX As Integer, ByRef nY As Integer, ByRef STEP_X As Double, ByRef STEP_Y As Double, ByRef PILE_L As Double, ByRef PROTOTYPE_PILE As Helical_Pile)
            Piles.Clear()
            Dim temp_x As Double = STEP_X * (nX - 1) / 2
            Dim temp_y As Double = STEP_Y * (nY - 1) / 2
            Dim newFootingPile As FootingPile
            Dim pX As Double = temp_x
            Dim pY As Double = temp_y
            For i As Integer = 1 To nX
                pX = temp_x - (i - 1) * STEP_X
                For j As Integer = 1 To nY
                    pY = temp_y - (j - 1) * STEP_Y
                    newFootingPile = New FootingPile
                    newFootingPile.localX = pX
                    newFootingPile.localY = pY
                    PROTOTYPE_PILE.Copy(newFootingPile.MyPile.MyPile)
                    newFootingPile.MyPile.MyPile.Name = "P" & i & "-" & j
                    Piles.Add(newFootingPile)
                Next j
            Next i
        End Sub
        Public Sub AddListOfPilesAtPositions(ByRef localPOS As List(Of SlabReinforcement.SlabPoint), ByRef PROTOTYPE_PILE As Helical_Pile, ByRef iP1 As Integer)
            ' Subroutine/Function Description:
            ' Adds a list of piles at given positions relative to a reference coordinate.
            ' A copy of the prototype pile will be used as reference.
            '
            ' Parameters:
            ' - localPOS: The list of 3D points (Node3D) representing the positions where piles will be added.
            ' - PROTOTYPE_PILE: The prototype pile which will be used as a reference.
            ' - iP1: The index of the first pile.
            '
            ' Returns:
            ' - None
            '
            ' Modifies:
            ' - Appends new FootingPile objects to the pile list of the calling instance.
            ' - Increments the index of iP1 for each new pile added.

            Dim iP As Integer = iP1

            ' Iterate over each position in the localPOS list
            For Each POS In localPOS
                ' Create a new FootingPile object
                Dim tempPile As New FootingPile
                ' For example, iP1 = 4 with two positions gives P5 and P6, and iP1 ends at 6. Only
                ' X and Y of each point are used.
                iP += 1

                ' Assign the X and Y coordinates of the current position to the new pile
                tempPile.localX = POS.X
                tempPile.localY = POS.Y

                ' Copy the prototype pile properties to the new pile
                PROTOTYPE_PILE.Copy(tempPile.MyPile.MyPile)

                ' Set the name of the new pile
                tempPile.MyPile.MyPile.Name = "P" & iP

                ' Add the new pile to the pile list of the calling instance
                Piles.Add(tempPile)

                ' Increment the index of the piles
                iP1 += 1
            Next
        End Sub
        Public Sub AddListOfPilesAtAngularIntervals(ByRef localXcenter As Double, ByRef localYcenter As Double, ByRef AngRad() As Double, ByRef r1 As Double, ByRef PROTOTYPE_PILE As Helical_Pile, ByRef iP1 As Integer)
            ' Description:
            ' This subroutine adds a list of piles at given angular intervals around a center point.
            ' It takes the local X and Y coordinates of the center point, an array of angular intervals in radians,
            ' the radius of the circle, a prototype pile object, and the current index of the first pile as input.
            ' The subroutine iterates over the angular intervals and calculates the local X and Y coordinates of each pile.
            ' It creates a new FootingPile object for each pile, assigns the coordinates, copies the prototype pile object,
            ' and adds it to the list of piles.
            ' Pile numbering continues from iP1, which is incremented after adding each pile.

            If AngRad Is Nothing Then Exit Sub
            Dim i As Integer
            Dim pile As FootingPile
            Dim Ang As Double
            Dim xp, yp As Double
            i = iP1
            ' For example, centre (0, 0), r1 = 2 and angles {0, π/2} give piles at (2, 0) and (0,
            ' 2). An empty array adds nothing.
            For j As Integer = 0 To AngRad.Count - 1
                pile = New FootingPile
                i += 1
                Ang = AngRad(j)
                xp = localXcenter + r1 * Math.Cos(Ang)
                yp = localYcenter + r1 * Math.Sin(Ang)

                pile.localX = xp
                pile.localY = yp
                PROTOTYPE_PILE.Copy(pile.MyPile.MyPile)
                pile.MyPile.MyPile.Name = "P" & i
                Piles.Add(pile)
                iP1 = iP1 + 1
            Next
        End Sub

        ''' <summary>
        ''' The name is "Spring" followed by Count + 1.
        ''' </summary>
        Public Sub AddSlabSpring()
            Dim tmp As New slabSpring
            Dim [iS] As Integer = RestrainSlabSprings.Count
            tmp.name = "Spring" & [iS] + 1
            RestrainSlabSprings.Add(tmp)
        End Sub
        ''' <summary>
        ''' The name is "LG" followed by Count + 1.
        ''' </summary>
        Public Sub AddLoadGroup()
            Dim lg As New LoadGroup
            Dim i As Integer = MyLoads.Count
            lg.Name = "LG" & i + 1
            MyLoads.Add(lg)
        End Sub
        ''' <summary>
        ''' Mode 0 reads the stored Vx value. Mode 1 adds FX of active basic loads and the total of
        ''' linear loads with ForceType 1. Any other mode gives 0 unless side walls are added. With
        ''' IncludeSideWalls, the X part of the side-wall load is added.
        ''' </summary>
        Public Function GetLoadX(ByRef MyN As Integer, Optional IncludeSideWalls As Boolean = False) As Double
            Dim F As Double
            If LoadingMode = 0 Then
                F = Vx(MyN)
            ElseIf LoadingMode = 1 Then
                For Each lg As LoadGroup In MyLoads
                    For Each l As Loads.BasicLoad In lg.MyLoads
                        ' Clamping the index lets stages past a load's last stored value reuse
                        ' that last activity flag.
                        If l.IsActive(Math.Min(MyN, l.VAL.Count - 1)) Then
                            F += l.FX(MyN)
                        End If
                    Next
                Next
                For Each l As LinearLoadModule.LinearLoad In MyLinearLoads
                    If l.ForceType = 1 Then
                        F += l.GetTotalLoad(MyN)
                    End If
                Next
            End If

            If IncludeSideWalls Then
                F += DeepCalculatorSimple.GetTotalSideWallLoad(Me, MyN).X
            End If

            Return F
        End Function

        ''' <summary>
        ''' Mode 1 adds FY over the basic loads of every group and the total of linear loads with
        ''' ForceType 2. The side-wall Y part is added when requested.
        ''' </summary>
        Public Function GetLoadY(ByRef MyN As Integer, Optional IncludeSideWalls As Boolean = False) As Double
            Dim F As Double
            If LoadingMode = 0 Then
                F = Vy(MyN)
            ElseIf LoadingMode = 1 Then
                For Each lg As LoadGroup In MyLoads
                    For Each l As Loads.BasicLoad In lg.MyLoads
                        F += l.FY(MyN)
                    Next
                Next
                For Each l As LinearLoadModule.LinearLoad In MyLinearLoads
                    If l.ForceType = 2 Then
                        F += l.GetTotalLoad(MyN)
                    End If
                Next
            End If

            If IncludeSideWalls Then
                F += DeepCalculatorSimple.GetTotalSideWallLoad(Me, MyN).Y
            End If

            Return F
        End Function
        ''' <summary>
        ''' Mode 1 adds FZ, read at an index clamped to each load's last value, plus linear loads
        ''' with ForceType 0. It also adds each area load's q times its area on this footing.
        ''' </summary>
        Public Function GetLoadAxial(ByRef MyN As Integer, Optional IncludeSideWalls As Boolean = False) As Double
            Dim F As Double
            If LoadingMode = 0 Then
                F = P(MyN)
            ElseIf LoadingMode = 1 Then
                For Each lg As LoadGroup In MyLoads
                    For Each l As Loads.BasicLoad In lg.MyLoads
                        F += l.FZ(Math.Min(MyN, l.VAL.Count - 1))
                    Next
                Next
                For Each l As LinearLoadModule.LinearLoad In MyLinearLoads
                    If l.ForceType = 0 Then
                        F += l.GetTotalLoad(MyN)
                    End If
                Next
                For Each l As MOD_AreaLoad.AreaLoad In MyAreaLoads
                    F += l.q(MyN) * l.GetArea(Me)
                Next
            End If

            Return F
        End Function
        ''' <summary>
        ''' In mode 1 the load groups are recalculated first, so the signs reflect current loads. An
        ''' exception while summing X or Y is treated as zero load. Zero counts as positive (+1).
        ''' The Z sign is set at the end from the recalculated axial load.
        ''' </summary>
        Public Sub GetPositiveLoadingDirections(ByRef iST As Integer, ByRef DS As MOD_DesignSection.DesignSection, ByRef POS_DIRZ As Integer, ByRef POS_DIRX As Integer, ByRef POS_DIRY As Integer)
            If GetLoadAxial(iST) < 0 Then POS_DIRZ = -1
            ' Update Loads
            If LoadingMode = 1 Then
                For Each lg In MyLoads
                    lg.CalculateAllLoadsAllStages(DS)
                Next
            End If
            Dim L1, L2 As Double
            L1 = 0.0
            L2 = 0.0
            Try
                L1 = GetLoadX(iST, True)
            Catch ex As Exception
                L1 = 0.0
            End Try
            If L1 >= 0.0 Then POS_DIRX = 1 Else POS_DIRX = -1
            Try
                L2 = GetLoadY(iST, True)
            Catch ex As Exception
                L2 = 0.0
            End Try
            If L2 >= 0.0 Then POS_DIRY = 1 Else POS_DIRY = -1
            If GetLoadAxial(iST) >= 0 Then POS_DIRZ = 1 Else POS_DIRZ = -1
        End Sub
        ''' <summary>
        ''' Any exception ends the loop and is swallowed, so groups after the failing one keep their
        ''' previous values.
        ''' </summary>
        Public Sub CalculateAllLoads(ByRef ds As MOD_DesignSection.DesignSection)
            ' Update Loads
            Try
                For Each lg In MyLoads
                    lg.CalculateAllLoadsAllStages(ds)
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds the outline in footing-local coordinates centred on the origin, chosen by Shape.
        ''' Unknown shape codes leave x1 and y1 as passed in. With TransposeCoordB, the points are
        ''' rotated by THETA and moved to (x, y).
        ''' </summary>
        Public Sub GeneratePathPTS(ByRef x1() As Double, ByRef y1() As Double, ByVal TransposeCoordB As Boolean, Optional ClosePath As Boolean = False)
            Select Case Shape
                Case 0 '0=Rect
                    ReDim x1(3)
                    ReDim y1(3)
                    x1(0) = -Bx / 2
                    x1(1) = x1(0)
                    x1(2) = Bx / 2
                    x1(3) = x1(2)
                    y1(0) = -By / 2
                    y1(1) = By / 2
                    y1(2) = y1(1)
                    y1(3) = y1(0)
                ' N = 35 gives 36 points 10 degrees apart, starting at (-r, 0). The hexagonal and
                ' octagonal cases use the same pattern with 6 and 8 points.
                Case 1 ' 1=Circular
                    Const N As Integer = 35
                    Dim A As Double
                    ReDim y1(N)
                    ReDim x1(N)
                    For i As Integer = 0 To N
                        A = (i * 2 * Math.PI / (N + 1))
                        x1(i) = -r * Math.Cos(A)
                        y1(i) = r * Math.Sin(A)
                    Next
                ' The base lies at x = -Bx/3 and the apex at 2Bx/3, which puts the centroid at the
                ' origin. A non-zero chamfer gives six points, with the apex cut to a vertical
                ' edge chamfer tall.
                Case 2 ' 2= Triangular
                    If chamfer = 0.0 Then
                        ReDim x1(2)
                        ReDim y1(2)
                        x1(0) = -Bx / 3
                        x1(1) = x1(0)
                        x1(2) = Bx * 2 / 3
                        y1(0) = -By / 2
                        y1(1) = By / 2
                        y1(2) = 0
                    Else
                        ReDim x1(5)
                        ReDim y1(5)
                        x1(0) = -Bx / 3
                        x1(1) = x1(0) + chamfer
                        x1(2) = Bx * 2 / 3
                        x1(3) = x1(2)
                        x1(4) = x1(1)
                        x1(5) = x1(0)
                        y1(0) = By / 2
                        y1(1) = By / 2
                        y1(2) = chamfer / 2
                        y1(3) = -chamfer / 2
                        y1(4) = -y1(1)
                        y1(5) = y1(4)
                    End If
                Case 3 ' 3=Hexagonal
                    Const N As Integer = 5
                    Dim A As Double
                    ReDim y1(N)
                    ReDim x1(N)
                    For i As Integer = 0 To N
                        A = (i * 2 * Math.PI / (N + 1))
                        x1(i) = -r * Math.Cos(A)
                        y1(i) = r * Math.Sin(A)
                    Next
                Case 4 ' 4=Octagonal
                    Const N As Integer = 7
                    Dim A As Double
                    ReDim y1(N)
                    ReDim x1(N)
                    For i As Integer = 0 To N
                        A = (i * 2 * Math.PI / (N + 1))
                        x1(i) = -r * Math.Cos(A)
                        y1(i) = r * Math.Sin(A)
                    Next
                Case 5 ' 5=Other
                    Dim i, N As Integer
                    N = UserPerimeter.Points.Count - 1
                    ReDim x1(N)
                    ReDim y1(N)
                    For i = 0 To N
                        x1(i) = UserPerimeter.Points(i).X
                        y1(i) = UserPerimeter.Points(i).Y
                    Next
            End Select
            ' Appends the first point only when the last point differs from it, so a path is never
            ' closed twice.
            If ClosePath Then
                Dim i As Integer
                i = x1.GetUpperBound(0)
                If x1(0) <> x1(i) Or y1(i) <> y1(0) Then
                    i = i + 1
                    ReDim Preserve x1(i)
                    ReDim Preserve y1(i)
                    x1(i) = x1(0)
                    y1(i) = y1(0)
                End If
            End If
            ' Skipped when x1 is Nothing, for example after an unknown shape code with unassigned
            ' arrays.
            If TransposeCoordB Then
                If x1 IsNot Nothing Then
                    GeometryHelpers.Rotate_CoordinatesMult(x1, y1, 0, 0, GeometryHelpers.ToRadians(THETA))
                    GeometryHelpers.Move_Coordinates(x1, y1, x, y)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Uses the global, rotated outline, so the result is a global x extent.
        ''' </summary>
        Public Function ReturnMinX() As Double
            Dim x1() As Double
            Dim y1() As Double
            GeneratePathPTS(x1, y1, True)
            Return GeometryHelpers.Array_FindMin(x1)
        End Function
        Public Function ReturnMaxX() As Double
            Dim x1() As Double
            Dim y1() As Double
            GeneratePathPTS(x1, y1, True)
            Return GeometryHelpers.Array_FindMax(x1)
        End Function
        ''' <summary>
        ''' Area is measured on the local outline, since rotating and moving it do not change its
        ''' area. It is clamped at 0 so subtracting the pile areas cannot make it negative.
        ''' </summary>
        Public Function ReturnPlanArea(ByVal RemovePileAreas As Boolean) As Double
            Dim x1() As Double
            Dim y1() As Double
            Dim A As Double
            GeneratePathPTS(x1, y1, False)
            A = GeometryHelpers.Region_Area(x1, y1, True)
            If RemovePileAreas Then
                A = A - TotalPileArea()
            End If
            Return Math.Max(A, 0)
        End Function
        ''' <summary>
        ''' Adds π·d²/4 for each pile, using GetDiameterBasic(0, …); for example, d = 0.3 gives
        ''' about 0.0707.
        ''' </summary>
        Public Function TotalPileArea() As Double
            Dim TotSum As Double
            Dim FP As FootingPile
            For Each FP In Piles
                TotSum = TotSum + FP.MyPile.MyPile.GetDiameterBasic(0, MOD_3D_Project.Project3D.GeneralInfo) ^ 2 * Math.PI / 4
            Next
            Return TotSum
        End Function
    End Class
End Module
