Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Builds a two-column summary table: row labels with unit text in column 0, and in column 1
    ''' the largest absolute wall result over every calculated stage. The walls are re-imported for
    ''' the active stage before returning, so wall state matches what the project shows.
    ''' </summary>
    Public Function GenerateWallSummaryTableAllStages(ByRef units As ProjectInfoHelper.ProjectInfo2) As String(,)
        ' Ten rows by two columns. Rows 1-2 hold the moment-unit values, rows 3-6 the shear-unit
        ' values and rows 7-9 the displacements.
        Dim table(9, 1) As String
        table(0, 0) = TextDecoder.Decode("", 63202)
        ' Each unit string combines one project unit with the Panel unit. Moments use Packaging
        ' and shear rows use Material; the same pieces are reused by every row of that kind.
        Dim momentUnits As String = TextDecoder.Decode("", 61978) & units.Packaging & TextDecoder.Decode("", 62284) & units.Panel & TextDecoder.Decode("", 58682)
        Dim shearUnits As String = TextDecoder.Decode("", 61978) & units.Material & TextDecoder.Decode("", 62284) & units.Panel & TextDecoder.Decode("", 58682)
        table(1, 0) = TextDecoder.Decode("", 58318) & momentUnits
        table(2, 0) = TextDecoder.Decode("", 57531) & momentUnits
        table(3, 0) = TextDecoder.Decode("", 57935) & shearUnits
        table(4, 0) = TextDecoder.Decode("", 59236) & shearUnits
        table(5, 0) = TextDecoder.Decode("", 59797) & shearUnits
        table(6, 0) = TextDecoder.Decode("", 61549) & shearUnits
        table(7, 0) = TextDecoder.Decode("", 62090) & units.Finish & TextDecoder.Decode("", 58682)
        table(8, 0) = TextDecoder.Decode("", 59433) & units.Finish & TextDecoder.Decode("", 58682)
        table(9, 0) = TextDecoder.Decode("", 60823) & units.Finish & TextDecoder.Decode("", 58682)

        ' The maxima start at zero and are not reset between stages, so each ends as the largest
        ' absolute value over all walls and all calculated stages. Example: peaks of 12 in stage 0
        ' and 9 in stage 2 leave 12.
        Dim maxM11, maxM22, maxQ1, maxQ2, maxS11, maxS22, maxUx, maxUy, maxUz As Double
        Dim activeStage As Integer = CountryLookup.Project3D.ActiveStage

        For stage As Integer = 0 To IsCalculated.GetUpperBound(0)
            If IsCalculated(stage) Then
                ' The stage's displacements are imported first, then each wall imports the same
                ' stage, so the node values read below belong to this stage.
                importDisplacement(stage)
                For Each wall In walls
                    wall.Import(stage)
                    For Each element In wall.slabElements
                        maxM11 = Math.Max(maxM11, GeometryHelpers.Array_FindMaxABS(element.Membrane11))
                        maxM22 = Math.Max(maxM22, GeometryHelpers.Array_FindMaxABS(element.Membrane22))
                        maxQ1 = Math.Max(maxQ1, GeometryHelpers.Array_FindMaxABS(element.ShearForce1))
                        maxQ2 = Math.Max(maxQ2, GeometryHelpers.Array_FindMaxABS(element.ShearForce2))
                        maxS11 = Math.Max(maxS11, GeometryHelpers.Array_FindMaxABS(element.Stiffness11))
                        maxS22 = Math.Max(maxS22, GeometryHelpers.Array_FindMaxABS(element.Stiffness22))
                    Next
                    For Each node In wall.slabNodes
                        maxUx = Math.Max(maxUx, Math.Abs(node.ux))
                        maxUy = Math.Max(maxUy, Math.Abs(node.uy))
                        maxUz = Math.Max(maxUz, Math.Abs(node.uz))
                    Next
                Next
            End If
        Next

        ' The stage loop leaves the walls holding the last calculated stage. Re-importing the
        ' active stage restores the results the rest of the program expects, and is skipped when
        ' that stage has no results.
        If IsCalculated(activeStage) Then
            importDisplacement(activeStage)
            For Each wall In walls
                wall.Import(activeStage)
            Next
        End If

        Dim column As Integer = 1
        Dim lastStage As Integer = IsCalculated.GetUpperBound(0)
        Dim lastCalculated As Integer = -1
        ' Stops at the first uncalculated stage and keeps its index. Example: calculated flags
        ' T,T,F,T give 2.
        For stage As Integer = 0 To lastStage
            If Not IsCalculated(stage) Then
                lastCalculated = stage
                Exit For
            End If
            lastCalculated = stage
        Next
        ' The numberless label is used when the index reaches the last stage. This happens when
        ' every stage is calculated, and also when only the last stage is not.
        If lastCalculated = lastStage Then
            table(0, column) = TextDecoder.Decode("", 63627)
        Else
            table(0, column) = TextDecoder.Decode("", 61969) & lastCalculated
        End If
        ' Moments are rounded to units.Flags digits, forces to Style+1 and displacements to
        ' Alignment. Math.Round throws if a digit count falls outside 0 to 15.
        table(1, column) = CStr(Math.Round(maxM11, units.Flags))
        table(2, column) = CStr(Math.Round(maxM22, units.Flags))
        table(3, column) = CStr(Math.Round(maxQ1, units.Style + 1))
        table(4, column) = CStr(Math.Round(maxQ2, units.Style + 1))
        table(5, column) = CStr(Math.Round(maxS11, units.Style + 1))
        table(6, column) = CStr(Math.Round(maxS22, units.Style + 1))
        table(7, column) = CStr(Math.Round(maxUx, units.Alignment))
        table(8, column) = CStr(Math.Round(maxUy, units.Alignment))
        table(9, column) = CStr(Math.Round(maxUz, units.Alignment))
        Return table
    End Function

    ''' <summary>
    ''' Builds one value column per stage instead of one overall column. An uncalculated stage gets
    ''' placeholder text in every row, and the walls are returned to the active stage at the end.
    ''' </summary>
    Public Function GenerateWallSummaryTableStageTable(ByRef units As ProjectInfoHelper.ProjectInfo2) As String(,)
        Dim lastStage As Integer = IsCalculated.GetUpperBound(0)
        ' Column 0 holds labels and stage s sits in column s+1. Example: three stages (upper bound
        ' 2) give a table of 10 rows by 4 columns.
        Dim table(9, lastStage + 1) As String
        table(0, 0) = TextDecoder.Decode("", 59782)
        Dim momentUnits As String = TextDecoder.Decode("", 58821) & units.Packaging & TextDecoder.Decode("", 60206) & units.Panel & TextDecoder.Decode("", 58340)
        Dim shearUnits As String = TextDecoder.Decode("", 58821) & units.Material & TextDecoder.Decode("", 60206) & units.Panel & TextDecoder.Decode("", 58340)
        table(1, 0) = TextDecoder.Decode("", 62946) & momentUnits
        table(2, 0) = TextDecoder.Decode("", 61162) & momentUnits
        table(3, 0) = TextDecoder.Decode("", 58122) & shearUnits
        table(4, 0) = TextDecoder.Decode("", 62023) & shearUnits
        table(5, 0) = TextDecoder.Decode("", 60568) & shearUnits
        table(6, 0) = TextDecoder.Decode("", 62020) & shearUnits
        table(7, 0) = TextDecoder.Decode("", 60601) & units.Finish & TextDecoder.Decode("", 58340)
        table(8, 0) = TextDecoder.Decode("", 59652) & units.Finish & TextDecoder.Decode("", 58340)
        table(9, 0) = TextDecoder.Decode("", 60662) & units.Finish & TextDecoder.Decode("", 58340)

        Dim column As Integer = 0
        Dim maxM11, maxM22, maxQ1, maxQ2, maxS11, maxS22, maxUx, maxUy, maxUz As Double

        For stage As Integer = 0 To lastStage
            ' The column advances before the calculated check, so a skipped stage still keeps its
            ' own column and later stages do not shift left.
            column += 1
            If IsCalculated(stage) Then
                ' Here the maxima are reset for each stage, so every column shows that stage's
                ' peaks only.
                maxM11 = 0
                maxM22 = 0
                maxQ1 = 0
                maxQ2 = 0
                maxS11 = 0
                maxS22 = 0
                maxUx = 0
                maxUy = 0
                maxUz = 0
                importDisplacement(stage)
                For Each wall In walls
                    wall.Import(stage)
                    For Each element In wall.slabElements
                        maxM11 = Math.Max(maxM11, GeometryHelpers.Array_FindMaxABS(element.Membrane11))
                        maxM22 = Math.Max(maxM22, GeometryHelpers.Array_FindMaxABS(element.Membrane22))
                        maxQ1 = Math.Max(maxQ1, GeometryHelpers.Array_FindMaxABS(element.ShearForce1))
                        maxQ2 = Math.Max(maxQ2, GeometryHelpers.Array_FindMaxABS(element.ShearForce2))
                        maxS11 = Math.Max(maxS11, GeometryHelpers.Array_FindMaxABS(element.Stiffness11))
                        maxS22 = Math.Max(maxS22, GeometryHelpers.Array_FindMaxABS(element.Stiffness22))
                    Next
                    For Each node In wall.slabNodes
                        maxUx = Math.Max(maxUx, Math.Abs(node.ux))
                        maxUy = Math.Max(maxUy, Math.Abs(node.uy))
                        maxUz = Math.Max(maxUz, Math.Abs(node.uz))
                    Next
                Next
                table(0, column) = TextDecoder.Decode("", 59128)
                table(1, column) = CStr(Math.Round(maxM11, units.Flags))
                table(2, column) = CStr(Math.Round(maxM22, units.Flags))
                table(3, column) = CStr(Math.Round(maxQ1, units.Style + 1))
                table(4, column) = CStr(Math.Round(maxQ2, units.Style + 1))
                table(5, column) = CStr(Math.Round(maxS11, units.Style + 1))
                table(6, column) = CStr(Math.Round(maxS22, units.Style + 1))
                table(7, column) = CStr(Math.Round(maxUx, units.Alignment))
                table(8, column) = CStr(Math.Round(maxUy, units.Alignment))
                table(9, column) = CStr(Math.Round(maxUz, units.Alignment))
            Else
                ' The same placeholder fills all nine value rows, so the column stays complete for
                ' display.
                table(0, column) = TextDecoder.Decode("", 60894)
                table(1, column) = TextDecoder.Decode("", 58387)
                table(2, column) = TextDecoder.Decode("", 58387)
                table(3, column) = TextDecoder.Decode("", 58387)
                table(4, column) = TextDecoder.Decode("", 58387)
                table(5, column) = TextDecoder.Decode("", 58387)
                table(6, column) = TextDecoder.Decode("", 58387)
                table(7, column) = TextDecoder.Decode("", 58387)
                table(8, column) = TextDecoder.Decode("", 58387)
                table(9, column) = TextDecoder.Decode("", 58387)
            End If
        Next

        ' The loop leaves the walls holding the last calculated stage; this puts the active stage
        ' back.
        Dim activeStage As Integer = CountryLookup.Project3D.ActiveStage
        If IsCalculated(activeStage) Then
            importDisplacement(activeStage)
            For Each wall In walls
                wall.Import(activeStage)
            Next
        End If
        Return table
    End Function

    ''' <summary>
    ''' Runs the point query below over the ring centroid lists for six result codes in turn. The
    ''' stage argument is not read and the returned arrays are not stored.
    ''' </summary>
    Public Sub GetTunnelResults(ByRef stage As Integer)
        GetTunnelResults(RingCentroidsX, RingCentroidsY, Offsets, 0)
        GetTunnelResults(RingCentroidsX, RingCentroidsY, Offsets, 2)
        GetTunnelResults(RingCentroidsX, RingCentroidsY, Offsets, 3)
        GetTunnelResults(RingCentroidsX, RingCentroidsY, Offsets, 5)
        GetTunnelResults(RingCentroidsX, RingCentroidsY, Offsets, 10)
        GetTunnelResults(RingCentroidsX, RingCentroidsY, Offsets, BinaryResources.GetInt(23))
    End Sub

    ''' <summary>
    ''' For each point, returns the value from the first slab in Slabs3 whose perimeter contains it.
    ''' A point inside no slab keeps 0, and an empty xs gives an empty array. The lists ys and zs
    ''' need at least xs.Count entries.
    ''' </summary>
    Public Function GetTunnelResults(ByRef xs As List(Of Double), ByRef ys As List(Of Double), ByRef zs As List(Of Double), ByRef resultCode As Integer) As Double()
        Dim results(xs.Count - 1) As Double
        For i As Integer = 0 To xs.Count - 1
            For s As Integer = 0 To Slabs3.Count - 1
                ' Exit For makes the first matching slab win when slabs overlap.
                If Slabs3(s).withinperimeter(xs(i), ys(i), zs(i)) Then
                    results(i) = Slabs3(s).getslabValue(resultCode, xs(i), ys(i), zs(i))
                    Exit For
                End If
            Next
        Next
        Return results
    End Function

    ''' <summary>
    ''' Clears the owner results and reads soil, line and structure displacements for every
    ''' calculated stage into the project's damage assessment data. Only buildings and structures
    ''' with DamageAnalysisMode 3 or more that are active in the stage are read.
    ''' </summary>
    Friend Sub LoadDisplacementsForDamageAssesments()
        Dim lastStage As Integer = IsCalculated.GetUpperBound(0)
        Project.OwnerResults = New List(Of ResultModels.OwnerResult)()
        SetDamageAssementResults(Project, lastStage)
        ' Copies of the tetrahedral elements are passed to every reader. This leaves TetraElements
        ' itself out of the reads.
        Dim tetraCopies As New List(Of FEquadTetrahedral3D)()
        For i As Integer = 0 To TetraElements.Count - 1
            tetraCopies.Add(DirectCast(TetraElements(i).copyme(), FEquadTetrahedral3D))
        Next

        For stage As Integer = 0 To lastStage
            If IsCalculated(stage) Then
                ReadSoilDisplacementsToUtilityLinesExternal(stage, tetraCopies)
                ReadLineResults3D(stage, tetraCopies)
                For Each building As BuildingModel.Building In Project.FoundationElements
                    If building.DamageAnalysisMode >= 3 Then
                        ' Clamps the stage to the building's last activity entry. Example: stage 5
                        ' with IsActive upper bound 3 reads index 3.
                        Dim activeIndex As Integer = Math.Min(building.IsActive.GetUpperBound(0), stage)
                        If building.IsActive(activeIndex) Then
                            GetDdisplacement_BuildingWallResults(building, stage, tetraCopies)
                        End If
                    End If
                Next
                For Each extruded As BuildingDamageAnalysis.Building In Project.ExtrudedStructures
                    If extruded.DamageAnalysisMode >= 3 AndAlso extruded.IsActive(stage) Then
                        ' An exception from one extruded structure skips only that structure for
                        ' this stage, and the loop goes on with the rest.
                        Try
                            GetDdisplacement_ExtrudedStructureWallResults(extruded, stage, tetraCopies)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each building with DamageAnalysisMode 3 or more is set up independently. An exception skips
    ''' that building only.
    ''' </summary>
    Public Sub SetStrainsFEM3DallBuildings(ByRef buildings As List(Of BuildingModel.Building), ByRef calculated() As Boolean)
        For Each building As BuildingModel.Building In buildings
            If building.DamageAnalysisMode >= 3 Then
                Try
                    SetupStrainsFEM3DfromBaseStage(building, calculated)
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub

    Public Sub SetupStrainsFEM3DfromBaseStage(ByRef building As BuildingModel.Building, ByRef calculated() As Boolean)
    End Sub

    ''' <summary>
    ''' Makes every stage's rotation, slope, tilt and settlement relative to the base stage.
    ''' Example: settlement 0.012 at a stage with 0.004 at the base becomes 0.008.
    ''' </summary>
    Public Sub ResetBuildingWallDisplacementsForBasestage(ByRef results As List(Of DamageModule.StageResult), ByRef baseStage As Integer)
        ' The base stage is skipped here because the other stages read its values. Zeroing it
        ' first would leave them unchanged.
        For stage As Integer = 0 To results.Count - 1
            If stage <> baseStage Then
                For i As Integer = 0 To results(stage).Rotation.GetUpperBound(0)
                    results(stage).Rotation(i) -= results(baseStage).Rotation(i)
                    results(stage).Slope(i) -= results(baseStage).Slope(i)
                    results(stage).Tilt(i) -= results(baseStage).Tilt(i)
                    results(stage).Settlement(i) -= results(baseStage).Settlement(i)
                Next
            End If
        Next
        ' Runs last and subtracts the base stage from itself, setting its entries to zero. All
        ' Rotation, Slope, Tilt and Settlement arrays must be at least as long as the stage's
        ' Rotation array.
        Dim baseIndex As Integer = baseStage
        For i As Integer = 0 To results(baseIndex).Rotation.GetUpperBound(0)
            results(baseIndex).Rotation(i) -= results(baseStage).Rotation(i)
            results(baseIndex).Slope(i) -= results(baseStage).Slope(i)
            results(baseIndex).Tilt(i) -= results(baseStage).Tilt(i)
            results(baseIndex).Settlement(i) -= results(baseStage).Settlement(i)
        Next
    End Sub

    Public Sub SetDamageAssementResults(ByRef model As CountryLookup.ProjectModel, ByRef lastStage As Integer)
    End Sub

    ''' <summary>
    ''' For each owner result, subtracts the displacements of its profile's first active stage from
    ''' every later active, calculated stage, then zeroes that first stage. Owners without a
    ''' matching profile, or whose first stage is missing or uncalculated, are left untouched.
    ''' </summary>
    Public Sub ResetUtilityDisplacemenstForInitialStage(ByRef DamageAssement As CountryLookup.ProjectModel, ByRef IsCalculated() As Boolean)
        Dim MaxStages As Integer = DamageAssement.MaxNumberOfStages

        For Each util In DamageAssement.OwnerResults
            Dim tagger = AlignmentModule.Alignment.ReturnFromTag(DamageAssement.DamageProfiles, util.TAG_OWNER)
            If tagger Is Nothing Then
                Continue For
            End If
            ' A negative result means no active stage was found, and the continue below handles
            ' it.
            Dim firstStage = tagger.StageManager.GetFirstActiveStage(MaxStages)
            If firstStage < 0 OrElse IsCalculated(firstStage) = False Then
                Continue For
            End If
            ' The bound is inclusive, so RES and IsCalculated must have MaxStages+1 entries.
            For i = 0 To MaxStages
                If Not tagger.StageManager.IsActive(i) OrElse i = firstStage OrElse IsCalculated(i) = False Then
                    Continue For
                End If
                For j = 0 To util.RES(i).RES.Count - 1
                    util.RES(i).RES(j).Displacement.X -= util.RES(firstStage).RES(j).Displacement.X
                    util.RES(i).RES(j).Displacement.Y -= util.RES(firstStage).RES(j).Displacement.Y
                    util.RES(i).RES(j).Displacement.Z -= util.RES(firstStage).RES(j).Displacement.Z

                    ' The combined values Dxy and Dxyz are reduced by subtraction like the
                    ' components, not recomputed from them. Example: first-stage Z 0.004 and stage
                    ' Z 0.010 give 0.006.
                    util.RES(i).RES(j).Dxy -= util.RES(firstStage).RES(j).Dxy
                    util.RES(i).RES(j).Dxyz -= util.RES(firstStage).RES(j).Dxyz
                Next
            Next
            ' Zeroing happens only after all stages were reduced, since each subtraction above
            ' reads these first-stage values.
            util.RES(firstStage).ResetDisplacementsToZero()
        Next
    End Sub

    ''' <summary>
    ''' Writes one changemp command for material j1 to the stream, ending with a tab, "to" and the
    ''' tolerance. The two flags passed to FormatBSParameters depend on drainage and model index.
    ''' </summary>
    Public Shared Sub HandleBoundingSurfaceModel(ByVal j1 As Integer, ByVal j2 As Integer, ByVal sw As IO.StreamWriter, ByVal SoilTolerance As Double, ByRef BSP As EarthPressure.SoilLayer2)
        ' An undrained layer with a FemModelIndex other than 0 or 1 writes nothing.
        If BSP.IsUndrained Then
            If BSP.FemModelIndex = 1 Then
                sw.WriteLine(vbTab & "changemp " & j1 & " properties 20 -1 " &
                             FormatBSParameters(BSP, True, True) &
                             vbTab & "to " & SoilTolerance)

            ElseIf BSP.FemModelIndex = 0 Then
                sw.WriteLine(vbTab & "changemp " & j1 & " properties 20 -1 " &
                             FormatBSParameters(BSP, True, False) &
                             vbTab & "to " & SoilTolerance)
            End If
        Else
            ' BSP is passed ByRef, so the caller's layer keeps this Gur value after the line is
            ' written.
            BSP.Gur = DDSP.MinGur
            sw.WriteLine(vbTab & "changemp " & j1 & " properties 20 -1 " &
                              FormatBSParameters(BSP, False, False) &
                             vbTab & "to " & SoilTolerance)
        End If

    End Sub

End Class

' Drained settings of the bounding-surface soil model that HandleBoundingSurfaceModel gives drained layers.
Friend Module DDSP
    ' Least unloading-reloading shear modulus; no file sets it, so it stays the type's default (0).
    Public MinGur As Double
End Module
