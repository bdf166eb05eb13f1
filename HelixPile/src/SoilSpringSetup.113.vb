Imports System.Math

Partial Friend Module SoilSpringSetup

    Partial Public Class MseCalculator

#Region "       Support Anchor Force"
        ''' <summary>
        ''' Estimates the resisting force a soil block gets from one support, for stage i. Only a
        ''' Type 0 support whose WallIndexEnd is negative and whose end point lies outside the two
        ''' edge lines can give a force. For such a support it finds where the support crosses an
        ''' edge line and works on a copy of the support with a longer free length. It redesigns
        ''' that copy for its capacities, picks a force with PrintOnSurfaceSegments, divides it by
        ''' the spacing and may project it by the support angle.
        ''' </summary>
        Public Shared Function MSE_SoilMassBlock_ResistingForce(ByRef mySupport As SoilReinforcement.Support, ByRef RT_EDGELINE_LEFT_WY As SectionGeometry.RtLine, ByRef RT_EDGELINE_RIGHT_WY As SectionGeometry.RtLine, ByRef i As Integer, ByRef MyExcavation As SummaryTableBuilder.DesignSection, ByRef OBJ_Boring_Index As Integer, ByRef TempSoil As StageListHelpers.StageSettings, ByRef StageIndex As Integer, ByRef GLOBAL_MyWalls As List(Of EarthPressure.SoilLayer2), ByRef GLOBAL_ListOfWalls_ForEachStage As SoilCodeDefaults.SoilCodeSet, ByVal SoilProfileOption As String, ByRef MyProject As CountryLookup.ProjectModel, ByVal UseKa As Boolean, ByVal PrintOnSurfaceSegments As Integer) As Double
            Dim PushPoint As SlabReinforcement.SlabPoint
            Dim ResistingAllowable As Double
            Dim ResistingUltimate As Double
            Dim ReturnForce As Double
            Dim SupportForce As Double
            ' Every support that fails one of the checks below gets this value back, so it adds
            ' zero resistance.
            Dim DefaultResistingForce As Double = 0
            ' Only Type 0 has a case, so every other support type drops straight to the zero
            ' default at the end.
            Select Case mySupport.Type
                Case 0
                    ' A WallIndexEnd of zero or more skips the support, so only supports whose end
                    ' is not tied to a wall index go on.
                    If mySupport.WallIndexEnd < 0 Then
                        PushPoint = mySupport.GetEndPoint
                        ' An end point inside the zone bounded by the two edge lines for this
                        ' stage means the support does not reach past the block, and the default
                        ' zero is returned.
                        If PointIsWithinMSElines(PushPoint.X, PushPoint.Z, RT_EDGELINE_LEFT_WY, RT_EDGELINE_RIGHT_WY, TempSoil, StageIndex) = False Then
                            Dim pt As SlabReinforcement.SlabPoint
                            ' The segment tested runs from the support's BaseOffset and Elevation
                            ' to its end point. Nothing means the left edge line does not cross
                            ' it.
                            pt = WallStressCalculator.RT_Line_IntersectsLineSegment(RT_EDGELINE_LEFT_WY, mySupport.BaseOffset, mySupport.Elevation, PushPoint.X, PushPoint.Y)
                            If pt Is Nothing Then
                                ' The right edge line is tried only when the left one gave no
                                ' crossing, so the left line wins when both cross.
                                pt = WallStressCalculator.RT_Line_IntersectsLineSegment(RT_EDGELINE_RIGHT_WY, mySupport.BaseOffset, mySupport.Elevation, PushPoint.X, PushPoint.Y)
                            End If
                            ' When neither edge line crosses the segment, control falls through to
                            ' the zero default.
                            If pt IsNot Nothing Then
                                ' This is the length of the support between its end point and the
                                ' edge crossing.
                                Dim myAnchorLength As Double = GeometryHelpers.Node_Distance(PushPoint, pt)
                                ' WallIndex starts at zero and is passed by reference into the
                                ' design update below.
                                Dim WallIndex As Integer = 0
                                Dim tempSupport As New SoilReinforcement.Support
                                ' The temporary support's result storage is prepared for stage i
                                ' before the copy, since Pall(i) and Pult(i) are read from it
                                ' after the redesign.
                                SoilReinforcement.REDIM_Support_Results(i, tempSupport, False, MyProject.Slabs, MyExcavation.ProjectInfo)

                                ' From here on the lengths and capacities come from tempSupport,
                                ' while the demand (AxialForces, Prestress) is still read from
                                ' mySupport.
                                SoilReinforcement.CopySupport(mySupport, tempSupport, False, True, True)
                                'Copy the Support to local variable to avoid any changes. 

                                If (myAnchorLength <= mySupport.Lfree) = False Then
                                    ' This branch runs only when myAnchorLength is greater than
                                    ' Lfree, so the Max always picks myAnchorLength here. Example:
                                    ' Lfree 5, Lfix 10, crossing distance 7 gives Lfree 7.
                                    tempSupport.Lfree = Math.Max(myAnchorLength, mySupport.Lfree)
                                    ' The fixed length gives up what the free length gained, so
                                    ' Lfree + Lfix stays the same. In the example, Lfix = 5 + 10 -
                                    ' 7 = 8, and the total stays 15.
                                    tempSupport.Lfix = mySupport.Lfree + mySupport.Lfix - tempSupport.Lfree
                                End If


                                'we change the length of the anchor so it reaches the wall
                                SoilReinforcement.UpdateSingleSupportDesign(tempSupport, i, MyExcavation.Walls(OBJ_Boring_Index).MyWall,
                                                                            MyProject.Borings(MyExcavation.BoringIndex), MyProject.GeneralInfo.UnitSystem, GLOBAL_MyWalls,
                                                                            GLOBAL_ListOfWalls_ForEachStage, MyExcavation, WallIndex, MyExcavation.UseCustomLineMode, False, SoilProfileOption,
                                                                            "", MyProject, False)

                                ' The demand is the original support's axial force at stage i.
                                SupportForce = mySupport.AxialForces(i)
                                ' For a prestressed stage the demand is the larger of the axial
                                ' force and the prestress. For example, axial 80 with prestress
                                ' 100 gives 100.
                                If mySupport.IsPrestressed(i) = True Then
                                    SupportForce = Math.Max(SupportForce, mySupport.Prestress(i))
                                End If
                                ' Both capacities come from the redesigned copy, so they reflect
                                ' the shifted free and fixed lengths.
                                ResistingAllowable = tempSupport.Pall(i)
                                ResistingUltimate = tempSupport.Pult(i)

                                ' A mode of 0 caps the demand at the ultimate capacity, 1 returns
                                ' the allowable capacity and 2 returns the ultimate capacity. Any
                                ' other value leaves ReturnForce at its Double default of zero.
                                Select Case PrintOnSurfaceSegments
                                    Case 0
                                        ' Example: a demand of 100 with Pult 80 gives 80, and a
                                        ' demand of 60 with Pult 80 gives 60.
                                        ReturnForce = Math.Min(SupportForce, ResistingUltimate)
                                    Case 1
                                        ReturnForce = ResistingAllowable
                                    Case 2
                                        ReturnForce = ResistingUltimate
                                End Select
                                ' The force is scaled by a stored constant and divided by the
                                ' support's Spacing, so wider spacing gives a smaller value. In
                                ' Double arithmetic a Spacing of zero gives an infinite or NaN
                                ' result, not an exception.
                                ReturnForce = ReturnForce * BinaryResources.GetDouble(9) / mySupport.Spacing
                                If UseKa = True Then
                                    ' Only when UseKa is set does the force keep its component
                                    ' along the cosine of the support angle. The angle is in
                                    ' degrees and is converted to radians first. Abs keeps the
                                    ' sign of the cosine from flipping the force; a 30 degree
                                    ' support keeps about 0.866 of it.
                                    ReturnForce = ReturnForce * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(mySupport.Angle)))
                                End If


                                ' The function returns here, so the default assignment below is
                                ' reached only by supports that did not qualify.
                                MSE_SoilMassBlock_ResistingForce = ReturnForce
                                Exit Function


                            End If
                        End If
                    End If
            End Select
            ' This is reached for every support that failed the type, wall-end, inside-zone or
            ' crossing checks.
            MSE_SoilMassBlock_ResistingForce = DefaultResistingForce
            Exit Function

        End Function
#End Region

        ''' <summary>
        ''' Builds an RtLine along the edge of the supported soil, from the ground surface down to
        ''' WallBottomActive, and fills it with soil and stress data for stage s. The line's points
        ''' come from the free end points of the wall's supports, taken from the lowest one upward;
        ''' only those below the ground surface are kept, and X is kept monotone toward the wall
        ''' side. Those points are densified at ReferenceDepth spacing, and each node then gets
        ''' friction, cohesion, unit weights, pore pressure, effective and total vertical stress, an
        ''' optional surcharge stress qx and a segment angle. It returns Nothing when the wall side
        ''' has no matching supports.
        ''' </summary>
        Public Shared Function MSE_SetRlineAtEdge(ByRef s As Integer, ByRef MyWall As SummaryTableBuilder.DesignSection, ByRef Mysoil As ProjectInfoHelper.ProjectInfo2, ByRef MyStage As StageListHelpers.StageSettings, ByRef WallIndex As Integer, ByRef WallSide As Integer, ByRef MyProject As CountryLookup.ProjectModel, ByRef GLOBAL_WallObject As List(Of EarthPressure.SoilLayer2), ByRef UserSoilOption As SoilCodeDefaults.SoilCodeSet, ByRef PH As FlowBoundaryHelpers.AnalysisOptions, ByRef MyLine As WallAnalysis.WallSolver, ByRef PointsUsed As Integer, ByRef Extend As Boolean, ByRef WidthBetweenBoring As Double, ByVal ShowQX As Boolean) As SectionGeometry.RtLine
            'GOAL: To Create a RT_Line or RT_Surface at the Edge of the Wall over a certain height. The Heigh of the line is equal to the
            'lowest row of the suppport

            Dim TopOfSoilProfile As Double
            ' This is the target spacing between inserted nodes, taken from the wall's
            ' ReferenceDepth.
            Dim ITERATE_Height As Double
            Dim i_TopOfSurface As Integer
            ' This flag is only passed by reference into Calculate_SX3D_AtPoint and is not read in
            ' this method.
            Dim QXFlag As Boolean

            'Support List
            Dim MyLIST As New List(Of Integer)
            ' Three stored integer codes make up the filter that ReturnSupportList uses to choose
            ' which supports are listed.
            MyLIST.Add(BinaryResources.GetInt(19))
            MyLIST.Add(BinaryResources.GetInt(20))
            MyLIST.Add(BinaryResources.GetInt(21))
            Dim SupportList As New List(Of Integer)
            ' The code below treats the last entry as the lowest support and walks the list
            ' backwards to go upward, so it relies on the list being ordered from top to bottom.
            SupportList = MyWall.ReturnSupportList(WallIndex, MyLIST, s, True, True, WallSide)

            ' With no supports there is nothing to build the line from, so callers must handle a
            ' Nothing result.
            If SupportList.Count = 0 Then Return Nothing

            Dim ReturnLine As SectionGeometry.RtLine = Nothing

            'this creates RT interpolated at fixed length

            'WE CALCULATE THE TOP OF THE MSE WALL BY FIRST USING THE LOWEST SPRING AS A REFRENCE!
            TopOfSoilProfile = MyStage.WallBottomActive

            ' The points in this list are ordered from bottom to top, and index 0 is the foot of
            ' the line.
            Dim MyTOPOfSpringWall_Points As New List(Of SlabReinforcement.SlabPoint)
            Dim LowestSpring As Integer
            ' LowestSpring starts as the index of the last list entry, the lowest support.
            LowestSpring = SupportList.Count - 1 'this is what changes it to zero index
            ' The lowest support's end point gives the X of the foot, but its Z is then forced to
            ' WallBottomActive so the line reaches the bottom of the active wall.
            MyTOPOfSpringWall_Points.Add(MyWall.Supports2(SupportList(LowestSpring)).ReturnEndPointTBnotConnectedEnd)
            MyTOPOfSpringWall_Points(0).Z = TopOfSoilProfile

            'NOW ADD ALL NODES except those that exceed the surface of soil

            Dim myangle As Double
            ' The wall angle is scaled by the ratio of two stored constants and is only passed on
            ' to Calculate_SX3D_AtPoint later.
            myangle = MyWall.AngleFromY * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' The two loops differ only in the direction X may move going up. On WallSide 0 or
            ' less, X never increases; on the other side it never decreases.
            If WallSide <= 0 Then
                ' The loop runs from the second-lowest support up to the top one.
                For i_TopOfSurface = LowestSpring - 1 To 0 Step -1
                    Dim nn As New SlabReinforcement.SlabPoint
                    nn = MyWall.Supports2(SupportList(i_TopOfSurface)).ReturnEndPointTBnotConnectedEnd
                    ' A support end is added only when the ground surface at its X is above its
                    ' elevation, so ends that stick out above the ground are skipped.
                    If SurfaceCalculations.Y_SurfaceGeneral(s, nn.X, MyWall, MyProject) > nn.Z Then
                        If nn.X <= MyTOPOfSpringWall_Points(MyTOPOfSpringWall_Points.Count - 1).X Then
                            MyTOPOfSpringWall_Points.Add(nn)
                        Else
                            ' An end that steps to a larger X is pulled back to the previous X but
                            ' keeps its own Z. For example, a previous X of 10 and a new end at X
                            ' 12 give a node at X 10.
                            nn.X = MyTOPOfSpringWall_Points(MyTOPOfSpringWall_Points.Count - 1).X
                            MyTOPOfSpringWall_Points.Add(nn)
                        End If
                    End If
                Next
            Else
                For i_TopOfSurface = LowestSpring - 1 To 0 Step -1
                    Dim nn As New SlabReinforcement.SlabPoint
                    nn = MyWall.Supports2(SupportList(i_TopOfSurface)).ReturnEndPointTBnotConnectedEnd
                    If SurfaceCalculations.Y_SurfaceGeneral(s, nn.X, MyWall, MyProject) > nn.Z Then
                        ' This is the mirror rule for the other side: X may stay the same or grow
                        ' while going up.
                        If nn.X >= MyTOPOfSpringWall_Points(MyTOPOfSpringWall_Points.Count - 1).X Then
                            MyTOPOfSpringWall_Points.Add(nn)
                        Else
                            ' An end that steps to a smaller X is pulled back to the previous X,
                            ' so the X sequence never decreases.
                            nn.X = MyTOPOfSpringWall_Points(MyTOPOfSpringWall_Points.Count - 1).X
                            MyTOPOfSpringWall_Points.Add(nn)
                        End If
                    End If
                Next
            End If

            'get the X value at the Top of wall
            Dim TempX As Double = MyTOPOfSpringWall_Points(MyTOPOfSpringWall_Points.Count - 1).X
            ' The last point is closed at the ground surface elevation over the topmost kept X.
            ' TempX is also reused later as the X for every soil lookup.
            Dim TempY As Double = SurfaceCalculations.Y_SurfaceGeneral(s, TempX, MyWall, MyProject)
            MyTOPOfSpringWall_Points.Add(New SlabReinforcement.SlabPoint With {.X = TempX, .Z = TempY})

            'calculate the surface angle at this point

            Dim UphillDirect As Boolean = (True)
            ' The uphill direction flag is true for WallSide 0 or less and false for positive
            ' sides.
            If WallSide > 0 Then UphillDirect = False

            ' No value from this call is used in this method.
            Call SurfaceCalculations.SurfaceAngle_AtX(s, MyWall.MyWall(WallIndex), MyStage, UphillDirect, TempX, MyProject)


            ' This list gets the final nodes in reverse order, from the surface point down to the
            ' foot, with the spaced nodes in between.
            Dim TEMPCOPYLINE As New List(Of SlabReinforcement.SlabPoint) ' We use this list so we can add proper spacing

            ' LowestSpring is reused and now points to the last entry, the surface point at the
            ' top of the line, not to a support.
            LowestSpring = MyTOPOfSpringWall_Points.Count - 1 'this is what changes it to zero index
            ' ITERATE_Height must be positive. A zero step would never advance the For loop below.
            ITERATE_Height = MyWall.ReferenceDepth

            ' The points are cloned so that later edits to the line's nodes leave the gathered
            ' points untouched.
            TEMPCOPYLINE.Add(MyTOPOfSpringWall_Points(LowestSpring).Clone)

            ' Each pass fills the segment from the upper point i+1 down to the lower point i.
            For i_TopOfSurface = LowestSpring - 1 To 0 Step -1
                Dim distance As Double
                distance = GeometryHelpers.Node_Distance(MyTOPOfSpringWall_Points(i_TopOfSurface + 1), MyTOPOfSpringWall_Points(i_TopOfSurface))
                Dim SectionLength As Double = 0 + ITERATE_Height
                Dim distanceMOD, INserT As Double
                ' The segment length is shortened by a stored constant so that no inserted node
                ' lands at, or just short of, the segment's lower end.
                distanceMOD = distance - BinaryResources.GetDouble(241)

                ' Nodes are placed at multiples of the spacing measured from the upper point. With
                ' a distance of 5 and a spacing of 1, nodes go at 1, 2, 3 and 4 as long as the
                ' stored constant is positive and below 1.
                For INserT = SectionLength To distanceMOD Step ITERATE_Height
                    Dim MyPointInBetween As New SlabReinforcement.SlabPoint
                    ' Only points this helper reports as found are added. A failed placement just
                    ' leaves a gap in the spacing.
                    If GeometryHelpers.Find_NodeBetweenNodes3DFull(MyTOPOfSpringWall_Points(i_TopOfSurface + 1), MyTOPOfSpringWall_Points(i_TopOfSurface), INserT,
                                                 MyPointInBetween, True) Then
                        TEMPCOPYLINE.Add(MyPointInBetween.Clone)
                    End If
                Next
                ' The lower end point is appended after its segment's spaced nodes, which keeps
                ' the nodes ordered downward.
                TEMPCOPYLINE.Add(MyTOPOfSpringWall_Points(i_TopOfSurface).Clone)
            Next

            ReturnLine = New SectionGeometry.RtLine
            With ReturnLine
                ' np is set to the last node index before the arrays are sized.
                .np = TEMPCOPYLINE.Count - 1
            End With

            ' The line's per-node arrays must be sized for np and stage s before the indexed
            ' writes below.
            WallStressCalculator.Redim_RT_Line(ReturnLine, s, True)
            Dim MyList_PX As New List(Of Double)
            Dim MyList_PY As New List(Of Double)
            With MyWall
                Dim iadd As Integer = 1
                ' The sign is -1 only when WallSide equals exactly 1. Any other positive side
                ' keeps +1, even though it used the second branch above.
                If WallSide = 1 Then iadd = -1
                ' This stored multiplier is applied to each qx value below.
                Dim LoopDivision As Double = BinaryResources.GetDouble(3)
                For i As Integer = 0 To ReturnLine.np
                    ReturnLine.xp(i) = TEMPCOPYLINE(i).X
                    ReturnLine.yp(i) = TEMPCOPYLINE(i).Z

                    Dim myboring As BoringHelpers.Boring
                    ' The boring is found at each node's own X.
                    myboring = .BoringAtX(ReturnLine.xp(i), s, GLOBAL_WallObject, MyProject.Borings, MyProject, False)
                    Dim SoilAtThisBoring As EarthPressure.SoilLayer2
                    ' The soil is looked up at TempX and the node's elevation, not at the node's
                    ' X, so the properties vary only with depth along that vertical.
                    SoilAtThisBoring = UnitConversions.SoilAt_XYZ_DS(s, TempX, ReturnLine.yp(i), MyWall, myboring, GLOBAL_WallObject, UserSoilOption, False,
                                                     MyWall.UseCustomLineMode, False, False, MyProject.Slabs, MyProject, 0)
                    ' The friction angle is scaled by the same constant ratio as the wall angle.
                    ' Both ends of each node carry the same friction value.
                    ReturnLine.fri(i) = SoilAtThisBoring.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                    ReturnLine.frj(i) = ReturnLine.fri(i)
                    ' Cohesion is scaled by ProjectInfo.w, and ci and cj are set equal.
                    ReturnLine.ci(i) = SoilAtThisBoring.Cohesion * MyWall.ProjectInfo.w
                    ReturnLine.cj(i) = ReturnLine.ci(i)
                    ReturnLine.SoilType(i) = SoilAtThisBoring.SoilType
                    ReturnLine.Kx(i) = SoilAtThisBoring.ShearStiffnessX
                    ReturnLine.gd(i) = SoilAtThisBoring.UnitWeightDry
                    ReturnLine.gt(i) = SoilAtThisBoring.UnitWeightTotal
                    ReturnLine.v(i) = SoilAtThisBoring.PoissonRatio

                    Dim WaterLevel As Double = FlowBoundaryHelpers.Water_EL(s, PH, ReturnLine.xp(i), MyWall.MyWall(WallIndex).X, MyWall.Walls(0).Stages(s))
                    ' The pore pressure at the node is stored in column s, the same column used
                    ' for the stresses below.
                    ReturnLine.up(i, s) = FlowBoundaryHelpers.Water_UatXYZ(s, PH, MyWall.MyWall(WallIndex), MyStage, MyStage, ReturnLine.xp(i), ReturnLine.yp(i), 0, MyWall.ProjectInfo.UnitSystem, MyWall.ProjectInfo, MyWall, MyLine,
                    MyProject)
                    ' The effective vertical stress comes from SVE_QUICK at the node. Total stress
                    ' is then effective stress plus pore pressure, so it depends on up being set
                    ' first.
                    ReturnLine.sve(i, s) = SurfaceCalculations.SVE_QUICK(s, ReturnLine.xp(i), ReturnLine.yp(i), myboring, GLOBAL_WallObject, MyWall, True, UserSoilOption, MyProject)
                    ReturnLine.svt(i, s) = ReturnLine.sve(i, s) + ReturnLine.up(i, s)
                    ' With wall friction turned on, each node gets a wall friction value computed
                    ' from its friction angle; otherwise it gets zero. Since fri equals frj, both
                    ' lists receive the same value.
                    If MyStage.UseWallFRA = True Then
                        MyList_PX.Add(Return_ActiveWallFrictionDeltaRAD(MyWall.MyWall(WallIndex), ReturnLine.fri(i)))
                    Else
                        MyList_PX.Add(0)
                    End If
                    If MyStage.UseWallFRA = True Then
                        MyList_PY.Add(Return_ActiveWallFrictionDeltaRAD(MyWall.MyWall(WallIndex), ReturnLine.frj(i)))
                    Else
                        MyList_PY.Add(0)
                    End If
                Next

                'APPLY THE VALUES OVER TOTAL LINE
                'CAN BE SUSPECT IF THE WALL IS NOT ONE VERICAL!!!!!

                Dim ih As Integer


                ' qx is computed only when ShowQX is set. Otherwise it keeps whatever
                ' Redim_RT_Line left in it.
                If ShowQX = True Then

                    ' With no walls listed, every node uses the wall at WallIndex and MyStage for
                    ' its stress.
                    If MyWall.GetNumberOfWalls = 0 Then
                        For ih = 0 To ReturnLine.np
                            Dim NewVall As Double = Calculate_SX3D_AtPoint(s, MyProject.FoundationElements, MyProject.Footings, MyWall.LineLoads, MyWall.Surcharges,
                            ReturnLine.xp(ih), MyWall.MyWall(WallIndex).Y, ReturnLine.yp(ih), ReturnLine.v(ih),
                                                     MyStage, MyLine, MyWall, iadd, myangle, UserSoilOption, WallSide,
                                                     PointsUsed, Extend, WidthBetweenBoring, False, QXFlag, MyProject, 0)

                            ' The computed stress is negated, scaled and floored at zero. With a
                            ' positive LoopDivision, -2 becomes 2 times LoopDivision, and any
                            ' positive result becomes 0.
                            ReturnLine.qx(ih, s) = Math.Max(-NewVall * LoopDivision, 0)
                        Next
                    Else
                        For ih = 0 To ReturnLine.np
                            'CHECK EVERY WALL AT THE X value
                            Dim ListOfwalls As List(Of Integer)
                            ' These are the walls that span the node's X at stage s.
                            ListOfwalls = MyWall.ListOfWallsAtX(ReturnLine.xp(ih), s)
                            Dim UseWall As Integer = WallIndex
                            If ListOfwalls IsNot Nothing Then
                                If ListOfwalls.Count > 0 Then
                                    ' WallSide 0 or less takes the first wall in the list and
                                    ' other sides take the last. If the list is Nothing or empty,
                                    ' WallIndex is used.
                                    If WallSide <= 0 Then
                                        UseWall = ListOfwalls(0)
                                    Else
                                        UseWall = ListOfwalls(ListOfwalls.Count - 1)
                                    End If

                                End If
                            End If
                            ' Unlike the single-wall branch, this uses the chosen wall's Y and
                            ' that wall's own stage settings.
                            Dim NewVall As Double = Calculate_SX3D_AtPoint(s, MyProject.FoundationElements, MyProject.Footings, MyWall.LineLoads,
                                MyWall.Surcharges, ReturnLine.xp(ih), MyWall.MyWall(UseWall).Y, ReturnLine.yp(ih), ReturnLine.v(ih), MyWall.Walls(UseWall).Stages(s), MyLine, MyWall, iadd, myangle,
                                UserSoilOption, WallSide, PointsUsed, Extend, WidthBetweenBoring, False, QXFlag, MyProject, 0)

                            ReturnLine.qx(ih, s) = Math.Max(-NewVall * LoopDivision, 0)
                        Next
                    End If
                End If

            End With
            ' an(i) is the angle of the segment from node i-1 to node i.
            For i As Integer = 1 To ReturnLine.np
                ReturnLine.an(i) = GeometryHelpers.FindAnglefromX(ReturnLine.xp(i), ReturnLine.yp(i), ReturnLine.xp(i - 1), ReturnLine.yp(i - 1))
            Next
            ' Node 0 has no segment above it, so it copies node 1's angle. There are always at
            ' least two nodes, the foot and the surface point, so index 1 exists.
            ReturnLine.an(0) = ReturnLine.an(1)
            ' np is read back from the upper bound of xp so that it matches the array size set by
            ' Redim_RT_Line.
            ReturnLine.np = ReturnLine.xp.GetUpperBound(0)
            Return ReturnLine

        End Function

#Region "       Moments From the EQ Line"
        ''' <summary>
        ''' Integrates the EQx profile in column iCalc down the line, from node s to the cut
        ''' elevation ELToCutLine; s is used here as a starting node index. The return value is the
        ''' sum of the segment areas, and FXOUT gets the sum of each area times its lever arm above
        ''' the reference elevation MOMENT, which is only read. When the cut falls between two
        ''' nodes, the node next to it is moved onto the cut with an interpolated EQx, so the line's
        ''' yp and EQx arrays are changed in place.
        ''' </summary>
        Public Shared Function MSE_RTline_FX_MEQ(ByVal BOUNDARY_LINE_FREEFIELD As SectionGeometry.RtLine, ByRef iCalc As Integer, ByRef s As Integer, ByRef ELToCutLine As Double, ByRef FXOUT As Double, ByRef MOMENT As Double) As Double
            'Enter a Parameter as VariableY
            Dim MOM As Double
            ' The moment total is kept separately and is handed out only through FXOUT at the end.
            Dim MOMENTSUM As Double
            FXOUT = 0
            MSE_RTline_FX_MEQ = 0
            'CUT Wall

            Dim k As Integer = WallDesign.Find_iAtEL(BOUNDARY_LINE_FREEFIELD.yp, ELToCutLine)
            ' This is the index of the last node, read from the size of the xp array.
            Dim k_Bottom As Integer = BOUNDARY_LINE_FREEFIELD.xp.GetUpperBound(0)
            ' A cut below the bottom node is clamped to the bottom node, so the whole line from s
            ' is integrated.
            If ELToCutLine < BOUNDARY_LINE_FREEFIELD.yp(k_Bottom) = True Then k = k_Bottom

            If k = k_Bottom Then
                For i As Integer = s + 1 To k
                    Dim HEIGHT As Double
                    HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                    ' Each segment adds a stored constant times the sum of its two end values
                    ' times its absolute height. The result is the function's return value.
                    Dim MyVolume As Double = BinaryResources.GetDouble(17) * (BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc) + BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc)) * Math.Abs(HEIGHT)
                    MSE_RTline_FX_MEQ = MSE_RTline_FX_MEQ + MyVolume
                    ' The value returned here is subtracted from the upper node's elevation, so it
                    ' is treated as the depth of the segment's centroid below that node.
                    Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc), BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc))
                    ' The lever arm is the centroid elevation minus MOMENT. For example, an upper
                    ' node at 10 with a centroid depth of 1.2 and MOMENT 0 gives 8.8 times the
                    ' segment value.
                    MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                    MOMENTSUM = MOMENTSUM + MOM
                Next

            ElseIf ELToCutLine < BOUNDARY_LINE_FREEFIELD.yp(k) = True Then
                'INSERT A NODE BECOMING THE NEW K
                'LETS FIND THE NEW value of seismic.
                BOUNDARY_LINE_FREEFIELD.EQx(k + 1, iCalc) = GeometryHelpers.Find_VALinBetweenX(ELToCutLine, BOUNDARY_LINE_FREEFIELD.yp(k + 1), BOUNDARY_LINE_FREEFIELD.EQx(k + 1, iCalc), BOUNDARY_LINE_FREEFIELD.yp(k), BOUNDARY_LINE_FREEFIELD.EQx(k, iCalc))
                ' The cut lies below node k, so node k+1 is moved up onto it. EQx is interpolated
                ' first because that step still reads the old yp(k+1); overwriting yp first would
                ' break the interpolation.
                BOUNDARY_LINE_FREEFIELD.yp(k + 1) = ELToCutLine
                ' The loop runs one node further, down to the moved node k+1.
                For i As Integer = s + 1 To k + 1
                    Dim HEIGHT As Double
                    HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                    Dim MyVolume As Double = BinaryResources.GetDouble(17) * (BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc) + BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc)) * Math.Abs(HEIGHT)
                    MSE_RTline_FX_MEQ = MSE_RTline_FX_MEQ + MyVolume
                    Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc), BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc))
                    MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                    MOMENTSUM = MOMENTSUM + MOM
                Next

            ElseIf ELToCutLine > BOUNDARY_LINE_FREEFIELD.yp(k) = True Then
                'INSERT A NODE BECOMING THE NEW K
                'LETS FIND THE NEW value of seismic.
                BOUNDARY_LINE_FREEFIELD.EQx(k, iCalc) = GeometryHelpers.Find_VALinBetweenX(ELToCutLine, BOUNDARY_LINE_FREEFIELD.yp(k), BOUNDARY_LINE_FREEFIELD.EQx(k, iCalc), BOUNDARY_LINE_FREEFIELD.yp(k - 1), BOUNDARY_LINE_FREEFIELD.EQx(k - 1, iCalc))
                ' The cut lies above node k, so node k itself is moved up onto it, with EQx
                ' interpolated between nodes k-1 and k. This needs k to be at least 1.
                BOUNDARY_LINE_FREEFIELD.yp(k) = ELToCutLine
                For i As Integer = s + 1 To k
                    Dim HEIGHT As Double
                    HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                    Dim MyVolume As Double = BinaryResources.GetDouble(17) * (BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc) + BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc)) * Math.Abs(HEIGHT)
                    MSE_RTline_FX_MEQ = MSE_RTline_FX_MEQ + MyVolume
                    Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc), BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc))
                    MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                    MOMENTSUM = MOMENTSUM + MOM
                Next

            Else
                ' The cut equals yp(k) exactly, so no node is moved.
                For i As Integer = s + 1 To k
                    Dim HEIGHT As Double
                    HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                    Dim MyVolume As Double = BinaryResources.GetDouble(17) * (BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc) + BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc)) * Math.Abs(HEIGHT)
                    MSE_RTline_FX_MEQ = MSE_RTline_FX_MEQ + MyVolume
                    Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc), BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc))
                    MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                    MOMENTSUM = MOMENTSUM + MOM
                Next
            End If
            ' FXOUT carries the moment sum, while the function's own value is the force sum.
            FXOUT = MOMENTSUM

        End Function


        ''' <summary>
        ''' Integrates the EQx profile in column iCalc between two elevations, from p1 at the top
        ''' down to p2 at the bottom, about the reference elevation MOMENT. The return value is the
        ''' sum of the segment areas, and FXOUT gets the sum of the moments. When both bounds cover
        ''' the whole line it sums every segment. Otherwise the node at or next to each bound is
        ''' moved onto it with an interpolated EQx, which changes the line's arrays in place, and
        ''' only the segments between the two bounds are summed.
        ''' </summary>
        Public Shared Function MSE_RTline_FX_MEQ_Exact(ByVal BOUNDARY_LINE_FREEFIELD As SectionGeometry.RtLine, ByRef iCalc As Integer, ByRef p1 As Double, ByRef p2 As Double, ByRef FXOUT As Double, ByRef MOMENT As Double) As Double
            'Enter a Parameter as VariableY
            Dim MOM As Double
            Dim MOMENTSUM As Double
            FXOUT = 0
            MSE_RTline_FX_MEQ_Exact = 0
            'CUT Wall

            Dim k_top As Integer = WallDesign.Find_iAtEL(BOUNDARY_LINE_FREEFIELD.yp, p1)
            Dim k_bottom As Integer = WallDesign.Find_iAtEL(BOUNDARY_LINE_FREEFIELD.yp, p2)
            ' This is the index of the last node of the line.
            Dim k_Bottom_Of_RTLine As Integer = BOUNDARY_LINE_FREEFIELD.xp.GetUpperBound(0)


            ' A p2 below the bottom node is clamped to the last node.
            If p2 < BOUNDARY_LINE_FREEFIELD.yp(k_Bottom_Of_RTLine) = True Then
                k_bottom = k_Bottom_Of_RTLine
            End If

            ' A bound at or above the first node is clamped to node 0.
            If p1 >= BOUNDARY_LINE_FREEFIELD.yp(0) Then k_top = 0
            If p2 >= BOUNDARY_LINE_FREEFIELD.yp(0) Then k_bottom = 0

            ' The whole line is summed only when p1 is clamped to the top and k_bottom is the last
            ' node, either through the clamp or because Find_iAtEL returned it.
            If k_bottom = k_Bottom_Of_RTLine And k_top = 0 Then
                For i As Integer = k_top + 1 To k_bottom
                    Dim HEIGHT As Double
                    HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                    Dim MyVolume As Double = BinaryResources.GetDouble(17) * (BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc) + BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc)) * Math.Abs(HEIGHT)
                    MSE_RTline_FX_MEQ_Exact = MSE_RTline_FX_MEQ_Exact + MyVolume
                    Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc), BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc))
                    MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                    MOMENTSUM = MOMENTSUM + MOM
                Next
            Else
                'BOTH FOUND no added line or nodes needed..
                If p1 < BOUNDARY_LINE_FREEFIELD.yp(k_top) = True Then
                    ' Here p1 lies below node k_top, so that node is moved down onto p1 with its
                    ' EQx interpolated toward node k_top+1. The segments above it are then left
                    ' out.
                    BOUNDARY_LINE_FREEFIELD.EQx(k_top, iCalc) = GeometryHelpers.Find_VALinBetweenX(p1, BOUNDARY_LINE_FREEFIELD.yp(k_top + 1), BOUNDARY_LINE_FREEFIELD.EQx(k_top + 1, iCalc), BOUNDARY_LINE_FREEFIELD.yp(k_top), BOUNDARY_LINE_FREEFIELD.EQx(k_top, iCalc))
                    BOUNDARY_LINE_FREEFIELD.yp(k_top) = p1
                    ' The jump skips the second top test and goes straight to the bottom handling.
                    GoTo 8
                End If
                If p1 > BOUNDARY_LINE_FREEFIELD.yp(k_top) = True Then
                    ' Here p1 lies above node k_top, so node k_top-1 is moved down onto p1, with
                    ' its EQx interpolated from nodes k_top-1 and k_top.
                    BOUNDARY_LINE_FREEFIELD.EQx(k_top - 1, iCalc) = GeometryHelpers.Find_VALinBetweenX(p1, BOUNDARY_LINE_FREEFIELD.yp(k_top), BOUNDARY_LINE_FREEFIELD.EQx(k_top, iCalc), BOUNDARY_LINE_FREEFIELD.yp(k_top - 1), BOUNDARY_LINE_FREEFIELD.EQx(k_top - 1, iCalc))
                    BOUNDARY_LINE_FREEFIELD.yp(k_top - 1) = p1
                    ' k_top moves back to the node just set on p1, so the integration starts at
                    ' p1.
                    k_top = k_top - 1
                    GoTo 8
                End If

8:

                'now for the bottom
                If p2 < BOUNDARY_LINE_FREEFIELD.yp(k_bottom) = True Then
                    ' Here p2 lies below node k_bottom, so node k_bottom+1 is moved up onto p2
                    ' with an interpolated EQx. The loop then runs to that node.
                    BOUNDARY_LINE_FREEFIELD.EQx(k_bottom + 1, iCalc) = GeometryHelpers.Find_VALinBetweenX(p2, BOUNDARY_LINE_FREEFIELD.yp(k_bottom + 1), BOUNDARY_LINE_FREEFIELD.EQx(k_bottom + 1, iCalc), BOUNDARY_LINE_FREEFIELD.yp(k_bottom), BOUNDARY_LINE_FREEFIELD.EQx(k_bottom, iCalc))
                    BOUNDARY_LINE_FREEFIELD.yp(k_bottom + 1) = p2

                    For i As Integer = k_top + 1 To k_bottom + 1
                        Dim HEIGHT As Double
                        HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                        Dim MyVolume As Double = BinaryResources.GetDouble(17) * (BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc) + BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc)) * Math.Abs(HEIGHT)
                        MSE_RTline_FX_MEQ_Exact = MSE_RTline_FX_MEQ_Exact + MyVolume
                        Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc), BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc))
                        MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                        MOMENTSUM = MOMENTSUM + MOM
                    Next

                ElseIf p2 > BOUNDARY_LINE_FREEFIELD.yp(k_bottom) = True Then
                    ' Here p2 lies above node k_bottom, so that node itself is moved up onto p2,
                    ' with EQx interpolated toward node k_bottom-1.
                    BOUNDARY_LINE_FREEFIELD.EQx(k_bottom, iCalc) = GeometryHelpers.Find_VALinBetweenX(p2, BOUNDARY_LINE_FREEFIELD.yp(k_bottom), BOUNDARY_LINE_FREEFIELD.EQx(k_bottom, iCalc), BOUNDARY_LINE_FREEFIELD.yp(k_bottom - 1), BOUNDARY_LINE_FREEFIELD.EQx(k_bottom - 1, iCalc))
                    BOUNDARY_LINE_FREEFIELD.yp(k_bottom) = p2

                    ' Summing starts at k_top+1, the segment just below the top bound.
                    For i As Integer = k_top + 1 To k_bottom
                        Dim HEIGHT As Double
                        HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                        Dim MyVolume As Double = BinaryResources.GetDouble(17) * (BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc) + BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc)) * Math.Abs(HEIGHT)
                        MSE_RTline_FX_MEQ_Exact = MSE_RTline_FX_MEQ_Exact + MyVolume
                        Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc), BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc))
                        MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                        MOMENTSUM = MOMENTSUM + MOM
                    Next

                Else
                    'Final Option-
                    For i As Integer = k_top + 1 To k_bottom
                        ' Here p2 equals yp(k_bottom) exactly, so no bottom node is moved.
                        Dim HEIGHT As Double
                        HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                        Dim MyVolume As Double = BinaryResources.GetDouble(17) * (BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc) + BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc)) * Math.Abs(HEIGHT)
                        MSE_RTline_FX_MEQ_Exact = MSE_RTline_FX_MEQ_Exact + MyVolume
                        Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, BOUNDARY_LINE_FREEFIELD.EQx(i - 1, iCalc), BOUNDARY_LINE_FREEFIELD.EQx(i, iCalc))
                        MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                        MOMENTSUM = MOMENTSUM + MOM
                    Next
                End If

            End If
            ' FXOUT carries the moment sum, while the return value is the force sum.
            FXOUT = MOMENTSUM
        End Function

        ''' <summary>
        ''' Works like MSE_RTline_FX_MEQ but reads the profile from StaticX(node, iCalc) instead of
        ''' the line's EQx. The rows of StaticX must line up with the line's nodes. When the cut
        ''' falls between nodes, both StaticX and the line's yp are overwritten at the moved node,
        ''' so the caller's array changes.
        ''' </summary>
        Public Shared Function MSE_RTline_FX_MOM_FromValues(ByVal BOUNDARY_LINE_FREEFIELD As SectionGeometry.RtLine, ByRef iCalc As Integer, ByRef s As Integer, ByRef ELToCutLine As Double, ByRef FXOUT As Double, ByRef MOMENT As Double, ByRef StaticX As Double(,)) As Double
            'Enter a Parameter as VariableY
            Dim MOM As Double
            ' The moment total is returned through FXOUT, separate from the force sum returned by
            ' the function.
            Dim MOMENTSUM As Double
            FXOUT = 0
            MSE_RTline_FX_MOM_FromValues = 0
            'CUT Wall

            Dim k As Integer = WallDesign.Find_iAtEL(BOUNDARY_LINE_FREEFIELD.yp, ELToCutLine)
            Dim k_Bottom As Integer = BOUNDARY_LINE_FREEFIELD.xp.GetUpperBound(0)
            ' A cut below the bottom node is clamped to the last node, so every segment from node
            ' s is summed.
            If ELToCutLine < BOUNDARY_LINE_FREEFIELD.yp(k_Bottom) = True Then k = k_Bottom

            If k = k_Bottom Then
                For i As Integer = s + 1 To k
                    Dim HEIGHT As Double
                    HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                    ' The segment value is a stored constant times the sum of the two StaticX end
                    ' values times the absolute height.
                    Dim MyVolume As Double = BinaryResources.GetDouble(17) * (StaticX(i - 1, iCalc) + StaticX(i, iCalc)) * Math.Abs(HEIGHT)
                    MSE_RTline_FX_MOM_FromValues = MSE_RTline_FX_MOM_FromValues + MyVolume
                    Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, StaticX(i - 1, iCalc), StaticX(i, iCalc))
                    ' The lever arm is measured from the segment's centroid elevation to the
                    ' reference elevation MOMENT.
                    MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                    MOMENTSUM = MOMENTSUM + MOM
                Next

            ElseIf ELToCutLine < BOUNDARY_LINE_FREEFIELD.yp(k) = True Then
                'INSERT A NODE BECOMING THE NEW K
                'LETS FIND THE NEW value of seismic.
                StaticX(k + 1, iCalc) = GeometryHelpers.Find_VALinBetweenX(ELToCutLine, BOUNDARY_LINE_FREEFIELD.yp(k + 1), StaticX(k + 1, iCalc), BOUNDARY_LINE_FREEFIELD.yp(k), StaticX(k, iCalc))
                ' StaticX(k+1) was interpolated using the old yp(k+1), so the node is moved onto
                ' the cut only after that. The loop then runs to k+1.
                BOUNDARY_LINE_FREEFIELD.yp(k + 1) = ELToCutLine
                For i As Integer = s + 1 To k + 1
                    Dim HEIGHT As Double
                    HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                    Dim MyVolume As Double = BinaryResources.GetDouble(17) * (StaticX(i - 1, iCalc) + StaticX(i, iCalc)) * Math.Abs(HEIGHT)
                    MSE_RTline_FX_MOM_FromValues = MSE_RTline_FX_MOM_FromValues + MyVolume
                    Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, StaticX(i - 1, iCalc), StaticX(i, iCalc))
                    MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                    MOMENTSUM = MOMENTSUM + MOM
                Next

            ElseIf ELToCutLine > BOUNDARY_LINE_FREEFIELD.yp(k) = True Then
                'INSERT A NODE BECOMING THE NEW K
                'LETS FIND THE NEW value of seismic.
                StaticX(k, iCalc) = GeometryHelpers.Find_VALinBetweenX(ELToCutLine, BOUNDARY_LINE_FREEFIELD.yp(k), StaticX(k, iCalc), BOUNDARY_LINE_FREEFIELD.yp(k - 1), StaticX(k - 1, iCalc))
                ' The cut lies above node k, so node k is moved up onto it after StaticX(k) is
                ' interpolated toward node k-1. This needs k to be at least 1.
                BOUNDARY_LINE_FREEFIELD.yp(k) = ELToCutLine
                For i As Integer = s + 1 To k
                    Dim HEIGHT As Double
                    HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                    Dim MyVolume As Double = BinaryResources.GetDouble(17) * (StaticX(i - 1, iCalc) + StaticX(i, iCalc)) * Math.Abs(HEIGHT)
                    MSE_RTline_FX_MOM_FromValues = MSE_RTline_FX_MOM_FromValues + MyVolume
                    Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, StaticX(i - 1, iCalc), StaticX(i, iCalc))
                    MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                    MOMENTSUM = MOMENTSUM + MOM
                Next

            Else
                ' The cut equals yp(k) exactly, so nothing is moved and the segments from s+1 to k
                ' are summed.
                For i As Integer = s + 1 To k
                    Dim HEIGHT As Double
                    HEIGHT = BOUNDARY_LINE_FREEFIELD.yp(i - 1) - BOUNDARY_LINE_FREEFIELD.yp(i)
                    Dim MyVolume As Double = BinaryResources.GetDouble(17) * (StaticX(i - 1, iCalc) + StaticX(i, iCalc)) * Math.Abs(HEIGHT)
                    MSE_RTline_FX_MOM_FromValues = MSE_RTline_FX_MOM_FromValues + MyVolume
                    Dim Abase As Double = GeometryHelpers.TrapezoidRight_Center(HEIGHT, StaticX(i - 1, iCalc), StaticX(i, iCalc))
                    MOM = (BOUNDARY_LINE_FREEFIELD.yp(i - 1) - Abase - MOMENT) * MyVolume 'This is the CG from the bottom of the Wall
                    MOMENTSUM = MOMENTSUM + MOM
                Next
            End If
            ' FXOUT gets the moment sum, while the function value holds the force sum.
            FXOUT = MOMENTSUM

        End Function
#End Region
    End Class

End Module
