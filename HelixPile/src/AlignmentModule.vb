' Holds a module-wide station list and an alignment type that stores a utility's plan points,
' perpendicular stations, vertical profiles and construction sections, plus scratch lists used
' while editing. Editing works in steps: SelectPoint finds the picked point and stores its X and Y
' in Origin, then selectstation uses that point and its neighbours to decide which stations are
' crossed by straight segments or by an arc built around Origin, filling MovedStations,
' ArcMovedStations, ArcNodes and the matching index, length and angle lists. movepoint and Move
' then change the geometry, while Clone, CloneList, modifyUnits and the tag lookups copy, convert
' and find alignments. Many starting values and thresholds are read through BinaryResources rather
' than written as literals.
Partial Module AlignmentModule

    ''' <summary>
    ''' Module-level list, so all code in the module shares it rather than one alignment owning it;
    ''' it is declared without New and stays Nothing until something assigns it.
    ''' </summary>
    Public AllStations As List(Of Station)

    Partial Public Class Alignment

        ''' <summary>
        ''' The name of Utility Alignement
        ''' </summary>
        Public Name As String = ""

        ''' <summary>
        ''' The tag of the Utility Alignement
        ''' </summary>
        Public [TAG] As String = ""

        ''' <summary>
        ''' A list of points of the Terrain surface alignement
        ''' </summary>
        Public Points As New List(Of AlignmentPoint)

        Public Const KindDefault As Integer = 0

        ''' <summary>
        ''' The Utility Subtype
        ''' </summary>
        Public UTILITY_SUBTYPE As Integer = BinaryResources.GetInt(1)

        ''' <summary>
        ''' Subtype codes recognised by GetUtilitySubtypeDescribe, together with DetectedZero,
        ''' ShapeArc and FourValue.
        ''' </summary>
        Public Const ShapeSpiral As Integer = 2

        Public Const ThreeValue As Integer = 3

        Public Const UtilitySubtype5 As Integer = 5

        Public Const UtilitySubtype6 As Integer = 6

        ''' <summary>
        ''' Utility Alignement Vertical Profile Multiplier
        ''' </summary>
        Public Multiplier As Integer = BinaryResources.GetInt(21)
        ''' <summary>
        ''' Perpendicular stations of this alignment; selectstation scans every one of them, Move
        ''' shifts them with the points and Clone copies them through Station.CloneList.
        ''' </summary>
        Public Stations As New List(Of Station)
        Public ArcNumber As Integer = BinaryResources.GetInt(1) '' arcnumber optional
        Public Const ArcModeNone As Integer = 0
        Public Const ArcModeActive As Integer = 1

        ''' <summary>
        ''' 4D Utility
        ''' </summary>
        Public Detection As New PathDetection.PathShape

        ''' <summary>
        ''' 4D Survey Utility
        ''' </summary>
        Public SecondaryBoundary As New PathDetection.PathShape
        Public MyColor As Drawing.Color = Drawing.Color.Blue
        Public IsLocked As Boolean = BinaryResources.GetInt(1) '' The utility is locked so that it not selectable

        ''' <summary>
        ''' A List of all Vertical Profiles
        ''' </summary>
        Public VerticalProfiles As New List(Of VerticalAlignments.VerticalAlignment)
        ''' <summary>
        ''' Copied by Clone through ConstructionSection.CloneList.
        ''' </summary>
        Public ConstructionSections As New List(Of ConstructionSection)

        ''' <summary>
        ''' Flag to control the need to aquire the displacements of the utility
        ''' Shuld be reset after saving displacements
        ''' </summary>
        Public ExamineDisplacements As Integer = BinaryResources.GetInt(1)

        Public Const ExamineModeNone As Integer = 0

        Public Const ExamineModeShallow As Integer = 1

        Public Const ExamineModeDeep As Integer = 2
        ''' <summary>
        ''' The three diameters and PercentCondition are plain values that Clone copies across;
        ''' modifyUnits does not convert them.
        ''' </summary>
        Public DiameterDXdrilling As Double = BinaryResources.GetDouble(3)
        Public DiameterBorePipe As Double = BinaryResources.GetDouble(3) ' To diametros toy borehole pipe
        Public DiameterDX As Double = BinaryResources.GetDouble(3)
        Public PercentCondition As Double = BinaryResources.GetDouble(373) 'Percent condition in maintenance

        ''' <summary>
        ''' The label to connect with the section
        ''' </summary>
        Public UtilitySectionTag As String = "" '' The label to connect with the section

        Public SegmentTypLength As Double = BinaryResources.GetDouble(8) '' How is the max lenght of segments that ca be below yhe roads or diaberses

        Public YearsInService As Integer = BinaryResources.GetInt(1) ' Years in services untill today
        ''' <summary>
        ''' Clone does not copy this, so a clone keeps its resource-read default.
        ''' </summary>
        Public SortOrder As Integer = BinaryResources.GetInt(1)
        ''' <summary>
        ''' Scratch results of selectstation, which clears them at the start of each call;
        ''' MovedStations and ArcMovedStations hold clones of the stations found by straight
        ''' segments and by arcs respectively.
        ''' </summary>
        Public MovedStations As New List(Of Station)
        Public PassingStations As New List(Of Station)
        Public ArcMovedStations As New List(Of Station)
        ''' <summary>
        ''' Set by SelectPoint to the picked point's X and Y and then passed by selectstation as one
        ''' of the three points given to ArcPoints; Move and modifyUnits leave it unchanged.
        ''' </summary>
        Public Origin As New SlabReinforcement.SlabPoint
        ''' <summary>
        ''' Collects a clone of the neighbouring point for each station that a straight segment
        ''' crosses; modifyUnits converts it but Move does not shift it.
        ''' </summary>
        Public ArcNodes As New List(Of AlignmentPoint)
        ''' <summary>
        ''' Station indices in the order they were recorded: ArcSegmentIndexes lines up with
        ''' MovedStations and ArcNodes, PassingStationIndices with PassingStations, and
        ''' ArcStationIndices with ArcMovedStations, LeadingLengths and StationAngles.
        ''' </summary>
        Public ArcSegmentIndexes As New List(Of Integer)
        Public PassingStationIndices As New List(Of Integer)
        Public ArcStationIndices As New List(Of Integer)
        Public StationDistances As New List(Of Double)
        Public IsReversed As Boolean = BinaryResources.GetInt(1)
        Public LeadingLengths As New List(Of Double)
        Public AngleIndex As Integer = BinaryResources.GetInt(0)
        Public StationAngles As New List(Of Double)
        ''' <summary>
        ''' Clone calls HYDsettings.Clone without a Nothing check, so it must be set when cloning;
        ''' modifyUnits skips it when it is Nothing.
        ''' </summary>
        Public HYDsettings As New FemPileAnalysis.HydFractureSettings
        ''' <summary>
        ''' Clone copies it through StageManager.Clone.
        ''' </summary>
        Public StageManager As New StageActivation.ItemActiveStageManager 'Utility must have a stage.

        ''' <summary>
        ''' Modify the units of the Alignments
        ''' </summary>
        Sub modifyUnits(ByRef OldUnits As UnitConversions.UnitConversion, ByVal NewUnits As Boolean, ByRef firstCode As Integer, ByRef secondCode As Integer)
            ' Only the plan points, the arc nodes and the hydraulic settings are converted here;
            ' Stations, VerticalProfiles and the diameter and length fields keep their values. The
            ' two codes are passed by reference on to HYDsettings.ModifyUnits.
            AlignmentPoint.ModifyUnitList(Points, OldUnits, NewUnits)
            AlignmentPoint.ModifyUnitList(ArcNodes, OldUnits, NewUnits)
            If HYDsettings IsNot Nothing Then
                HYDsettings.ModifyUnits(OldUnits, NewUnits, firstCode, secondCode)
            End If

        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Starts with only the tag set; Name stays at its default.
        ''' </summary>
        Public Sub New(ByVal alignmentTag As String)
            TAG = alignmentTag
        End Sub
        ''' <summary>
        ''' Seeds the point list with one point built from the given SlabPoint.
        ''' </summary>
        Sub New(ByVal point As SlabReinforcement.SlabPoint)
            Points.Add(New AlignmentPoint(point))
        End Sub

        ''' <summary>
        ''' Converts the six distances, given in meters, into project units and hands them with this
        ''' alignment to AligmentBuilder.CreateSubwayAlignmentsNearAligment2, which builds the new
        ''' alignments; the remaining four arguments are fixed resource values.
        ''' </summary>
        Public Sub genereateOtherAligmentsFromOptimisationNearMe(ByRef project As CountryLookup.ProjectModel, Optional ByVal FromD1Meters As Double = 0, Optional ByVal ToD2Meters As Double = 100, Optional ByVal Step1 As Double = 200, Optional ByVal Step2 As Double = 200, Optional ByVal EndD3 As Double = 500, Optional ByVal EndD4 As Double = 1500)
            'Everything is given in meters
            Dim factor As Double = BinaryResources.GetDouble(9)            ' 1 for meters
            ' Unit systems not listed fall into Case Else and keep the factor set above.
            Select Case project.GeneralInfo.UnitSystem
                Case BinaryResources.GetInt(0)
                    factor = BinaryResources.GetDouble(2846) 'In Feet
                Case BinaryResources.GetInt(3)
                    factor = BinaryResources.GetDouble(9) 'In Meters
                Case Else

            End Select
            AligmentBuilder.CreateSubwayAlignmentsNearAligment2(Me, project, FromD1Meters * factor, ToD2Meters * factor, Step1 * factor, Step2 * factor, EndD3 * factor, EndD4 * factor, BinaryResources.GetInt(1), BinaryResources.GetDouble(3), BinaryResources.GetInt(1), BinaryResources.GetDouble(195))
        End Sub


        ''' <summary>
        ''' Return a reference of utility from its tag from a list of pipes
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef alignments As List(Of Alignment), ByRef searchTag As String) As Alignment
            ' A null or empty list returns Nothing; otherwise the first alignment whose TAG equals
            ' searchTag wins, so later duplicates are never returned. For example, with tags A, B,
            ' B a search for B returns the second item.
            If alignments Is Nothing Then Return Nothing
            If alignments.Count = 0 Then Return Nothing
            For Each i In alignments
                If i.TAG = searchTag Then Return i
            Next
            Return Nothing
        End Function

        Public Shared Function ReturnIndexFromTag(ByRef alignments As List(Of Alignment), ByRef searchTag As String) As Integer
            If alignments Is Nothing Then Return -1
            If alignments.Count = 0 Then Return -1
            ' The counter starts at -1 and is advanced by a resource-read step before each
            ' compare, so the value returned for a match follows that step; no match, a null list
            ' or an empty list gives -1.
            Dim int As Integer = -1
            For Each i In alignments
                int = int + BinaryResources.GetInt(0)
                If i.TAG = searchTag Then Return int
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Returns Nothing for a null list and a new, possibly empty, list otherwise; each item
        ''' goes through Clone with the same copyNames flag, so the result holds new Alignment
        ''' objects.
        ''' </summary>
        Public Shared Function CloneList(ByRef alignments As List(Of Alignment), Optional ByVal copyNames As Boolean = True) As List(Of Alignment)
            If alignments Is Nothing Then Return Nothing
            Dim intlist As New List(Of Alignment)
            For Each i In alignments
                intlist.Add(i.Clone(copyNames))
            Next
            CloneList = intlist
        End Function

        ''' <summary>
        ''' Builds a new Alignment and copies field by field; with copyNames False the copy keeps
        ''' its default Name and TAG. Only the fields assigned here carry over: the selection
        ''' scratch lists, Origin, Detection, SecondaryBoundary, SortOrder, IsReversed and
        ''' AngleIndex start from their defaults in the new object.
        ''' </summary>
        Public Function Clone(Optional ByVal copyNames As Boolean = True) As Alignment
            Dim sNEW As New Alignment
            If copyNames = True Then
                sNEW.Name = Me.Name
                sNEW.TAG = Me.TAG
            End If
            ' List fields go through each type's CloneList helper instead of being assigned
            ' directly.
            sNEW.Points = AlignmentPoint.CloneList(Me.Points)
            sNEW.Multiplier = Me.Multiplier
            sNEW.ArcNumber = Me.ArcNumber
            sNEW.MyColor = Me.MyColor
            sNEW.IsLocked = Me.IsLocked
            sNEW.UseVerticalProfiles = Me.UseVerticalProfiles
            sNEW.Stations = Station.CloneList(Me.Stations)
            sNEW.VerticalProfiles = VerticalAlignments.VerticalAlignment.CloneList(Me.VerticalProfiles)
            sNEW.ConstructionSections = ConstructionSection.CloneList(Me.ConstructionSections)
            sNEW.GeoSectionTag = Me.GeoSectionTag
            sNEW.TYPE = Me.TYPE
            sNEW.IsExisting = Me.IsExisting
            sNEW.ExamineDisplacements = Me.ExamineDisplacements
            sNEW.UTILITY_SUBTYPE = Me.UTILITY_SUBTYPE
            sNEW.DiameterDX = Me.DiameterDX
            sNEW.DiameterDXdrilling = Me.DiameterDXdrilling
            sNEW.DiameterBorePipe = Me.DiameterBorePipe
            sNEW.MAT_TYPE = Me.MAT_TYPE
            sNEW.PercentCondition = Me.PercentCondition
            sNEW.DamageProfileTag = Me.DamageProfileTag
            sNEW.SegmentTypLength = Me.SegmentTypLength
            sNEW.TunnelConstructionType = Me.TunnelConstructionType
            sNEW.TunnelPurpose = Me.TunnelPurpose
            sNEW.OperationalProfileTag = Me.OperationalProfileTag
            sNEW.YearsInService = Me.YearsInService
            ' StageManager and HYDsettings are cloned with no Nothing check, so both must be set
            ' before Clone is called.
            sNEW.StageManager = Me.StageManager.Clone
            sNEW.HYDsettings = Me.HYDsettings.Clone
            sNEW.UtilitySectionTag = Me.UtilitySectionTag
            Return sNEW
        End Function

        ''' <summary>
        ''' Maps a subtype code to its display text through TextDecoder.Decode; any code outside the
        ''' seven listed constants returns an empty string.
        ''' </summary>
        Public Shared Function GetUtilitySubtypeDescribe(ByRef subtype As Integer) As String
            Select Case subtype
                Case DetectedZero
                    Return TextDecoder.Decode("", 59764)
                Case ShapeArc
                    Return TextDecoder.Decode("", 60818)
                Case ShapeSpiral
                    Return TextDecoder.Decode("", 62913)
                Case ThreeValue
                    Return TextDecoder.Decode("", 62619)
                Case FourValue
                    Return TextDecoder.Decode("", 61901)
                Case UtilitySubtype5
                    Return TextDecoder.Decode("", 59138)
                Case UtilitySubtype6
                    Return TextDecoder.Decode("", 62652)
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Adds a point outside points list for pseudo editing (z address)
        ''' </summary>
        ''' <param name="x">x coordinate value</param>
        ''' <param name="y">y coordinate value</param>
        ''' <param name="z">z coordinate value</param>
        Public Sub SetLastPoint(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            ' Builds a fresh SlabPoint from the three values and appends it at the end of Points,
            ' so the new point is always last; removeLastPoint is the matching removal.
            Dim int As New SlabReinforcement.SlabPoint
            int.X = x
            int.Y = y
            int.Z = z
            Me.Points.Add(New AlignmentPoint(int))
        End Sub

        ''' <summary>
        ''' Removes last point from points list if required
        ''' </summary>
        Sub removeLastPoint()
            ' List.RemoveAt throws ArgumentOutOfRangeException when the computed index falls
            ' outside the list, so this must not be called on an empty point list.
            Me.Points.RemoveAt(Me.Points.Count - BinaryResources.GetInt(0))
        End Sub

        ''' <summary>
        ''' Adds a point to utility alignement
        ''' </summary>
        ''' <param name="point">The point</param>
        ''' <param name="sortKey">The sortkey</param>
        Public Sub AddPoint(ByVal point As SlabReinforcement.SlabPoint, ByVal sortKey As Integer)
            ' Appends at the end with the sort key stored on the new AlignmentPoint; no reordering
            ' by key happens here.
            Points.Add(New AlignmentPoint(point, sortKey))
        End Sub


        ''' <summary>
        ''' Inserts a point to utility alignement before the last.
        ''' </summary>
        ''' <param name="point">The point</param>
        Public Sub InsertPointBeforeLast(ByVal point As SlabReinforcement.SlabPoint, ByVal sortKey As Integer)
            ' The insert index is counted back from the end by a resource-read step; List.Insert
            ' throws when that index is negative or above Count.
            Dim int As Integer = Points.Count - BinaryResources.GetInt(0)
            Points.Insert(int, New AlignmentPoint(point, sortKey))
        End Sub

        ''' <summary>
        ''' Avaluator for z according to x,y distance from point a.(Section Information) must be called only if po points are coinsident.
        ''' </summary>
        Public Function GenerateZforzy(ByVal pointA As SlabReinforcement.SlabPoint, ByVal pointB As SlabReinforcement.SlabPoint, ByVal x As Double, ByVal y As Double)
            ' Interpolates Z linearly from A to B using the ratio D1/D0 of plan distances from A.
            ' At B's X and Y the ratio is one and B.Z is returned; at A's X and Y it is zero and
            ' A.Z is returned. Distances are unsigned, so a point behind A gets the same Z as one
            ' ahead at the same distance, and points beyond B extrapolate.
            Dim dz As Double = pointB.Z - pointA.Z
            Dim D0 As Double = Math.Sqrt((Math.Abs(pointB.X - pointA.X) ^ BinaryResources.GetDouble(11) + Math.Abs(pointB.Y - pointA.Y) ^ BinaryResources.GetDouble(11)))
            Dim D1 As Double = Math.Sqrt((Math.Abs(x - pointA.X) ^ BinaryResources.GetDouble(11) + Math.Abs(y - pointA.Y) ^ BinaryResources.GetDouble(11)))
            ' When A and B share X and Y, D0 is zero and Double division yields Infinity or NaN
            ' instead of throwing.
            Return dz * (D1 / D0) + pointA.Z
        End Function


        ''' <summary>
        ''' Selects a point from (int,int) as a mouse click information.
        ''' </summary>
        ''' <param name="x">The click x coordinate</param>
        ''' <param name="y">The click y coordinate</param>
        ''' <param name="sensitivity">The click sensitivity</param>
        ''' <returns>The point index</returns>
        Public Function SelectPoint(ByRef x As Double, ByRef y As Double, ByRef sensitivity As Integer)
            ' Tests each point against a square box of half-width sensitivity on both axes, not a
            ' circle, and returns the first hit in list order, so among overlapping points the
            ' earliest index wins. The hit's X and Y are stored in Origin for selectstation; -1
            ' means no hit, and Origin is left unchanged.
            For i = BinaryResources.GetInt(1) To Points.Count - BinaryResources.GetInt(0)
                If Math.Abs(x - Points(i).Point.X) <= sensitivity And Math.Abs(y - Points(i).Point.Y) <= sensitivity Then
                    Origin.X = Points(i).Point.X
                    Origin.Y = Points(i).Point.Y
                    Return i
                End If
            Next
            Return -1
        End Function


        ''' <summary>
        ''' Moves a point 
        ''' </summary>
        Public Sub movepoint(ByRef index As Integer, ByRef x As Double, ByRef y As Double)
            ' Only X and Y change; Z, the stations and Origin stay as they are, so results from an
            ' earlier selectstation no longer match the new geometry.
            Points(index).Point.X = x
            Points(index).Point.Y = y
        End Sub

        ''' <summary>
        ''' Selects the relative to the middle of construction sections of the station perperdicular to the utility. 
        ''' </summary>
        ''' <param name="pointIndex">Point index</param>
        Public Sub selectstation(ByRef pointIndex As Integer)


            ' Each call starts by clearing all scratch results and resetting Multiplier, so
            ' results never accumulate across calls.
            StationAngles.Clear()
            Multiplier = BinaryResources.GetInt(21)


            Dim intstationlist As New List(Of Integer)
            StationDistances.Clear()
            PassingStations.Clear()
            LeadingLengths.Clear()
            ArcSegmentIndexes.Clear()
            PassingStationIndices.Clear()
            ArcNodes.Clear()
            MovedStations.Clear()
            ArcMovedStations.Clear()
            ArcStationIndices.Clear()
            Dim interpolatedbool As Boolean = BinaryResources.GetInt(1)

            ' Each station is tested on its own with freshly set flags; GoTo 6 jumps to the Next
            ' at the end of the loop to move on to the following station.
            For i As Integer = BinaryResources.GetInt(1) To Stations.Count - BinaryResources.GetInt(0)
                Dim linepassesbool As Boolean = BinaryResources.GetInt(1)
                ' linepassesbool comes from the shapes of this point and the next; after the arc
                ' scan it decides whether control goes back to label 2 for a second arc built from
                ' the following points.
                If pointIndex < Points.Count - BinaryResources.GetInt(0) Then
                    If Points(pointIndex).Shape = BinaryResources.GetInt(1) And Points(pointIndex + BinaryResources.GetInt(0)).Shape = BinaryResources.GetInt(0) Then linepassesbool = BinaryResources.GetInt(0)
                End If
                Dim linepassesboolback As Boolean = BinaryResources.GetInt(1)
                Dim linepassesboolforw As Boolean = BinaryResources.GetInt(1)
                interpolatedbool = BinaryResources.GetInt(1)
                ' linepassesboolback and linepassesboolforw record whether the previous or next
                ' point has Shape 0, which enables the straight segment test toward that
                ' neighbour; the index checks keep the neighbour reads inside the list.
                If pointIndex > BinaryResources.GetInt(1) Then
                    If Points(pointIndex - BinaryResources.GetInt(0)).Shape = 0 Then
                        linepassesboolback = BinaryResources.GetInt(0)
                    End If
                End If
                If pointIndex < Points.Count - BinaryResources.GetInt(0) Then
                    If Points(pointIndex + BinaryResources.GetInt(0)).Shape = 0 Then
                        linepassesboolforw = BinaryResources.GetInt(0)
                    End If
                End If
                If Points(pointIndex).Shape = BinaryResources.GetInt(1) Or linepassesboolforw Then
                    If pointIndex < Points.Count - BinaryResources.GetInt(0) Then
                        ' When the forward segment crosses the station, its index, a clone of the
                        ' station and a clone of the next point are recorded together, keeping
                        ' ArcSegmentIndexes, MovedStations and ArcNodes aligned.
                        ' LinePassesThroughStation can also add to PassingStations itself.
                        If LinePassesThroughStation(Points(pointIndex).Point, Points(pointIndex + BinaryResources.GetInt(0)).Point, Stations(i), i) Then
                            For Each j In intstationlist
                                If j = i Then interpolatedbool = BinaryResources.GetInt(0)
                            Next
                            If interpolatedbool = False Then
                                ArcSegmentIndexes.Add(i)
                                savestationformove(Stations(i).Clone)
                                ArcNodes.Add(Points(pointIndex + BinaryResources.GetInt(0)).Clone)
                            End If
                        End If
                    End If
                End If
                If Points(pointIndex).Shape = BinaryResources.GetInt(1) Or linepassesboolback Then
                    If pointIndex > BinaryResources.GetInt(1) Then
                        interpolatedbool = BinaryResources.GetInt(1)
                        ' Same test for the segment back to the previous point; ArcNodes then
                        ' receives the previous point.
                        If LinePassesThroughStation(Points(pointIndex).Point, Points(pointIndex - BinaryResources.GetInt(0)).Point, Stations(i), i) Then
                            For Each j In intstationlist
                                If j = i Then interpolatedbool = BinaryResources.GetInt(0)
                            Next
                            If interpolatedbool = False Then
                                ArcSegmentIndexes.Add(i)
                                savestationformove(Stations(i).Clone)
                                ArcNodes.Add(Points(pointIndex - BinaryResources.GetInt(0)).Clone)
                            End If
                        End If
                    End If
                End If
                ' The picked point's Shape picks the branch: label 1 runs the arc tests, and label
                ' 3 checks whether the next point still calls for them.
                If Points(pointIndex).Shape = BinaryResources.GetInt(0) Then GoTo 1
                GoTo 3
1:              Dim stationboolleft As Boolean = BinaryResources.GetInt(1)
                Dim stationboolright As Boolean = BinaryResources.GetInt(1)
                Dim stationboolup As Boolean = BinaryResources.GetInt(1)
                Dim stationbooldown As Boolean = BinaryResources.GetInt(1)
                Dim telikivrow As Double = BinaryResources.GetDouble(8)
                For Each j In Stations(i).Points
                    If j.Point.X < Points(pointIndex).Point.X Then stationboolleft = BinaryResources.GetInt(0)
                    If j.Point.X > Points(pointIndex).Point.X Then stationboolright = BinaryResources.GetInt(0)
                    If j.Point.Y < Points(pointIndex).Point.Y Then stationboolup = BinaryResources.GetInt(0)
                    If j.Point.Y > Points(pointIndex).Point.Y Then stationbooldown = BinaryResources.GetInt(0)
                Next
                If stationboolleft And stationboolright And stationboolup And stationbooldown Then
                    PassingStations.Add(Stations(i).Clone)
                    PassingStationIndices.Add(i)
                    Continue For
                End If
                ' The flags are reset once here and not for each arc point below, so a side seen
                ' against an earlier arc point still counts for later ones.
                stationboolleft = BinaryResources.GetInt(1)
                stationboolup = BinaryResources.GetInt(1)
                stationbooldown = BinaryResources.GetInt(1)
                stationboolright = BinaryResources.GetInt(1)
                ' telikivrow counts along the points up to pointIndex, restarting at each Shape 0
                ' point, and is then reduced by whole multiples; the remainder picks which three
                ' points ArcPoints receives, and Origin is always one of them.
                For j = BinaryResources.GetInt(1) To pointIndex
                    If Points(j).Shape = BinaryResources.GetInt(0) Then
                        telikivrow = telikivrow + BinaryResources.GetDouble(9)
                    End If
                    If Points(j).Shape = 0 Then
                        telikivrow = BinaryResources.GetDouble(8)
                    End If
                Next
                Dim pav As Integer = CInt(telikivrow / BinaryResources.GetDouble(11))
                telikivrow = telikivrow - pav * BinaryResources.GetInt(3)
                Dim ArcPointList As New List(Of SlabReinforcement.SlabPoint)
                Select Case telikivrow
                    Case BinaryResources.GetDouble(8)
                        If Points(pointIndex).Shape = 0 Then GoTo 2 Else GoTo 11
2:                      ArcPointList = ArcPoints(Origin, Points(pointIndex + BinaryResources.GetInt(3)).Point, Points(pointIndex + BinaryResources.GetInt(0)).Point, BinaryResources.GetInt(0), Multiplier)
                        GoTo 4
11:                     If Points(pointIndex).Shape = BinaryResources.GetInt(0) Then ArcPointList = ArcPoints(Points(pointIndex - BinaryResources.GetInt(3)).Point, Origin, Points(pointIndex - BinaryResources.GetInt(0)).Point, BinaryResources.GetInt(0), Multiplier)
                    Case BinaryResources.GetDouble(3)
                        ArcPointList = ArcPoints(Points(pointIndex - BinaryResources.GetInt(0)).Point, Points(pointIndex + BinaryResources.GetInt(0)).Point, Origin, BinaryResources.GetInt(0), Multiplier)
                    Case BinaryResources.GetDouble(9)
                        ' This shape pattern of the previous, picked and next points skips the
                        ' station entirely.
                        If Points(pointIndex - BinaryResources.GetInt(0)).Shape = BinaryResources.GetInt(0) And Points(pointIndex).Shape = BinaryResources.GetInt(1) And Points(pointIndex + BinaryResources.GetInt(0)).Shape = BinaryResources.GetInt(0) Then Continue For
                        ArcPointList = ArcPoints(Points(pointIndex - BinaryResources.GetInt(0)).Point, Points(pointIndex + BinaryResources.GetInt(0)).Point, Origin, BinaryResources.GetInt(0), Multiplier)
                End Select
4:              Dim arclength As Double = BinaryResources.GetDouble(8)
                For j = BinaryResources.GetInt(0) To ArcPointList.Count - BinaryResources.GetInt(0)
                    arclength = arclength + Math.Sqrt(Math.Pow(ArcPointList(j).X - ArcPointList(j - BinaryResources.GetInt(0)).X, BinaryResources.GetDouble(11)) + Math.Pow(ArcPointList(j).Y - ArcPointList(j - BinaryResources.GetInt(0)).Y, BinaryResources.GetDouble(11)))

                    For Each stationPoint In Stations(i).Points
                        If stationPoint.Point.X < ArcPointList(j).X Then stationboolleft = BinaryResources.GetInt(0)
                        If stationPoint.Point.X > ArcPointList(j).X Then stationboolright = BinaryResources.GetInt(0)
                        If stationPoint.Point.Y < ArcPointList(j).Y Then stationboolup = BinaryResources.GetInt(0)
                        If stationPoint.Point.Y > ArcPointList(j).Y Then stationbooldown = BinaryResources.GetInt(0)
                    Next
                    If stationboolleft And stationboolright And stationboolup And stationbooldown Then
                        ' LeadingLengths stores the absolute difference between the arc length
                        ' walked so far and the plan distance from that arc point to the station's
                        ' PointOfRef.
                        LeadingLengths.Add(Math.Abs(arclength - Math.Sqrt(Math.Pow(ArcPointList(j).X - Stations(i).PointOfRef.X, BinaryResources.GetDouble(11)) + Math.Pow(ArcPointList(j).Y - Stations(i).PointOfRef.Y, BinaryResources.GetDouble(11)))))
                        ' The angle comes from the difference between this arc point and the next
                        ' one, or the previous one at the last point, so the final point still
                        ' gets an angle without reading past the list.
                        If j < ArcPointList.Count - BinaryResources.GetInt(0) Then
                            StationAngles.Add(GeometryHelpers.ATan2(ArcPointList(j).Y - ArcPointList(j + BinaryResources.GetInt(0)).Y, ArcPointList(j).X - ArcPointList(j + BinaryResources.GetInt(0)).X))
                        Else
                            StationAngles.Add(GeometryHelpers.ATan2(ArcPointList(j).Y - ArcPointList(j - BinaryResources.GetInt(0)).Y, ArcPointList(j).X - ArcPointList(j - BinaryResources.GetInt(0)).X))
                        End If
                        ArcStationIndices.Add(i)
                        savestationformoveArc(Stations(i).Clone)
                        ' After a hit the station is finished, so GoTo 6 skips the retry below.
                        GoTo 6
                    End If
                Next
                ' With no arc hit, control either moves on to the next station or sets
                ' linepassesbool and rebuilds the arc at label 2 to scan again.
                If linepassesbool = False Then Continue For
                linepassesbool = BinaryResources.GetInt(1)
                GoTo 2
3:              If pointIndex < Points.Count - BinaryResources.GetInt(0) Then
                    If Points(pointIndex).Shape = BinaryResources.GetInt(1) And Points(pointIndex + BinaryResources.GetInt(0)).Shape = BinaryResources.GetInt(0) Then
                        linepassesbool = BinaryResources.GetInt(1)
                        GoTo 1
                    End If
                End If
6:          Next

        End Sub

        ''' <summary>
        ''' Adds a placeholder and then replaces it with target.Clone, so MovedStations holds its
        ''' own copy; the callers in selectstation already pass a clone.
        ''' </summary>
        Public Sub savestationformove(ByRef target As Station)
            Me.MovedStations.Add(New Station)
            Me.MovedStations(Me.MovedStations.Count - BinaryResources.GetInt(0)) = target.Clone
        End Sub

        ''' <summary>
        ''' Same as savestationformove but for ArcMovedStations, which lines up with
        ''' ArcStationIndices.
        ''' </summary>
        Public Sub savestationformoveArc(ByRef target As Station)
            Me.ArcMovedStations.Add(New Station)
            Me.ArcMovedStations(Me.ArcMovedStations.Count - BinaryResources.GetInt(0)) = target.Clone
        End Sub

        ''' <summary>
        ''' Checks whether a line with two points overlaps with a purpendicular to the utility from slect statio from current alignement.
        ''' </summary>
        ''' <param name="pointA">Point a</param>
        ''' <param name="pointB">Point b</param>
        ''' <param name="stationItem">The perpendiculat to the utility</param>
        ''' <param name="stationIndex">The station index</param>
        Public Function LinePassesThroughStation(ByRef pointA As SlabReinforcement.SlabPoint, ByRef pointB As SlabReinforcement.SlabPoint, ByRef stationItem As Station, ByRef stationIndex As Integer)
            Dim areslines As Boolean = BinaryResources.GetInt(0)
            Dim nadasinomai As Boolean = BinaryResources.GetInt(1)
            Dim x As Double
            Dim y As Double

            ' Slope and intercept of the infinite line through A and B; for a vertical segment the
            ' division gives Infinity or NaN, the strict X range test below then fails, and the
            ' function returns the initial areslines.
            Dim linegradientplus As Double = (pointA.Y - pointB.Y) / (pointA.X - pointB.X)
            Dim c1 As Double = pointA.Y - linegradientplus * pointA.X
            Dim left1 As Boolean = BinaryResources.GetInt(1)
            Dim right1 As Boolean = BinaryResources.GetInt(1)
            Dim up1 As Boolean = BinaryResources.GetInt(1)
            Dim down1 As Boolean = BinaryResources.GetInt(1)
            Dim left2 As Boolean = BinaryResources.GetInt(1)
            Dim right2 As Boolean = BinaryResources.GetInt(1)
            Dim up2 As Boolean = BinaryResources.GetInt(1)
            Dim down2 As Boolean = BinaryResources.GetInt(1)
            ' Stations whose point count does not exceed the resource threshold skip every test.
            If stationItem.Points.Count > BinaryResources.GetInt(0) Then
                x = stationItem.PointOfRef.X
                ' The line is evaluated at the station's reference X, and the resulting point must
                ' lie strictly between A and B on both axes; a point exactly at an end does not
                ' count.
                y = linegradientplus * x + c1
                If (y < pointA.Y And y > pointB.Y Or y > pointA.Y And y < pointB.Y) And (x < pointA.X And x > pointB.X Or x > pointA.X And x < pointB.X) Then
                    ' Nearness to PointOfRef on both axes, within a resource-read tolerance, picks
                    ' the branch; both branches run the same side test, and only the near branch
                    ' changes nadasinomai.
                    If Math.Abs(y - stationItem.PointOfRef.Y) < BinaryResources.GetDouble(85) And Math.Abs(x - stationItem.PointOfRef.X) < BinaryResources.GetDouble(85) Then
                        For Each l In stationItem.Points
                            If l.Point.X < pointA.X Then left1 = BinaryResources.GetInt(0)
                            If l.Point.X > pointA.X Then right1 = BinaryResources.GetInt(0)
                            If l.Point.Y < pointA.Y Then up1 = BinaryResources.GetInt(0)
                            If l.Point.Y > pointA.Y Then down1 = BinaryResources.GetInt(0)
                            If l.Point.X < pointB.X Then left2 = BinaryResources.GetInt(0)
                            If l.Point.X > pointB.X Then right2 = BinaryResources.GetInt(0)
                            If l.Point.Y < pointB.Y Then up2 = BinaryResources.GetInt(0)
                            If l.Point.Y > pointB.Y Then down2 = BinaryResources.GetInt(0)
                        Next
                        ' If the station's points leave all four flags for A unchanged, the
                        ' station and its index are appended to PassingStations and
                        ' PassingStationIndices as a side effect of the test.
                        If left1 And right1 And up1 And down1 Then
                            PassingStations.Add(Stations(stationIndex).Clone)
                            PassingStationIndices.Add(stationIndex)
                            areslines = BinaryResources.GetInt(1)
                        End If
                        If left2 And right2 And up2 And down2 Then areslines = BinaryResources.GetInt(1)
                        nadasinomai = BinaryResources.GetInt(0)
                    Else
                        For Each l In stationItem.Points
                            If l.Point.X < pointA.X Then left1 = BinaryResources.GetInt(0)
                            If l.Point.X > pointA.X Then right1 = BinaryResources.GetInt(0)
                            If l.Point.Y < pointA.Y Then up1 = BinaryResources.GetInt(0)
                            If l.Point.Y > pointA.Y Then down1 = BinaryResources.GetInt(0)
                            If l.Point.X < pointB.X Then left2 = BinaryResources.GetInt(0)
                            If l.Point.X > pointB.X Then right2 = BinaryResources.GetInt(0)
                            If l.Point.Y < pointB.Y Then up2 = BinaryResources.GetInt(0)
                            If l.Point.Y > pointB.Y Then down2 = BinaryResources.GetInt(0)
                        Next
                        If left1 And right1 And up1 And down1 Then
                            PassingStations.Add(Stations(stationIndex).Clone)
                            PassingStationIndices.Add(stationIndex)
                            areslines = BinaryResources.GetInt(1)
                        End If
                        If left2 And right2 And up2 And down2 Then areslines = BinaryResources.GetInt(1)
                    End If
                End If
            End If
            ' The result is nadasinomai when a side test matched and areslines otherwise, so a
            ' match in the near branch returns nadasinomai's changed value and a match in the far
            ' branch returns its initial one.
            If areslines Then
                Return nadasinomai
            Else
                Return areslines
            End If
        End Function

        ''' <summary>
        ''' Lifts up all utility
        ''' </summary>
        ''' <param name="dx">dx</param>
        ''' <param name="dy">dy</param>
        ''' <param name="dz">dz</param>
        Public Sub Move(ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
            ' Shifts every plan point and every station by the same offsets; ArcNodes, Origin,
            ' MovedStations and the vertical profiles are not shifted here.
            For Each i In Points
                i.Point.Move(dx, dy, dz)
            Next
            For Each i In Stations
                i.Move(dx, dy, dz)
            Next
        End Sub

    End Class

End Module
