' Finds walers whose ends meet on plan at the same elevation and walks chains of linked walers
' stage by stage. It then moves axial force between them by editing their per-stage finite element
' results. Walers share state through Results.RES: PassWalerAxialLoadToAdjacentWaler and
' RedistributeAxialLoadFromMatchingStrutAtEdge add force into a neighbour's PI/PJ arrays,
' ReAnalyzeEntrantWale turns neighbour end forces into end loads and adds a fresh solution onto
' this waler's results, and PerformArchingAnalysis scales the stage weights. Each stage index is
' capped at the upper bound of the waler's IsActive array, so a later stage reuses the last entry.
' The chain walks follow StartWalerIndex/EndWalerIndex, and a negative index ends the chain.
Partial Module WalerAnalysis

    ' How a waler end joins the waler at its start or end (ConnectionTypeToStartWaler/EndWaler).
    Public Enum connectiontype
        NoConnection = 0
        StartOnly = 1
        StartEndConnection = 2
    End Enum

    ' Waler layout read from WalerSectionType; straight is the steel wale section (0) that WL_Index points into.
    Public Enum walertype
        straight = 0
    End Enum

    Partial Public Class Waler
        ''' <summary>
        ''' Index into the wall perimeter list; PerformArchingAnalysis does nothing unless it and
        ''' WS_Index (a segment of that perimeter) are within range.
        ''' </summary>
        Public WP_Index As Integer
        Public WS_Index As Integer
        ''' <summary>
        ''' Also indexes ProjectTimeForce.Connectors2 when ReAnalyzeEntrantWale decides whether to
        ''' look for pinned joint locations.
        ''' </summary>
        Public WL_Index As Integer
        Public WalerSectionType As Integer
        ''' <summary>
        ''' Two walers only count as matching when their elevations agree within the tolerance from
        ''' BinaryResources.GetDouble(1).
        ''' </summary>
        Public Elevation As Double
        ''' <summary>
        ''' One flag per load stage. Every reader caps the stage at this array's upper bound, so the
        ''' last entry holds for all later stages; the array needs at least one entry.
        ''' </summary>
        Public IsActive() As Boolean
        Public Section As PathDetection.PathShape
        ''' <summary>
        ''' Per-stage element results: RES(stage).PI(0) is read as the axial force at the waler's
        ''' start and PJ(last) as the force at its end.
        ''' </summary>
        Public Results As AnalysisData
        ''' <summary>
        ''' List index of the waler joined at this waler's start (EndWalerIndex likewise for the
        ''' end); the walks stop when it is negative.
        ''' </summary>
        Public StartWalerIndex As Integer
        Public EndWalerIndex As Integer
        ''' <summary>
        ''' Compared with BinaryResources.GetInt(3): at or above it, the shift decision can flip on
        ''' a zero-valued end force; only when equal to it can the shear be reversed.
        ''' </summary>
        Public FrictionReductionMode As Integer
        Public Const FixityPinned As Integer = 1
        Public Const FixityFixed As Integer = 2
        Public Const SupportPinned As Integer = 1
        ''' <summary>
        ''' Walers with equal Tag are treated as the same waler during matching and are skipped, so
        ''' distinct walers need distinct tags.
        ''' </summary>
        Public Tag As String
        Public Const UnitStep As Integer = 1
        ''' <summary>
        ''' Section family of a waler (WalerSectionType): 0 is the steel beam of DesignLoads(WL_Index).BM,
        ''' as the weld and beam-count routines read it; concrete and timber follow in the order the
        ''' capacity routines list them.
        ''' </summary>
        Public Enum ag
            STEELSECTION = 0
            CONCRETESECTION = 1
            TIMBERSECTION = 2
        End Enum
        ''' <summary>
        ''' Unit value: the start of a factor of safety, effective length factor or beam count.
        ''' </summary>
        Private Const XZ As Double = 1.0
        ''' <summary>
        ''' The steel beam check's resistance factor before the Beta reduction: the hidden number that
        ''' OptimizeWaler's twin check reads for it (BinaryResources.GetDouble(198)).
        ''' </summary>
        Private Shared ReadOnly Property DoF As Double
            Get
                Return BinaryResources.GetDouble(198)
            End Get
        End Property
        ''' <summary>
        ''' Zero: the lower bound of a position along the waler and of a capacity that can be divided by.
        ''' </summary>
        Private Const XW As Double = 0.0
        ''' <summary>
        ''' Flag that determines if the starting connection is loaded from adjacent waler or is fixed
        ''' </summary>
        Public StartConnectionIsLoadedFromPreviousWaler As Boolean
        ''' <summary>
        ''' Flag that determines if the ending connection is loaded from adjacent waler or is fixed
        ''' </summary>
        Public EndConnectionIsLoadedFromPreviousWaler As Boolean

        ''' <summary>
        ''' Gets the two end nodes of both walers and tests four pairings of rounded X/Y in this
        ''' order: this end with W2 start, this start with W2 end, start with start, end with end.
        ''' At the first match, FindAngle_From3Points gets the shared node as vertex and the far
        ''' ends of each waler. IsW2Vertical comes out True when this waler joins at its start, and
        ''' IsW1Vertical True when W2 joins at its start. If no pair coincides, no branch assigns
        ''' the result, so the Double default is returned and the flags keep their passed-in values.
        ''' </summary>
        Public Function GetAngleBetweenMatchingWales(WalesList As List(Of Waler), ByRef W2 As Waler, ByRef PassedMat_Points As List(Of NodeTools.Node), ByRef PassedMatAngles As List(Of GeometryHelpers.NodeWithLayers), ByRef MatTerrain As List(Of WallModel.WallPerimeter), isOnPlan As Boolean, Optional ByRef IsW1Vertical As Boolean = True, Optional ByRef IsW2Vertical As Boolean = False) As Double
            Dim ThisStartEndNodeptList As New List(Of NodeTools.Node)
            ThisStartEndNodeptList = GetStartEndNodes(PassedMat_Points, PassedMatAngles, MatTerrain, WalesList, isOnPlan)
            Dim k_Start_End_Nodes As New List(Of NodeTools.Node)
            k_Start_End_Nodes = W2.GetStartEndNodes(PassedMat_Points, PassedMatAngles, MatTerrain, WalesList, isOnPlan)

            ' Coordinates are rounded to BinaryResources.GetInt(2) decimals before comparing, so
            ' ends that differ only below that precision count as the same node.
            If Math.Round(ThisStartEndNodeptList(1).X, BinaryResources.GetInt(2)) = Math.Round(k_Start_End_Nodes(0).X, BinaryResources.GetInt(2)) And Math.Round(ThisStartEndNodeptList(1).Y, BinaryResources.GetInt(2)) = Math.Round(k_Start_End_Nodes(0).Y, BinaryResources.GetInt(2)) Then
                GetAngleBetweenMatchingWales = FindAngle_From3Points(ThisStartEndNodeptList(1), ThisStartEndNodeptList(0), k_Start_End_Nodes(1))
                IsW1Vertical = True
                IsW2Vertical = False
            ElseIf Math.Round(ThisStartEndNodeptList(0).X, BinaryResources.GetInt(2)) = Math.Round(k_Start_End_Nodes(1).X, BinaryResources.GetInt(2)) And Math.Round(ThisStartEndNodeptList(0).Y, BinaryResources.GetInt(2)) = Math.Round(k_Start_End_Nodes(1).Y, BinaryResources.GetInt(2)) Then
                GetAngleBetweenMatchingWales = FindAngle_From3Points(ThisStartEndNodeptList(0), ThisStartEndNodeptList(1), k_Start_End_Nodes(0))
                IsW1Vertical = False
                IsW2Vertical = True
            ElseIf Math.Round(ThisStartEndNodeptList(0).X, BinaryResources.GetInt(2)) = Math.Round(k_Start_End_Nodes(0).X, BinaryResources.GetInt(2)) And Math.Round(ThisStartEndNodeptList(0).Y, BinaryResources.GetInt(2)) = Math.Round(k_Start_End_Nodes(0).Y, BinaryResources.GetInt(2)) Then
                GetAngleBetweenMatchingWales = FindAngle_From3Points(ThisStartEndNodeptList(0), ThisStartEndNodeptList(1), k_Start_End_Nodes(1))
                IsW1Vertical = True
                IsW2Vertical = True
            ElseIf Math.Round(ThisStartEndNodeptList(1).X, BinaryResources.GetInt(2)) = Math.Round(k_Start_End_Nodes(1).X, BinaryResources.GetInt(2)) And Math.Round(ThisStartEndNodeptList(1).Y, BinaryResources.GetInt(2)) = Math.Round(k_Start_End_Nodes(1).Y, BinaryResources.GetInt(2)) Then
                GetAngleBetweenMatchingWales = FindAngle_From3Points(ThisStartEndNodeptList(1), ThisStartEndNodeptList(0), k_Start_End_Nodes(0))
                IsW1Vertical = False
                IsW2Vertical = False
            End If

        End Function

        ''' <summary>
        ''' Objective: find matching waler index, in the direction of connectivity of the waler
        ''' it takes into consideration the z location as well as the node location on plan
        ''' </summary>
        ''' <param name="WalesList">list of wales to be searched for matching wales</param>
        ''' <param name="MatchingWalerStartsIsCheckedNode">flag used to consider index start or end,
        ''' <c>true</c> means index <c>0</c> otherwise <c>1</c></param>
        Public Function FindMatchingWaleIndex(StartEndMode As Boolean, ByRef WalesList As List(Of Waler), MatchingWalerStartsIsCheckedNode As Boolean, ByRef PassedMat_Points As List(Of NodeTools.Node), ByRef PassedMatAngles As List(Of GeometryHelpers.NodeWithLayers), ByRef MatTerrain As List(Of WallModel.WallPerimeter), ByRef Matwaler As Boolean, Optional LoadStage As Integer = -1) As Integer
            ' This tolerance applies only to elevation; plan coincidence is left to
            ' NodesMatchPlan.
            Dim XYTolerance As Double = BinaryResources.GetDouble(1)
            Dim ThisStartEndNodesList As New List(Of NodeTools.Node)
            ThisStartEndNodesList = GetStartEndNodes(PassedMat_Points, PassedMatAngles, MatTerrain, WalesList, StartEndMode)
            ' The node tested against each candidate is this waler's start, or its end when
            ' MatchingWalerStartsIsCheckedNode is False.
            Dim ThisNode As NodeTools.Node = ThisStartEndNodesList(0)
            If MatchingWalerStartsIsCheckedNode = False Then
                ThisNode = ThisStartEndNodesList(1)
            End If
            ' A negative LoadStage ignores activity. Otherwise this waler and each candidate must
            ' be active at the capped stage.
            If LoadStage < 0 Then
                For matchingWalerIndex As Integer = 0 To WalesList.Count - 1
                    If Tag = WalesList(matchingWalerIndex).Tag Then Continue For
                    If VAL_IsWithinTolerance(WalesList(matchingWalerIndex).Elevation, Elevation, XYTolerance) = False Then Continue For

                    Dim MatWaleStartEndNodesList As New List(Of NodeTools.Node)
                    MatWaleStartEndNodesList = WalesList(matchingWalerIndex).GetStartEndNodes(PassedMat_Points, PassedMatAngles, MatTerrain, WalesList, StartEndMode)
                    ' The first candidate in list order wins, and its start is tested before its
                    ' end. Matwaler reports which end touched: False for the candidate's start,
                    ' True for its end.
                    If NodesMatchPlan(ThisNode, MatWaleStartEndNodesList(0), True) = True Then
                        Matwaler = False
                        FindMatchingWaleIndex = matchingWalerIndex
                        Exit For
                    End If
                    If NodesMatchPlan(ThisNode, MatWaleStartEndNodesList(1), True) = True Then
                        Matwaler = True
                        FindMatchingWaleIndex = matchingWalerIndex
                        Exit For
                    End If
                Next
            Else
                Dim thisStage As Integer
                thisStage = Math.Min(LoadStage, CType(IsActive, Array).GetUpperBound(0))
                ' Returns -1 at once when this waler itself is inactive at the stage.
                If IsActive(thisStage) = False Then Return -1
                For matchingWalerIndex As Integer = 0 To WalesList.Count - 1
                    If Tag = WalesList(matchingWalerIndex).Tag Then Continue For
                    Dim matchingWaleStage As Integer
                    matchingWaleStage = Math.Min(LoadStage, CType(WalesList(matchingWalerIndex).IsActive, Array).GetUpperBound(0))
                    If WalesList(matchingWalerIndex).IsActive(matchingWaleStage) = False Then Continue For
                    If VAL_IsWithinTolerance(WalesList(matchingWalerIndex).Elevation, Elevation, XYTolerance) = False Then Continue For
                    Dim MatWaleStartEndNodesList As New List(Of NodeTools.Node)
                    MatWaleStartEndNodesList = WalesList(matchingWalerIndex).GetStartEndNodes(PassedMat_Points, PassedMatAngles, MatTerrain, WalesList, StartEndMode)
                    If NodesMatchPlan(ThisNode, MatWaleStartEndNodesList(0), True) = True Then
                        Matwaler = False
                        FindMatchingWaleIndex = matchingWalerIndex
                        Exit For
                    End If
                    If NodesMatchPlan(ThisNode, MatWaleStartEndNodesList(1), True) = True Then
                        Matwaler = True
                        FindMatchingWaleIndex = matchingWalerIndex
                        Exit For
                    End If
                Next
            End If
        End Function

        ''' <summary>
        ''' Follows the links from WalerIndex in one direction. True for BackwardsWalerIndex starts
        ''' through StartWalerIndex. Each later direction comes from ConnectedWaleNextEndLookAtStart
        ''' on the pair just crossed. The result lists the walers reached in order and excludes the
        ''' origin.
        ''' </summary>
        Public Shared Function ListOfConnectedWalesFrom(ByRef WalerIndex As Integer, ByRef BackwardsWalerIndex As Boolean, ByRef WalesList As List(Of Waler), ByRef LoadStage As Integer) As List(Of Integer)
            ListOfConnectedWalesFrom = New List(Of Integer)
            ' With one waler or none there is nothing to connect, and an empty list is returned.
            If WalesList.Count <= 1 Then
                Return ListOfConnectedWalesFrom
            End If
            Dim NextWaleIndex As Integer
            Dim OriginWaleStartIndex As Integer = WalerIndex
            Dim thisWaleIndex As Integer = WalerIndex 'keep incrementing to be taken as start
            Dim ConnectedToEnd As Boolean = BackwardsWalerIndex
            Do
                NextWaleIndex = WalesList(thisWaleIndex).GetNextConnectedWalerAt(ConnectedToEnd)
                ' Exit Function returns the list gathered so far, so a chain ending in a free end
                ' keeps its members.
                If NextWaleIndex < 0 Then Exit Function
                Dim thisStage As Integer
                thisStage = Math.Min(LoadStage, CType(WalesList(NextWaleIndex).IsActive, Array).GetUpperBound(0))
                ' The walk stops at the first inactive neighbour, so walers beyond it are not
                ' reached even if they are active.
                If WalesList(NextWaleIndex).IsActive(thisStage) = False Then
                    Exit Do    ' This waler is no longer active, its children with it
                End If
                If NextWaleIndex < 0 Then
                    Exit Do
                End If
                ' Stops when the chain returns to the origin, which closes a ring, or when a waler
                ' points to itself. This keeps a closed loop from cycling forever.
                If NextWaleIndex <> OriginWaleStartIndex And NextWaleIndex <> thisWaleIndex Then

                    ListOfConnectedWalesFrom.Add(NextWaleIndex)
                    ConnectedToEnd = WalesList(thisWaleIndex).ConnectedWaleNextEndLookAtStart(WalesList(NextWaleIndex))
                    thisWaleIndex = NextWaleIndex
                Else
                    Exit Do
                End If
            Loop
            Exit Function
        End Function

        ''' <summary>
        ''' Same walk as the shared overload, plus an angle test. A neighbour is taken only when
        ''' |sin| of its angle with the current waler is at most |sin(AngleTolerance)|. For example,
        ''' with a tolerance of 0.1, an angle of pi-0.05 passes (0.05 ≤ 0.1) and pi/2 stops the
        ''' walk, so both straight runs and folded-back runs continue.
        ''' </summary>
        Public Function ListOfConnectedWalesFrom(ByRef WalerIndex As Integer, ByRef BackwardsWalerIndex As Boolean,
                                                 ByRef WalesList As List(Of Waler),
                                                 ByRef LoadStage As Integer,
                                                 ByRef AngleTolerance As Double,
                                                 ByRef PassedMat_Points As List(Of NodeTools.Node),
                                                 ByRef PassedMatAngles As List(Of GeometryHelpers.NodeWithLayers),
                                                 ByRef MatTerrain As List(Of WallModel.WallPerimeter),
                                                 isOnPlan As Boolean) As List(Of Integer)
            ListOfConnectedWalesFrom = New List(Of Integer)
            If WalesList.Count <= 1 Then
                ' Unlike the shared overload, this returns Nothing rather than an empty list for
                ' one waler or none, so callers must check for it.
                Return Nothing
            End If
            Dim NextWaleIndex As Integer
            Dim OriginWaleStartIndex As Integer = WalerIndex
            Dim thisWaleIndex As Integer = WalerIndex 'keep incrementing to be taken as start
            Dim ConnectedToEnd As Boolean = BackwardsWalerIndex
            Do
                NextWaleIndex = WalesList(thisWaleIndex).GetNextConnectedWalerAt(ConnectedToEnd)
                If NextWaleIndex < 0 Then Exit Function
                Dim thisStage As Integer
                thisStage = Math.Min(LoadStage, CType(WalesList(NextWaleIndex).IsActive, Array).GetUpperBound(0))
                If WalesList(NextWaleIndex).IsActive(thisStage) = False Then
                    Exit Do    ' This waler is no longer active, its children with it
                End If
                If NextWaleIndex < 0 Then
                    Exit Do
                End If
                If NextWaleIndex <> OriginWaleStartIndex And
                    NextWaleIndex <> thisWaleIndex Then

                    ' The next direction is found before the angle test but only applied once the
                    ' neighbour is accepted.
                    Dim ConnectedToEndX As Boolean = WalesList(thisWaleIndex).ConnectedWaleNextEndLookAtStart(WalesList(NextWaleIndex))

                    ' The angle is measured between each consecutive pair, not against the origin,
                    ' so a slow curve can build up a large total turn. The literal flags discard
                    ' the end orientations.
                    Dim anglbetwalers As Double = WalesList(thisWaleIndex).GetAngleBetweenMatchingWales(WalesList, WalesList(NextWaleIndex), PassedMat_Points, PassedMatAngles, MatTerrain, isOnPlan, True, False)
                    If Math.Abs(Math.Sin(anglbetwalers)) <= Math.Abs(Math.Sin(AngleTolerance)) Then
                        ConnectedToEnd = ConnectedToEndX
                        ListOfConnectedWalesFrom.Add(NextWaleIndex)
                        thisWaleIndex = NextWaleIndex
                    Else
                        Exit Function
                    End If
                Else
                    Exit Do
                End If
            Loop
            Exit Function
        End Function

        ''' <summary>
        ''' Find the wales connected to this waler at both its ends
        ''' </summary>
        ''' <param name="WalerIndex">this waler index, to search around for</param>
        ''' <param name="WalesList">list of all wales</param>
        ''' <param name="LoadStage">specific load stage search</param>
        Public Function ListOfConnectedWales(ByRef WalerIndex As Integer, ByRef WalesList As List(Of Waler), ByRef LoadStage As Integer, Optional AllowDublicates As Boolean = False) As List(Of Integer)
            ListOfConnectedWales = New List(Of Integer)
            If AllowDublicates = True Then ListOfConnectedWales.Add(WalerIndex)
            ListOfConnectedWales.AddRange(ListOfConnectedWalesFrom(WalerIndex, True, WalesList, LoadStage))
            ListOfConnectedWales.AddRange(ListOfConnectedWalesFrom(WalerIndex, False, WalesList, LoadStage))
            ListRemoveDuplicates(ListOfConnectedWales)
        End Function

        Public Function GetNextConnectedWalerAt(ByRef BeginAtStart As Boolean) As Integer
            ' True gives the neighbour at the start, False the one at the end; a negative value
            ' means no link.
            If BeginAtStart Then
                Return StartWalerIndex
            Else
                Return EndWalerIndex
            End If
        End Function

        ''' <summary>
        ''' Returns Nothing for a missing or empty list. Otherwise it returns the indices of walers
        ''' active at LoadStage, capped per waler as elsewhere.
        ''' </summary>
        Public Shared Function ListOfActiveWales(ByRef WalesList As List(Of Waler), ByRef LoadStage As Integer) As List(Of Integer)
            If WalesList Is Nothing Then Return Nothing
            If WalesList.Count = 0 Then Return Nothing
            ListOfActiveWales = New List(Of Integer)
            Dim ThisStage As Integer
            For WalerIndex As Integer = 0 To WalesList.Count - 1
                ThisStage = Math.Min(LoadStage, CType(WalesList(WalerIndex).IsActive, Array).GetUpperBound(0))
                If WalesList(WalerIndex).IsActive(ThisStage) = True Then
                    ListOfActiveWales.Add(WalerIndex)
                End If
            Next
        End Function

        ''' <summary>
        ''' Moves the part of this waler's edge force that W2 does not already carry into W2. The
        ''' amount is |F_this·cos(angle)| − F_other, and each force is read at the end where the two
        ''' walers meet. For example, F_this 100 at an angle whose cosine is 0.5, with F_other 20,
        ''' gives 30. That 30 is added to every PI and PJ of W2 at the stage.
        ''' </summary>
        Public Sub PassWalerAxialLoadToAdjacentWaler(ByRef WalesList As List(Of Waler), ByRef W2 As Waler, ByRef LoadStage As Integer, ByRef PassedMat_Points As List(Of NodeTools.Node), ByRef PassedMatAngles As List(Of GeometryHelpers.NodeWithLayers), ByRef MatTerrain As List(Of WallModel.WallPerimeter), isOnPlan As Boolean, Optional UseInWalerStage As Boolean = False)
            Dim MatchedAngle As Double
            Dim W1IsVertical As Boolean
            Dim W2IsVertical As Boolean
            MatchedAngle = GetAngleBetweenMatchingWales(WalesList, W2, PassedMat_Points, PassedMatAngles, MatTerrain, isOnPlan, W1IsVertical, W2IsVertical)
            ' W2IsVertical is True when this waler joins at its start, so PI(0) is read; otherwise
            ' PJ(last). W1IsVertical picks W2's end the same way.
            Dim ForceFromThis As Double = ReturnAxialEdgeForce(LoadStage, W2IsVertical)
            Dim ForceFromOther As Double = W2.ReturnAxialEdgeForce(LoadStage, W1IsVertical)
            Dim ForceToDistRIBUTE As Double = Math.Abs(ForceFromThis * Math.Cos(MatchedAngle)) - ForceFromOther
            ' The shortfall is floored at BinaryResources.GetDouble(8), so W2 never has force
            ' taken away here.
            ForceToDistRIBUTE = Math.Max(ForceToDistRIBUTE, BinaryResources.GetDouble(8))
            ' W2's stage is capped by W2's own IsActive array, not by this waler's.
            Dim IndexLoadedStage As Integer = Math.Min(LoadStage, CType(W2.IsActive, Array).GetUpperBound(0))
            Dim MaxIndex As Integer = W2.Results.RES(IndexLoadedStage).PI.GetUpperBound(0)
            Dim jConnectionToBeShifted As Boolean = W2.AxialLoadingIsTowardsStart(IndexLoadedStage)
            ' pi and pj are read before the loop below adds the force, so the later comparisons
            ' use the values from before the redistribution.
            Dim pi As Double = W2.Results.RES(IndexLoadedStage).PI(0)
            Dim pj As Double = W2.Results.RES(IndexLoadedStage).PJ(W2.Results.RES(IndexLoadedStage).PJ.GetUpperBound(0))
            ' In higher friction modes, the current loading direction is flipped when either end
            ' force equals BinaryResources.GetDouble(8).
            If W2.FrictionReductionMode >= BinaryResources.GetInt(3) Then
                If pi = BinaryResources.GetDouble(8) Or pj = BinaryResources.GetDouble(8) Then
                    jConnectionToBeShifted = Not jConnectionToBeShifted
                End If
            End If
            ' The bound comes from PI, so PJ must be at least as long.
            For PJIndex As Integer = 0 To MaxIndex
                W2.Results.RES(IndexLoadedStage).PI(PJIndex) += ForceToDistRIBUTE
                W2.Results.RES(IndexLoadedStage).PJ(PJIndex) += ForceToDistRIBUTE
            Next
            Dim IsJNode As Boolean
            ' Only in the waler stage with the mode equal to GetInt(3). The end that now carries
            ' more force becomes the J node: when W2 joins at its start, the start force plus the
            ' added force is compared with the end force, and the reverse test applies otherwise.
            ' The shear is reversed only when this differs from the current direction.
            If UseInWalerStage = True Then
                If W2.FrictionReductionMode = BinaryResources.GetInt(3) Then
                    IsJNode = False
                    If W1IsVertical = True Then
                        If pi + ForceToDistRIBUTE > pj Then
                            IsJNode = True
                        End If
                    Else
                        If pj + ForceToDistRIBUTE < pi Then
                            IsJNode = True
                        End If
                    End If
                    If IsJNode <> jConnectionToBeShifted Then
                        W2.ReverseShearAlongWaler(LoadStage, IsJNode)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Re-solves this waler with the axial forces of its connected walers applied as end loads.
        ''' The solution is added onto its existing stage results rather than replacing them.
        ''' ListOfConnectedWales, WaleConnetedStartIsLoaded and WalesMaches_isJnode are parallel
        ''' lists that are read by position.
        ''' </summary>
        Public Sub ReAnalyzeEntrantWale(ByRef thisStage As Integer, ByRef iLoadStage As Integer, ByRef WalesList As List(Of Waler), ByRef ListOfConnectedWales As List(Of Integer), ByRef WaleConnetedStartIsLoaded As List(Of Integer), ByRef WalesMaches_isJnode As List(Of Boolean), ByRef ProjectTimeForce As CountryLookup.ProjectModel, isWalerStage As Boolean)
            Dim wi As Integer
            Dim je As Integer
            Dim StartNodeIsLoaded As Integer
            Dim EndNodeIsLoaded As Integer
            Dim KIndexMax As Integer
            Dim PKs As List(Of Double)
            Dim KL As List(Of Double)
            Dim retLen As Integer
            Dim KStart As Double
            Dim StartPointIndex As Integer
            Dim EndPointIndex As Integer
            Dim ThisWaler As WalerBeamStageResults = Nothing
            ' A fresh result set sized to nNodes collects only this pass's loads and response, so
            ' AddWalerStageResultsToR1 can add them on at the end.
            ResetWalerBeamStageResults(ThisWaler, nNodes)
            Dim FemBuilder As FormulaFormatting.FractionBuilder
            For ConnectedWales As Integer = 0 To ListOfConnectedWales.Count - 1
                Dim ConnectedStageIndex As Integer
                ConnectedStageIndex = Math.Min(thisStage, WalesList(ListOfConnectedWales(ConnectedWales)).IsActive.GetUpperBound(0))
                Dim PIORPJ As Double
                Dim KIndexsize As Integer

                ' By default the neighbour's PJ(0) is taken; a value of 1 in
                ' WaleConnetedStartIsLoaded switches to its last PI entry.
                PIORPJ = WalesList(ListOfConnectedWales(ConnectedWales)).Results.RES(ConnectedStageIndex).PJ(0)

                KIndexsize = WalesList(ListOfConnectedWales(ConnectedWales)).Results.RES(ConnectedStageIndex).PI.GetUpperBound(0)
                If WaleConnetedStartIsLoaded(ConnectedWales) = 1 Then
                    PIORPJ = WalesList(ListOfConnectedWales(ConnectedWales)).Results.RES(ConnectedStageIndex).PI(KIndexsize)
                End If
                ' A J-node match loads the first node, and any other match loads node nNodes.
                ' Several neighbours on the same end add together.
                If WalesMaches_isJnode(ConnectedWales) = True Then
                    ThisWaler.QL(0) += PIORPJ
                Else
                    ThisWaler.QL(nNodes) += PIORPJ
                End If

            Next
            FemBuilder = New FormulaFormatting.FractionBuilder

            ' The end restraints start as the neighbour indices. An end loaded from the previous
            ' waler is given the marker BinaryResources.GetInt(175) instead.
            wi = StartWalerIndex
            je = EndWalerIndex
            If isWalerStage = False Then
                If StartConnectionIsLoadedFromPreviousWaler = True Then wi = BinaryResources.GetInt(175)
                If EndConnectionIsLoadedFromPreviousWaler = True Then je = BinaryResources.GetInt(175)
                StartNodeIsLoaded = wi
                EndNodeIsLoaded = je
            Else

                StartNodeIsLoaded = GetStartWalerIndex(ProjectTimeForce.Walers, True)
                EndNodeIsLoaded = GetStartWalerIndex(ProjectTimeForce.Walers, True)
                If StartNodeIsLoaded = StartWalerIndex Then
                    If StartConnectionIsLoadedFromPreviousWaler = True Then wi = BinaryResources.GetInt(175)
                End If
                If EndNodeIsLoaded = EndWalerIndex Then
                    If EndConnectionIsLoadedFromPreviousWaler = True Then je = BinaryResources.GetInt(175)
                End If

            End If

            ' When WalerSectionType equals FixityPinned, hinge locations are collected. Pinned
            ' locations from HYDpinJointLocationsnl are only sought when this waler's Connectors2
            ' entry has v equal to GetDouble(8).
            If WalerSectionType = FixityPinned Then
                PKs = HYDpinJointLocations()
                KL = New List(Of Double)
                If ProjectTimeForce.Connectors2(WL_Index).v = BinaryResources.GetDouble(8) Then
                    KL = HYDpinJointLocationsnl(PKs, ProjectTimeForce.Nodes, ProjectTimeForce.Connectors, ProjectTimeForce.WallPerimeters, ProjectTimeForce.Walers, isWalerStage)
                End If
            Else
                KIndexMax = LocationList.Count
            End If

            ' Both indices stay -1 outside the waler stage. KStart stays 0 unless
            ' PositionIndexStartPoint sets it through its argument.
            StartPointIndex = -1
            EndPointIndex = -1
            Dim thisStageIndex As Integer
            ' The stage is capped at the length of Results.RES for the solution.
            thisStageIndex = Math.Min(thisStage, Results.RES.GetUpperBound(0))
            retLen = Results.RES(thisStageIndex).MI.GetUpperBound(0)
            If isWalerStage Then
                StartPointIndex = PositionIndexStartPoint(ProjectTimeForce.Nodes,
                                                          ProjectTimeForce.Connectors,
                                                          ProjectTimeForce.WallPerimeters,
                                                          WalesList, True, KStart)
                EndPointIndex = PositionIndexENDPoint(ProjectTimeForce.Nodes,
                                                      ProjectTimeForce.Connectors,
                                                      ProjectTimeForce.WallPerimeters,
                                                      WalesList, True)
            End If

            FEM_SolutionFreeEndsNewTest(thisStageIndex, False, FemBuilder, iLoadStage, wi, je, ThisWaler, ProjectTimeForce, isWalerStage, StartNodeIsLoaded, EndNodeIsLoaded, KStart, StartPointIndex, EndPointIndex, False)
            AddWalerStageResultsToR1(Results.RES(thisStage), ThisWaler)
        End Sub

        ''' <summary>
        ''' Looks for a strut standing at the shared edge of each connected waler. If that strut's
        ''' net reaction, resolved through the angle between strut and waler, exceeds the force the
        ''' connected waler already carries at that end, the excess is added to that waler's axial
        ''' force.
        ''' </summary>
        Public Sub RedistributeAxialLoadFromMatchingStrutAtEdge(ByRef thisStage As Integer,
                                                                ByRef iLoadStage As Integer,
                                                                ByRef WalesList As List(Of Waler),
                                                                ByRef ListOfConnectedWales As List(Of Integer),
                                                                ByRef WaleConnetedStartIsLoaded As List(Of Integer),
                                                                ByRef WalesMaches_isJnode As List(Of Boolean),
                                                                ByRef ProjectTimeForce As CountryLookup.ProjectModel,
                                                                isWalerStage As Boolean)
            Dim StrutEndPointIndex As Integer
            Dim connectedWaler As Integer
            Dim ForceToSubtractFromStrut As Double
            Dim stageIndex As Integer
            Dim SupportIndexesReducedReaction() As Integer = Nothing
            Dim SupportReducedReaction() As Double = Nothing
            Dim StartSupportArray() As Integer = Nothing
            Dim EndSupportArray() As Integer = Nothing
            Dim ExcavArrayIndex As Integer
            Dim ConnectionArrayIndex As Integer
            Dim LastExcavLine As Double
            For ListIndex As Integer = 0 To ListOfConnectedWales.Count - 1
                stageIndex = Math.Min(thisStage, WalesList(ListOfConnectedWales(ListIndex)).IsActive.GetUpperBound(0))
                StrutEndPointIndex = WalesList(ListOfConnectedWales(ListIndex)).Results.RES(stageIndex).PI.GetUpperBound(0)
                'don't worry about the ends unless they are critical in strut loads
                ExcavArrayIndex = -1
                ' SpanLength's last entry is the full length of this waler, and strut positions
                ' are compared against it.
                LastExcavLine = Results.SpanLength(Results.SpanLength.GetUpperBound(0))
                PositionStrutArrays(ProjectTimeForce.Struts, thisStage, SupportReducedReaction, SupportIndexesReducedReaction, EndSupportArray, iLoadStage, StartSupportArray, ProjectTimeForce.Nodes, ProjectTimeForce.Connectors, ProjectTimeForce.WallPerimeters, ProjectTimeForce.Walers, isWalerStage)
                If SupportReducedReaction IsNot Nothing Then
                    ExcavArrayIndex = SupportReducedReaction.GetUpperBound(0)
                    ' Exchange sort in ascending order of position. The four parallel arrays are
                    ' swapped together so each position keeps its strut index and end flags.
                    For FirstIndex As Integer = 0 To SupportReducedReaction.GetUpperBound(0) - 1
                        For SecondIndex As Integer = FirstIndex + 1 To SupportReducedReaction.GetUpperBound(0)
                            If SupportReducedReaction(SecondIndex) <= SupportReducedReaction(FirstIndex) Then
                                SwapValues(SupportReducedReaction(SecondIndex), SupportReducedReaction(FirstIndex))
                                SwapValues(SupportIndexesReducedReaction(SecondIndex), SupportIndexesReducedReaction(FirstIndex))
                                SwapValues(EndSupportArray(SecondIndex), EndSupportArray(FirstIndex))
                                SwapValues(StartSupportArray(SecondIndex), StartSupportArray(FirstIndex))
                            End If
                        Next
                    Next
                    connectedWaler = -1
                    ' Uses the same end choice as ReAnalyzeEntrantWale: PI(last) when the start is
                    ' loaded, PJ(0) otherwise.
                    If WaleConnetedStartIsLoaded(ListIndex) = 1 Then
                        ForceToSubtractFromStrut = WalesList(ListOfConnectedWales(ListIndex)).Results.RES(stageIndex).PI(StrutEndPointIndex)
                    Else
                        ForceToSubtractFromStrut = WalesList(ListOfConnectedWales(ListIndex)).Results.RES(stageIndex).PJ(0)
                    End If
                    ' A J-node match looks at the first strut, which must lie within GetDouble(22)
                    ' of position 0. Otherwise the last strut is used, which must lie within
                    ' GetDouble(22) of the full length. When neither holds, the waler gets
                    ' nothing.
                    If WalesMaches_isJnode(ListIndex) = False Then
                        If SupportReducedReaction(ExcavArrayIndex) >= Results.SpanLength(Results.SpanLength.GetUpperBound(0)) - BinaryResources.GetDouble(22) Then
                            connectedWaler = StartSupportArray(ExcavArrayIndex)
                            ConnectionArrayIndex = ExcavArrayIndex
                        End If
                    Else
                        If SupportReducedReaction(0) <= BinaryResources.GetDouble(22) Then
                            connectedWaler = StartSupportArray(0)
                            ConnectionArrayIndex = 0
                        End If
                    End If
                    If connectedWaler >= 0 Then
                        Dim StrutReactionAtConnection As Double
                        ' The strut's axial force less its FxST or FxEND share, chosen by the
                        ' strut end flag, and floored at GetDouble(8).
                        Dim StrutReactionAtConnectionAbs As Double = Math.Abs(ProjectTimeForce.Struts(connectedWaler).MySupport.AxialForces(thisStage))
                        If EndSupportArray(ConnectionArrayIndex) = 0 Then
                            StrutReactionAtConnection = Math.Max(StrutReactionAtConnectionAbs - Math.Abs(ProjectTimeForce.Struts(connectedWaler).MySupport.FxST(thisStage)), BinaryResources.GetDouble(8))
                        Else
                            StrutReactionAtConnection = Math.Max(StrutReactionAtConnectionAbs - Math.Abs(ProjectTimeForce.Struts(connectedWaler).MySupport.FxEND(thisStage)), BinaryResources.GetDouble(8))
                        End If
                        Dim StrutHorAngle As Double = GetHorizontalAngleRAD(ProjectTimeForce.Nodes, ProjectTimeForce.Connectors, ProjectTimeForce.WallPerimeters,
                                                                            Not WalesMaches_isJnode(ListIndex))
                        Dim StrutMatchWAngleHorizontal As Double = ProjectTimeForce.Struts(connectedWaler).MyAngle(ProjectTimeForce.Nodes, WalesList, True, ProjectTimeForce.WallPerimeters, ProjectTimeForce)
                        Dim PictureAngle As Double = StrutHorAngle - StrutMatchWAngleHorizontal
                        ' The reaction is scaled by |sin| of the angle between waler and strut.
                        ' For example, 200 axial less 50 gives 150, a sine of 0.6 makes 90, and a
                        ' waler edge force of 40 leaves 50 to add.
                        StrutReactionAtConnection *= Math.Abs(Math.Sin(PictureAngle))
                        If StrutReactionAtConnection > BinaryResources.GetDouble(8) Then
                            If StrutReactionAtConnection > ForceToSubtractFromStrut Then
                                Dim ForceAdded As Double = StrutReactionAtConnection - ForceToSubtractFromStrut
                                WalesList(ListOfConnectedWales(ListIndex)).AddForceToAxialFromJnode(thisStage, 0, ForceAdded)
                            End If
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Adds R2 into R1 element by element for all eleven arrays. The loop bound comes from
        ''' R2.MI, so R1 and R2's other arrays must be at least that long.
        ''' </summary>
        Public Sub AddWalerStageResultsToR1(ByRef R1 As WalerBeamStageResults, ByRef R2 As WalerBeamStageResults)
            Dim maxIndex As Integer
            maxIndex = R2.MI.GetUpperBound(0)
            For iFiniteElement As Integer = 0 To maxIndex
                R1.WeightI(iFiniteElement) += R2.WeightI(iFiniteElement)
                R1.WeightJ(iFiniteElement) += R2.WeightJ(iFiniteElement)
                R1.QL(iFiniteElement) += R2.QL(iFiniteElement)
                R1.MI(iFiniteElement) += R2.MI(iFiniteElement)
                R1.MJ(iFiniteElement) += R2.MJ(iFiniteElement)
                R1.VI(iFiniteElement) += R2.VI(iFiniteElement)
                R1.VJ(iFiniteElement) += R2.VJ(iFiniteElement)
                R1.PI(iFiniteElement) += R2.PI(iFiniteElement)
                R1.PJ(iFiniteElement) += R2.PJ(iFiniteElement)
                R1.DYI(iFiniteElement) += R2.DYI(iFiniteElement)
                R1.DYJ(iFiniteElement) += R2.DYJ(iFiniteElement)

            Next
        End Sub

        ''' <summary>
        ''' Compares |PI(0)| with PJ(last) as it stands, without taking its absolute value. For
        ''' example, PI(0) = -80 and PJ(last) = 50 give 80.
        ''' </summary>
        Public Function ReturnMaxAxialEdgeForce(ByRef LoadStage As Integer) As Double
            Dim ThisStageIndex As Integer
            Dim PJindex As Integer
            ThisStageIndex = Math.Min(LoadStage, CType(IsActive, Array).GetUpperBound(0))
            PJindex = CType(Results.RES(ThisStageIndex).PJ, Array).GetUpperBound(0)
            ReturnMaxAxialEdgeForce = Math.Max(Math.Abs(Results.RES(ThisStageIndex).PI(0)), Results.RES(ThisStageIndex).PJ(PJindex))
        End Function

        ''' <summary>
        ''' IsIStart True returns PI(0), the start force; False returns PJ(last). The stage is
        ''' capped by IsActive, so Results.RES needs as many entries.
        ''' </summary>
        Public Function ReturnAxialEdgeForce(ByRef LoadStage As Integer, IsIStart As Boolean) As Double
            Dim ThisStageIndex As Integer
            Dim PJindex As Integer
            ThisStageIndex = Math.Min(LoadStage, CType(IsActive, Array).GetUpperBound(0))
            If IsIStart = True Then
                Return Results.RES(ThisStageIndex).PI(0)
            Else
                PJindex = CType(Results.RES(ThisStageIndex).PJ, Array).GetUpperBound(0)
                Return Results.RES(ThisStageIndex).PJ(PJindex)
            End If
        End Function

        ''' <summary>
        ''' Returns False only when |PI(0)| is strictly greater than PJ(last). Ties and every other
        ''' case return True.
        ''' </summary>
        Public Function MaxAxialEdgeForceIsOnStart(ByRef LoadStage As Integer) As Boolean
            Dim ThisStageIndex As Integer
            Dim PJindex As Integer
            MaxAxialEdgeForceIsOnStart = True
            ThisStageIndex = Math.Min(LoadStage, CType(IsActive, Array).GetUpperBound(0))
            PJindex = CType(Results.RES(ThisStageIndex).PJ, Array).GetUpperBound(0)
            If Math.Abs(Results.RES(ThisStageIndex).PI(0)) > Results.RES(ThisStageIndex).PJ(PJindex) Then
                Return False
            End If
        End Function

        Public Sub PerformArchingAnalysis(ByRef WallPerimeters As List(Of WallModel.WallPerimeter), ByRef StageIndex As Integer, ByRef Surfaces As List(Of SurfaceModel.Surface3D), ByRef PassedMat_Points As List(Of NodeTools.Node), ByRef PassedMatAngles As List(Of GeometryHelpers.NodeWithLayers), ByRef ArchingParameter As Double, Optional FirstElement As Integer = -1, Optional LastElement As Integer = -1)
            ' Runs only with a valid perimeter and segment, at least one surface, and a segment
            ' ArchMode other than 0.
            If WP_Index <= WallPerimeters.Count - 1 AndAlso WS_Index <= WallPerimeters(WP_Index).SEGS.Count - 1 AndAlso Surfaces.Count <> 0 AndAlso WallPerimeters(WP_Index).SEGS(WS_Index).ArchMode <> 0 Then
                Dim WallPerimeterIndex As Integer = WallPerimeters(WP_Index).PER_Index
                Dim NaturalSurfaceIndex As Integer = -1
                Dim ExcavationSurfaceIndex As Integer = -1
                Dim ArchingFactors() As Double
                ' If several surfaces qualify, the last one in the list wins for both the natural
                ' surface (Type 0) and the excavation surface. The excavation surface must be Type
                ' 1, use a perimeter, and point at this perimeter's PER_Index.
                For SurfaceIndex As Integer = 0 To Surfaces.Count - 1
                    If Surfaces(SurfaceIndex).Type = 0 Then
                        NaturalSurfaceIndex = SurfaceIndex
                    End If
                    If Surfaces(SurfaceIndex).UsePerimeter And Surfaces(SurfaceIndex).Type = 1 AndAlso Surfaces(SurfaceIndex).PerimeterIndex = WallPerimeterIndex Then
                        ExcavationSurfaceIndex = SurfaceIndex
                    End If
                Next
                If NaturalSurfaceIndex >= 0 AndAlso ExcavationSurfaceIndex >= 0 Then
                    ArchingFactors = ArchingAnalysisWithSurfaces3D(StageIndex, Surfaces(NaturalSurfaceIndex), Surfaces(ExcavationSurfaceIndex), WallPerimeters(WP_Index).SEGS(WS_Index), PassedMat_Points, PassedMatAngles, ArchingParameter, FirstElement, LastElement)
                    If ArchingFactors IsNot Nothing Then
                        Dim FirstIndex As Integer = 0
                        Dim LastIndex As Integer = Results.RES(StageIndex).WeightI.GetUpperBound(0)
                        ' The factors are indexed by absolute element number, so the returned
                        ' array must cover LastIndex. Negative bounds mean the whole waler.
                        If FirstElement > -1 Then
                            FirstIndex = FirstElement
                        End If
                        If LastElement > -1 Then
                            LastIndex = LastElement
                        End If
                        For ElementIndex As Integer = FirstIndex To LastIndex
                            ' The weights are multiplied in place, so running the method twice on
                            ' the same stage applies the factors twice.
                            Results.RES(StageIndex).WeightI(ElementIndex) *= ArchingFactors(ElementIndex)
                            Results.RES(StageIndex).WeightJ(ElementIndex) *= ArchingFactors(ElementIndex)
                        Next
                    End If
                End If
            End If
        End Sub

    End Class

End Module
