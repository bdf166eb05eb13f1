Imports System.Math

Partial Module SummaryTableBuilder
    Partial Public Class DesignSection

#Region "Methods"
        ''' <summary>
        ''' Returns a dictionary whose "Plane" entry is "0", "AlongPlan" or "XYZ 3D points". When
        ''' the text contains "X-Plane 0" followed by a newline, the method returns at once with
        ''' only that entry, so callers cannot count on "3DProjPlanes" or any "isVertIn3DProject"
        ''' key being present.
        ''' </summary>
        Private Function ParseCoordinateDescription(ByVal description As String) As Dictionary(Of String, Object)
            Dim result As New Dictionary(Of String, Object)
            If description.Contains("X-Plane 0" & vbNewLine) Then
                result.Add("Plane", "0")
                Return result
            End If
            If description.Contains("Along Plan") Then
                result.Add("Plane", "AlongPlan")
            Else
                result.Add("Plane", "XYZ 3D points")
            End If
            Dim planes As New List(Of Dictionary(Of String, Double))()
            ' Splitting is on CR+LF only, so text separated by bare line feeds arrives as one
            ' line. Number parsing uses the current culture, and a line without the expected
            ' markers makes Substring or Parse throw.
            For Each line As String In description.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                If line.StartsWith("--> X-Plane ") Then
                    Dim plane As New Dictionary(Of String, Double)
                    ' The plane value is the text from two characters after the first "=" up to
                    ' the next " m". The coordinate is everything after the first "m1".
                    Dim valueStart As Integer = line.IndexOf("=") + 2
                    Dim valueEnd As Integer = line.IndexOf(" m", valueStart)
                    Dim planeValue As Double = Double.Parse(line.Substring(valueStart, valueEnd - valueStart).Trim())
                    Dim coordinateStart As Integer = line.IndexOf("m1") + 2
                    Dim coordinate As Double = Double.Parse(line.Substring(coordinateStart).Trim())
                    plane.Add("Plane", planeValue)
                    plane.Add("Coordinate", coordinate)
                    Dim indexStart As Integer = line.IndexOf("--> X-Plane ") + 17
                    Dim indexEnd As Integer = line.IndexOf(":", indexStart)
                    Dim planeIndex As Integer = Integer.Parse(line.Substring(indexStart, indexEnd - indexStart).Trim())

                    ' Only the plane value and coordinate go into the dictionary. The parsed index
                    ' is not stored, although a malformed index still throws before the plane is
                    ' added.
                    planes.Add(plane)
                ElseIf line.Contains("0") And line.Contains("is VERTICAL") Then
                    Dim verticalIndex As Integer = Integer.Parse(line.Substring(line.IndexOf("0") + 16, 1).Trim())
                    ' Dictionary.Add throws if two lines yield the same index digit, because the
                    ' key would repeat.
                    result.Add("isVertIn3DProject" & verticalIndex, True)
                End If
            Next
            result.Add("3DProjPlanes", planes)
            Return result
        End Function
        ''' <summary>
        ''' Returns list of supports and their respective stages
        ''' </summary>
        Public Function GetSupportsDetailedJSON(ByRef project As CountryLookup.ProjectModel) As List(Of Dictionary(Of String, Object))
            Dim result As New List(Of Dictionary(Of String, Object))()
            Dim supportNumber As Integer
            If Supports2.Count = 0 Then
                ' When there are no supports, the list still holds one placeholder row, so report
                ' tables never receive an empty list.
                Dim emptyEntry As New Dictionary(Of String, Object) From {
                {"Name", "No Supports Included"},
                {"Type", "N/A"},
                {"Spacing (m)", "N/A"},
                {"Stage Installed", 0},
                {"Stage Removed", "No Change"}}
                result.Add(emptyEntry)
                Return result
            End If
            supportNumber = 0
            For Each support As SoilReinforcement.Support In Supports2
                ' The counter goes up before the active-stage test, so a support that is never
                ' active still uses up its number and later numbers keep their position in
                ' Supports2.
                supportNumber += 1
                Dim firstStage As Integer = support.ReturnFirstActiveStage
                ' A negative first stage means the support is never installed, and such a support
                ' gets no row.
                If firstStage >= 0 Then
                    Dim entry As New Dictionary(Of String, Object)
                    Dim removedStage As String = support.ReturnDeactivatedAfterInteger(firstStage)
                    entry.Add("Support #", supportNumber)
                    entry.Add("Stage Installed", firstStage)
                    entry.Add("Stage Removed", removedStage)
                    ' Add each property of the support
                    For Each item In support.GetDetailedDescriptionJSON(project, supportNumber)
                        ' Dictionary.Add throws if the support's description repeats "Support #",
                        ' "Stage Installed" or "Stage Removed".
                        entry.Add(item.Key, item.Value)
                    Next
                    result.Add(entry)
                End If
            Next
            Return result
        End Function
        ''' <summary>
        ''' Converts a wall index to its description
        ''' </summary>
        Private Function GetWallDescription(ByVal wallIndex As Integer) As String
            ' Examples: 0 gives "Face-Retained", 1 gives "Face-Excavated", and 2 gives "3Cut-"
            ' (the index plus one, followed by the text).
            Select Case wallIndex
                Case 0
                    Return "Face-Retained"
                Case 1
                    Return "Face-Excavated"
                Case Else
                    Return (wallIndex + 1) & "Cut-"
            End Select
        End Function
        ''' <summary>
        ''' Returns the design section, among the parent and its linked design sections,
        ''' with the lowest toe rotation FS
        ''' </summary>
        ''' <param name="sectionIndex">Design section index</param>
        ''' <param name="combination">CB #</param>
        ''' <param name="minFS">Lowest FS found</param>
        Public Shared Function ReturnCriticalDS_ToeFSrotation(ByRef designSections() As DesignSection, ByRef sectionIndex As Integer, ByRef combination As Integer, Optional ByRef minFS As Double = 0) As Integer
            ' The candidates are the parent of the given section plus every section whose
            ' LinkIndex points at that parent. The given section itself counts only through this
            ' rule.
            Dim parentIndex As Integer = MOD_DesignSection.GetMyDSparent(designSections, sectionIndex)
            ' Because the comparison is strict and each per-section minimum is at most 45, the
            ' first candidate in array order always replaces the 9000 start. After that, a tie
            ' keeps the earlier index.
            Dim lowestFS As Double = 9000 '>=9000 means not applicable
            Dim criticalIndex As Integer = parentIndex
            For index As Integer = 0 To designSections.GetUpperBound(0)
                If index = parentIndex Then
                    Dim sectionFS As Double = designSections(index).ReturnToeFSrotMin(combination)
                    If sectionFS < lowestFS Then
                        lowestFS = sectionFS
                        criticalIndex = index
                    End If
                ElseIf designSections(index).LinkToDesignSection Then
                    'linked design section
                    If designSections(index).LinkIndex = parentIndex Then
                        'linked to the parent design section
                        Dim sectionFS As Double = designSections(index).ReturnToeFSrotMin(combination)
                        If sectionFS < lowestFS Then
                            lowestFS = sectionFS
                            criticalIndex = index
                        End If
                    End If
                End If
            Next
            ' If the parent's value is the lowest, minFS holds it and the parent index is
            ' returned.
            minFS = lowestFS
            Return criticalIndex
        End Function
        Public Shared Function ReturnCriticalDS_ToeFSpass(ByRef designSections() As DesignSection, ByRef sectionIndex As Integer, ByRef combination As Integer, Optional ByRef minFS As Double = 0) As Integer
            ' This works the same way as ReturnCriticalDS_ToeFSrotation, except that it compares
            ' ReturnToeFSpassMin values.
            Dim parentIndex As Integer = MOD_DesignSection.GetMyDSparent(designSections, sectionIndex)
            Dim lowestFS As Double = 9000 '>=9000 means not applicable
            Dim criticalIndex As Integer = parentIndex
            For index As Integer = 0 To designSections.GetUpperBound(0)
                If index = parentIndex Then
                    Dim sectionFS As Double = designSections(index).ReturnToeFSpassMin(combination)
                    If sectionFS < lowestFS Then
                        lowestFS = sectionFS
                        criticalIndex = index
                    End If
                ElseIf designSections(index).LinkToDesignSection Then
                    'linked design section
                    If designSections(index).LinkIndex = parentIndex Then
                        'linked to the parent design section
                        Dim sectionFS As Double = designSections(index).ReturnToeFSpassMin(combination)
                        If sectionFS < lowestFS Then
                            lowestFS = sectionFS
                            criticalIndex = index
                        End If
                    End If
                End If
            Next
            minFS = lowestFS
            Return criticalIndex
        End Function
        Public Shared Function ReturnCriticalDS_ToeFSbearing(ByRef designSections() As DesignSection, ByRef sectionIndex As Integer, ByRef combination As Integer, Optional ByRef minFS As Double = 0) As Integer
            ' This works the same way as ReturnCriticalDS_ToeFSrotation, except that it compares
            ' ReturnToeFSbearingMin values.
            Dim parentIndex As Integer = MOD_DesignSection.GetMyDSparent(designSections, sectionIndex)
            Dim lowestFS As Double = 9000 '>=9000 means not applicable
            Dim criticalIndex As Integer = parentIndex
            For index As Integer = 0 To designSections.GetUpperBound(0)
                If index = parentIndex Then
                    Dim sectionFS As Double = designSections(index).ReturnToeFSbearingMin(combination)
                    If sectionFS < lowestFS Then
                        lowestFS = sectionFS
                        criticalIndex = index
                    End If
                ElseIf designSections(index).LinkToDesignSection Then
                    'linked design section
                    If designSections(index).LinkIndex = parentIndex Then
                        'linked to the parent design section
                        Dim sectionFS As Double = designSections(index).ReturnToeFSbearingMin(combination)
                        If sectionFS < lowestFS Then
                            lowestFS = sectionFS
                            criticalIndex = index
                        End If
                    End If
                End If
            Next
            minFS = lowestFS
            Return criticalIndex
        End Function

        ''' <summary>Functions for critical failure checks the next 3 functions
        ''' Returns the rotational toe FS for combinations (cb)
        ''' </summary>
        ''' <param name="combination">CB #</param>
        Public Function ReturnToeFSrotMin(ByRef combination As Integer) As Double
            ' 45 is both the ceiling and the result when no stage has toe checks active. Example:
            ' active stages with 1.8 and 2.3 give 1.8, while a single active stage with 60 still
            ' gives 45.
            Dim minFS As Double = 45
            Dim stage As Integer
            ' The loop includes the value GetNumberOfStages returns, so it covers stages 0 through
            ' that number.
            For stage = 0 To GetNumberOfStages()
                If Walls(combination).Stages(stage).ToeChecksActive Then
                    minFS = Min(minFS, Walls(combination).Stages(stage).ToeFSRotation)
                End If
            Next
            Return minFS
        End Function
        ''' <summary>Returns the passive toe FS for combinations (cb)
        ''' </summary>
        ''' <param name="combination">CB #</param>
        Public Function ReturnToeFSpassMin(ByRef combination As Integer) As Double
            ' This uses the same 45 ceiling and stage range as ReturnToeFSrotMin, applied to the
            ' passive FS.
            Dim minFS As Double = 45
            Dim stage As Integer
            For stage = 0 To GetNumberOfStages()
                If Walls(combination).Stages(stage).ToeChecksActive Then
                    minFS = Min(minFS, Walls(combination).Stages(stage).ToeFSPassive)
                End If
            Next
            Return minFS
        End Function
        ''' <summary>Returns the bearing toe FS for combinations (cb)
        ''' </summary>
        ''' <param name="combination">CB #</param>
        Public Function ReturnToeFSbearingMin(ByRef combination As Integer) As Double
            ' This uses the same 45 ceiling and stage range as ReturnToeFSrotMin, applied to the
            ' bearing FS.
            Dim minFS As Double = 45
            Dim stage As Integer
            For stage = 0 To GetNumberOfStages()
                If Walls(combination).Stages(stage).ToeChecksActive Then
                    minFS = Min(minFS, Walls(combination).Stages(stage).ToeFSBearing)
                End If
            Next
            Return minFS
        End Function

        Public Function ReturnAnalysisDescription() As String
            ' The FE test takes priority, so the springs setting matters only when UseFE is False.
            If UseFE() Then
                Return "Finite Element Analysis Used"
            Else
                If UseSprings Then
                    Return "Beam on Elastic Foundation Analysis Used"
                Else
                    Return "Limit Equilibrium Analysis"
                End If
            End If
        End Function

        Public Function HasSeismic() As Boolean
            For stage As Integer = 0 To GetNumberOfStages()
                ' Only wall 0 is checked. A stage counts only when EQ_Use is on and EQ_ax is
                ' non-zero, so a stage with EQ_Use on and a zero ax does not make the result True.
                If Walls(0).Stages(stage).EQ_Use = True And Walls(0).Stages(stage).EQ_ax <> 0 Then Return True
            Next
            'no Seismic design stages
            Return False
        End Function
        Public Function ReturnSeismic_AxMax() As Double

            ' Without a seismic stage the result is 0 and the stage loop is skipped.
            If HasSeismic() = False Then Return 0

            ' The maximum starts at 0, so negative ax values cannot lower it. Example: ax values
            ' of 0.10 and 0.15 give 0.15.
            Dim maxAx As Double = 0
            For stage As Integer = 0 To GetNumberOfStages()
                If Walls(0).Stages(stage).EQ_Use = True Then
                    maxAx = Max(maxAx, Walls(0).Stages(stage).EQ_ax)
                End If
            Next
            Return maxAx
        End Function

        Public Function HasTiedowns() As Boolean
            If Surcharges2.Count = 0 Then Return False
            For Each element As SupportElements.SupportElement In Surcharges2
                ' A match needs an element of Type 0 whose start connection type is 33, and the
                ' support found through its start tag must be Type 2. A tag that finds no support
                ' is skipped.
                If element.Type = 0 AndAlso element.ConnectionTypeStart = 33 Then
                    Dim support As SoilReinforcement.Support = CalculationOptions.ReturnSupportFromTag(Me, element.ConnectStartItemTag)
                    If support IsNot Nothing AndAlso support.Type = 2 Then Return True
                End If
            Next
            Return False
        End Function

        Public Function HasPilesOnSlabSupport() As Boolean
            If Surcharges2.Count = 0 Then Return False
            For Each element As SupportElements.SupportElement In Surcharges2
                ' This is the same test as HasTiedowns, applied to elements of Type 15.
                If element.Type = 15 AndAlso element.ConnectionTypeStart = 33 Then
                    Dim support As SoilReinforcement.Support = CalculationOptions.ReturnSupportFromTag(Me, element.ConnectStartItemTag)
                    If support IsNot Nothing AndAlso support.Type = 2 Then Return True
                End If
            Next
            Return False
        End Function

        Public Function HasPileElementsInSoil() As Boolean
            If Surcharges2.Count = 0 Then Return False
            For Each element As SupportElements.SupportElement In Surcharges2
                ' A Type 15 element whose start connection type is -1 is enough; no support lookup
                ' is made.
                If element.Type = 15 AndAlso element.ConnectionTypeStart = -1 Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns True if any soil nail is not in rock
        ''' </summary>
        Public Function HasSoilNails() As Boolean
            If SoilNails.Count = 0 Then Return False
            ' Each nail is classed by its end point (EndX, EndZ) in the soil of the last stage
            ' index, using the shared Project3D model rather than a passed project.
            Dim lastStage As Integer = GetNumberOfStages()
            If SoilNails.Count = 0 Then Return False
            For Each nail As SlopeStability2.SoilNail In SoilNails
                If Not PointIsInRock(lastStage, nail.EndX, nail.EndZ, CountryLookup.Project3D) Then Return True
            Next
            Return False
        End Function

        Public Function NumberOfSoilNails() As Integer
            Dim count As Integer = 0
            Dim lastStage As Integer
            If SoilNails.Count = 0 Then Return 0
            ' This counts the nails that HasSoilNails tests for, using the same end point and
            ' stage.
            lastStage = GetNumberOfStages()
            If SoilNails.Count = 0 Then Return 0
            For Each nail As SlopeStability2.SoilNail In SoilNails
                If Not PointIsInRock(lastStage, nail.EndX, nail.EndZ, CountryLookup.Project3D) Then
                    count += 1
                End If
            Next
            Return count
        End Function

        Public Function HasRockBolts() As Boolean
            If SoilNails.Count = 0 Then Return False
            ' This is the complement of HasSoilNails: True as soon as one nail end lies in the
            ' soil PointIsInRock accepts.
            Dim lastStage As Integer = GetNumberOfStages()
            If SoilNails.Count = 0 Then Return False
            For Each nail As SlopeStability2.SoilNail In SoilNails
                If PointIsInRock(lastStage, nail.EndX, nail.EndZ, CountryLookup.Project3D) Then Return True
            Next
            Return False
        End Function

        Public Function NumberOfRockBolts() As Integer
            Dim count As Integer = 0
            Dim lastStage As Integer
            If SoilNails.Count = 0 Then Return 0
            ' This counts the nails that HasRockBolts tests for, so NumberOfSoilNails plus
            ' NumberOfRockBolts equals SoilNails.Count.
            lastStage = GetNumberOfStages()
            If SoilNails.Count = 0 Then Return 0
            For Each nail As SlopeStability2.SoilNail In SoilNails
                If PointIsInRock(lastStage, nail.EndX, nail.EndZ, CountryLookup.Project3D) Then
                    count += 1
                End If
            Next
            Return count
        End Function

        ''' <summary>
        ''' Returns true if the point is in rock
        ''' </summary>
        Public Function PointIsInRock(ByRef stage As Integer, ByRef x As Double, ByRef z As Double, ByRef project As CountryLookup.ProjectModel) As Boolean
            ' The soil lookup uses the first column of the code defaults and three False flags. A
            ' point where no soil is found counts as not in rock.
            Dim soil As EarthPressure.SoilLayer2 = SoilAt_XYZ_DS(stage, x, z, project.Sleeves, SoilCodeDefaults.ColumnList(0), False, False, False, project.Slabs, project.Borings, project)
            If soil Is Nothing Then
                Return False
            ElseIf soil.SoilType = 16 Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Function HasSoilImprovement(ByRef project As CountryLookup.ProjectModel) As Boolean
            ' The limit is held in base units. For UnitSystem values above 1 it is scaled into the
            ' project's cohesion unit, so it compares against stored values in the same unit.
            Dim cohesionLimit As Double = BinaryResources.GetDouble(476)
            If ProjectInfo.UnitSystem > 1 Then
                cohesionLimit *= UnitConversions.DetermineUnitConvertorCohesion(1, ProjectInfo.UnitSystem)
            End If
            If SoilChanges.Count > 0 Then
                For Each change As SoilChangeFunctions.SoilChange In SoilChanges
                    ' A soil change counts when its TYPE is 0 or -1, its VAR is 2 and its VAL is
                    ' strictly above the cohesion limit.
                    If (change.TYPE = 0 Or change.TYPE = -1) AndAlso change.VAR = 2 AndAlso change.VAL > cohesionLimit Then Return True
                Next
            End If
            If SoilZones.Count > 0 Then
                ' The stiffness limit is scaled with the stress converter, for the same reason as
                ' the cohesion limit.
                Dim stiffnessLimit As Double = BinaryResources.GetDouble(653)
                If ProjectInfo.UnitSystem > 1 Then
                    stiffnessLimit *= UnitConversions.DetermineUnitConvertorStress(1, ProjectInfo.UnitSystem)
                End If
                For stage As Integer = 0 To GetNumberOfStages()
                    For Each zone As SoilModel.SoilZone In SoilZones
                        If zone.GetActiveState(stage) Then
                            Dim layerOffset As Integer = 0
                            Dim soilIndex As Integer = zone.GetSoilIndexAtStage(stage, layerOffset)
                            ' Soil index 0 and any index past the end of Sleeves are excluded. A
                            ' zone's soil must exceed both the stiffness limit and the cohesion
                            ' limit, and then the zone must be crossed by some wall in that stage.
                            If soilIndex > 0 AndAlso soilIndex <= project.Sleeves.Count - 1 AndAlso (project.Sleeves(soilIndex).ElasticModulus > stiffnessLimit And project.Sleeves(soilIndex).Cohesion > cohesionLimit) Then
                                For wall As Integer = 0 To GetNumberOfWalls()
                                    If SoilZoneIntersected(Walls(wall).Stages(stage), zone) Then Return True
                                Next
                            End If
                        End If
                    Next
                Next
            End If
            Return False
        End Function

        Public Function SoilZoneIntersected(ByRef stageData As StageListHelpers.StageSettings, ByRef zone As SoilModel.SoilZone) As Boolean
            ' The test points are the last point of the left surface and the first point of the
            ' right surface. Each is also tried again, moved outward by the resource distance
            ' (left minus, right plus).
            Dim leftX As Double = stageData.LeftSurface(stageData.LeftSurface.GetUpperBound(0)).X
            Dim rightX As Double = stageData.RightSurface(0).X
            If zone.IsIntersected(leftX) Then
                Return True
            ElseIf zone.IsIntersected(rightX) Then
                Return True
            ElseIf zone.IsIntersected(leftX - BinaryResources.GetDouble(16)) Then
                Return True
            ElseIf zone.IsIntersected(rightX + BinaryResources.GetDouble(16)) Then
                Return True
            Else
                Return False
            End If
        End Function
#End Region

        ''' <summary>
        ''' Returns the angle in radians of the chord between the surface points at MyX1 and MyX2.
        ''' Equal X values or any error return 0.
        ''' </summary>
        Public Function ReturnSurfaceAngleAtX(ByRef MyN As Integer, ByRef MyX1 As Double, ByRef MyX2 As Double) As Double
            ' Any error jumps to the label, and the function then returns the Double default of 0.
            On Error GoTo L0
            If MyX1 <> MyX2 Then
                Dim Z1 As Double = SurfaceCalculations.Y_SurfaceGeneral(MyN, MyX1, Me)
                Dim Z2 As Double = SurfaceCalculations.Y_SurfaceGeneral(MyN, MyX2, Me)
                ' Example: surface heights of 10 at X=0 and 11 at X=2 give Atan(0.5), about 0.4636
                ' rad.
                Return Math.Atan((Z2 - Z1) / (MyX2 - MyX1))
            End If
L0:
        End Function

    End Class

    Partial Public Class LoadCalculator

        Public Sub New() 'constructor
            ' Both lists start empty rather than Nothing, so callers can add segments straight
            ' after construction.
            Segments = New List(Of Loads.StagedLoad)
            StageSegments = New List(Of Loads.StagedLoad)
            IsEnabled = True
        End Sub 'constructor

    End Class

End Module
