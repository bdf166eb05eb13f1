Partial Module WalerAnalysis
    Partial Public Class Waler
        ''' <summary>
        ''' Draws one waler in plan on g_P and builds its outline in Me.Section.Path, choosing the
        ''' drawing route from WalerSectionType. Type 1 draws each stored segment with a member
        ''' taken from MCjoints(CurrentIndex), then adds the joint paths. Type 0 draws a single
        ''' steel or concrete member whose two end nodes are moved to meet any linked start or end
        ''' waler. Type 2 draws a section sized from g_.Bearings. After that, a name label is drawn
        ''' when the scale allows it, and finally the steel connections tagged to this waler. i_Sj
        ''' is ByRef, and the type 2 route overwrites it, so the caller's variable changes.
        ''' </summary>
        Public Sub DrawPlan(ByVal Draw_Anchor As Boolean, ByRef WLIndex As Integer,
                                        ByRef g_P As System.Drawing.Graphics,
                                         ByRef NodeObj As List(Of WaleSectionModule.WaleSection), ByRef RefNodeObj As NodeTools.Node,
                                        ByRef RefObj2 As NodeTools.Node, ByRef MehwarObj As GraphDrawing2.GraphSettings,
                                        ByRef AcadObject As ProjectInfoHelper.ProjectInfo2,
                                         ByRef i_Lw As Double, ByRef i_Kw As Double,
                                         ByRef i_Lj As Double, ByRef i_Kj As Double, ByRef i_Sj As Double, ByRef i_Dj As Double,
                                           ByRef Draw_Wall_Or_Diaphragm As Boolean, ByRef HighLight As Boolean,
                                         ByRef ShowID As Boolean, ByRef MCjoints As List(Of BeamJackModule.JackBeam),
                                           ByRef g_ As CountryLookup.ProjectModel, Optional ByVal ShowSection As Boolean = False)

            ' Copied from Me.WL_Index and used to index g_.Connectors2, MCjoints and NodeObj. The
            ' WLIndex parameter is used only when the connections are drawn at the end.
            Dim CurrentIndex As Integer
            ' Any exception in the section drawing or the label drawing is caught and dropped, for
            ' example an index past the end of MCjoints or NodeObj. The rest of this block is then
            ' skipped, but the connection drawing in the second Try still runs.
            Try
                ' Creates the section on first use, so that the Reset and AddPath calls below
                ' always have a path object to work on. It is built from four resource integers.
                If Me.Section Is Nothing Then Me.Section = New PathDetection.PathShape(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                CurrentIndex = Me.WL_Index

                ' Crimson is the normal fill and white marks a highlighted waler. Only the type 0
                ' steel branch fills with hb. The concrete branch uses its own brush, and type 2
                ' replaces hb with BurlyWood whatever HighLight is.
                Dim WalerColor As Color = Color.Crimson
                If HighLight Then WalerColor = Color.White
                Dim hb As SolidBrush = New SolidBrush(WalerColor)
                Select Case Me.WalerSectionType
                    Case 1
                        ' Segments are generated only while the list is empty. Later calls reuse
                        ' the stored list, so a change in geometry is not picked up unless
                        ' Segments is cleared first.
                        If Me.Segments.Count = 0 Then Me.Segments = Me.generateHydWaleSegList(g_) 'generates segments
                        ' Clears the outline before the segments are appended, so repeated redraws
                        ' do not pile up copies. Only this branch resets the path; the type 0 and
                        ' type 2 branches append to whatever path already exists.
                        Me.Section.Path.Reset()
                        For Each wseg As HydSegment In Me.Segments
                            ' Each segment gets its own path, which DrawPlan_Beam fills in. It is
                            ' merged into the section outline after the Select.
                            Dim segPath As New Drawing2D.GraphicsPath()
                            ' The segment type picks both the member and the colour. Type 0 uses
                            ' PrimaryBeam in the connector colour, 1 uses JackBeamB in red, 2 uses
                            ' JackBeamA in yellow, 3 uses SecondaryBeam in orange, and any other
                            ' value uses PrimaryBeam in gray. Every case passes the same resource
                            ' value for both end angles, so segments are drawn with no skewed end
                            ' cut.
                            Select Case wseg.Type
                                Case 0
                                    ' The colour comes from g_.Connectors2 at this waler's index,
                                    ' so that list must have an entry at WL_Index, just as
                                    ' MCjoints must.
                                    Dim beamColor As New SolidBrush(g_.Connectors2(CurrentIndex).MyColor)
                                    ' CInt rounds the pixel origin half-to-even. An i_Lw of 10.5
                                    ' becomes 10, and 11.5 becomes 12.
                                    Call PlanRenderer2.DrawPlan_Beam(g_P, MCjoints(CurrentIndex).PrimaryBeam, CInt(i_Lw), CInt(i_Kw), MehwarObj, i_Lj, i_Kj, wseg.NodeStart, wseg.NodeEnd, i_Sj, i_Dj, Draw_Wall_Or_Diaphragm, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), segPath, beamColor, CBool(BinaryResources.GetInt(0)))
                                Case 1
                                    Dim pipeConnColor As New SolidBrush(Color.Red)
                                    Call PlanRenderer2.DrawPlan_Beam(g_P, MCjoints(CurrentIndex).JackBeamB, CInt(i_Lw), CInt(i_Kw), MehwarObj, i_Lj, i_Kj, wseg.NodeStart, wseg.NodeEnd, i_Sj, i_Dj, Draw_Wall_Or_Diaphragm, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), segPath, pipeConnColor, CBool(BinaryResources.GetInt(0)))
                                Case 2
                                    Dim rectConcColor As New SolidBrush(Color.Yellow)
                                    Call PlanRenderer2.DrawPlan_Beam(g_P, MCjoints(CurrentIndex).JackBeamA, CInt(i_Lw), CInt(i_Kw), MehwarObj, i_Lj, i_Kj, wseg.NodeStart, wseg.NodeEnd, i_Sj, i_Dj, Draw_Wall_Or_Diaphragm, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), segPath, rectConcColor, CBool(BinaryResources.GetInt(0)))
                                Case 3
                                    Dim ssblColor As New SolidBrush(Color.Orange)
                                    Call PlanRenderer2.DrawPlan_Beam(g_P, MCjoints(CurrentIndex).SecondaryBeam, CInt(i_Lw), CInt(i_Kw), MehwarObj, i_Lj, i_Kj, wseg.NodeStart, wseg.NodeEnd, i_Sj, i_Dj, Draw_Wall_Or_Diaphragm, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), segPath, ssblColor, CBool(BinaryResources.GetInt(0)))
                                Case Else
                                    Dim othercolor As New SolidBrush(Color.Gray)
                                    Call PlanRenderer2.DrawPlan_Beam(g_P, MCjoints(CurrentIndex).PrimaryBeam, CInt(i_Lw), CInt(i_Kw), MehwarObj, i_Lj, i_Kj, wseg.NodeStart, wseg.NodeEnd, i_Sj, i_Dj, Draw_Wall_Or_Diaphragm, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), segPath, othercolor, CBool(BinaryResources.GetInt(0)))
                            End Select

                            ' Appends this segment's outline to the waler outline. The connect
                            ' flag comes from a resource integer converted with CBool, which is
                            ' False only for zero.
                            Me.Section.Path.AddPath(segPath, CBool(BinaryResources.GetInt(0)))

                        Next


                        ' drawJoints draws the joints of this waler's joint record and returns
                        ' their outlines. They are added after the segments so the outline covers
                        ' both.
                        Dim JoinPathList As List(Of Drawing2D.GraphicsPath) = drawJoints(g_P, MCjoints(CurrentIndex), i_Lw, i_Kw, MehwarObj, RefNodeObj, RefObj2, MCjoints, g_.GeneralInfo)

                        For Each ptravil As Drawing2D.GraphicsPath In JoinPathList
                            Me.Section.Path.AddPath(ptravil, CBool(BinaryResources.GetInt(0)))
                        Next
                    ' Single-member waler. The inner Select on the node type decides between the
                    ' steel beam route and the concrete cap beam route.
                    Case 0
                        Select Case NodeObj(Me.WL_Index).Type
                            Case 0
                                ' ynod and ynod2 are the end points actually drawn. They start as
                                ' clones so that moving them to meet linked walers never moves
                                ' RefNodeObj or RefObj2. Those two are still needed for the axis
                                ' angle, the moment joints and the label.
                                Dim ynod As NodeTools.Node
                                Dim ynod2 As NodeTools.Node
                                ' End cut angles passed to DrawPlan_Beam. They keep this default
                                ' unless a linked start or end waler below recomputes them.
                                Dim Angle1 As Double = BinaryResources.GetDouble(8)
                                Dim Angle2 As Double = BinaryResources.GetDouble(8)
                                ynod = RefNodeObj.Clone(CBool(BinaryResources.GetInt(1)))
                                ynod2 = RefObj2.Clone(CBool(BinaryResources.GetInt(1)))
                                'check whether a waler is linked as the start waler
                                If Me.StartWalerIndex >= BinaryResources.GetInt(1) AndAlso Me.ConnectionTypeToStartWaler > BinaryResources.GetInt(1) Then

                                    ' Start-waler link. The end point ynod is moved so this beam
                                    ' meets the face of the waler it starts from. The way it is
                                    ' moved depends on ConnectionTypeToStartWaler.
                                    Dim WL1 As Waler
                                    Dim tmpList As List(Of NodeTools.Node)
                                    Dim TestLevelCondition_StartAndDifferentX_Waler As Boolean

                                    ' Looks up the linked start waler in the project's waler list.
                                    WL1 = GetStartWaler(g_.Walers, CBool(BinaryResources.GetInt(0)))

                                    tmpList = New List(Of NodeTools.Node)
                                    ' Gets the linked waler's two end nodes. The list created on
                                    ' the line above is replaced at once. The code reads two
                                    ' entries by resource index, so the returned list must be at
                                    ' least that long.
                                    tmpList = WL1.GetStartEndNodes(g_.Nodes, g_.Connectors, g_.WallPerimeters, g_.Walers, CBool(BinaryResources.GetInt(0)))

                                    ' Angle1_Level is the direction of this waler's axis from
                                    ' RefNodeObj to RefObj2. Angle2_Level is the direction of the
                                    ' linked waler, taken between its two returned nodes. Both are
                                    ' in radians, because they go straight into Math.Tan and
                                    ' Math.Sin.
                                    Dim Angle1_Level As Double = GeometryHelpers.FindAnglefromX(RefNodeObj, RefObj2)
                                    Dim Angle2_Level As Double = GeometryHelpers.FindAnglefromX(tmpList(BinaryResources.GetInt(1)), tmpList(BinaryResources.GetInt(0)))

                                    ' Plan widths of the linked waler and of this waler. Both
                                    ' calls pass WL1.WL_Index as the index argument.
                                    Dim WalerPlanWidthLevel_1 As Double = WL1.Return_MyPlanWidth(NodeObj, g_.Connectors2, WL1.WL_Index, g_, CBool(BinaryResources.GetInt(0)))
                                    Dim WalerPlanWidthLevelCounterPart As Double = Me.Return_MyPlanWidth(NodeObj, g_.Connectors2, WL1.WL_Index, g_, CBool(BinaryResources.GetInt(0)))

                                    ' With ExtendWalerStartType 0, the flag is set only when this
                                    ' waler's RefObj2 coincides, after rounding both coordinates,
                                    ' with the linked waler's node. Any other extend type sets it
                                    ' unconditionally. The flag otherwise keeps the Boolean
                                    ' default False.
                                    If Me.ExtendWalerStartType = 0 Then
                                        If Math.Round(RefObj2.X, BinaryResources.GetInt(2)) = Math.Round(tmpList(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) And
                                            Math.Round(RefObj2.Y, BinaryResources.GetInt(2)) = Math.Round(tmpList(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(2)) Then

                                            TestLevelCondition_StartAndDifferentX_Waler = CBool(BinaryResources.GetInt(0))
                                        End If
                                    Else
                                        TestLevelCondition_StartAndDifferentX_Waler = CBool(BinaryResources.GetInt(0))
                                    End If

                                    ' The Case labels are resource integers evaluated at run time.
                                    ' Select Case takes the first label that matches, so if two
                                    ' labels evaluate to the same value, the later case is never
                                    ' reached.
                                    Select Case Me.ConnectionTypeToStartWaler
                                        Case BinaryResources.GetInt(0)

                                            Dim retObj As New NodeTools.Node(CBool(BinaryResources.GetInt(1)))

                                            If TestLevelCondition_StartAndDifferentX_Waler Then
                                                Dim IsVertical As Boolean = CBool(BinaryResources.GetInt(1))
                                                ' Moves the linked waler's node sideways by its plan
                                                ' width, at its axis angle minus a resource angle,
                                                ' to get a point on its face line. That line, with
                                                ' slope tan(Angle2_Level), is intersected with this
                                                ' waler's axis through RefNodeObj. ynod.X and ynod.Y
                                                ' are passed as the output coordinates. IsVertical
                                                ' flips when the linked waler's two nodes share an
                                                ' X, because a slope cannot describe a vertical
                                                ' line.
                                                retObj = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(1)), WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then IsVertical = CBool(BinaryResources.GetInt(0))
                                                GeometryHelpers.LinesInfiniteIntersect(retObj.X, retObj.Y, Math.Tan(Angle2_Level), IsVertical, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), ynod.X, ynod.Y)
                                            Else
                                                ' Non-coincident case. The start end is first
                                                ' shifted along this waler's axis by an amount based
                                                ' on the angle between the two axes. It is then
                                                ' pulled onto the linked waler's face if that point
                                                ' is close enough.
                                                Dim Test_Level_Condition_And_Start_Waler As Boolean = CBool(BinaryResources.GetInt(0))
                                                ' Inside this Case, the first test repeats the Case
                                                ' condition. In effect, the linked waler's own end
                                                ' connection type decides whether the shift is
                                                ' applied.
                                                If Me.ConnectionTypeToStartWaler = BinaryResources.GetInt(0) AndAlso g_.Walers(Me.StartWalerIndex).ConnectionTypeToEndWaler = BinaryResources.GetInt(0) Then
                                                    Angle1 = Angle1_Level + BinaryResources.GetDouble(14) - Angle2_Level
                                                    Test_Level_Condition_And_Start_Waler = CBool(BinaryResources.GetInt(1))

                                                    ' The shift along the axis is a resource factor
                                                    ' times this waler's width times tan(Angle1). It
                                                    ' grows quickly as Angle1 approaches a right angle.
                                                    Dim OffSetToNode2 As Double = BinaryResources.GetDouble(392) * WalerPlanWidthLevelCounterPart * Math.Tan(Angle1)
                                                    ' When the rounded absolute sine of Angle1 equals a
                                                    ' resource value, both the cut angle and the shift
                                                    ' are reset to the default, so the end is drawn
                                                    ' square.
                                                    If Math.Round(Math.Abs(Math.Sin(Angle1)), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(9) Then
                                                        Angle1 = BinaryResources.GetDouble(8)
                                                        OffSetToNode2 = BinaryResources.GetDouble(8)
                                                    End If

                                                    ' Moves the start point from RefNodeObj along this
                                                    ' waler's own axis direction by the computed shift.
                                                    ynod = GeometryHelpers.OffSetNodeObj(RefNodeObj, OffSetToNode2, Angle1_Level, BinaryResources.GetDouble(8))
                                                End If

                                                Dim TestLevelConditionAndEndWaler As Boolean = CBool(BinaryResources.GetInt(1))
                                                If Test_Level_Condition_And_Start_Waler Then

                                                    ' The face point is taken from the other linked node
                                                    ' here, unlike the coincident branch. The vertical
                                                    ' flag is derived in the same way from equal X
                                                    ' values.
                                                    retObj = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(0)), WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                    If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then TestLevelConditionAndEndWaler = CBool(BinaryResources.GetInt(0))

                                                    ' The intersection is written into a clone, so a
                                                    ' failed or distant result leaves the shifted ynod
                                                    ' untouched.
                                                    Dim TempNodeObj11 As NodeTools.Node = ynod.Clone(CBool(BinaryResources.GetInt(1)))
                                                    If GeometryHelpers.LinesInfiniteIntersect(retObj.X, retObj.Y, Math.Tan(Angle2_Level), TestLevelConditionAndEndWaler, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), TempNodeObj11.X, TempNodeObj11.Y) Then

                                                        ' The intersection is accepted only if
                                                        ' LinesInfiniteIntersect reports success and the
                                                        ' point lies within this waler's plan width of the
                                                        ' shifted end, after rounding both distances. A
                                                        ' nearly parallel pair can give a far-off
                                                        ' intersection, and this test rejects it.
                                                        If Math.Round(GeometryHelpers.Node_DistancePlan(TempNodeObj11, ynod), BinaryResources.GetInt(18)) <= Math.Round(WalerPlanWidthLevelCounterPart, BinaryResources.GetInt(18)) Then
                                                            ynod = TempNodeObj11.Clone(CBool(BinaryResources.GetInt(1)))
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        ' The cut angle is built from a resource factor times the
                                        ' sum of both axis angles plus a resource angle. That is
                                        ' then subtracted from Angle1_Level plus the same resource
                                        ' angle. The start is shifted along the axis by a resource
                                        ' factor times this waler's width times tan of that angle.
                                        Case BinaryResources.GetInt(0) + 1
                                            Angle1 = BinaryResources.GetDouble(17) * (Angle1_Level + Angle2_Level) + BinaryResources.GetDouble(14)

                                            Angle1 = Angle1_Level + BinaryResources.GetDouble(14) - Angle1
                                            Dim OffSetToNode2 As Double = BinaryResources.GetDouble(392) * WalerPlanWidthLevelCounterPart * Math.Tan(Angle1)

                                            ynod = GeometryHelpers.OffSetNodeObj(RefNodeObj, OffSetToNode2, Angle1_Level, BinaryResources.GetDouble(8))
                                        ' Here the angle is the difference of the two axis
                                        ' directions minus a resource angle. The shift uses sin
                                        ' instead of tan, so it stays bounded by the factor times
                                        ' the width.
                                        Case BinaryResources.GetInt(0) + 2
                                            Angle1 = Angle1_Level - BinaryResources.GetDouble(12) - Angle2_Level

                                            Dim OffSetToNode2 As Double = BinaryResources.GetDouble(17) * WalerPlanWidthLevelCounterPart * Math.Sin(Angle1)

                                            ynod = GeometryHelpers.OffSetNodeObj(RefNodeObj, OffSetToNode2, Angle1_Level, BinaryResources.GetDouble(8))
                                    End Select
                                    ' Angle1 stays in radians for all the trigonometry above. It
                                    ' is multiplied by a resource factor only after that, so this
                                    ' conversion must remain the last step before drawing.
                                    Angle1 *= BinaryResources.GetDouble(423)
                                End If

                                'check whether a waler is linked as the end waler
                                If Me.EndWalerIndex >= BinaryResources.GetInt(1) AndAlso Me.ConnectionTypeToEndWaler > BinaryResources.GetInt(1) Then

                                    ' End-waler link. It mirrors the start block but moves ynod2
                                    ' and sets Angle2. Unlike the start block, the coincidence
                                    ' flag here does not depend on any extend type.
                                    Dim WL1 As Waler
                                    Dim tmpList As List(Of NodeTools.Node)
                                    Dim TestLevelCondition_End_And_DifferntX_Waler As Boolean

                                    ' Looks up the linked end waler in the project's waler list.
                                    WL1 = GetEndWaler(g_.Walers, CBool(BinaryResources.GetInt(0)))

                                    tmpList = New List(Of NodeTools.Node)
                                    ' Gets the end waler's two nodes. As in the start block, the
                                    ' list must hold entries at both resource indices that are
                                    ' read.
                                    tmpList = WL1.GetStartEndNodes(g_.Nodes, g_.Connectors, g_.WallPerimeters, g_.Walers, CBool(BinaryResources.GetInt(0)))

                                    Dim Angle1_Level As Double = GeometryHelpers.FindAnglefromX(RefNodeObj, RefObj2)
                                    Dim Angle2_Level As Double = GeometryHelpers.FindAnglefromX(tmpList(BinaryResources.GetInt(1)), tmpList(BinaryResources.GetInt(0)))

                                    ' Widths are computed as in the start block, with WL1.WL_Index
                                    ' passed for both walers.
                                    Dim WalerPlanWidthLevel_1 As Double = WL1.Return_MyPlanWidth(NodeObj, g_.Connectors2, WL1.WL_Index, g_, CBool(BinaryResources.GetInt(0)))
                                    Dim WalerPlanWidthLevelCounterPart As Double = Me.Return_MyPlanWidth(NodeObj, g_.Connectors2, WL1.WL_Index, g_, CBool(BinaryResources.GetInt(0)))


                                    ' The flag is set only when RefObj2 coincides with the end
                                    ' waler's node after rounding. Otherwise it stays False.
                                    If Math.Round(RefObj2.X, BinaryResources.GetInt(2)) = Math.Round(tmpList(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) And
                                             Math.Round(RefObj2.Y, BinaryResources.GetInt(2)) = Math.Round(tmpList(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(2)) Then
                                        TestLevelCondition_End_And_DifferntX_Waler = CBool(BinaryResources.GetInt(0))
                                    End If

                                    Select Case Me.ConnectionTypeToEndWaler
                                        Case BinaryResources.GetInt(0)

                                            Dim retObj As New NodeTools.Node(CBool(BinaryResources.GetInt(1)))

                                            ' Coincident case. ynod2 is first put on the end
                                            ' waler's face line by intersection. It is then
                                            ' shifted along this waler's axis by the tan-based
                                            ' amount, unless the sine guard zeroes that amount.
                                            If TestLevelCondition_End_And_DifferntX_Waler Then
                                                Dim IsVertical As Boolean = CBool(BinaryResources.GetInt(1))
                                                retObj = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(1)), WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then IsVertical = CBool(BinaryResources.GetInt(0))
                                                ' The axis line passed in goes through RefNodeObj
                                                ' with this waler's slope. That line also passes
                                                ' through RefObj2, so the intersection lands near
                                                ' the end being trimmed.
                                                GeometryHelpers.LinesInfiniteIntersect(retObj.X, retObj.Y, Math.Tan(Angle2_Level), IsVertical, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), ynod2.X, ynod2.Y)
                                                Angle2 = Angle1_Level + BinaryResources.GetDouble(14) - Angle2_Level
                                                Dim OffSetToNode2 As Double = BinaryResources.GetDouble(392) * WalerPlanWidthLevelCounterPart * Math.Tan(Angle2)

                                                If Math.Round(Math.Abs(Math.Sin(Angle2)), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(9) Then
                                                    Angle2 = BinaryResources.GetDouble(8)
                                                    OffSetToNode2 = BinaryResources.GetDouble(8)
                                                End If
                                                ' The shift is applied only when it differs from the
                                                ' default, so a guarded or zero result leaves the
                                                ' intersection point as it is.
                                                If OffSetToNode2 <> BinaryResources.GetDouble(8) Then

                                                    ynod2 = GeometryHelpers.OffSetNodeObj(ynod2, OffSetToNode2, Angle1_Level, BinaryResources.GetDouble(8))
                                                End If
                                            Else
                                                ' Non-coincident case. The face point is taken from
                                                ' the other end-waler node, and only the
                                                ' intersection is applied, with no added shift.
                                                Dim IsVertical As Boolean = CBool(BinaryResources.GetInt(1))
                                                retObj = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(0)), WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then IsVertical = CBool(BinaryResources.GetInt(0))
                                                GeometryHelpers.LinesInfiniteIntersect(retObj.X, retObj.Y, Math.Tan(Angle2_Level), IsVertical, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), ynod2.X, ynod2.Y)
                                            End If
                                        Case BinaryResources.GetInt(0) + 1
                                            ' The angle formula differs from the start block's. A
                                            ' resource angle is added inside the factored sum, and
                                            ' a different resource angle is added outside it.
                                            Angle2 = (Angle1_Level + BinaryResources.GetDouble(10) + Angle2_Level) * BinaryResources.GetDouble(17)
                                            Angle2 = Angle1_Level + BinaryResources.GetDouble(12) - Angle2

                                            Dim OffSetToNode2 As Double = BinaryResources.GetDouble(17) * WalerPlanWidthLevelCounterPart * Math.Tan(Angle2)

                                            ' The shift is measured from RefObj2 and negated, so
                                            ' it runs against the axis direction, the mirror of
                                            ' the start end.
                                            ynod2 = GeometryHelpers.OffSetNodeObj(RefObj2, -OffSetToNode2, Angle1_Level, BinaryResources.GetDouble(8))

                                        Case BinaryResources.GetInt(0) + 2
                                            Angle2 = Angle1_Level - BinaryResources.GetDouble(12) - Angle2_Level
                                            ' The sine-based case, mirrored to the end. The offset
                                            ' from RefObj2 is negated in the same way as the case
                                            ' above.
                                            Dim OffSetToNode2 As Double = BinaryResources.GetDouble(17) * WalerPlanWidthLevelCounterPart * Math.Sin(Angle2)

                                            ynod2 = GeometryHelpers.OffSetNodeObj(RefObj2, -OffSetToNode2, Angle1_Level, BinaryResources.GetDouble(8))
                                    End Select
                                    ' Converted after all trigonometry, as Angle1 is for the start
                                    ' end.
                                    Angle2 *= BinaryResources.GetDouble(423)
                                End If

                                ' Draws the steel member stored on this node record between the
                                ' adjusted ends, with the computed cut angles. The outline is
                                ' appended straight to Me.Section.Path and filled with hb.
                                Call PlanRenderer2.DrawPlan_Beam(g_P, NodeObj(CurrentIndex).BM, CInt(i_Lw), CInt(i_Kw), MehwarObj, i_Lj, i_Kj, ynod, ynod2, i_Sj, i_Dj, Draw_Wall_Or_Diaphragm, Angle1, Angle2, Me.Section.Path, hb, CBool(BinaryResources.GetInt(0)))


                                ' Moment joints are drawn only when the location list holds more
                                ' entries than a resource count. They use the untrimmed reference
                                ' nodes and this waler's own plan width.
                                If Me.LocationList.Count > BinaryResources.GetInt(1) Then

                                    Dim BS4 As Double
                                    BS4 = Return_MyPlanWidth(NodeObj, MCjoints, CurrentIndex, g_, CBool(BinaryResources.GetInt(0)))

                                    DrawMomentJoints(g_P, RefNodeObj, RefObj2, MehwarObj, AcadObject, i_Lw, i_Kw, i_Dj, HighLight, BS4)
                                End If

                            ' Concrete member. It starts from the parameter defaults: width i_Dj,
                            ' the caller's wall or diaphragm flag, and an opaque light gray fill.
                            Case BinaryResources.GetInt(0) 'concrete cap beam

                                Dim WaleCapBeamWidth As Double = i_Dj
                                Dim DrawConcreteCap As Boolean = Draw_Wall_Or_Diaphragm
                                Dim hc As SolidBrush = New SolidBrush(Color.LightGray)
                                ' Holds this waler's full wall width once it is found. It keeps a
                                ' resource default when the waler is not a cap beam or the lookup
                                ' fails.
                                Dim InitialoneDSAfterExcavation As Double = BinaryResources.GetDouble(8)
                                ' Width of the linked waler's wall. It is declared without a
                                ' value, so it is 0.0 until a lookup succeeds, and a failed lookup
                                ' leaves 0.0 or the value from an earlier block.
                                Dim LinkedWallWidth As Double
                                ' For a cap beam, both widths come from the wall segment the waler
                                ' sits on. If that segment is not tied to a design section, the
                                ' wall is read from g_.Walls through its section index. Otherwise
                                ' it is read from the design section's wall.
                                If Me.IsCapBeam Then
                                    WaleCapBeamWidth = BinaryResources.GetDouble(8)
                                    Try
                                        ' Any indexing failure in these lookups is swallowed. Each
                                        ' width keeps whatever it held at the point of failure, at
                                        ' the least the resource default set just above.
                                        If g_.WallPerimeters(Me.WP_Index).SEGS(Me.WS_Index).DoNotLinkToDesignSection Then
                                            Dim wall_obj As WallDesign.Wall = g_.Walls(g_.WallPerimeters(Me.WP_Index).SEGS(Me.WS_Index).WallSectionIndex)
                                            ' The drawn width is the wall width divided by a
                                            ' resource divisor, while InitialoneDSAfterExcavation
                                            ' keeps the full width for the offset formulas below.
                                            WaleCapBeamWidth = wall_obj.Width / BinaryResources.GetDouble(11)
                                            InitialoneDSAfterExcavation = wall_obj.Width
                                            ' For walls of one resource-selected type class, the
                                            ' width is taken from the first diaphragm's flange
                                            ' thickness times AcadObject.Span, not from
                                            ' Wall.Width.
                                            If wall_obj.WallTypeClassIndex = BinaryResources.GetInt(75) Then
                                                WaleCapBeamWidth = wall_obj.Diaphragm(BinaryResources.GetInt(1)).FlangeThickness * AcadObject.Span / BinaryResources.GetDouble(11)
                                                InitialoneDSAfterExcavation = wall_obj.Diaphragm(BinaryResources.GetInt(1)).FlangeThickness * AcadObject.Span
                                            End If
                                        Else
                                            Dim DSindex As Integer = g_.WallPerimeters(Me.WP_Index).SEGS(Me.WS_Index).DSindex
                                            Dim WallIndex As Integer = g_.WallPerimeters(Me.WP_Index).SEGS(Me.WS_Index).WallIndex
                                            ' The linked design-section route reads the width
                                            ' through MyWall.WallWidth() and applies the same
                                            ' divisor.
                                            WaleCapBeamWidth = g_.DesignSections(DSindex).Walls(WallIndex).MyWall.WallWidth() / BinaryResources.GetDouble(11)
                                            InitialoneDSAfterExcavation = g_.DesignSections(DSindex).Walls(WallIndex).MyWall.WallWidth()
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    ' Cap beams force the fill flag and use light gray with an
                                    ' alpha taken from a resource integer. Color.FromArgb throws
                                    ' if that alpha is outside 0 to 255. The outer Catch would
                                    ' then skip the rest of the drawing.
                                    DrawConcreteCap = CBool(BinaryResources.GetInt(1))
                                    Dim WalerColorConcret As Color = Color.FromArgb(BinaryResources.GetInt(377), Color.LightGray)
                                    hc = New SolidBrush(WalerColorConcret)

                                End If

                                ' The concrete route keeps its own angle and node variables. It
                                ' never reads ynod or ynod2 from the steel route.
                                Dim Angle1 As Double = BinaryResources.GetDouble(8)
                                Dim Angle2 As Double = BinaryResources.GetDouble(8)
                                Dim nod As NodeTools.Node
                                Dim nod2 As NodeTools.Node
                                ' The clones let nod and nod2 be moved without moving the
                                ' reference nodes, which are still used for angles and the label.
                                nod = RefNodeObj.Clone(CBool(BinaryResources.GetInt(1)))
                                nod2 = RefObj2.Clone(CBool(BinaryResources.GetInt(1)))
                                'check whether a waler is linked as the start waler
                                If Me.StartWalerIndex >= BinaryResources.GetInt(1) AndAlso Me.ConnectionTypeToStartWaler > BinaryResources.GetInt(1) Then

                                    Dim WL1 As Waler
                                    Dim tmpList As List(Of NodeTools.Node)
                                    Dim TestLevelCondition_StartAndDifferentX_Waler As Boolean

                                    ' Same start-waler link as in the steel route, but concrete
                                    ' walers move nod and use widths without the cap effect.
                                    WL1 = GetStartWaler(g_.Walers, CBool(BinaryResources.GetInt(0)))

                                    tmpList = New List(Of NodeTools.Node)
                                    tmpList = WL1.GetStartEndNodes(g_.Nodes, g_.Connectors, g_.WallPerimeters, g_.Walers, CBool(BinaryResources.GetInt(0)))

                                    Dim Angle1_Level As Double = GeometryHelpers.FindAnglefromX(RefNodeObj, RefObj2)
                                    Dim Angle2_Level As Double = GeometryHelpers.FindAnglefromX(tmpList(BinaryResources.GetInt(1)), tmpList(BinaryResources.GetInt(0)))

                                    ' Return_MyPlanWidthNoCapEffect is used here, so any cap
                                    ' adjustment is applied explicitly below through
                                    ' LinkedWallWidth.
                                    Dim WalerPlanWidthLevel_1 As Double = WL1.Return_MyPlanWidthNoCapEffect(NodeObj, g_.Connectors2, WL1.WL_Index, g_)
                                    Dim WalerPlanWidthLevelCounterPart As Double = Me.Return_MyPlanWidthNoCapEffect(NodeObj, g_.Connectors2, WL1.WL_Index, g_)


                                    ' No extend-type test here. The flag is set only on
                                    ' coincidence with the linked node after rounding.
                                    If Math.Round(RefObj2.X, BinaryResources.GetInt(2)) = Math.Round(tmpList(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) And
                                             Math.Round(RefObj2.Y, BinaryResources.GetInt(2)) = Math.Round(tmpList(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(2)) Then

                                        TestLevelCondition_StartAndDifferentX_Waler = CBool(BinaryResources.GetInt(0))

                                    End If

                                    ' Reads the linked start waler's wall width by the same two
                                    ' routes used for this waler above. A failure leaves
                                    ' LinkedWallWidth at 0.0.
                                    Try
                                        If g_.WallPerimeters(WL1.WP_Index).SEGS(WL1.WS_Index).DoNotLinkToDesignSection Then
                                            Dim wall_obj As WallDesign.Wall = g_.Walls(g_.WallPerimeters(WL1.WP_Index).SEGS(WL1.WS_Index).WallSectionIndex)
                                            LinkedWallWidth = wall_obj.Width
                                            If wall_obj.WallTypeClassIndex = BinaryResources.GetInt(75) Then
                                                LinkedWallWidth = wall_obj.Diaphragm(BinaryResources.GetInt(1)).FlangeThickness * AcadObject.Span
                                            End If
                                        Else
                                            Dim DSindex As Integer = g_.WallPerimeters(WL1.WP_Index).SEGS(WL1.WS_Index).DSindex
                                            Dim WallIndex As Integer = g_.WallPerimeters(WL1.WP_Index).SEGS(WL1.WS_Index).WallIndex
                                            LinkedWallWidth = g_.DesignSections(DSindex).Walls(WallIndex).MyWall.WallWidth()
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Select Case Me.ConnectionTypeToStartWaler
                                        Case BinaryResources.GetInt(0)

                                            Dim retObj As New NodeTools.Node(CBool(BinaryResources.GetInt(1)))

                                            ' For a linked cap beam, the face offset is the
                                            ' negated difference between its width and its wall
                                            ' width, divided by a resource divisor. Otherwise it
                                            ' is just the negated width. The sign matters: the two
                                            ' branches below offset opposite nodes with opposite
                                            ' signs.
                                            If WL1.IsCapBeam Then
                                                WalerPlanWidthLevel_1 = -(WalerPlanWidthLevel_1 - LinkedWallWidth) / BinaryResources.GetDouble(11)
                                            Else
                                                WalerPlanWidthLevel_1 = -WalerPlanWidthLevel_1
                                            End If
                                            If TestLevelCondition_StartAndDifferentX_Waler Then
                                                Dim IsVertical As Boolean = CBool(BinaryResources.GetInt(1))
                                                retObj = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(1)), WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then IsVertical = CBool(BinaryResources.GetInt(0))

                                                ' Parallel guard. If the tangents of the two axes
                                                ' differ by less than a resource tolerance, no
                                                ' intersection is attempted and nod stays at
                                                ' RefNodeObj. For example, with Angle1_Level 0 and
                                                ' Angle2_Level π, tan(π) is about -1.2e-16, so the
                                                ' axes count as parallel for any tolerance above
                                                ' that.
                                                If Math.Abs(Math.Tan(Angle1_Level) - Math.Tan(Angle2_Level)) < BinaryResources.GetDouble(16) Then

                                                    nod.X = RefNodeObj.X
                                                    nod.Y = RefNodeObj.Y

                                                Else

                                                    GeometryHelpers.LinesInfiniteIntersect(retObj.X, retObj.Y, Math.Tan(Angle2_Level), IsVertical, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), nod.X, nod.Y)
                                                End If

                                            Else
                                                Dim Test_Level_Condition_And_Start_Waler As Boolean = CBool(BinaryResources.GetInt(1))
                                                ' The non-coincident branch offsets the other linked
                                                ' node by the opposite sign, so it reaches the same
                                                ' side of the linked waler from its other end.
                                                retObj = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(0)), -WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then Test_Level_Condition_And_Start_Waler = CBool(BinaryResources.GetInt(0))
                                                If Math.Abs(Math.Tan(Angle1_Level) - Math.Tan(Angle2_Level)) < BinaryResources.GetDouble(16) Then

                                                    nod.X = RefNodeObj.X
                                                    nod.Y = RefNodeObj.Y

                                                Else

                                                    ' A vertical linked waler, with both nodes at the
                                                    ' same X, flips the flag passed as the vertical
                                                    ' indicator, as IsVertical does above.
                                                    GeometryHelpers.LinesInfiniteIntersect(retObj.X, retObj.Y, Math.Tan(Angle2_Level), Test_Level_Condition_And_Start_Waler, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), nod.X, nod.Y)
                                                End If
                                            End If

                                        ' Same angle formula as in the steel route's matching
                                        ' case. The width used for the shift then depends on
                                        ' whether the linked waler is a cap beam.
                                        Case BinaryResources.GetInt(0) + 1
                                            Angle1 = BinaryResources.GetDouble(17) * (Angle1_Level + Angle2_Level) + BinaryResources.GetDouble(14)

                                            Angle1 = Angle1_Level + BinaryResources.GetDouble(14) - Angle1

                                            If WL1.IsCapBeam Then
                                                ' For a linked cap beam, the counterpart width is
                                                ' reduced by its wall width over the resource
                                                ' divisor. Otherwise the width is just negated,
                                                ' which flips the shift to the other direction along
                                                ' the axis.
                                                WalerPlanWidthLevelCounterPart += -LinkedWallWidth / BinaryResources.GetDouble(11)
                                            Else
                                                WalerPlanWidthLevelCounterPart = -WalerPlanWidthLevelCounterPart
                                            End If
                                            Dim OffSetToNode2 As Double = BinaryResources.GetDouble(17) * WalerPlanWidthLevelCounterPart * Math.Tan(Angle1)

                                            nod = GeometryHelpers.OffSetNodeObj(RefNodeObj, OffSetToNode2, Angle1_Level, BinaryResources.GetDouble(8))
                                        Case BinaryResources.GetInt(0) + 2
                                            ' The linked waler's width is adjusted using this
                                            ' waler's own wall width, InitialoneDSAfterExcavation,
                                            ' not the linked wall width. That value is set only
                                            ' when this waler is a cap beam whose lookup
                                            ' succeeded.
                                            WalerPlanWidthLevel_1 += -(WalerPlanWidthLevel_1 - InitialoneDSAfterExcavation) / BinaryResources.GetDouble(11)

                                            Dim OffsetNode As NodeTools.Node
                                            ' Unlike the first case, these intersections have no
                                            ' parallel guard. The result depends on what
                                            ' LinesInfiniteIntersect does with equal slopes.
                                            If TestLevelCondition_StartAndDifferentX_Waler Then
                                                Dim Test_Level_Condition_And_Start_Waler As Boolean = CBool(BinaryResources.GetInt(1))
                                                OffsetNode = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(1)), WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then Test_Level_Condition_And_Start_Waler = CBool(BinaryResources.GetInt(0))
                                                GeometryHelpers.LinesInfiniteIntersect(OffsetNode.X, OffsetNode.Y, Math.Tan(Angle2_Level), Test_Level_Condition_And_Start_Waler, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), nod.X, nod.Y)

                                            Else
                                                Dim Test_Level_Condition_And_Start_Waler As Boolean = CBool(BinaryResources.GetInt(1))
                                                OffsetNode = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(0)), -WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then Test_Level_Condition_And_Start_Waler = CBool(BinaryResources.GetInt(0))
                                                GeometryHelpers.LinesInfiniteIntersect(OffsetNode.X, OffsetNode.Y, Math.Tan(Angle2_Level), Test_Level_Condition_And_Start_Waler, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), nod.X, nod.Y)
                                            End If
                                    End Select
                                    ' Converted after the trigonometry, as in the steel route.
                                    Angle1 *= BinaryResources.GetDouble(423)
                                End If
                                'check whether a waler is linked as the end waler
                                If Me.EndWalerIndex >= BinaryResources.GetInt(1) AndAlso Me.ConnectionTypeToEndWaler > BinaryResources.GetInt(1) Then

                                    Dim WL1 As Waler
                                    Dim tmpList As List(Of NodeTools.Node)
                                    Dim TestLevelCondition_End_And_DifferntX_Waler As Boolean

                                    ' End-waler link for the concrete route, mirroring the start
                                    ' block and moving nod2.
                                    WL1 = GetEndWaler(g_.Walers, CBool(BinaryResources.GetInt(0)))
                                    tmpList = New List(Of NodeTools.Node)
                                    tmpList = WL1.GetStartEndNodes(g_.Nodes, g_.Connectors, g_.WallPerimeters, g_.Walers, CBool(BinaryResources.GetInt(0)))

                                    Dim Angle1_Level As Double = GeometryHelpers.FindAnglefromX(RefNodeObj, RefObj2)
                                    Dim Angle2_Level As Double = GeometryHelpers.FindAnglefromX(tmpList(BinaryResources.GetInt(1)), tmpList(BinaryResources.GetInt(0)))

                                    Dim WalerPlanWidthLevel_1 As Double = WL1.Return_MyPlanWidthNoCapEffect(NodeObj, g_.Connectors2, WL1.WL_Index, g_)
                                    Dim WalerPlanWidthLevelCounterPart As Double = Me.Return_MyPlanWidthNoCapEffect(NodeObj, g_.Connectors2, WL1.WL_Index, g_)

                                    ' Only the design-section route is tried for the end waler's
                                    ' wall. A failure leaves LinkedWallWidth at the value from the
                                    ' start block, or 0.0.
                                    Try
                                        Dim DSindex As Integer = g_.WallPerimeters(WL1.WP_Index).SEGS(WL1.WS_Index).DSindex
                                        Dim WallIndex As Integer = g_.WallPerimeters(WL1.WP_Index).SEGS(WL1.WS_Index).WallIndex

                                        LinkedWallWidth = g_.DesignSections(DSindex).Walls(WallIndex).MyWall.WallWidth()
                                    Catch ex As Exception

                                    End Try

                                    ' The flag is set only when RefObj2 coincides with the end
                                    ' waler's node after rounding.
                                    If Math.Round(RefObj2.X, BinaryResources.GetInt(2)) = Math.Round(tmpList(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(2)) And
                                            Math.Round(RefObj2.Y, BinaryResources.GetInt(2)) = Math.Round(tmpList(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(2)) Then

                                        TestLevelCondition_End_And_DifferntX_Waler = CBool(BinaryResources.GetInt(0))

                                    End If

                                    Select Case Me.ConnectionTypeToEndWaler
                                        Case BinaryResources.GetInt(0)

                                            Dim retObj As NodeTools.Node

                                            If TestLevelCondition_End_And_DifferntX_Waler Then
                                                Dim IsVertical As Boolean = CBool(BinaryResources.GetInt(1))

                                                ' The cap adjustment is applied only in the
                                                ' coincident branch. The non-coincident branch below
                                                ' uses the raw positive width from
                                                ' Return_MyPlanWidthNoCapEffect.
                                                If WL1.IsCapBeam Then
                                                    WalerPlanWidthLevel_1 = -(WalerPlanWidthLevel_1 - LinkedWallWidth) / BinaryResources.GetDouble(11)
                                                Else
                                                    WalerPlanWidthLevel_1 = -WalerPlanWidthLevel_1
                                                End If
                                                ' The offset sign is the reverse of the start
                                                ' block's coincident branch, so the face point lands
                                                ' on the matching side for the far end.
                                                retObj = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(1)), -WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then IsVertical = CBool(BinaryResources.GetInt(0))

                                                ' Parallel guard as at the start. When it trips,
                                                ' nod2 is left at RefObj2.
                                                If Math.Abs(Math.Tan(Angle1_Level) - Math.Tan(Angle2_Level)) < BinaryResources.GetDouble(16) Then
                                                    nod2.X = RefObj2.X
                                                    nod2.Y = RefObj2.Y
                                                Else
                                                    GeometryHelpers.LinesInfiniteIntersect(retObj.X, retObj.Y, Math.Tan(Angle2_Level), IsVertical, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), nod2.X, nod2.Y)
                                                End If
                                            Else
                                                Dim IsVertical As Boolean = CBool(BinaryResources.GetInt(1))
                                                retObj = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(0)), WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then IsVertical = CBool(BinaryResources.GetInt(0))
                                                GeometryHelpers.LinesInfiniteIntersect(retObj.X, retObj.Y, Math.Tan(Angle2_Level), IsVertical, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), nod2.X, nod2.Y)
                                            End If
                                        ' Same formula shape as the steel end case. Here the shift
                                        ' runs from RefObj2 without negation, because the negation
                                        ' is already built into the width adjustment.
                                        Case BinaryResources.GetInt(0) + 1
                                            Angle2 = (Angle1_Level + BinaryResources.GetDouble(10) + Angle2_Level) * BinaryResources.GetDouble(17)
                                            Angle2 = Angle1_Level + BinaryResources.GetDouble(12) - Angle2

                                            If WL1.IsCapBeam Then
                                                WalerPlanWidthLevelCounterPart += -LinkedWallWidth / BinaryResources.GetDouble(11)
                                            Else
                                                WalerPlanWidthLevelCounterPart = -WalerPlanWidthLevelCounterPart
                                            End If

                                            Dim OffSetToNode2 As Double = BinaryResources.GetDouble(17) * WalerPlanWidthLevelCounterPart * Math.Tan(Angle2)

                                            nod2 = GeometryHelpers.OffSetNodeObj(RefObj2, OffSetToNode2, Angle1_Level, BinaryResources.GetDouble(8))

                                        Case BinaryResources.GetInt(0) + 2
                                            ' As at the start, the adjustment uses this waler's
                                            ' own wall width. The two branches then offset
                                            ' opposite nodes with opposite signs, the mirror of
                                            ' the start block.
                                            WalerPlanWidthLevel_1 += -(WalerPlanWidthLevel_1 - InitialoneDSAfterExcavation) / BinaryResources.GetDouble(11)

                                            Dim OffsetNode As NodeTools.Node
                                            If TestLevelCondition_End_And_DifferntX_Waler Then
                                                Dim Test_Level_Condition_And_End_Waler As Boolean = CBool(BinaryResources.GetInt(1))
                                                OffsetNode = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(1)), -WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then Test_Level_Condition_And_End_Waler = CBool(BinaryResources.GetInt(0))
                                                GeometryHelpers.LinesInfiniteIntersect(OffsetNode.X, OffsetNode.Y, Math.Tan(Angle2_Level), Test_Level_Condition_And_End_Waler, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), nod2.X, nod2.Y)
                                            Else
                                                Dim Test_Level_Condition_And_End_Waler As Boolean = CBool(BinaryResources.GetInt(1))
                                                OffsetNode = GeometryHelpers.OffSetNodeObj(tmpList(BinaryResources.GetInt(0)), WalerPlanWidthLevel_1, Angle2_Level - BinaryResources.GetDouble(12), BinaryResources.GetDouble(8))
                                                If tmpList(BinaryResources.GetInt(1)).X = tmpList(BinaryResources.GetInt(0)).X Then Test_Level_Condition_And_End_Waler = CBool(BinaryResources.GetInt(0))
                                                GeometryHelpers.LinesInfiniteIntersect(OffsetNode.X, OffsetNode.Y, Math.Tan(Angle2_Level), Test_Level_Condition_And_End_Waler, RefNodeObj.X, RefNodeObj.Y, Math.Tan(Angle1_Level), nod2.X, nod2.Y)
                                            End If
                                    End Select

                                    Angle2 *= BinaryResources.GetDouble(423)
                                End If


                                ' Draws the concrete member stored on this node record between nod
                                ' and nod2. It uses WaleCapBeamWidth and DrawConcreteCap, which
                                ' may have been overridden for cap beams, and fills with hc.
                                Call PlanRenderer2.DrawPlan_ConcreteBeam(g_P, NodeObj(CurrentIndex).SL, CInt(i_Lw), CInt(i_Kw), MehwarObj, i_Lj, i_Kj,
                                                nod, nod2, i_Sj,
                                                WaleCapBeamWidth, DrawConcreteCap, Angle1,
                                                Angle2, Me.Section.Path, hc)
                        End Select
                    ' Bearing-based section. Depth and breadth come from g_.Bearings at this
                    ' waler's index. The section name is a resource integer converted to text.
                    Case 2
                        Dim WalerSectionProperty As SteelBeamXml.SteelBeamSection
                        WalerSectionProperty.D = g_.Bearings(Me.WL_Index).Depth
                        WalerSectionProperty.bf = g_.Bearings(Me.WL_Index).Breadth

                        WalerSectionProperty.Section = CStr(BinaryResources.GetInt(3))

                        ' Overwrites the ByRef i_Sj, so the caller's value changes and any later
                        ' use of that variable after this call sees the resource value.
                        i_Sj = BinaryResources.GetDouble(198)

                        hb = New SolidBrush(Color.BurlyWood)
                        ' Drawn between the untrimmed reference nodes with default end angles.
                        ' Linked walers are not considered for this section type.
                        Call PlanRenderer2.DrawPlan_Beam(g_P, WalerSectionProperty, CInt(i_Lw), CInt(i_Kw), MehwarObj, i_Lj, i_Kj, RefNodeObj, RefObj2, i_Sj, i_Dj, Draw_Wall_Or_Diaphragm, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Me.Section.Path, hb, CBool(BinaryResources.GetInt(0)))
                        'draw joints
                        If Me.LocationList.Count > BinaryResources.GetInt(1) Then
                            ' Moment joints are drawn under the same location count condition as
                            ' the steel route.
                            Dim BS4 As Double = Return_MyPlanWidth(NodeObj, MCjoints, CurrentIndex, g_, CBool(BinaryResources.GetInt(0)))
                            DrawMomentJoints(g_P, RefNodeObj, RefObj2, MehwarObj, AcadObject, i_Lw, i_Kw, i_Dj, HighLight, BS4)
                        End If
                End Select
                ' SCALE decides only whether a label is drawn at all. It is XScale, multiplied by
                ' a resource factor when the unit system index is above a resource value. The
                ' label geometry below still uses XScale directly.
                Dim SCALE As Double = MehwarObj.XScale
                If g_.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then SCALE *= BinaryResources.GetDouble(424)

                If SCALE > BinaryResources.GetDouble(83) Then
                    If ShowID Then

                        ' BS1 is the waler axis angle in radians. L1 and K1 are the summed end
                        ' coordinates divided by a resource divisor, rounded to whole model units
                        ' by CInt before they are mapped to the screen.
                        Dim BS1 As Double = GeometryHelpers.FindAnglefromX(RefNodeObj, RefObj2)
                        Dim L1 As Integer = CInt((RefNodeObj.X + RefObj2.X) / BinaryResources.GetDouble(11))
                        Dim K1 As Integer = CInt((RefNodeObj.Y + RefObj2.Y) / BinaryResources.GetDouble(11))
                        ' Length is the on-screen length of the waler in pixels, used below to
                        ' decide whether the label fits.
                        Dim Length As Double = GeometryHelpers.Node_DistancePlan(RefNodeObj, RefObj2) * MehwarObj.XScale

                        ' Maps model to screen with Y flipped, because screen Y grows downward.
                        ' With i_Lw 20, Xmin 0, L1 10 and XScale 5, x is 70. With i_Kw 30, Ymax
                        ' 100 and K1 40, y is 30 + 60 × 5 = 330.
                        L1 = CInt(i_Lw + (L1 - MehwarObj.Xmin) * MehwarObj.XScale)
                        K1 = CInt(i_Kw + (MehwarObj.Ymax - K1) * MehwarObj.XScale)

                        Dim Beta As Double = BS1 - BinaryResources.GetDouble(10)

                        Dim WalerString As String = Me.Name
                        ' The label is pushed off the member by the waler's plan width in pixels
                        ' plus a resource fraction of the text height. The height is measured with
                        ' a resource layout width.
                        Dim ADD_WALER_WIDTH As Double = Me.Return_MyPlanWidth(NodeObj, MCjoints, CurrentIndex, g_, CBool(BinaryResources.GetInt(0))) * MehwarObj.XScale +
                                            BinaryResources.GetDouble(58) * g_P.MeasureString(WalerString, UnitConversions.ValueFont, BinaryResources.GetInt(45)).ToSize().Height

                        ' On screen the axis runs along (cos BS1, -sin BS1), so moving by (sin
                        ' BS1, cos BS1) is perpendicular to it. For a horizontal waler, BS1 = 0,
                        ' the label moves straight down by ADD_WALER_WIDTH pixels.
                        L1 = CInt(L1 + ADD_WALER_WIDTH * Math.Sin(BS1))
                        K1 = CInt(K1 + ADD_WALER_WIDTH * Math.Cos(BS1))


                        ' The text angle is converted only after Beta is no longer used in
                        ' trigonometry, then truncated by CInt when the string is drawn.
                        Beta = Beta * BinaryResources.GetDouble(423)

                        ' With ShowSection, a decoded separator and the section description are
                        ' appended, which makes the text wider for the fit test below.
                        If ShowSection Then WalerString = WalerString & TextDecoder.Decode("", 57958) & Me.GetSectionDescription(NodeObj, MCjoints, g_.Bearings, g_.GeneralInfo)

                        ' The label is drawn only when its width is under a resource fraction of
                        ' the member's pixel length and that length exceeds a resource minimum.
                        ' Short or heavily zoomed-out walers therefore show no label.
                        If g_P.MeasureString(WalerString, UnitConversions.ValueFont).Width < BinaryResources.GetDouble(83) * Length And Length > BinaryResources.GetDouble(87) Then

                            ' Draws the text rotated by Beta and centred on the offset anchor
                            ' point.
                            Call GraphDrawing2.RotateStringCentered(g_P, WalerString, CInt(Beta), L1, K1, UnitConversions.ValueFont, CBool(BinaryResources.GetInt(0)))

                        End If

                    End If
                End If

            Catch ex As Exception

            End Try

            ' Read outside the first Try so it is available even if the section drawing failed.
            Dim ShowStrutID As Boolean = UnitConversions.MemberFlags(BinaryResources.GetInt(71))

            ' A separate Try, so connections are still drawn after a failure above, and a failure
            ' here does not affect what is already drawn.
            Try
                ' Collects the ledger connections whose wale tag matches this waler's Tag.
                Dim lulist As List(Of ConnectionLayout.SteelConnection) = ConnectionLayout.SteelConnection.ReturnListForWaleTag(g_.Ledgers, Me.Tag)

                ' Connections are drawn only when more than a resource count of them match. Only
                ' those with STRUT_TAG_TYPE 0 are drawn, and they are never highlighted, whatever
                ' HighLight is.
                If lulist.Count > BinaryResources.GetInt(1) Then

                    For Each lu As ConnectionLayout.SteelConnection In lulist
                        If lu.STRUT_TAG_TYPE = 0 Then
                            Dim StrutHighLight As Boolean = CBool(BinaryResources.GetInt(0))
                            ConnectionLayout.ConnectionDrawer.DrawConnectionPlan(lu, StrutHighLight, g_P, MehwarObj, i_Lw, i_Kw, WLIndex, ShowStrutID, g_.AllSectionsReset)
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try


        End Sub


    End Class

End Module
