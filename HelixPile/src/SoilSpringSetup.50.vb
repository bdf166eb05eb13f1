' Smooths the flow values of one spring column of one side of the wall, picked by c, and works
' only on the nodes from the first node with positive flow down to the last node. pc = 1 reads and
' writes PassiveSpringsB; any other value uses ActiveSpringsB. PassiveP_AdaptiveLayerSmoothing
' runs four in-place passes in a fixed order: Gaussian smoothing inside each run of equal
' SoilIndex, blending around soil changes, a light three-point polish, and spike removal.
' PassiveP_BottomUpNoiseFitting instead splits the active nodes into same-soil zones and replaces
' each long zone with robust line fits by window. Both entry points end by copying the B values
' into the matching A springs.
Partial Module SoilSpringSetup

    ''' <summary>
    ''' Finds the first node whose B flow is positive and calls it NctrlImax. Nodes above it are
    ''' never changed. The four passes run in this order because each pass reads values the earlier
    ''' passes have already rewritten, so changing the order changes the result.
    ''' </summary>
    Public Sub PassiveP_AdaptiveLayerSmoothing(ByRef c As Integer, ByRef pc As Integer, ByRef BST As WallAnalysis.WallSolver)

        Dim Ntt As Integer = BST.NodeCount()

        Dim NctrlImax As Integer = -1

        For IL As Integer = 0 To Ntt


            ' pc = 1 selects the passive springs; every other value falls through to the active
            ' springs. The same switch is repeated in every routine below.
            If pc = 1 Then
                If BST.PassiveSpringsB(IL).Flow(c) > 0.0 Then
                    NctrlImax = IL
                    Exit For
                End If
            Else
                If BST.ActiveSpringsB(IL).Flow(c) > 0.0 Then
                    NctrlImax = IL
                    Exit For
                End If
            End If
        Next

        ' No node has positive flow, so neither the B springs nor the A springs are touched.
        If NctrlImax = -1 Then
            Exit Sub
        End If

        ' ==================== LAYER DETECTION ====================
        ApplyLayerBasedSmoothing(BST, c, pc, NctrlImax)

        '=================== BOUNDARY ZONES ===================
        ApplyBoundarySmoothing(BST, c, pc, NctrlImax)

        ' ==================== FINAL REFINEMENT ====================
        ApplyFinalPolish(BST, c, pc, NctrlImax)

        ' ====================  FINAL OSCILLATION REMOVAL ====================
        ApplyOscillationRemoval(BST, c, pc, NctrlImax)

        ' Always update the Final Envelope
        ' Applied to all points from NctrlImax to the last node
        For IL As Integer = NctrlImax To Ntt
            ' Builds the final envelope. Where the A and B springs of a node share a soil index,
            ' the smoothed B flow is copied straight into A. Otherwise the conversion is left to
            ' AdjustJsoilSpringPassivePressureFromI with both factors 1.0.
            If pc = 1 Then
                ' RIGHT SIDE - Final Envelope
                If BST.PassiveSpringsA(IL).SoilIndex(c) = BST.PassiveSpringsB(IL).SoilIndex(c) Then
                    BST.PassiveSpringsA(IL).Flow(c) = BST.PassiveSpringsB(IL).Flow(c)
                Else
                    AdjustJsoilSpringPassivePressureFromI(BST.PassiveSpringsA(IL), c, BST.PassiveSpringsB(IL), 1.0, 1.0)
                End If
            Else
                ' LEFT SIDE - Final Envelope
                If BST.ActiveSpringsA(IL).SoilIndex(c) = BST.ActiveSpringsB(IL).SoilIndex(c) Then
                    BST.ActiveSpringsA(IL).Flow(c) = BST.ActiveSpringsB(IL).Flow(c)
                Else
                    AdjustJsoilSpringPassivePressureFromI(BST.ActiveSpringsA(IL), c, BST.ActiveSpringsB(IL), 1.0, 1.0)
                End If
            End If
        Next



    End Sub

    ''' <summary>
    ''' Walks down from NctrlImax one run at a time, where a run is a block of consecutive nodes
    ''' with the same SoilIndex. Each run is smoothed on its own, so values never mix across a
    ''' change of soil. The smoothing radius grows with the run length in three bands.
    ''' </summary>
    Private Sub ApplyLayerBasedSmoothing(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer, ByRef NctrlImax As Integer)
        Dim Ntt As Integer = BST.NodeCount()
        Dim IL As Integer = NctrlImax
        Do While IL <= Ntt
            ' Get current layer
            Dim CurrentLayer As Integer

            If pc = 1 Then
                CurrentLayer = BST.PassiveSpringsB(IL).SoilIndex(c)
            Else
                CurrentLayer = BST.ActiveSpringsB(IL).SoilIndex(c)
            End If

            ' Find layer extent
            Dim LayerStart As Integer = IL
            Dim LayerEnd As Integer = IL

            ' Extends the run while the soil index stays the same and stops at the first node that
            ' differs.
            For IE As Integer = IL + 1 To Ntt

                Dim NextLayer As Integer

                If pc = 1 Then
                    NextLayer = BST.PassiveSpringsB(IE).SoilIndex(c)
                Else
                    NextLayer = BST.ActiveSpringsB(IE).SoilIndex(c)
                End If

                If NextLayer = CurrentLayer Then
                    LayerEnd = IE
                Else
                    Exit For
                End If
            Next

            ' Apply adaptive smoothing based on layer thickness
            Dim LayerThickness As Integer = LayerEnd - LayerStart + 1
            Dim SmoothingRadius As Integer

            ' Thin, medium and thick runs each get their own scale factor. The floors of 3 and 5,
            ' and a resource floor for the thickest band, keep a minimum radius even when the run
            ' is short.
            If LayerThickness <= BinaryResources.GetInt(21) Then
                SmoothingRadius = Math.Max(3, Int(LayerThickness * BinaryResources.GetDouble(111)))
            ElseIf LayerThickness <= BinaryResources.GetInt(71) Then
                SmoothingRadius = Math.Max(5, Int(LayerThickness * BinaryResources.GetDouble(17)))
            Else
                SmoothingRadius = Math.Max(BinaryResources.GetDouble(94), Int(LayerThickness * BinaryResources.GetDouble(22)))
            End If


            SmoothWithinLayer(BST, c, pc, LayerStart, LayerEnd, SmoothingRadius)

            ' Jumps past the run just handled, so each node is visited in exactly one run. The
            ' loop always advances because LayerEnd is never below IL.
            IL = LayerEnd + 1
        Loop
    End Sub

    ''' <summary>
    ''' Replaces each node with a Gaussian-weighted mean of its neighbours in the same run, using
    ''' sigma = HalfRadius / 3. Only nodes whose full window fits inside StartIL..EndIL are
    ''' rewritten; nodes within HalfRadius of either end keep their values. A run shorter than 2 *
    ''' HalfRadius + 1 nodes is left as it is. Values are written in place, so each node already
    ''' reads the smoothed value of the neighbour above it.
    ''' </summary>
    Private Sub SmoothWithinLayer(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer,
                              ByRef StartIL As Integer, ByRef EndIL As Integer,
                              ByRef SmoothingRadius As Integer)


        ' Integer division, so a radius of 7 gives HalfRadius 3, a 7-node window and sigma 1.
        Dim HalfRadius As Integer = SmoothingRadius \ 2

        For IL As Integer = StartIL + HalfRadius To EndIL - HalfRadius
            ' Gaussian-weighted smoothing within layer
            Dim SmoothedJsoil As Double = 0.0
            Dim TotalWeight As Double = 0.0
            Dim MinIL As Integer = Math.Max(StartIL, IL - HalfRadius)
            Dim MaxIL As Integer = Math.Min(EndIL, IL + HalfRadius)

            For IG As Integer = MinIL To MaxIL
                ' Gaussian weight based on distance
                Dim Distance As Double = Math.Abs(IG - IL)
                ' With sigma 1, the weights at distances 0, 1, 2 and 3 are 1, about 0.607, about
                ' 0.135 and about 0.011. Dividing by TotalWeight afterwards makes them sum to one.
                Dim Weight As Double = Math.Exp(-(Distance * Distance) / (2.0 * (HalfRadius / 3.0) ^ 2))

                Dim JsoilValue As Double

                If pc = 1 Then
                    JsoilValue = BST.PassiveSpringsB(IG).Flow(c)
                Else
                    JsoilValue = BST.ActiveSpringsB(IG).Flow(c)
                End If

                SmoothedJsoil += JsoilValue * Weight
                TotalWeight += Weight

            Next

            ' Apply smoothed value
            Dim FinalJsoil As Double = SmoothedJsoil / TotalWeight

            If pc = 1 Then
                BST.PassiveSpringsB(IL).Flow(c) = FinalJsoil
            Else
                BST.ActiveSpringsB(IL).Flow(c) = FinalJsoil
            End If

        Next
    End Sub

    ''' <summary>
    ''' For each interior node below NctrlImax whose soil index differs from the node above or the
    ''' node below, blends its flow with the plain mean of a small window around it. Unlike the
    ''' within-layer pass, this window crosses the soil change on purpose. The nodes on both sides
    ''' of a change qualify.
    ''' </summary>
    Private Sub ApplyBoundarySmoothing(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer, ByRef NctrlImax As Integer)
        Dim Ntt As Integer = BST.NodeCount()
        Dim BoundarySmoothingRadius As Integer = BinaryResources.GetInt(16)


        For IL As Integer = NctrlImax + 1 To Ntt - 1

            ' Check for layer boundary
            Dim CurrentLayer As Integer
            Dim PreviousLayer As Integer
            Dim NextLayer As Integer

            If pc = 1 Then
                CurrentLayer = BST.PassiveSpringsB(IL).SoilIndex(c)
                PreviousLayer = BST.PassiveSpringsB(IL - 1).SoilIndex(c)
                NextLayer = BST.PassiveSpringsB(IL + 1).SoilIndex(c)
            Else
                CurrentLayer = BST.ActiveSpringsB(IL).SoilIndex(c)
                PreviousLayer = BST.ActiveSpringsB(IL - 1).SoilIndex(c)
                NextLayer = BST.ActiveSpringsB(IL + 1).SoilIndex(c)
            End If


            ' Or evaluates both comparisons. Either mismatch marks the node as lying on a
            ' boundary.
            If CurrentLayer <> PreviousLayer Or CurrentLayer <> NextLayer Then

                ' Apply local smoothing around boundary
                Dim LocalRadius As Integer = BoundarySmoothingRadius \ 2
                ' For example, a resource radius of 5 gives LocalRadius 2 and a window of up to 5
                ' nodes. The window is clipped to NctrlImax..Ntt, so it always holds at least the
                ' node itself and BoundaryCount is never zero.
                Dim MinIL As Integer = Math.Max(NctrlImax, IL - LocalRadius)
                Dim MaxIL As Integer = Math.Min(Ntt, IL + LocalRadius)


                Dim BoundarySum As Double = 0.0
                Dim BoundaryCount As Integer = 0

                For IG As Integer = MinIL To MaxIL

                    Dim JsoilValue As Double

                    If pc = 1 Then
                        JsoilValue = BST.PassiveSpringsB(IG).Flow(c)
                    Else
                        JsoilValue = BST.ActiveSpringsB(IG).Flow(c)
                    End If

                    BoundarySum += JsoilValue
                    BoundaryCount += 1

                Next

                Dim BoundaryAverage As Double = BoundarySum / BoundaryCount

                ' Blend boundary point less aggressively
                Dim CurrentJsoil As Double

                If pc = 1 Then
                    CurrentJsoil = BST.PassiveSpringsB(IL).Flow(c)
                    ' The new value is a weighted sum of the current value and the window average,
                    ' with both weights read from resources. Earlier boundary nodes have already
                    ' been rewritten when later windows read them.
                    BST.PassiveSpringsB(IL).Flow(c) = BinaryResources.GetDouble(2) * CurrentJsoil + BinaryResources.GetDouble(5) * BoundaryAverage
                Else
                    CurrentJsoil = BST.ActiveSpringsB(IL).Flow(c)
                    BST.ActiveSpringsB(IL).Flow(c) = BinaryResources.GetDouble(2) * CurrentJsoil + BinaryResources.GetDouble(5) * BoundaryAverage
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' For each node from NctrlImax + PolishRadius to Ntt - PolishRadius, averages the node with
    ''' its two direct neighbours and blends that mean with the current value using two resource
    ''' weights. Because the writes happen in place, the node above has already been polished when
    ''' it is read.
    ''' </summary>
    Private Sub ApplyFinalPolish(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer, ByRef NctrlImax As Integer)
        Dim Ntt As Integer = BST.NodeCount()
        Dim PolishRadius As Integer = BinaryResources.GetInt(2)
        For IL As Integer = NctrlImax + PolishRadius To Ntt - PolishRadius

            ' Simple 3-point average for final smoothing
            Dim PolishSum As Double = 0.0

            ' IS is bracketed because it is a Visual Basic keyword. The window is always the node
            ' plus its two direct neighbours, whatever PolishRadius is.
            For [IS] As Integer = IL - 1 To IL + 1
                If pc = 1 Then
                    PolishSum += BST.PassiveSpringsB([IS]).Flow(c)
                Else
                    PolishSum += BST.ActiveSpringsB([IS]).Flow(c)
                End If
            Next

            Dim PolishedJsoil As Double = PolishSum / 3.0

            ' Very light final blending to preserve important features
            Dim FinalJsoil As Double

            If pc = 1 Then
                FinalJsoil = BST.PassiveSpringsB(IL).Flow(c)
                BST.PassiveSpringsB(IL).Flow(c) = BinaryResources.GetDouble(247) * FinalJsoil + BinaryResources.GetDouble(16) * PolishedJsoil
            Else
                FinalJsoil = BST.ActiveSpringsB(IL).Flow(c)
                BST.ActiveSpringsB(IL).Flow(c) = BinaryResources.GetDouble(247) * FinalJsoil + BinaryResources.GetDouble(16) * PolishedJsoil
            End If

        Next
    End Sub

    ''' <summary>
    ''' Scans five-node neighbourhoods and flags a node as oscillating when either of two tests
    ''' fires. A flagged node is replaced by a Gaussian mean, with sigma = LocalRadius / 2, of the
    ''' nodes within OscillationRadius \ 2 that share its soil index. Nodes that are not flagged
    ''' keep their values.
    ''' </summary>
    Private Sub ApplyOscillationRemoval(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer, ByRef NctrlImax As Integer)
        Dim Ntt As Integer = BST.NodeCount()
        Dim OscillationThreshold As Double = BinaryResources.GetDouble(83)
        Dim OscillationRadius As Integer = BinaryResources.GetInt(26)

        For IL As Integer = NctrlImax + OscillationRadius To Ntt - OscillationRadius

            ' Look for oscillating patterns in the local neighborhood

            Dim Jsoil1, Jsoil2, Jsoil3, Jsoil4, Jsoil5 As Double

            ' Nodes without two neighbours on each side are skipped with Continue For, because the
            ' five-point tests need IL - 2 through IL + 2.
            If pc = 1 Then
                ' Check if we have at least 2 points before and after

                If IL >= 2 And IL <= Ntt - 2 Then
                    Jsoil1 = BST.PassiveSpringsB(IL - 2).Flow(c)
                    Jsoil2 = BST.PassiveSpringsB(IL - 1).Flow(c)
                    Jsoil3 = BST.PassiveSpringsB(IL).Flow(c)
                    Jsoil4 = BST.PassiveSpringsB(IL + 1).Flow(c)
                    Jsoil5 = BST.PassiveSpringsB(IL + 2).Flow(c)

                Else
                    Continue For

                End If

            Else
                ' Check if we have at least 2 points before and after
                If IL >= 2 And IL <= Ntt - 2 Then
                    Jsoil1 = BST.ActiveSpringsB(IL - 2).Flow(c)
                    Jsoil2 = BST.ActiveSpringsB(IL - 1).Flow(c)
                    Jsoil3 = BST.ActiveSpringsB(IL).Flow(c)
                    Jsoil4 = BST.ActiveSpringsB(IL + 1).Flow(c)
                    Jsoil5 = BST.ActiveSpringsB(IL + 2).Flow(c)

                Else
                    Continue For

                End If

            End If


            ' Detect oscillation pattern: local min/max followed by opposite extreme
            Dim NeighborAverage As Double = (Jsoil2 + Jsoil4) / 2.0
            ' The first test fires when the neighbour average is above a resource floor and the
            ' centre node exceeds that average scaled by OscillationThreshold.
            Dim IsOscillation As Boolean = False

            ' Check for spike or dip that's significantly different from neighbors
            If NeighborAverage > BinaryResources.GetDouble(16) AndAlso Jsoil3 > NeighborAverage * OscillationThreshold Then
                IsOscillation = True
            End If

            If Not IsOscillation Then
                ' The second test compares the jump to either direct neighbour with a resource
                ' fraction of the five-point mean. For 10, 10, 20, 10, 10 the mean is 12 and both
                ' jumps are 10, so the node is flagged if 10 exceeds 12 times that fraction.
                Dim JumpBefore As Double = Math.Abs(Jsoil3 - Jsoil2)
                Dim JumpAfter As Double = Math.Abs(Jsoil4 - Jsoil3)
                ' The arithmetic mean of the five values.
                Dim MeanOfFive As Double = (Jsoil1 + Jsoil2 + Jsoil3 + Jsoil4 + Jsoil5) / 5.0

                If MeanOfFive > BinaryResources.GetDouble(16) And (JumpBefore > MeanOfFive * BinaryResources.GetDouble(5) Or JumpAfter > MeanOfFive * BinaryResources.GetDouble(5)) Then
                    IsOscillation = True
                End If
            End If

            ' If oscillation detected, apply heavy local smoothing
            If IsOscillation Then
                ' The smoothing window is clipped to NctrlImax..Ntt.
                Dim LocalRadius As Integer = OscillationRadius \ 2
                Dim MinIL As Integer = Math.Max(NctrlImax, IL - LocalRadius)
                Dim MaxIL As Integer = Math.Min(Ntt, IL + LocalRadius)

                ' Apply same-layer restricted smoothing only
                Dim SmoothedJsoil As Double = 0.0
                Dim TotalWeight As Double = 0.0
                Dim SoilIndexIL As Integer
                Dim SoilIndexOriginal As Integer

                If pc = 1 Then
                    SoilIndexOriginal = BST.PassiveSpringsB(IL).SoilIndex(c)
                Else
                    SoilIndexOriginal = BST.ActiveSpringsB(IL).SoilIndex(c)
                End If

                For IG As Integer = MinIL To MaxIL
                    If pc = 1 Then
                        SoilIndexIL = BST.PassiveSpringsB(IG).SoilIndex(c)
                    Else
                        SoilIndexIL = BST.ActiveSpringsB(IG).SoilIndex(c)
                    End If


                    ' Only nodes in the same soil layer as the centre contribute, so a spike next
                    ' to a soil change is not pulled toward the other layer.
                    If SoilIndexIL = SoilIndexOriginal Then
                        Dim Distance As Double = Math.Abs(IG - IL)
                        Dim Weight As Double = Math.Exp(-(Distance * Distance) / (2.0 * (LocalRadius / 2.0) ^ 2))

                        Dim JsoilValue As Double

                        If pc = 1 Then
                            JsoilValue = BST.PassiveSpringsB(IG).Flow(c)
                        Else
                            JsoilValue = BST.ActiveSpringsB(IG).Flow(c)
                        End If


                        SmoothedJsoil += JsoilValue * Weight
                        TotalWeight += Weight

                    End If
                Next

                ' TotalWeight can be zero only if no node in the window shares the centre's soil
                ' index. In that case the node is left unchanged.
                If TotalWeight > 0 Then
                    Dim OscillationRemoved As Double = SmoothedJsoil / TotalWeight

                    If pc = 1 Then
                        BST.PassiveSpringsB(IL).Flow(c) = OscillationRemoved
                    Else
                        BST.ActiveSpringsB(IL).Flow(c) = OscillationRemoved
                    End If
                End If

            End If

        Next
    End Sub


    ''' <summary>
    ''' Uses the same search for the first node with positive flow as the adaptive routine, then
    ''' fits lines zone by zone instead of filtering, and finishes with the same copy of the
    ''' envelope into the A springs.
    ''' </summary>
    Public Sub PassiveP_BottomUpNoiseFitting(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer)

        Dim Ntt As Integer = BST.NodeCount()

        Dim NctrlImax As Integer = -1

        For IL As Integer = 0 To BST.NodeCount()

            If pc = 1 Then
                If BST.PassiveSpringsB(IL).Flow(c) > 0.0 Then
                    NctrlImax = IL
                    Exit For
                End If
            Else
                If BST.ActiveSpringsB(IL).Flow(c) > 0.0 Then
                    NctrlImax = IL
                    Exit For
                End If
            End If
        Next

        If NctrlImax < 0 Then
            Exit Sub
        End If

        ' LLayerMax is both the shortest zone that gets fitted and the zone length counted per
        ' window. WindowSizeJsoilConvert caps the number of windows in a zone.
        Dim LLayerMax As Integer = BinaryResources.GetInt(21)

        Dim WindowSizeJsoilConvert As Integer = BinaryResources.GetInt(16)


        ' ==================== PHASE 1: IDENTIFY CONTIGUOUS ACTIVE ZONES ====================
        Dim ActiveZones() As ActiveZone
        ' ActiveZones is filled through ByRef in ascending StartNode order. It is a zero-length
        ' array when no zone is found, and then the loop below does nothing.
        IdentifyActiveZones(BST, c, pc, NctrlImax, ActiveZones)

        ' ==================== PHASE 2: PROCESS EACH ACTIVE ZONE INDEPENDENTLY ====================
        For ZoneIndex As Integer = 0 To UBound(ActiveZones)
            ' Zones do not overlap, and each fit reads and writes only its own nodes, so the order
            ' in which zones are processed does not change the result.
            ProcessActiveZone(BST, c, pc, ActiveZones(ZoneIndex), LLayerMax, WindowSizeJsoilConvert)
        Next

        ' Always update the Final Envelope
        ' Applied to all points from NctrlImax to the last node
        For IL As Integer = NctrlImax To Ntt
            If pc = 1 Then
                ' RIGHT SIDE - Final Envelope
                If BST.PassiveSpringsA(IL).SoilIndex(c) = BST.PassiveSpringsB(IL).SoilIndex(c) Then
                    BST.PassiveSpringsA(IL).Flow(c) = BST.PassiveSpringsB(IL).Flow(c)
                Else
                    AdjustJsoilSpringPassivePressureFromI(BST.PassiveSpringsA(IL), c, BST.PassiveSpringsB(IL), 1.0, 1.0)
                End If
            Else
                ' LEFT SIDE - Final Envelope
                If BST.ActiveSpringsA(IL).SoilIndex(c) = BST.ActiveSpringsB(IL).SoilIndex(c) Then
                    BST.ActiveSpringsA(IL).Flow(c) = BST.ActiveSpringsB(IL).Flow(c)
                Else
                    AdjustJsoilSpringPassivePressureFromI(BST.ActiveSpringsA(IL), c, BST.ActiveSpringsB(IL), 1.0, 1.0)
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Scans from the last node Ntt up to NctrlImax. Consecutive nodes that are active and share a
    ''' soil index form one zone, and a zone closes at an inactive node or at a change of soil. The
    ''' Depth field stores the CalculateZoneNoise score of the zone, not a depth. The list is
    ''' reversed at the end so that callers receive the zones top-down.
    ''' </summary>
    Private Sub IdentifyActiveZones(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer, ByRef NctrlImax As Integer, ByRef ActiveZones() As ActiveZone)
        Dim Ntt As Integer = BST.NodeCount()

        Dim ZoneList As New List(Of ActiveZone)

        Dim CurrentZoneStart As Integer = -1
        Dim CurrentZoneSoilIndex As Integer = -1

        For IL As Integer = Ntt To NctrlImax Step -1

            Dim JsoilActivelty As Boolean
            Dim NctrlSoilIndex As Integer

            If pc = 1 Then
                JsoilActivelty = BST.PassiveSpringsB(IL).IsActive(c)
                NctrlSoilIndex = BST.PassiveSpringsB(IL).SoilIndex(c)
            Else
                JsoilActivelty = BST.ActiveSpringsB(IL).IsActive(c)
                NctrlSoilIndex = BST.ActiveSpringsB(IL).SoilIndex(c)
            End If

            If JsoilActivelty Then
                ' A change of soil between two active nodes closes the open zone at IL +
                ' 1..CurrentZoneStart and immediately opens a new zone at IL.
                If CurrentZoneStart = -1 Or NctrlSoilIndex <> CurrentZoneSoilIndex Then
                    If CurrentZoneStart <> -1 Then
                        Dim NewZone As ActiveZone
                        NewZone.StartNode = IL + 1
                        NewZone.EndNode = CurrentZoneStart
                        NewZone.SoilIndex = CurrentZoneSoilIndex
                        NewZone.Depth = CalculateZoneNoise(BST, c, pc, NewZone.StartNode, NewZone.EndNode)
                        ZoneList.Add(NewZone)
                    End If
                    CurrentZoneStart = IL
                    CurrentZoneSoilIndex = NctrlSoilIndex
                End If
            Else
                ' An inactive node ends the open zone. Inactive nodes belong to no zone and are
                ' never fitted.
                If CurrentZoneStart <> -1 Then
                    Dim ClosedZone As ActiveZone
                    ClosedZone.StartNode = IL + 1
                    ClosedZone.EndNode = CurrentZoneStart
                    ClosedZone.SoilIndex = CurrentZoneSoilIndex
                    ClosedZone.Depth = CalculateZoneNoise(BST, c, pc, ClosedZone.StartNode, ClosedZone.EndNode)
                    ZoneList.Add(ClosedZone)
                    CurrentZoneStart = -1
                End If
            End If
        Next

        ' A zone still open when the scan reaches NctrlImax is closed with NctrlImax as its start
        ' node.
        If CurrentZoneStart <> -1 Then
            Dim FinalZone As New ActiveZone
            FinalZone.StartNode = NctrlImax
            FinalZone.EndNode = CurrentZoneStart
            FinalZone.SoilIndex = CurrentZoneSoilIndex
            FinalZone.Depth = CalculateZoneNoise(BST, c, pc, FinalZone.StartNode, FinalZone.EndNode)
            ZoneList.Add(FinalZone)
        End If

        ' Reverses the list, which was built bottom-up. For example, a list holding 40..50 and
        ' then 20..30 becomes the array 20..30, 40..50. An empty list gives ReDim(-1), which is a
        ' zero-length array.
        ReDim ActiveZones(ZoneList.Count - 1)
        For IL As Integer = 0 To ZoneList.Count - 1
            ActiveZones(ZoneList.Count - 1 - IL) = ZoneList(IL)
        Next

    End Sub

    ''' <summary>
    ''' Returns the sample standard deviation divided by the mean, computed in one pass from the sum
    ''' and the sum of squares. For flows 2, 4 and 6: the sum is 12, the sum of squares is 56, the
    ''' variance is (56 - 48) / 2 = 4, and the result is 2 / 4 = 0.5. A single node, or a sum that
    ''' is not positive, returns 0.
    ''' </summary>
    Private Function CalculateZoneNoise(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer, ByRef Start As Integer, ByRef [End] As Integer) As Double
        Dim Sum As Double = 0.0
        Dim SumSquares As Double = 0.0
        Dim Count As Integer = 0

        For IL As Integer = Start To [End]

            Dim Jsoil As Double

            If pc = 1 Then
                Jsoil = BST.PassiveSpringsB(IL).Flow(c)
            Else
                Jsoil = BST.ActiveSpringsB(IL).Flow(c)
            End If

            Sum += Jsoil
            SumSquares += Jsoil * Jsoil
            Count += 1
        Next
        If Count > 1 And Sum > 0.0 Then
            Dim average As Double = Sum / Count
            Dim variance As Double = (SumSquares - (Sum * Sum) / Count) / (Count - 1)
            Return Math.Sqrt(variance) / average
        Else
            Return 0.0
        End If
    End Function

    ''' <summary>
    ''' Zones shorter than LLayerMax are left unfitted. Otherwise the window count is ZoneLength \
    ''' LLayerMax, clamped to between 1 and WindowSizeJsoilConvert, plus one extra window when the
    ''' noise score passes a resource threshold. For example, 25 nodes with LLayerMax 10 give 2
    ''' windows, or 3 if the zone is noisy. Three windows give SegmentLength 8 and relative ranges
    ''' 0-7, 8-15 and 16-24.
    ''' </summary>
    Private Sub ProcessActiveZone(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer, ByRef Zone As ActiveZone, ByRef LLayerMax As Integer, ByRef WindowSizeJsoilConvert As Integer)

        Dim ZoneLength As Integer = Zone.EndNode - Zone.StartNode + 1


        If ZoneLength >= LLayerMax Then

            Dim WindowCount As Integer = Math.Min(WindowSizeJsoilConvert, Math.Max(1, ZoneLength \ LLayerMax))

            ' If noisy zone, add one more window
            If Zone.Depth > BinaryResources.GetDouble(17) Then
                WindowCount = Math.Min(WindowSizeJsoilConvert, WindowCount + 1)
            End If

            Dim SegmentLength As Integer = ZoneLength \ WindowCount

            ' Fit window structure within the zone
            For Windc As Integer = 0 To WindowCount - 1

                Dim StartIL As Integer = Zone.StartNode + Windc * SegmentLength
                Dim EndIL As Integer

                ' The last window takes the remainder left over by the integer division, so every
                ' node of the zone is fitted.
                If Windc = WindowCount - 1 Then
                    EndIL = Zone.EndNode ' Last window extends to zone end
                Else
                    EndIL = StartIL + SegmentLength - 1
                End If

                FitSegment(BST, c, pc, StartIL, EndIL)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Copies the elevations from BST.RES.EL and the flows into zero-based local arrays that stay
    ''' paired node by node. Segments shorter than a resource minimum are skipped. Segments at or
    ''' above a second resource length get the curved fit, and shorter segments get a straight line.
    ''' </summary>
    Private Sub FitSegment(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer, ByRef StartIL As Integer, ByRef EndIL As Integer)


        Dim SegmentLength As Integer = EndIL - StartIL + 1
        If SegmentLength < BinaryResources.GetInt(2) Then Exit Sub ' Too short to fit

        ' Prepare data vectors
        Dim Jsoil(SegmentLength - 1) As Double
        Dim EL(SegmentLength - 1) As Double


        For IL As Integer = 0 To SegmentLength - 1
            Dim GlobalIL As Integer = StartIL + IL

            EL(IL) = BST.RES.EL(GlobalIL)

            If pc = 1 Then
                Jsoil(IL) = BST.PassiveSpringsB(GlobalIL).Flow(c)
            Else
                Jsoil(IL) = BST.ActiveSpringsB(GlobalIL).Flow(c)
            End If

        Next

        ' Determine if linear or quadratic fit is appropriate
        If SegmentLength >= BinaryResources.GetInt(17) Then
            ' Quadratic-style fit for long segments

            ApplyQuadraticFit(BST, c, pc, StartIL, EndIL, EL, Jsoil)

        Else
            ' Use linear fit for short segments

            ApplyLinearFit(BST, c, pc, StartIL, EndIL, EL, Jsoil)

        End If

    End Sub

    ''' <summary>
    ''' Fits a line of flow against elevation, using sums of products taken around the two medians
    ''' rather than the means. The intercept is set so that the line passes through the point
    ''' (median elevation, median flow), and every node in StartIL..EndIL is overwritten with the
    ''' fitted value clamped at zero. The sorted copies are used only for the medians; the unsorted
    ''' arrays keep each elevation paired with its own flow.
    ''' </summary>
    Private Sub ApplyLinearFit(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer, ByRef StartIL As Integer, ByRef EndIL As Integer, ByRef EL() As Double, ByRef Jsoil() As Double)
        Dim SegmentLength As Integer = UBound(EL) + 1

        ' Create sorted copies for robust regression
        Dim Jsoil_sorted() As Double = CType(Jsoil.Clone(), Double())
        Dim EL_sorted() As Double = CType(EL.Clone(), Double())


        Array.Sort(Jsoil_sorted)

        Array.Sort(EL_sorted)

        Dim JsoilMedian As Double = GetMedian(Jsoil_sorted)

        Dim ELMedian As Double = GetMedian(EL_sorted)

        ' Simple linear regression on median-centered coordinates

        Dim numerator As Double = 0.0
        Dim denominator As Double = 0.0

        For IL As Integer = 0 To SegmentLength - 1

            numerator += (EL(IL) - ELMedian) * (Jsoil(IL) - JsoilMedian)

            denominator += (EL(IL) - ELMedian) * (EL(IL) - ELMedian)

        Next

        Dim Slope As Double = 0.0

        ' When the elevations are all nearly the same, the denominator is below a resource
        ' tolerance and the slope stays 0. Every node then receives the median flow.
        If Math.Abs(denominator) > BinaryResources.GetDouble(240) Then
            Slope = numerator / denominator
        End If

        ' For example, elevations 0, 1, 2 with flows 5, 7, 12 have medians 1 and 7. The numerator
        ' is 2 + 0 + 5 = 7 and the denominator is 2, so the slope is 3.5, the constant is 3.5, and
        ' the fitted flows are 3.5, 7 and 10.5.
        Dim ConstantTerm As Double = JsoilMedian - Slope * ELMedian

        ' Apply fitted line
        For IL As Integer = StartIL To EndIL
            ' Reads the elevation from the solver again. This is the same value held in EL(IL -
            ' StartIL).
            Dim FittedJsoil As Double = Slope * BST.RES.EL(IL) + ConstantTerm

            ' Ensure engineering validity
            FittedJsoil = Math.Max(0.0, FittedJsoil)


            If pc = 1 Then
                BST.PassiveSpringsB(IL).Flow(c) = FittedJsoil
            Else
                BST.ActiveSpringsB(IL).Flow(c) = FittedJsoil
            End If

        Next
    End Sub


    ''' <summary>
    ''' Runs the linear fit first, then scales each node's fitted flow by 1 plus a sine term of its
    ''' relative position, with the amplitude and frequency read from resources. The result is
    ''' clamped at zero.
    ''' </summary>
    Private Sub ApplyQuadraticFit(ByRef BST As WallAnalysis.WallSolver, ByRef c As Integer, ByRef pc As Integer, ByRef StartIL As Integer, ByRef EndIL As Integer, ByRef EL() As Double, ByRef Jsoil() As Double)

        ApplyLinearFit(BST, c, pc, StartIL, EndIL, EL, Jsoil)

        Dim SegmentLength As Integer = EndIL - StartIL + 1

        ' Add slight curvature along the segment
        For IL As Integer = StartIL To EndIL

            ' The relative position runs from 0 up to (n - 1) / n and never reaches 1. For 4 nodes
            ' it takes the values 0, 0.25, 0.5 and 0.75.
            Dim relativePosition As Double = (IL - StartIL) / SegmentLength


            ' Add slight sine-shaped adjustment for shape variation

            Dim curvature As Double = BinaryResources.GetDouble(69) * Math.Sin(relativePosition * BinaryResources.GetDouble(10))

            If pc = 1 Then
                Dim Original As Double = BST.PassiveSpringsB(IL).Flow(c)
                Dim AdjustedJsoil As Double = Original * (1.0 + curvature)
                BST.PassiveSpringsB(IL).Flow(c) = Math.Max(0.0, AdjustedJsoil)
            Else
                Dim Original As Double = BST.ActiveSpringsB(IL).Flow(c)
                Dim AdjustedJsoil As Double = Original * (1.0 + curvature)
                BST.ActiveSpringsB(IL).Flow(c) = Math.Max(0.0, AdjustedJsoil)
            End If

        Next


    End Sub


    ''' <summary>
    ''' Expects an array that is already sorted and not empty. With an odd count the middle element
    ''' is returned, for example index 2 of 5 elements. With an even count the two middle elements
    ''' are averaged, for example indices 1 and 2 of 4 elements.
    ''' </summary>
    Private Function GetMedian(ByRef sortedArray() As Double) As Double
        Dim count As Integer = UBound(sortedArray) + 1
        If count Mod 2 = 1 Then
            Return sortedArray(count \ 2)
        Else
            Return (sortedArray(count \ 2 - 1) + sortedArray(count \ 2)) / 2.0
        End If
    End Function


End Module
