Partial Module SummaryTableBuilder
Partial Public Class DesignSection

    Public Name As String
    Public StageCount As Integer
    Public SoilLayers() As GraphDrawing2.SeriesStyle
    Public UseSprings As Boolean
    Public IsLocked As Boolean
    Public Supports() As SlopeStability2.SlopeSearchSettings
    Public IsPrecast As Boolean
    Public Const FirstIndex As Integer = 1
    Public CriticalPullGeo As Double
    Public Mmax As Double
    Public Rmax As Double
    Public Const [Default] As Integer = 1
    Public Const MaxStageCount As Integer = 7

    Public Function GenerateMSEtableSummary(ByRef iWall As Integer) As String(,)

        Dim NumOfExcavationStages As Integer = GetNumberOfStages()
        Dim MsesTable(3, NumOfExcavationStages + 1) As String

        MsesTable(0, 0) = ("Excavation Stage")

        MsesTable(1, 0) = "Mse for animation"
        MsesTable(2, 0) = "Step 1 error check"

        MsesTable(3, 0) = "Step 2 error check"

        Dim counter2 As Integer = 0
        For iStage As Integer = 0 To NumOfExcavationStages
            counter2 = counter2 + 1

            MsesTable(0, counter2) = Walls(0).Stages(iStage).Name

            If Walls(iWall).Stages(iStage).DoAnalysis = True Then
                If Walls(iWall).Stages(iStage).hasResults_Auto = True Then
                    MsesTable(1, counter2) = Math.Round(Walls(iWall).Stages(iStage).MaxIterationFactor, 3)
                Else
                    MsesTable(1, counter2) = "-"
                End If


                If Walls(iWall).Stages(iStage).hasResults_MseStep3 = True Then
                    MsesTable(2, counter2) = Math.Round(Walls(iWall).Stages(iStage).Mse_MseStep3, 3)
                    MsesTable(3, counter2) = Math.Round(Walls(iWall).Stages(iStage).Mse_MseStep2, 3)
                Else
                    MsesTable(1, counter2) = "-"
                    MsesTable(2, counter2) = "-"
                    MsesTable(3, counter2) = "-"
                End If

            Else
                MsesTable(1, counter2) = "-"
                MsesTable(2, counter2) = "-"
            End If
        Next

        Return MsesTable
    End Function

    Public Sub InsertWallAtX(ByRef X As Double, ByRef iStage As Integer, ByRef settings As CountryLookup.ProjectModel)

        Dim iWalls As List(Of Integer) = ListOfWallsAtX(X, iStage)
        Dim intWall As Double = SurfaceCalculations.Y_SurfaceGeneral(iStage, X, Me, settings)
        Dim IntNew As Integer = -1
        Select Case iWalls.Count


            Case 1

                IntNew = -1
                Dim Wall1 As Integer = iWalls.Item(0)
                Dim Int1 As Double = SurfaceCalculations.Y_SurfaceGeneral(iStage, X, Me, settings)

                If X > Walls(iWalls.Item(0)).Stages(iStage).RightSurface(0).X Then

                    'The new wall is BEYOND the last wall
                    'project the last wall to the right:

                    CalculationModule.DefaultHandler.ADD_WALL_TO_RIGHT(Me, settings)
                    IntNew = GetNumberOfWalls()
                    Walls(IntNew).MyWall.X = X
                    Walls(IntNew).MyWall.Top = intWall
                    Dim oWidth As Double = GetWallSection(IntNew, settings).Width
                    Dim X1 As Double = X + oWidth
                    Dim iStages As Integer = GetNumberOfStages()
                    For i As Integer = 0 To iStages
                        'Call the subroutine that creates the point lists
                        Dim PL1 As New List(Of GraphDrawing2.DataPoint)
                        Dim PL2 As New List(Of GraphDrawing2.DataPoint)
                        CreatePointListLeftAndRightOfXforStage(PL1, PL2, X, X1, Walls(Wall1).Stages(i).RightSurface)
                        PassPointListToLeftSurface(Walls(IntNew).Stages(i), PL1)
                        PassPointListToRightSurface(Walls(IntNew).Stages(i), PL2)
                        PassPointListToRightSurface(Walls(Wall1).Stages(i), PL1)

                        Walls(IntNew).Stages(i).WaterData.Z = Walls(Wall1).Stages(i).WaterData.PrimaryValue
                        Walls(IntNew).Stages(i).WaterData.PrimaryValue = Walls(Wall1).Stages(i).WaterData.PrimaryValue
                    Next

                Else

                    'The new wall is BEFORE the first wall
                    'project the first wall to the left:
                    CalculationModule.DefaultHandler.ADD_WALL_TO_LEFTSIDE(Me)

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
                        Walls(IntNew).Stages(i).WaterData.Z = Walls(Wall1).Stages(i).WaterData.Z
                        Walls(IntNew).Stages(i).WaterData.PrimaryValue = Walls(Wall1).Stages(i).WaterData.Z
                    Next
                End If
            Case 2

                Dim wall1 As Integer = iWalls.Item(1)
                Dim Wall2 As Integer = iWalls.Item(0)
                Dim IntA As Double = SurfaceCalculations.Y_SurfaceGeneral(iStage, X, Me, settings)
                Dim iCircle As Integer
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
                    PassPointListToRightSurface(Walls(Wall2).Stages(i), PL1)
                    PassPointListToLeftSurface(Walls(wall1).Stages(i), PL2)
                    NewWall.Stages(i).WaterData.Z = Walls(Wall2).Stages(i).WaterData.PrimaryValue
                    NewWall.Stages(i).WaterData.PrimaryValue = Walls(Wall2).Stages(i).WaterData.PrimaryValue
                Next
                Walls.Insert(wall1, NewWall)

        End Select

    End Sub
    Public Sub CreatePointListLeftAndRightOfXforStage(ByRef PL1 As List(Of GraphDrawing2.DataPoint), ByRef PL2 As List(Of GraphDrawing2.DataPoint), ByRef X As Double, ByRef X1 As Double, ByRef oPoints() As GraphDrawing2.DataPoint)
        PL1 = New List(Of GraphDrawing2.DataPoint)
        PL2 = New List(Of GraphDrawing2.DataPoint)
        Dim ii As Integer
        For ii = 0 To oPoints.GetUpperBound(0)
            If oPoints(ii).X <= X Then
                PL1.Add(oPoints(ii))
            End If
            If oPoints(ii).X >= X1 Then
                PL2.Add(oPoints(ii))
            End If
        Next
        If PL1.Count > 0 Then
            Dim i = PL1.Count - 1
            If PL1(i).X < X Then
                Dim op As New GraphDrawing2.DataPoint
                op.X = X
                Dim counter As Integer
                If Not GeometryHelpers.Find_VALatX(oPoints, X, op.Y, counter) Then
                    op.Y = PL1.Item(i).Y
                End If
                PL1.Add(op)
            End If
        End If
        If PL2.Count > 0 Then
            Dim i = PL2.Count - 1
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

    Public Sub PassPointListToLeftSurface(ByRef rStage As StageListHelpers.StageSettings, ByRef PL1 As List(Of GraphDrawing2.DataPoint))
        Dim n = PL1.Count - 1
        ReDim rStage.LeftSurface(n)
        For ii As Integer = 0 To n
            rStage.LeftSurface(ii).X = PL1.Item(ii).X
            rStage.LeftSurface(ii).Y = PL1.Item(ii).Y
        Next
    End Sub


    Public Sub PassPointListToRightSurface(ByRef rStage As StageListHelpers.StageSettings, ByRef PL2 As List(Of GraphDrawing2.DataPoint))
        Dim n = PL2.Count - 1
        ReDim rStage.RightSurface(n)
        For ii As Integer = 0 To n
            rStage.RightSurface(ii).X = PL2.Item(ii).X
            rStage.RightSurface(ii).Y = PL2.Item(ii).Y
        Next
    End Sub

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

    Public Function HasSurchargesForTunnelThisStage(ByRef mySection As CountryLookup.ProjectModel, ByRef iStage As Integer) As Boolean

        If mySection.ExtrudedStructures.Count > 0 Then Return True

        If mySection.FoundationElements.Count > 0 Then Return True

        If mySection.Footings.Count > 0 Then
            For Each foot In mySection.Footings
                Dim MyIstage = Math.Min(iStage, foot.IsActive.GetUpperBound(0))
                If foot.IsActive(MyIstage) Then
                    Return True
                End If
            Next
        End If

        For Each Sch In Surcharges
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

    Public Function ReturnListOfApplicableLoadTypes(ByRef iStage As Integer) As List(Of Integer)

        Dim myList As New List(Of Integer)

        For Each sur In Surcharges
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
                If Not myList.Contains(1) Then
                    myList.Add(1)
                End If
            End If
        Next
        Return myList
    End Function


    Public Function ReturnSupportStatisticalResults(ByRef iSupportAppliedForce As Integer, ByRef NumOfStagesSupportIsPresent As Integer, ByRef errs As String) As Double()
        errs = "Support " & iSupportAppliedForce & " is not present on stages: "
        errs = errs & "" & ProjectInfo.Material & "" & ProjectInfo.Panel & ""
        Dim out() As Double
        Dim ic As Integer = -1
        Dim numOfNodes As Integer = Walls(0).Stages(0).StrutArray.GetUpperBound(0)
        If UseSprings = True Or UseFE() = True Then
            For iStage As Integer = 0 To Walls(0).Stages.Count - 1
                If Supports2(iSupportAppliedForce).IsActive(iStage) = True Then
                    For i = 0 To numOfNodes
                        If Stages(iStage).StrutArray(i).HasFEResults = False Then
                            ic = ic + 1
                            ReDim Preserve out(ic)
                            out(ic) = Math.Max(Math.Abs(Stages(iStage).StrutArray(i).Rmax(iSupportAppliedForce)), out(ic))
                            out(ic) = Math.Max(Math.Abs(Stages(iStage).StrutArray(i).Rmin(iSupportAppliedForce)), out(ic))
                        Else
                            If iStage = 0 Then

                                NumOfStagesSupportIsPresent = NumOfStagesSupportIsPresent + 1

                            End If
                        End If
                    Next
                End If
            Next
            If NumOfStagesSupportIsPresent > 0 Then
                errs = errs & "(some of the " & Math.Round((NumOfStagesSupportIsPresent * 100 / (numOfNodes + 1)), 1) & "% are fem analysis results) "
            End If
            Return out
        Else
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
                ReDim Preserve out(Math.Max(g1, g2))
                For i = 0 To g2
                    out(i) = moment(i)
                Next
            End If
        Next
        Return out
    End Function

    Public Function ReturnWallStatisticalResultsMomentConfidenceMax(ByRef iWall As Integer) As Double
        Dim Mmax As Double = 0
        For iStage = 0 To GetNumberOfStages()
            Mmax = Math.Max(Math.Abs(Walls(iWall).Stages(iStage).StrutData.Mmax), Mmax)
            Mmax = Math.Max(Math.Abs(Walls(iWall).Stages(iStage).StrutData.Mmin), Mmax)
        Next
        Return Mmax
    End Function

End Class
End Module
