' Gathers per-stage results of a design section into string tables and number arrays, edits wall
' and ground-surface geometry, reports which loads are active, and drives the pile analysis, FEM
' model set-up and XML output. The members share the section's Walls, Stages, Footings, Anchors3
' and load lists, and most stage loops run from 0 to GetNumberOfStages() inclusive. InsertWallAtX
' uses CreatePointListLeftAndRightOfXforStage to cut a surface around a new wall, then the two
' PassPointList subs to write the pieces back into stage arrays. CalculateDesignSection copies the
' soils and builds one analysis-settings object per stage. It then opens a log, runs the analysis
' picked by DeepFNDanalysisMode and ModelType, closes the log and sets IsCalculated.
Partial Module SummaryTableBuilder
Partial Public Class DesignSection

    Public Name As String
    Public StageCount As Integer
    Public SoilLayers() As GraphDrawing2.SeriesStyle
    Public UseSprings As Boolean
    Public IsLocked As Boolean
    Public Supports() As SlopeStability2.SlopeSearchSettings
    Public IsPrecast As Boolean
    ''' <summary>
    ''' Fixed value 1, fixed at compile time; nothing in this file reads it.
    ''' </summary>
    Public Const FirstIndex As Integer = 1
    Public CriticalPullGeo As Double
    ''' <summary>
    ''' Section-level field; ReturnWallStatisticalResultsMomentConfidenceMax declares a local Mmax
    ''' that hides it, so that function leaves this field unchanged.
    ''' </summary>
    Public Mmax As Double
    Public Rmax As Double
    Public Const [Default] As Integer = 1
    ''' <summary>
    ''' Fixed stage limit of 7; the stage loops in this file take their bounds from
    ''' GetNumberOfStages or Stages.Count, not from this constant.
    ''' </summary>
    Public Const MaxStageCount As Integer = 7

    ' CPT tip search window that a stage's GeneralInfo.CPT_TipSearchMethod holds; the member's number is the one its name carries.
    Public Enum SPT_Tip_SearchMethods
        _01_GEO_Selected_Min_2Dias = 1
    End Enum

    ''' <summary>
    ''' Builds a 4-row table for one wall: column 0 holds the row labels and stage iStage fills
    ''' column iStage + 1. Stage names always come from wall 0, whatever wall is asked for, so every
    ''' wall's table has the same headings.
    ''' </summary>
    Public Function GenerateMSEtableSummary(ByRef iWall As Integer) As String(,)

        Dim NumOfExcavationStages As Integer = GetNumberOfStages()
        ' Bounds are inclusive, so with GetNumberOfStages() = 2 the table is 4 by 4: labels in
        ' column 0 and stages 0, 1 and 2 in columns 1 to 3.
        Dim MsesTable(3, NumOfExcavationStages + 1) As String

        MsesTable(0, 0) = ("Excavation Stage")

        MsesTable(1, 0) = "Mse for animation"
        MsesTable(2, 0) = "Step 1 error check"

        MsesTable(3, 0) = "Step 2 error check"

        ' Always equals iStage + 1, which keeps the label column free.
        Dim counter2 As Integer = 0
        For iStage As Integer = 0 To NumOfExcavationStages
            counter2 = counter2 + 1

            MsesTable(0, counter2) = Walls(0).Stages(iStage).Name

            If Walls(iWall).Stages(iStage).DoAnalysis = True Then
                If Walls(iWall).Stages(iStage).hasResults_Auto = True Then
                    ' The rounded Double goes into a String cell by implicit conversion, so
                    ' 1.23456 is stored as "1.235".
                    MsesTable(1, counter2) = Math.Round(Walls(iWall).Stages(iStage).MaxIterationFactor, 3)
                Else
                    MsesTable(1, counter2) = "-"
                End If


                If Walls(iWall).Stages(iStage).hasResults_MseStep3 = True Then
                    ' Row 2 is filled from the step-3 value and row 3 from the step-2 value. Both
                    ' are rounded to 3 decimals.
                    MsesTable(2, counter2) = Math.Round(Walls(iWall).Stages(iStage).Mse_MseStep3, 3)
                    MsesTable(3, counter2) = Math.Round(Walls(iWall).Stages(iStage).Mse_MseStep2, 3)
                Else
                    ' This also sets row 1 to "-", so a stage with auto results but no step-3
                    ' results shows "-" in row 1.
                    MsesTable(1, counter2) = "-"
                    MsesTable(2, counter2) = "-"
                    MsesTable(3, counter2) = "-"
                End If

            Else
                ' For a stage with analysis off, only rows 1 and 2 are written here; row 3 keeps
                ' whatever the array held.
                MsesTable(1, counter2) = "-"
                MsesTable(2, counter2) = "-"
            End If
        Next

        Return MsesTable
    End Function

    ''' <summary>
    ''' Adds a wall at X for every stage, using how many walls ListOfWallsAtX finds at X to choose
    ''' the case. With one wall found, the new wall goes past it on the right or before it on the
    ''' left. With two, a clone goes between them. Any other count changes nothing. The new wall's
    ''' top is the ground elevation at X in stage iStage, read once before any wall is added.
    ''' </summary>
    Public Sub InsertWallAtX(ByRef X As Double, ByRef iStage As Integer, ByRef settings As CountryLookup.ProjectModel)

        Dim iWalls As List(Of Integer) = ListOfWallsAtX(X, iStage)
        Dim intWall As Double = SurfaceCalculations.Y_SurfaceGeneral(iStage, X, Me, settings)
        ' Stays -1 unless the one-wall case sets it.
        Dim IntNew As Integer = -1
        Select Case iWalls.Count


            Case 1

                IntNew = -1
                Dim Wall1 As Integer = iWalls.Item(0)
                Dim Int1 As Double = SurfaceCalculations.Y_SurfaceGeneral(iStage, X, Me, settings)

                ' Compares against the first point of the found wall's right surface in the given
                ' stage; X beyond it means the new wall goes on the right.
                If X > Walls(iWalls.Item(0)).Stages(iStage).RightSurface(0).X Then

                    'The new wall is BEYOND the last wall
                    'project the last wall to the right:

                    CalculationModule.DefaultHandler.ADD_WALL_TO_RIGHT(Me, settings)
                    ' The new wall is read at index GetNumberOfWalls(), the last slot once
                    ' ADD_WALL_TO_RIGHT has appended it.
                    IntNew = GetNumberOfWalls()
                    Walls(IntNew).MyWall.X = X
                    Walls(IntNew).MyWall.Top = intWall
                    Dim oWidth As Double = GetWallSection(IntNew, settings).Width
                    ' X1 is the new wall's right face: the section width is added to its left face
                    ' at X. The strip between X and X1 drops out of both surfaces.
                    Dim X1 As Double = X + oWidth
                    Dim iStages As Integer = GetNumberOfStages()
                    For i As Integer = 0 To iStages
                        'Call the subroutine that creates the point lists
                        Dim PL1 As New List(Of GraphDrawing2.DataPoint)
                        Dim PL2 As New List(Of GraphDrawing2.DataPoint)
                        ' The old wall's right surface is cut for every stage. Points up to X
                        ' become the new wall's left side and the old wall's new right side.
                        ' Points from X1 on become the new wall's right side.
                        CreatePointListLeftAndRightOfXforStage(PL1, PL2, X, X1, Walls(Wall1).Stages(i).RightSurface)
                        PassPointListToLeftSurface(Walls(IntNew).Stages(i), PL1)
                        PassPointListToRightSurface(Walls(IntNew).Stages(i), PL2)
                        PassPointListToRightSurface(Walls(Wall1).Stages(i), PL1)

                        ' The new wall copies the old wall's PrimaryValue into both Z and
                        ' PrimaryValue.
                        Walls(IntNew).Stages(i).WaterData.Z = Walls(Wall1).Stages(i).WaterData.PrimaryValue
                        Walls(IntNew).Stages(i).WaterData.PrimaryValue = Walls(Wall1).Stages(i).WaterData.PrimaryValue
                    Next

                Else

                    'The new wall is BEFORE the first wall
                    'project the first wall to the left:
                    CalculationModule.DefaultHandler.ADD_WALL_TO_LEFTSIDE(Me)

                    ' After ADD_WALL_TO_LEFTSIDE the code takes the new wall to be at index 0 and
                    ' the existing wall at index 1.
                    IntNew = 0
                    Wall1 = 1


                    Walls(IntNew).MyWall.X = X
                    Walls(IntNew).MyWall.Top = intWall
                    Dim oWidth As Double = GetWallSection(IntNew, settings).Width
                    Dim X1 As Double = X + oWidth
                    Dim iStages As Integer = GetNumberOfStages()
                    For i As Integer = 0 To iStages
                        'Call the subroutine that creates the point lists
                        Dim PL1 As New List(Of GraphDrawing2.DataPoint)
                        Dim PL2 As New List(Of GraphDrawing2.DataPoint)
                        'Subroutine that creates the point list
                        CreatePointListLeftAndRightOfXforStage(PL1, PL2, X, X1, Walls(Wall1).Stages(i).LeftSurface)
                        PassPointListToLeftSurface(Walls(IntNew).Stages(i), PL1)
                        PassPointListToRightSurface(Walls(IntNew).Stages(i), PL2)
                        PassPointListToLeftSurface(Walls(Wall1).Stages(i), PL2)
                        ' On this side both water values of the new wall come from the old wall's
                        ' Z.
                        Walls(IntNew).Stages(i).WaterData.Z = Walls(Wall1).Stages(i).WaterData.Z
                        Walls(IntNew).Stages(i).WaterData.PrimaryValue = Walls(Wall1).Stages(i).WaterData.Z
                    Next
                End If
            Case 2

                ' The first wall in the list is the one cloned and cut on its right. The second
                ' wall's left surface is rebuilt. The clone is then inserted at the second wall's
                ' list index, so it sits between the two.
                Dim wall1 As Integer = iWalls.Item(1)
                Dim Wall2 As Integer = iWalls.Item(0)
                Dim IntA As Double = SurfaceCalculations.Y_SurfaceGeneral(iStage, X, Me, settings)
                Dim iCircle As Integer
                ' The clone starts with all of wall Wall2's stage data. Its X, top, surfaces and
                ' water values are then overwritten.
                Dim NewWall As StageHelpers.WallModel = Walls(Wall2).Clone()
                NewWall.MyWall.X = X
                NewWall.MyWall.Top = intWall
                Dim oWidth As Double = GetWallSection(iCircle, settings).Width
                Dim X1 As Double = X + oWidth
                For i As Integer = 0 To GetNumberOfStages()
                    Dim PL1 As New List(Of GraphDrawing2.DataPoint)
                    Dim PL2 As New List(Of GraphDrawing2.DataPoint)
                    'Subroutine that creates the point list
                    CreatePointListLeftAndRightOfXforStage(PL1, PL2, X, X1, Walls(Wall2).Stages(i).RightSurface)
                    PassPointListToLeftSurface(NewWall.Stages(i), PL1)
                    PassPointListToRightSurface(NewWall.Stages(i), PL2)
                    ' Wall2 keeps only the points up to X on its right, and wall1 keeps only the
                    ' points from X1 on its left. The new wall takes both pieces.
                    PassPointListToRightSurface(Walls(Wall2).Stages(i), PL1)
                    PassPointListToLeftSurface(Walls(wall1).Stages(i), PL2)
                    NewWall.Stages(i).WaterData.Z = Walls(Wall2).Stages(i).WaterData.PrimaryValue
                    NewWall.Stages(i).WaterData.PrimaryValue = Walls(Wall2).Stages(i).WaterData.PrimaryValue
                Next
                ' Insert moves wall1 and every later wall up by one index.
                Walls.Insert(wall1, NewWall)

        End Select

    End Sub
    ''' <summary>
    ''' Splits a surface around the strip from X to X1. PL1 gets every point with X at or below the
    ''' cut, and PL2 every point at or beyond X1; points strictly between are dropped. Both lists
    ''' are replaced with new ones, so the caller's lists are swapped through ByRef. Example: points
    ''' at x = 0, 5, 10, 20 with X = 7 and X1 = 12 give PL1 = 0, 5, 7 and PL2 = 12, 20.
    ''' </summary>
    Public Sub CreatePointListLeftAndRightOfXforStage(ByRef PL1 As List(Of GraphDrawing2.DataPoint), ByRef PL2 As List(Of GraphDrawing2.DataPoint), ByRef X As Double, ByRef X1 As Double, ByRef oPoints() As GraphDrawing2.DataPoint)
        PL1 = New List(Of GraphDrawing2.DataPoint)
        PL2 = New List(Of GraphDrawing2.DataPoint)
        Dim ii As Integer
        For ii = 0 To oPoints.GetUpperBound(0)
            ' A point exactly at X can land in both lists when X1 equals X.
            If oPoints(ii).X <= X Then
                PL1.Add(oPoints(ii))
            End If
            If oPoints(ii).X >= X1 Then
                PL2.Add(oPoints(ii))
            End If
        Next
        If PL1.Count > 0 Then
            Dim i = PL1.Count - 1
            ' A closing point at X is added only when the last kept point lies left of X; a point
            ' already at X needs none.
            If PL1(i).X < X Then
                Dim op As New GraphDrawing2.DataPoint
                op.X = X
                Dim counter As Integer
                ' The Y of the added point comes from the original surface at X. If Find_VALatX
                ' fails, the last kept Y is carried across flat.
                If Not GeometryHelpers.Find_VALatX(oPoints, X, op.Y, counter) Then
                    op.Y = PL1.Item(i).Y
                End If
                PL1.Add(op)
            End If
        End If
        If PL2.Count > 0 Then
            Dim i = PL2.Count - 1
            ' PL2 keeps the original point order, so Item(0) is its left-most point only when
            ' oPoints is sorted by X. A point at X1 is inserted ahead of it.
            If PL2.Item(0).X > X1 Then
                Dim op As New GraphDrawing2.DataPoint
                op.X = X1
                Dim counter As Integer
                If Not GeometryHelpers.Find_VALatX(oPoints, X1, op.Y, counter) Then
                    op.Y = PL2.Item(0).Y
                End If
                PL2.Insert(0, op)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the stage's LeftSurface array from the list, copying only X and Y. An empty list
    ''' gives ReDim with -1, which leaves a zero-length array.
    ''' </summary>
    Public Sub PassPointListToLeftSurface(ByRef rStage As StageListHelpers.StageSettings, ByRef PL1 As List(Of GraphDrawing2.DataPoint))
        Dim n = PL1.Count - 1
        ReDim rStage.LeftSurface(n)
        For ii As Integer = 0 To n
            rStage.LeftSurface(ii).X = PL1.Item(ii).X
            rStage.LeftSurface(ii).Y = PL1.Item(ii).Y
        Next
    End Sub


    ''' <summary>
    ''' Same as the left-side version, for RightSurface; an empty list also leaves a zero-length
    ''' array.
    ''' </summary>
    Public Sub PassPointListToRightSurface(ByRef rStage As StageListHelpers.StageSettings, ByRef PL2 As List(Of GraphDrawing2.DataPoint))
        Dim n = PL2.Count - 1
        ReDim rStage.RightSurface(n)
        For ii As Integer = 0 To n
            rStage.RightSurface(ii).X = PL2.Item(ii).X
            rStage.RightSurface(ii).Y = PL2.Item(ii).Y
        Next
    End Sub

    ''' <summary>
    ''' Copies wall 0's UseWaterLine flag into every other wall, stage by stage, so all walls use
    ''' the same water source. The copy only runs when GetNumberOfWalls() is above 0. Any exception,
    ''' such as a wall with fewer stages, is swallowed, and the flags copied before it are kept.
    ''' </summary>
    Public Sub PassWaterUseCustomConsistencyChecks()

        Try
            If GetNumberOfWalls() > 0 Then
                For iWall As Integer = 1 To GetNumberOfWalls()
                    For iStage As Integer = 0 To GetNumberOfStages()
                        Walls(iWall).Stages(iStage).WaterData.UseWaterLine = Walls(0).Stages(iStage).WaterData.UseWaterLine
                    Next
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A stage that takes its water from the custom surface needs a line of points to read it
    ''' from; a stage whose custom surface holds none takes the water level instead, and the
    ''' change is added to the warnings.
    ''' </summary>
    Public Sub ExamineCustomSurfaceWaterSettings(ByRef strWarnings As String)
        For iWall As Integer = 0 To GetNumberOfWalls()
            ' Each wall's own stage count is used here, not GetNumberOfStages().
            For iStage As Integer = 0 To Walls(iWall).Stages.Count - 1
                With Walls(iWall).Stages(iStage).WaterData
                    ' AndAlso and OrElse short-circuit, so Points is only read when CustomSurface
                    ' exists, and neither is read when UseWaterLine is off.
                    If .UseWaterLine AndAlso (.CustomSurface Is Nothing OrElse .CustomSurface.Points Is Nothing) Then
                        .UseWaterLine = False
                        ' Every warning starts with CRLF and uses tabs between fields, for example
                        ' "Wall 1<tab>Stage 2<tab>Custom water surface has no points…". A warnings
                        ' string that starts empty therefore begins with a line break.
                        strWarnings = strWarnings & vbCrLf & "Wall " & iWall & vbTab & "Stage " & iStage & vbTab & "Custom water surface has no points: the water level is used"
                    End If
                End With
            Next
        Next
    End Sub

    ''' <summary>
    ''' Checks for loads in any stage. It returns True on the first extruded structure, foundation
    ''' element or footing, then on any surcharge or line load not on the wall, and finally on any
    ''' train. Stage activity is not checked here.
    ''' </summary>
    Public Function HasSurchargesForTunnel(ByRef mySection As CountryLookup.ProjectModel) As Boolean

        If mySection.ExtrudedStructures.Count > 0 Then Return True

        If mySection.FoundationElements.Count > 0 Then Return True

        If mySection.Footings.Count > 0 Then Return True

        For Each Sch In Surcharges
            If Sch.IsOnWall = False Then
                Return True
            End If
        Next

        For Each Load In LineLoads
            If Load.IsOnWall = False Then
                Return True
            End If
        Next

        If Trains.Count > 0 Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Stage-aware form of the check above. Extruded structures and foundation elements still count
    ''' in every stage. Footings, off-wall surcharges, off-wall line loads and trains count only
    ''' when active in iStage. Trains count whether or not they sit on the wall.
    ''' </summary>
    Public Function HasSurchargesForTunnelThisStage(ByRef mySection As CountryLookup.ProjectModel, ByRef iStage As Integer) As Boolean

        If mySection.ExtrudedStructures.Count > 0 Then Return True

        If mySection.FoundationElements.Count > 0 Then Return True

        If mySection.Footings.Count > 0 Then
            For Each foot In mySection.Footings
                ' The stage is capped at the last entry of each activity array, so a load with
                ' fewer entries keeps its last state. For example, iStage 5 with IsActive bounded
                ' at 2 reads entry 2.
                Dim MyIstage = Math.Min(iStage, foot.IsActive.GetUpperBound(0))
                If foot.IsActive(MyIstage) Then
                    Return True
                End If
            Next
        End If

        For Each Sch In Surcharges
            ' For surcharges the cap comes from the count of Sch.Stages, but the flag is read from
            ' Sch.IsActive.
            Dim MyIstage As Integer = Math.Min(iStage, Sch.Stages.Count - 1)
            If Not Sch.IsOnWall AndAlso Sch.IsActive(MyIstage) Then
                Return True
            End If
        Next

        For Each Load In LineLoads
            Dim MyIstage = Math.Min(iStage, Load.IsActive.GetUpperBound(0))
            If Not Load.IsOnWall AndAlso Load.IsActive(MyIstage) Then
                Return True
            End If
        Next

        For Each tLoad In Trains
            Dim MyIstage = Math.Min(iStage, tLoad.IsActive.Count - 1)
            If tLoad.IsActive(MyIstage) Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Collects the distinct Type codes of loads active in iStage, in the order they are first met.
    ''' Sources are surcharges, line loads, moment loads, internal line loads of distributed loads,
    ''' and trains. An empty list means no load is active.
    ''' </summary>
    Public Function ReturnListOfApplicableLoadTypes(ByRef iStage As Integer) As List(Of Integer)

        Dim myList As New List(Of Integer)

        For Each sur In Surcharges
            ' Each load's last stage entry stands in for later stages, as in the checks above.
            Dim MyIstage As Integer = Math.Min(sur.Stages.Count - 1, iStage)
            If sur.IsActive(MyIstage) = True Then
                If Not myList.Contains(sur.Type) Then
                    myList.Add(sur.Type)
                End If
            End If
        Next

        For Each HorLoad In LineLoads
            Dim MyIstage = Math.Min(HorLoad.IsActive.GetUpperBound(0), iStage)
            If HorLoad.IsActive(MyIstage) = True Then
                If Not myList.Contains(HorLoad.Type) Then
                    myList.Add(HorLoad.Type)
                End If
            End If
        Next

        For Each moment In MomentLoads
            Dim MyIstage = Math.Min(moment.IsActive.GetUpperBound(0), iStage)
            If moment.IsActive(MyIstage) = True Then
                If Not myList.Contains(moment.Type) Then
                    myList.Add(moment.Type)
                End If
            End If
        Next

        For Each InternalLinLoad In DistributedLoads
            For Each fLoad In InternalLinLoad.InternalLineLoads
                ' Internal line loads index their activity with iStage directly, with no cap.
                If fLoad.Stages.IsActive(iStage) = True Then
                    If Not myList.Contains(fLoad.Stages.Type) Then
                        myList.Add(fLoad.Stages.Type)
                    End If
                End If
            Next

        Next


        For Each tLoad In Trains
            Dim myIstage = Math.Min(tLoad.IsActive.Count - 1, iStage)
            If tLoad.IsActive.Item(myIstage) = True Then
                ' Every active train adds the fixed type code 1, not a Type of its own.
                If Not myList.Contains(1) Then
                    myList.Add(1)
                End If
            End If
        Next
        Return myList
    End Function


    ''' <summary>
    ''' Returns absolute support forces for support iSupportAppliedForce. errs is always set to a
    ''' heading the caller can show. The node count comes from wall 0, stage 0, while forces are
    ''' read from the section's Stages collection.
    ''' </summary>
    Public Function ReturnSupportStatisticalResults(ByRef iSupportAppliedForce As Integer, ByRef NumOfStagesSupportIsPresent As Integer, ByRef errs As String) As Double()
        errs = "Support " & iSupportAppliedForce & " is not present on stages: "
        errs = errs & "" & ProjectInfo.Material & "" & ProjectInfo.Panel & ""
        Dim out() As Double
        Dim ic As Integer = -1
        Dim numOfNodes As Integer = Walls(0).Stages(0).StrutArray.GetUpperBound(0)
        ' With springs or FE, the result is a flat list. Each active stage adds one entry per node
        ' that lacks FE results, so its length varies. If nothing qualifies, out stays Nothing.
        If UseSprings = True Or UseFE() = True Then
            For iStage As Integer = 0 To Walls(0).Stages.Count - 1
                If Supports2(iSupportAppliedForce).IsActive(iStage) = True Then
                    For i = 0 To numOfNodes
                        If Stages(iStage).StrutArray(i).HasFEResults = False Then
                            ic = ic + 1
                            ReDim Preserve out(ic)
                            ' A freshly grown slot starts at 0, so the entry is the larger of
                            ' |Rmax| and |Rmin| for this node and stage.
                            out(ic) = Math.Max(Math.Abs(Stages(iStage).StrutArray(i).Rmax(iSupportAppliedForce)), out(ic))
                            out(ic) = Math.Max(Math.Abs(Stages(iStage).StrutArray(i).Rmin(iSupportAppliedForce)), out(ic))
                        Else
                            If iStage = 0 Then

                                ' Nodes with FE results are counted only in stage 0, and the count
                                ' adds to the caller's starting value, since the argument is
                                ' ByRef.
                                NumOfStagesSupportIsPresent = NumOfStagesSupportIsPresent + 1

                            End If
                        End If
                    Next
                End If
            Next
            If NumOfStagesSupportIsPresent > 0 Then
                ' The share is the count over the node count. For example, 3 FE nodes among 10
                ' (numOfNodes = 9) add "(some of the 30% are fem analysis results)".
                errs = errs & "(some of the " & Math.Round((NumOfStagesSupportIsPresent * 100 / (numOfNodes + 1)), 1) & "% are fem analysis results) "
            End If
            Return out
        Else
            ' Without springs or FE, each node gets one entry: its largest |Rmax| or |Rmin| over
            ' all stages. The result's length is always the node count.
            ReDim out(numOfNodes)
            For iStage As Integer = 0 To Walls(0).Stages.Count - 1
                For i = 0 To numOfNodes
                    out(i) = Math.Max(Math.Abs(Stages(iStage).StrutArray(i).Rmax(iSupportAppliedForce)), out(i))
                    out(i) = Math.Max(Math.Abs(Stages(iStage).StrutArray(i).Rmin(iSupportAppliedForce)), out(i))
                Next
            Next
            Return out

        End If

    End Function
    ''' <summary>
    ''' Returns, per node, the larger of |Mmax| and |Mmin| for wall iWall. Every read uses
    ''' CurrentStage, copied into iStage100. If the wall is off in that stage, Nothing is returned
    ''' after an optional message box, and errs is left untouched.
    ''' </summary>
    Public Function ReturnWallStatisticalResultsMoment(ByRef iWall As Integer, ByRef iStage As Integer, ByRef errs As String) As Double()
        If Walls(iWall).Stages(CurrentStage).DoAnalysis = False Then
            If Not WallDesign.SuppressMessages Then
                MsgBox("The wall is deactivated", , UnitConversions.AppTitle & "JGS Analysis software")
            End If
            Return Nothing
        End If

        errs = "Moment is not calculated for stage " & Walls(iWall).MyWall.Name & " (" & CurrentStage & ")"
        errs = errs & " - " & ProjectInfo.Packaging & ", " & ProjectInfo.Panel & ""


        Dim numOfNodes As Integer = Walls(iWall).Stages(CurrentStage).StrutArray.GetUpperBound(0)
        Dim iStage100 As Integer = CurrentStage
        Dim out() As Double
        Dim ic As Integer = -1
        Dim ic2 = 0
        ' The spring/FE branch keeps only nodes without FE results. HasFEResults is read from the
        ' section's Stages, while the moments come from the wall's own stage. ic2 counts the nodes
        ' that were skipped.
        If UseSprings = True Or UseFE() = True Then

            If Walls(iWall).Stages(CurrentStage).DoAnalysis = True Then
                For i = 0 To numOfNodes
                    If Stages(iStage100).StrutArray(i).HasFEResults = False Then
                        ic = ic + 1
                        ReDim Preserve out(ic)
                        out(ic) = Math.Max(Math.Abs(Walls(iWall).Stages(iStage100).StrutArray(i).Mmax), Math.Abs(Walls(iWall).Stages(iStage100).StrutArray(i).Mmin))
                    Else
                        ic2 = ic2 + 1
                    End If
                Next
            End If
            If ic2 > 0 Then
                ' Same percentage as for supports. For example, 2 FE nodes among 8 give 25%.
                errs = errs & "(some of the " & Math.Round((ic2 * 100 / (numOfNodes + 1)), 1) & "% are fem analysis results) "
            End If
            Return out
        Else
            ReDim out(numOfNodes)
            For i = 0 To numOfNodes
                out(i) = Math.Max(Math.Abs(Walls(iWall).Stages(iStage100).StrutArray(i).Mmax), Math.Abs(Walls(iWall).Stages(iStage100).StrutArray(i).Mmin))
            Next
            Return out
        End If
    End Function
    ''' <summary>
    ''' Merges the per-stage arrays into one. out is grown to the longest array seen, and each later
    ''' array overwrites the leading entries. For example, a 5-value array followed by a 3-value one
    ''' gives entries 0 to 2 from the second and 3 to 4 from the first. If every call returns
    ''' Nothing, the result is Nothing.
    ''' </summary>
    Public Function ReturnWallStatisticalResultsMoment(ByRef iWall As Integer, ByRef errs As String) As Double()
        errs = "Moment is not calculated for WALL " & Walls(iWall).MyWall.Name & ""
        errs = errs & " - " & ProjectInfo.Packaging & ", " & ProjectInfo.Panel & ""

        Dim out() As Double
        Dim numOfStages = GetNumberOfStages()
        For iStage = 0 To numOfStages
            Dim erri As String = ""
            Dim moment() As Double = ReturnWallStatisticalResultsMoment(iWall, iStage, erri)
            If moment IsNot Nothing Then
                Dim g1 = -1
                If out IsNot Nothing Then
                    g1 = out.GetUpperBound(0)
                End If
                Dim g2 = moment.GetUpperBound(0)
                ' ReDim Preserve keeps earlier values when out grows. On the first pass out is
                ' Nothing and g1 is -1.
                ReDim Preserve out(Math.Max(g1, g2))
                For i = 0 To g2
                    out(i) = moment(i)
                Next
            End If
        Next
        Return out
    End Function

    ''' <summary>
    ''' Largest absolute moment of the wall's StrutData across all stages. It starts from 0, so the
    ''' result is never negative, and it is 0 when all moments are 0.
    ''' </summary>
    Public Function ReturnWallStatisticalResultsMomentConfidenceMax(ByRef iWall As Integer) As Double
        Dim Mmax As Double = 0
        For iStage = 0 To GetNumberOfStages()
            Mmax = Math.Max(Math.Abs(Walls(iWall).Stages(iStage).StrutData.Mmax), Mmax)
            Mmax = Math.Max(Math.Abs(Walls(iWall).Stages(iStage).StrutData.Mmin), Mmax)
        Next
        Return Mmax
    End Function

        ''' <summary>
        ''' Runs the full analysis for this design section. Any runtime error jumps to ERROR_eval at
        ''' the end and leaves the sub silently. IsCalculated then stays False if the error came
        ''' before it was set, and the log opened below is not closed.
        ''' </summary>
        Public Sub CalculateDesignSection(ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef DSindex As Integer, ByRef P3 As CountryLookup.ProjectModel)
            On Error GoTo ERROR_eval
            IsCalculated = False
            ' Settings from a linked design section are pulled in first, so everything below sees
            ' them.
            Me.PassFromLinkedDesignSection(DSindex, P3)

            ' No SPT records, either a Nothing list or an empty one, sets SPTindex to -1.
            If P3.SptRecords Is Nothing Then
                Me.SPTindex = -1
            ElseIf P3.SptRecords.Count <= 0 Then
                Me.SPTindex = -1
            End If

            'analyze each helical pile in Me.HelicalPiles
            'Local declarations
            Dim notEnabled As Boolean
            Dim analysisCalculator As PileAnalysisModule4.PileAnalyzer
            'Set empty local Project information.
            Dim TempSoils As New List(Of EarthPressure.SoilLayer2)
            'Copy all global Project soils to empty temp project information object. Do not copy results
            For i As Integer = 0 To MySoils.Count - 1
                ' The analysis works on fresh soil copies, so the caller's MySoils list is not
                ' changed by this sub.
                TempSoils.Add(New EarthPressure.SoilLayer2)
                'copy original to temp
                MySoils(i).CopyTo(TempSoils(i), False)
            Next
            IsCalculated = False

            ' For any cap or bridge mode (mode above 0), per-stage depth analysis is switched off
            ' before the settings are copied below.
            If Me.DeepFNDanalysisMode > 0 Then
                'cycle through and set all stages to not perform depth analysis
                For i = 0 To Me.Stages.Count - 1
                    Me.Stages(i).GeneralInfo.PerformDepthAnalysis = False
                Next

            End If

            analysisCalculator = New PileAnalysisModule4.PileAnalyzer

            Dim TempHA_Settings As New List(Of Helical_Analysis_Settings)

            '****temp fix
            'FILL IN SOIL EQUATIONS //Temp fix only
            If Me.Stages(0).GeneralInfo.SoilFrictionFromSPT > 0 Then
                Me.Options.SoilFrictionSPT_Equation = Me.Stages(0).GeneralInfo.SoilFrictionFromSPT
            End If
            If Me.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT = True Then
                Me.Options.EstimateE_FromSPT = True
            End If

            If Me.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT = True Then
                Me.Options.EstimateSu_FromSPT = True
            End If

            If Me.Stages(0).GeneralInfo.Soil_EstimateOCR_FromSPT = True Then
                Me.Options.EstimateKoOCR_FromSPT = True
            End If
            '****temp fix

            For i As Integer = 0 To Me.GetNumberOfStages
                Dim ana_HS As New Helical_Analysis_Settings(Me.ProjectInfo)
                Me.Stages(i).GeneralInfo.CopyTo(ana_HS)
                ana_HS.PerformTorqueAnalysis = Me.UseCpt
                ana_HS.TorqueFactorProfile = Me.TorqueFactorProfile

                TempHA_Settings.Add(ana_HS)
            Next

            ' The log is reset and pointed at AnalysisLog.TXT under its base path before the file
            ' is started. CloseFile further down ends it.
            FileUtilities.DefaultLog.SetDefault()
            FileUtilities.DefaultLog.FilePath = FileUtilities.DefaultLog.BasePath & "AnalysisLog.TXT"
            FileUtilities.DefaultLog.StartFile()
            ' Mode 0 analyses single piles. ModelType 1 (ModelType_FEM) goes through the FEM
            ' route; any other value uses Analyze for each pile.
            If Me.DeepFNDanalysisMode = 0 Then

                If Me.ModelType = 1 Then
                    'FEM deep
                    Dim g As Boolean = Me.Anchors3(0).IsHelical
                    ' Without the FEM module the sub shows a warning and exits at once. The log
                    ' stays open and IsCalculated stays False.
                    If EnableFEM = False Then
                        MsgBox("FEM module not enabled. Please visit Contoso Geotech to purchase.", vbOKOnly + vbExclamation, MyProgName & ": Warning")
                        Exit Sub
                    Else
                        ' FEM order for single piles: run the model, run per-pile prerequisites,
                        ' import the output, run per-pile post-analysis, then find the critical
                        ' loads. Each step uses what the step before left in place.
                        Me.runFEManalysisSinglePile(DSindex)
                        For Each HP In Me.Anchors3
                            analysisCalculator.FEMprerequisitesSingle(P3, TempSoils, Me, DSindex, HP.MyPile, TempHA_Settings, HP.MyRes, P3.Borings(Me.BoringIndex), HP.MyLoads, HP.myLoadsTrap, False, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Next

                        Me.ImportOutputFEM(DSindex)

                        'analyze post analysis
                        For Each HP In Me.Anchors3
                            analysisCalculator.FEMpostanalysisDesignSingle(P3, TempSoils, Me, DSindex, HP.MyPile, TempHA_Settings, HP.MyRes, P3.Borings(Me.BoringIndex), HP.MyLoads, HP.myLoadsTrap, False, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Next
                        Me.DetermineCriticalLoadsAndStages()

                    End If
                Else

                    'Analyzes pile for each stage and soil case
                    For Each HP In Me.Anchors3

                        analysisCalculator.Analyze(P3, TempSoils, Me, DSindex, HP.MyPile, TempHA_Settings, HP.MyRes, P3.Borings(Me.BoringIndex), HP.MyLoads, HP.myLoadsTrap, False, Nothing, Nothing, Nothing, Nothing, Nothing)




                    Next
                End If

                ' Runs for both single-pile routes once every pile has results.
                Me.DetermineCriticalLoadsAndStages()

            End If

            FileUtilities.DefaultLog.CloseFile()

            ' Set before the module checks below, so a later early exit still leaves the section
            ' marked as calculated.
            Me.IsCalculated = True

            'Check if lateral pile analysis module is enabled
            If MOD_PileSettlementAnalysis.EnableLateralPileAnalysis = False Then
                For Each HP In Me.Anchors3
                    For i = 0 To Me.GetNumberOfStages()
                        If HP.MyLoads.HorizontalXPrimary(i) <> 0 Then
                            notEnabled = True
                            Exit For
                        End If
                    Next
                    If notEnabled = True Then
                        Exit For
                    End If
                Next
            End If
            If notEnabled = True Then
                MsgBox("Lateral pile analysis module not enabled. Please visit our website and purchase additional module.", vbOKOnly, MyProgName & ": Module not enabled")
            End If

            ' Reported lateral deflections, in each direction and combined, are refreshed for each
            ' pile using stage 0's lateral assumptions.
            If Me.DeepFNDanalysisMode = 0 Then
                For Each HP In Me.Anchors3
                    HP.MyRes.UpdateLateralReportedDX(Me.Stages(0).GeneralInfo.LateralAssume, Me, False)
                    HP.MyRes.UpdateLateralReportedDY(Me.Stages(0).GeneralInfo.LateralAssume, Me, False)
                    HP.MyRes.UpdateLateralReportedCombined(Me.Stages(0).GeneralInfo.LateralAssume)
                Next
            End If

            Dim WarnModuleString As String
            Dim WarnModuleNotEnabled As Boolean

            ' The cap-module check is made only when VersionRelease is set. If it reports a
            ' disabled module, the sub shows the message and exits before the cap and bridge modes
            ' run.
            If ModMain.VersionRelease Then
                WarnModuleNotEnabled = Warnforcaps(WarnModuleString)
            End If

            If WarnModuleNotEnabled = True Then
                MsgBox(WarnModuleString, vbOKOnly, MyProgName & ": Module not enabled")
                Exit Sub
            End If

            ' Mode 1 analyses pile caps. The FEM route first resets each footing's results to the
            ' stage count, then sets side-wall results and wave and flow pressures, before the
            ' group model runs.
            If Me.DeepFNDanalysisMode = 1 Then
                If Me.ModelType = 1 Then
                    'check deep flag
                    If ModMain.EnableFEM = False Then
                        MsgBox("FEM module not enabled. Please visit Contoso Geotech to purchase.", vbOKOnly + vbExclamation, MyProgName & ": Warning")
                        Exit Sub
                    End If


                    'FEM deep
                    'set wave pressures
                    For Each PC In Me.Footings
                        PC.RES.Reset(P3.DesignSections(DSindex).GetNumberOfStages)
                        MOD_DeepCalculator.DeepCalculatorSimple.SetSideWallResultsForFooting(P3.DesignSections(DSindex), PC, P3)
                        Call New PileAnalysisModule4.PileAnalyzer().CalculateWaveAndFlowPressuresForAllStagesSingleFooting(P3.DesignSections(DSindex), PC, PC.RES, P3, True)
                    Next

                    'set piles to helicals
                    For i = 0 To Me.Footings(0).Piles.Count - 1
                        Dim temp As Boolean = Me.Footings(0).Piles(i).Element.IsHelical
                    Next


                    'lateral analysis of a pile group
                    Me.runFEManalysisSinglePilegroup(DSindex)

                    ' Prerequisites run for every footing before ImportOutputFEM reads the group
                    ' results back.
                    For Each PC In Me.Footings
                        analysisCalculator.RunPrerequisitesForFEM(PC, Me, DSindex, TempSoils, Me.UseDeepFoundation, TempHA_Settings, P3)
                    Next

                    Me.ImportOutputFEM(DSindex)

                    'scan back into the model
                    For FN As Integer = 0 To P3.DesignSections(DSindex).Footings.Count - 1
                        Dim PC As FootingModule.Footing = P3.DesignSections(DSindex).Footings(FN)

                        ' The strength ratio maxima are zeroed before the cap checks on the next
                        ' lines recompute them for this footing.
                        PC.RAT_MAX_STR = 0
                        PC.RAT_MAX_STR_MOMENT = 0
                        PC.RAT_MAX_STR_SHEAR = 0

                        ' Order per footing: combined deflections and moments for the piles, then
                        ' cap checks for all stages, then 3D graph results, lateral summaries and
                        ' the axial critical summary.
                        analysisCalculator.SetPileCombinedDXallStages(PC.Piles)
                        analysisCalculator.SetCombinedMomentsAllStages(PC.Piles)
                        analysisCalculator.CalculatePileCapsAndChecksAllStages(PC, P3.DesignSections(DSindex), False, True, P3)
                        analysisCalculator.Set3DgraphCapResults(PC)
                        analysisCalculator.SummarizeCriticalLateralPileResultsFooting(PC)

                        analysisCalculator.SetCriticalSummaryResults(PC.RES.Axial, PC.PileSprings)


                    Next
                Else
                    For Each PC In Me.Footings
                        analysisCalculator.AnalyzePileCapComplete(PC, Me, DSindex, TempSoils, Me.UseDeepFoundation, TempHA_Settings, P3)
                    Next
                End If

                'now run global design
                If Me.Footings.Count > 0 Then
                    If Me.ModelType = 1 Then
                        For fn = 0 To Me.Footings.Count - 1
                            ' With FEM, each footing's cap results are passed over from the 3D
                            ' model by footing index before the critical loads are found.
                            PileAnalysisModule4.PileAnalyzer.PassCapResultsFrom3DFEM(Me.Footings(fn), Me, fn)
                        Next
                    End If
                    DetermineCriticalLoadsAndStagesFootings(True)

                    ' Strips are computed for every footing before SetFootingStripGlobal. Punching
                    ' zones are rebuilt for all footings, after their old top and bottom results
                    ' are cleared, before any capacity check runs.
                    If EnablePileCapDesign Then
                        Dim fn As Integer = -1
                        For Each PC In Me.Footings
                            fn += 1
                            MOD_SlabStripGenerator.SlabStripGenerator.CalculateStripsForFooting(PC, Me.ProjectInfo, Me, fn)
                        Next

                        'set strip global
                        Me.SetFootingStripGlobal(DSindex, P3)
                        For Each PC In Me.Footings
                            PC.PunchingShearData.TopResults.Clear()
                            PC.PunchingShearData.BottomResults.Clear()
                            MOD_SlabStripGenerator.SlabStripGenerator.CalculatePunchingZones(PC, Me)
                        Next
                        For Each PC In Me.Footings
                            MOD_SlabStripGenerator.SlabStripGenerator.CalculatePunchingCapacitiesAndChecks(PC, Me)
                        Next
                    End If

                End If

                Me.IsCalculated = True

            ElseIf Me.DeepFNDanalysisMode = 2 Then
                'bridge model
                For i = 0 To Me.GetNumberOfStages
                    ' The last character of OpenSeesDIR is removed before it is passed on, so
                    ' "dir\" becomes "dir".
                    Me.Bridge.PerformStaticAnalysis(i, Me, DSindex, TempSoils, ModMain.OpenSeesDIR.Substring(0, ModMain.OpenSeesDIR.Length - 1))
                Next
                Me.Bridge.Model.design(Me, New PileAnalysisModule4.PileAnalyzer)

            End If


            Exit Sub
' Error target: anything that fails above ends up here and the sub returns without a message.
ERROR_eval:
        End Sub

        Public Sub CalculateFEMsingle()

        End Sub

        Public Sub calculateFEMpilegroup()

        End Sub

        ''' <summary>
        ''' Builds the 3D FEM model for a pile group. The box spans the section's Left to Right in
        ''' X. In Y it has the same width, centred on footing 0. For example, Left 0, Right 40 and
        ''' CenterY 10 give Y from -10 to 30.
        ''' </summary>
        Public Sub ImportModelinSystematicFEMsinglepilegroup()
            systematicFEMmodel = New systematicFEMmodel3D
            Dim y1 As Double = Footings(0).CenterY - (ProjectInfo.Right - ProjectInfo.Left) / 2
            Dim y2 As Double = Footings(0).CenterY + (ProjectInfo.Right - ProjectInfo.Left) / 2

            systematicFEMmodel.addBoxDimensions(ProjectInfo.Left, y1, ProjectInfo.Bottom, ProjectInfo.Right, y2)
            systematicFEMmodel.DS = Me

            For stk = 0 To Stages.Count - 1
                Dim xC As New List(Of Double)
                Dim yC As New List(Of Double)
                ' Each stage's ground surface is built from its LeftSurface points only.
                For stp = 0 To Stages(stk).LeftSurface.GetUpperBound(0)
                    xC.Add(Stages(stk).LeftSurface(stp).X)
                    yC.Add(Stages(stk).LeftSurface(stp).Y)
                Next
                systematicFEMmodel.StageSurfaces.Add(systematicFEMmodel.createSurfacePlainStrain(xC, yC))
            Next

            For stk = 0 To Stages.Count - 1
                ' Each stage's water table is a flat plane at the water elevation found at the
                ' middle of the box in X.
                systematicFEMmodel.WaterTables.Add(systematicFEMmodel.createSurfacePlainStrainConstant(MODwater.Water_EL(stk, (systematicFEMmodel.boxXf + systematicFEMmodel.boxXi) / 2, Me, 0)))
            Next

            ' Soil layers come from the boring at the box's middle X, with layer elevations read
            ' from index 1 to Nlayers.
            Dim bor = BoringAtX((systematicFEMmodel.boxXi + systematicFEMmodel.boxXf) / 2, 0, MOD_3D_Project.Project3D.Sleeves)
            For k = 1 To bor.Nlayers
                systematicFEMmodel.soilLayers.Add(systematicFEMmodel.createSurfacePlainStrainConstant(bor.EL(k)))
            Next

            For p = 0 To Footings.Count - 1
                systematicFEMmodel.addPilegroup(Footings(p))
            Next
        End Sub

        ''' <summary>
        ''' Builds the 3D FEM model for single piles. The box uses Left and Right for both X and Y,
        ''' and no water tables are added here.
        ''' </summary>
        Public Sub ImportModelinSystematicFEMSingle()
            systematicFEMmodel = New systematicFEMmodel3D

            systematicFEMmodel.addBoxDimensions(ProjectInfo.Left, ProjectInfo.Left, ProjectInfo.Bottom, ProjectInfo.Right, ProjectInfo.Right)
            systematicFEMmodel.DS = Me

            For stk = 0 To Stages.Count - 1
                Dim xC As New List(Of Double)
                Dim yC As New List(Of Double)
                For stp = 0 To Stages(stk).LeftSurface.GetUpperBound(0)
                    xC.Add(Stages(stk).LeftSurface(stp).X)
                    yC.Add(Stages(stk).LeftSurface(stp).Y)
                Next
                systematicFEMmodel.StageSurfaces.Add(systematicFEMmodel.createSurfacePlainStrain(xC, yC))
            Next

            Dim bor = BoringAtX((systematicFEMmodel.boxXi + systematicFEMmodel.boxXf) / 2, 0, MOD_3D_Project.Project3D.Sleeves)
            For k = 1 To bor.Nlayers
                systematicFEMmodel.soilLayers.Add(systematicFEMmodel.createSurfacePlainStrainConstant(bor.EL(k)))
            Next

            For p = 0 To Anchors3.Count - 1
                ' Each pile's head fixity for rotation comes from stage 0's lateral assumptions.
                systematicFEMmodel.addPile(Anchors3(p), Stages(0).GeneralInfo.LateralAssume.HeadIsFixedForRotation)
            Next

        End Sub

        ''' <summary>
        ''' Writes the section as one DesignSection element whose ID attribute is DSindex. Because
        ''' of On Error Resume Next, a write that fails is skipped and the rest still go out, which
        ''' can leave the element incomplete.
        ''' </summary>
        Public Sub WriteToXml(ByRef X As Xml.XmlWriter, ByRef DSindex As Integer)

            On Error Resume Next
            X.WriteStartElement("DesignSection")
            X.WriteAttributeString("ID", DSindex.ToString)


            X.WriteElementString("Name", Name)
            X.WriteElementString("AngleFromY", AngleFromY)
            X.WriteElementString("nStages", Nstages)

            ProjectInfoToXML(X, ProjectInfo, "Info", "Project")
            ' Some element names differ from the members they hold, for example WideWalls,
            ' StackDiagramsTypeV, Tension and AutoDrainageCell. Anything that reads this XML must
            ' use the element names.
            X.WriteElementString("WideWalls", UseRightWall)

            WriteAllWaterToXML(X)

            WriteAllHelicalPilesToXML(X)

            WriteAllLoadGroupsToXML(X)

            ' Non-string values become text through VB's implicit conversion to String.
            X.WriteElementString("STEEL_CODE", MySteelCode)
            X.WriteElementString("MySupportSteelCodeALL", MySupportSteelCodeALL)
            X.WriteElementString("MySupportSteelCodeULT", MySupportSteelCodeULT)
            X.WriteElementString("Service_Conc_IfApp", UseServiceConcreteCodeIfApplicable)
            X.WriteElementString("Support_CodeIndex", ConcCodeUlt)
            X.WriteElementString("STEEL_CODE_Index", SteelCodeIndex)
            X.WriteElementString("CONCglobalIndex", ConcCodeIndex)
            X.WriteElementString("SUPd_SupportConcCodeALL", MySupportConcCodeALL)
            X.WriteElementString("SUPd_SupportConcCodeULT", MySupportConcCodeULT)

            X.WriteElementString("BoringIndex", BoringIndex)
            X.WriteElementString("SPTindex", SPTindex)
            X.WriteElementString("DCP_Index", DCP_Index)

            X.WriteElementString("Diaph_Auto_Redesign_Supports", Auto_Redesign_Supports)
            X.WriteElementString("Diaph_autoSoil_Kp", Auto_SoilKp)
            X.WriteElementString("Diaph_autoSoil_Kp_Caquot", Auto_SoilKp_Caquot)
            X.WriteElementString("Diaph_autoSoil_Ko_Paratie", Auto_SoikKo_Paratie)
            X.WriteElementString("STAT_nITER", STAT_nITER)
            X.WriteElementString("STAT_Confidence", STAT_Confidence)
            X.WriteElementString("STAT_Use", STAT_Use)
            X.WriteElementString("STAT_AutoSTRconfidence", STAT_AutoSTRconfidence)
            X.WriteElementString("ControlESP", ControlESP)
            X.WriteElementString("UseSoilBonds", UseSoilBonds)
            X.WriteElementString("SizeStandard", SizeStandard)
            X.WriteElementString("CopyParatieDirectory", CopyParatieDirectory)
            X.WriteElementString("StackDiagramsTypeL", StackDiagramsTypeL)
            X.WriteElementString("StackDiagramsTypeV", StackDiagramsTypeR)
            X.WriteElementString("LinkToDesignSection", LinkToDesignSection)
            X.WriteElementString("LinkIndex", LinkIndex)
            X.WriteElementString("IncludeInReport", IncludeInReport)

            X.WriteElementString("UseLoadCombination", UseLoadCombination)
            X.WriteElementString("LoadCombinationIndex", LoadCombinationIndex)

            X.WriteElementString("OptionSolveUntilStage", OptionSolveUntilStage)
            X.WriteElementString("OptionSolveUntilStageNumber", OptionSolveUntilStageNumber)
            X.WriteElementString("DoNotPerformStructuralDesign", DoNotPerformStructuralDesign)

            X.WriteElementString("ExamineHighSeismicReinfRequire", ExamineHighSeismicReinfRequire)
            X.WriteElementString("Crack_AllowWidth_ShortTerm", Crack_AllowWidth_ShortTerm)
            X.WriteElementString("Crack_AllowWidth_LongTerm", Crack_AllowWidth_LongTerm)
            X.WriteElementString("UseCustomLineMode", UseCustomLineMode)

            WriteAllLayerLinesToXML(X)
            WriteAllPorePressureLinesToXML(X)

            X.WriteElementString("UserDrivingSide", UserDrivingSide)
            X.WriteElementString("ProblemType", ProblemType)
            X.WriteElementString("Tension", OptionNoTension)
            X.WriteElementString("UpdateSuAtEveryStage", UpdateSuAtEveryStage)
            X.WriteElementString("CustomSoilLineTablePosition", CustomSoilLineTablePosition)
            X.WriteElementString("UseCustomResultAxisElevation", UseCustomResultAxisElevation)
            X.WriteElementString("CustomAxisElevationDifference", CustomAxisElevationDifference)
            X.WriteElementString("IncludeInReport", IncludeInReport)
            X.WriteElementString("TorqueFactorProfile", TorqueFactorProfile)
            X.WriteElementString("AutoDrainageCell", UseCpt)


            X.WriteElementString("CPTindex", CPTindex)
            X.WriteElementString("deepfnd_Analysis", DeepFNDanalysisMode)
            X.WriteElementString("View_Y", ViewY)
            X.WriteElementString("ViewWidth", ViewWidth)

            X.WriteElementString("meshrefinement", meshrefinement)
            X.WriteElementString("userMesh", userMesh)

            X.WriteElementString("meshNpile", meshNpilePY)
            X.WriteElementString("meshNpileFEM", meshNpileFEM)
            X.WriteElementString("meshSoil", meshSoilFEM)
            X.WriteElementString("meshraft", meshraftFEM)

            MOD_DesignSection.WriteStringListToXML(X, "SuProfileTags", SuProfileTags, "list")

            X.WriteElementString("ModelType", ModelType)

            ' Stages, surcharges and footings are written after all the scalar settings and before
            ' the element is closed.
            WriteAllStagesToXML(X)

            WriteAllSurchargesToXML(X)
            WriteAllFootingsToXML(X)
            X.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Returns True only when every point has exactly the same Y, with no tolerance. An array
        ''' of zero or one point returns True. An exception, such as a Nothing array, is caught and
        ''' the function returns False.
        ''' </summary>
        Function CheckSurfaceIsLevel(ByRef S() As GraphDrawing2.DataPoint) As Boolean

            'Verify if the surface is level
            CheckSurfaceIsLevel = False
            Try
                For i = 1 To S.GetUpperBound(0)
                    If S(i).Y <> S(i - 1).Y Then
                        Exit Function
                    End If
                Next i
                CheckSurfaceIsLevel = True
            Catch ex As Exception

            End Try

        End Function

        ' DeepFNDanalysisMode codes as the 3D view reads them: 0 single pile, 1 pile cap, 2 bridge.
        Public Enum enumDeepFNDAnalysisMode
            SinglePile = 0
            PileCap = 1
            Bridge = 2
        End Enum

        Public UseCNmethodForSupportStiffness As Boolean = False

        Public WallElements As New List(Of Object)

        ''' <summary>
        ''' Returns True as soon as any stage's lateral analysis type is 1. An error jumps to L0 and
        ''' returns whatever result held at that point.
        ''' </summary>
        Public Function PushOverLateralAnalysisToBePerformed() As Boolean
            On Error GoTo L0
            Dim result As Boolean
            For i = 0 To Stages.Count - 1
                If Stages(i).GeneralInfo.LateralAssume.AnalysisType = 1 Then result = True : Exit For
            Next i
L0:
            Return result
        End Function

    Public Surfaces() As SurfaceLineModule.LabelSeries 'Surface of soil to analyze

    Public UpdateBitmapsNow As Boolean  'Update bitmaps immediately after reading inputs parameters of section

    Public UpdateDetectionPathsNow As Boolean 'Update Paths only once after overall initialization of design sections

    Public FSslope As Double

    Public systematicFEMmodel As systematicFEMmodel3D

    Public PileCapPileSummary As MOD_HelicalPileResults.FootingPileSummary 'Summary of critical values for piles supporting the cap

    ''' <summary>
    ''' Matches the ModelType value that CalculateDesignSection treats as the non-FEM route;
    ''' ModelType_FEM below matches the value 1 that it checks for.
    ''' </summary>
    Public Const ModelType_PY As Integer = 0

    Public Const ModelType_FEM As Integer = 1

    Public OptUseDistributionSurchargeApproachLEM As Integer 'Option to use the forces calculated either before angle based on 10deg approach (0); or after angle based on strip approach (1); or based on strip approach weighted by the angle (2)

End Class
End Module
