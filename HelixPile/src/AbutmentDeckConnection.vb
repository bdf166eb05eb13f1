' Holds a grid of bearings between an abutment seat and the deck: their plan positions, the bottom
' and top nodes generated for them, one element per bearing, and gap elements tying into the deck,
' plus per-node displacements read back from results. Positions come from a constructor or from
' load. export then runs generateNodes, exportNodes, the bearing elements and InterfaceDeck in
' that order, all advancing shared ByRef id counters. Output goes through PrintLine to file number
' 1, which must already be open, and importDisplacementRecorders fills the displacement lists that
' drawDeformed reads.
Imports DeepEx2


Public Class AbutmentDeckConnection


    ''' <summary>
    ''' Grid description the bearing positions are built from; copyMe and save rely on these
    ''' matching the bearings list when predefined is True.
    ''' </summary>
    Public GridCountX%, GridCountY%, SpacingX#, SpacingY#, RotationAngle#, bearid%
    ''' <summary>
    ''' FrontGapSize sizes the front gap used when hasGapX is set, and gapdy sizes the left and
    ''' right gaps used when hasgapy is set.
    ''' </summary>
    Public FrontGapSize#, gapdy#
    ''' <summary>
    ''' save writes a line only when predefined is True, and copyMe rebuilds from the grid fields
    ''' only in that case; the gap flags default to True unless a constructor or load changes them.
    ''' </summary>
    Public predefined As Boolean = True, hasGapX As Boolean = True, hasgapy As Boolean = True
    ''' <summary>
    ''' No constructor assigns dir, so it stays 0 unless set from outside, which selects the Else
    ''' node order for the front gap.
    ''' </summary>
    Public dir%

    'for all bearing
    Public bearings As New List(Of Integer)
    ''' <summary>
    ''' Parallel to bearings: entry i is the plan position of the bearing whose id is bearings(i),
    ''' an index into AppState.bearingList.bearings.
    ''' </summary>
    Public bearLocation As New List(Of pointLornetia)
    'node
    Public TopNodes As New List(Of NodeLORNETIA)
    ''' <summary>
    ''' After generateNodes both node lists are index-aligned with bearings, so TopNodes(i) and
    ''' BottomNodes(i) belong to the same bearing.
    ''' </summary>
    Public BottomNodes As New List(Of NodeLORNETIA)

    'elements
    Public elements As New List(Of Object)
    ''' <summary>
    ''' The three gap elements are created only inside InterfaceDeck, and only when their flag is
    ''' set.
    ''' </summary>
    Public gapLeft As GapElement
    Public gapRight As GapElement
    Public gapFront As GapElement

    ' Results
    Public TopDisps As New List(Of Displacement)
    ''' <summary>
    ''' One Displacement per node, in the same order as the node lists, created empty by
    ''' generateNodes and filled by importDisplacementRecorders.
    ''' </summary>
    Public BottomDisps As New List(Of Displacement)

    ''' <summary>
    ''' One StatisticSet and one Fragility per bearing, added alongside each grid position by the
    ''' grid constructors.
    ''' </summary>
    Public bearingStatSet As New List(Of StatisticSet)
    Public bearingFragility As New List(Of Fragility)

    Private auxValues As New List(Of Double)

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Lays out nx by ny bearings, all with id bearId, with i as the outer loop, so bearing (i, j)
    ''' lands at index (i-1)*ny + (j-1). For nx = 3 and sx = 2, cx = 4 and the x offsets are -4 /
    ''' GetDouble(11) plus 0, 2 and 4. Each point goes with rzo to
    ''' PointTransform.rotatePointLORNETIA before xx and yy are stored. Both gap flags keep their
    ''' True defaults.
    ''' </summary>
    Public Sub New(ByVal sx#, ByVal sy#, ByVal nx%, ByVal ny%, ByVal bearId%, ByVal rzo#, gaptransverse#, gapFront#)

        predefined = True
        Me.GridCountX = nx
        Me.GridCountY = ny
        Me.SpacingX = sx
        Me.SpacingY = sy
        Me.bearid = bearId
        Me.RotationAngle = rzo
        Dim xS As New List(Of Double), yS As New List(Of Double)
        Dim cx#, cy#
        cx = (nx - 1) * sx
        cy = (ny - 1) * sy
        Dim i%, j%
        For i = 1 To nx
            For j = 1 To ny
                bearings.Add(bearId)
                Dim xx#, yy#
                xx = -cx / BinaryResources.GetDouble(11) + (i - 1) * sx
                yy = -cy / BinaryResources.GetDouble(11) + (j - 1) * sy
                PointTransform.rotatePointLORNETIA(xx, yy, 0, 0, 0, 0, 0, 0, rzo)
                bearLocation.Add(New pointLornetia(xx, yy, 0, 0))
                bearingStatSet.Add(New StatisticSet())
                bearingFragility.Add(New Fragility())
            Next
        Next
        Me.FrontGapSize = gapFront
        Me.gapdy = gaptransverse
    End Sub
    ''' <summary>
    ''' Same layout as the other grid constructor, but the caller also chooses whether the
    ''' transverse and front gaps are built.
    ''' </summary>
    Public Sub New(ByVal sx#, ByVal sy#, ByVal nx%, ByVal ny%, ByVal bearId%, ByVal rzo#, hasgapy As Boolean, gaptransverse#, hasgapx As Boolean, gapFront#)

        predefined = True
        Me.GridCountX = nx
        Me.GridCountY = ny
        Me.SpacingX = sx
        Me.SpacingY = sy
        Me.bearid = bearId
        Me.RotationAngle = rzo
        Dim xS As New List(Of Double), yS As New List(Of Double)
        Dim cx#, cy#
        cx = (nx - 1) * sx
        cy = (ny - 1) * sy
        Dim i%, j%
        For i = 1 To nx
            For j = 1 To ny
                bearings.Add(bearId)
                Dim xx#, yy#
                xx = -cx / BinaryResources.GetDouble(11) + (i - 1) * sx
                yy = -cy / BinaryResources.GetDouble(11) + (j - 1) * sy
                PointTransform.rotatePointLORNETIA(xx, yy, 0, 0, 0, 0, 0, 0, rzo)
                bearLocation.Add(New pointLornetia(xx, yy, 0, 0))
                bearingStatSet.Add(New StatisticSet())
                bearingFragility.Add(New Fragility())
            Next
        Next
        Me.hasGapX = hasgapx
        Me.hasgapy = hasgapy
        Me.FrontGapSize = gapFront
        Me.gapdy = gaptransverse
    End Sub
    ''' <summary>
    ''' Copies ids and locations pairwise, so bearlocation needs at least as many items as
    ''' bearingsId. No StatisticSet or Fragility entries are created, and the grid fields stay at
    ''' their defaults.
    ''' </summary>
    Public Sub New(ByVal bearingsId As List(Of Integer), ByVal bearlocation As List(Of pointLornetia))
        Dim i%
        For i = 0 To bearingsId.Count - 1
            bearings.Add(bearingsId(i))
            Me.bearLocation.Add(bearlocation(i))
        Next
    End Sub

    ''' <summary>
    ''' A grid is rebuilt from its parameters rather than copied. The gap flags are assigned
    ''' afterwards through CallByName, because the constructor used here leaves them True. Otherwise
    ''' the copy gets new lists holding the same items.
    ''' </summary>
    Public Function copyMe()

        If predefined Then
            Dim tmp As Object = New AbutmentDeckConnection(Me.SpacingX, Me.SpacingY, Me.GridCountX, Me.GridCountY, Me.bearid, Me.RotationAngle, gapdy, FrontGapSize)
            CallByName(tmp, TextDecoder.Decode("file", 59477), CallType.Let, hasGapX)
            CallByName(tmp, TextDecoder.Decode("file", 61094), CallType.Let, hasgapy)
            Return tmp
        Else
            Return New AbutmentDeckConnection(bearings, bearLocation)
        End If
    End Function

    ''' <summary>
    ''' Rebuilds all nodes: bottom nodes for every bearing first, then top nodes. With 4 bearings
    ''' and nodeid = 10, the bottom nodes get ids 10 to 13, the top nodes 14 to 17, and nodeid
    ''' returns as 18.
    ''' </summary>
    Public Sub generateNodes(ByRef nodeid%, ByRef xo#, ByRef yo#, ByRef zo#)
        '----BOTTOM
        TopNodes.Clear()
        BottomNodes.Clear()
        TopDisps.Clear()
        BottomDisps.Clear()
        Dim i%
        For i = 0 To bearings.Count - 1
            BottomDisps.Add(New Displacement())
            BottomNodes.Add(New NodeLORNETIA(nodeid, bearLocation(i).X + xo, bearLocation(i).Y + yo, bearLocation(i).Z + zo, 0, 0, 0, 0))
            nodeid += 1

        Next
        For i = 0 To bearings.Count - 1
            ' Each top node is raised above its bottom node by a height read from the bearing
            ' through CallByName.
            Dim toph As Object = CallByName(AppState.bearingList.bearings(bearings(i)), TextDecoder.Decode("file", 63530), CallType.Get)
            TopDisps.Add(New Displacement())
            TopNodes.Add(New NodeLORNETIA(nodeid, bearLocation(i).X + xo, bearLocation(i).Y + yo, bearLocation(i).Z + toph + zo, 0, 0, 0, 0))
            nodeid += 1
        Next


    End Sub


    Public Sub exportElements()
        For i As Integer = 0 To elements.Count - 1
            ' Each stored element is called by name, so every item must expose that method.
            CallByName(elements(i), TextDecoder.Decode("file", 61335), CallType.Method)
        Next
    End Sub

    ''' <summary>
    ''' Nodes are recorded bottom first, then top, the same order in which generateNodes gives out
    ''' ids.
    ''' </summary>
    Public Sub exportNodes()
        For i As Integer = 0 To BottomNodes.Count - 1
            BottomNodes(i).record()
        Next
        For i As Integer = 0 To TopNodes.Count - 1
            TopNodes(i).record()
        Next
    End Sub

    ''' <summary>
    ''' Writes a single line covering ids from the first bottom node to the last top node, which
    ''' relies on generateNodes having numbered them contiguously. It throws if no nodes exist.
    ''' </summary>
    Public Sub exportDisplacementRecorders(ByVal analysisID As Object, ByVal AbutId As Object)
        Dim p = 1
        PrintLine(p, TextDecoder.Decode("file", 58967) & analysisID & TextDecoder.Decode("file", 58396) & AbutId & TextDecoder.Decode("file", 61860) & BottomNodes(0).id & TextDecoder.Decode("file", 62286) & TopNodes(TopNodes.Count - 1).id & TextDecoder.Decode("file", 62095))

    End Sub
    ''' <summary>
    ''' Emits nothing past the header unless both deck node objects report 1 for the property read
    ''' here. Bottom nodes are then paired with the first abutment table node and top nodes with the
    ''' first deck table node, followed by the optional gaps.
    ''' </summary>
    Public Sub InterfaceDeck(ByRef eleid As Object, DeckNodesBW As Object, DeckNodesTable As Object, AbutBackWall As Object, AbutTableNode As Object, ByRef matid As Object)
        Dim P = 1
        PrintLine(P, TextDecoder.Decode("file", 57789))
        If CallByName(DeckNodesBW, TextDecoder.Decode("file", 59195), CallType.Get) = 1 And CallByName(DeckNodesTable, TextDecoder.Decode("file", 59195), CallType.Get) = 1 Then
            For i = 0 To BottomNodes.Count - 1
                PrintLine(P, TextDecoder.Decode("file", 60150) & CallByName(AbutTableNode(0), TextDecoder.Decode("file", 59394), CallType.Get) & TextDecoder.Decode("file", 59535) & BottomNodes(i).id)
            Next
            For i = 0 To BottomNodes.Count - 1
                PrintLine(P, TextDecoder.Decode("file", 60150) & CallByName(DeckNodesTable(0), TextDecoder.Decode("file", 59394), CallType.Get) & TextDecoder.Decode("file", 59535) & TopNodes(i).id)
            Next


            If hasgapy Then
                'gap left right
                PrintLine(P, TextDecoder.Decode("file", 59659))

                ' The left and right gaps join the same two nodes in swapped order and use gapdy
                ' with last argument 2, while the front gap uses FrontGapSize with 1. Each gap
                ' consumes one element id and one material id, so with both flags set eleid and
                ' matid each advance by 3.
                gapLeft = New GapElement(eleid, CallByName(AbutTableNode(0), TextDecoder.Decode("file", 59394), CallType.Get), CallByName(DeckNodesBW(0), TextDecoder.Decode("file", 59394), CallType.Get), matid, BinaryResources.GetDouble(320), BinaryResources.GetDouble(314), gapdy, 2)
                eleid += 1
                matid += 1
                gapLeft.record()
                gapRight = New GapElement(eleid, CallByName(DeckNodesBW(0), TextDecoder.Decode("file", 59394), CallType.Get), CallByName(AbutTableNode(0), TextDecoder.Decode("file", 59394), CallType.Get), matid, BinaryResources.GetDouble(320), BinaryResources.GetDouble(314), gapdy, 2)
                eleid += 1
                matid += 1
                gapRight.record()
            End If
            If hasGapX Then
                ' dir = 1 puts the back wall node first; any other value puts the deck node first.
                If dir = 1 Then
                    gapFront = New GapElement(eleid, CallByName(AbutBackWall(0), TextDecoder.Decode("file", 59394), CallType.Get), CallByName(DeckNodesBW(0), TextDecoder.Decode("file", 59394), CallType.Get), matid, BinaryResources.GetDouble(320), BinaryResources.GetDouble(314), FrontGapSize, 1)
                Else
                    gapFront = New GapElement(eleid, CallByName(DeckNodesBW(0), TextDecoder.Decode("file", 59394), CallType.Get), CallByName(AbutBackWall(0), TextDecoder.Decode("file", 59394), CallType.Get), matid, BinaryResources.GetDouble(320), BinaryResources.GetDouble(314), FrontGapSize, 1)
                End If
                eleid += 1
                matid += 1

                gapFront.record()

            End If

        End If
    End Sub


    Public Sub exportPerformancerecorders(ByVal analysisID As Object)
        Dim P = 1
        For i = 0 To TopNodes.Count - 1
            ' One line per bearing, pairing the top and bottom node of the same index.
            PrintLine(P, TextDecoder.Decode("file", 60266) & analysisID & TextDecoder.Decode("file", 63539) & TopNodes(i).id & TextDecoder.Decode("file", 58805) & TopNodes(i).id & TextDecoder.Decode("file", 62141) & BottomNodes(i).id & TextDecoder.Decode("file", 62336))
        Next
    End Sub

    Public Sub exportPerformanceFileOpen(ByVal analysisID As Object)
        For i = 0 To TopNodes.Count - 1

            ' m is built from the analysis and node ids and then embedded inside the line written
            ' next.
            Dim m As Object = (TextDecoder.Decode("file", 59345) & analysisID & TextDecoder.Decode("file", 61806) & TopNodes(i).id & TextDecoder.Decode("file", 63385))
            PrintLine(1, TextDecoder.Decode("file", 62838) & analysisID & TextDecoder.Decode("file", 61806) & TopNodes(i).id & TextDecoder.Decode("file", 59040) & m & TextDecoder.Decode("file", 61060))
        Next
    End Sub

    Public Sub exportPerformanceFileclose(ByVal analysisID As Object)
        For i = 0 To TopNodes.Count - 1
            ' One line per top node, for the same set of nodes that exportPerformanceFileOpen
            ' covered.
            PrintLine(1, TextDecoder.Decode("file", 62133) & analysisID & TextDecoder.Decode("file", 57463) & TopNodes(i).id)
        Next
    End Sub


    Public Sub exportFragility(ByVal analysisID As Object)
        For i = 0 To TopNodes.Count - 1
            ' Like exportPerformancerecorders, each line pairs a top node with the bottom node of
            ' the same index.
            PrintLine(1, TextDecoder.Decode("file", 59137) & analysisID & TextDecoder.Decode("file", 60032) & TopNodes(i).id & TextDecoder.Decode("file", 58800) & TopNodes(i).id & TextDecoder.Decode("file", 60764) & BottomNodes(i).id & TextDecoder.Decode("file", 57713))
        Next
    End Sub


    Public Sub exportFragilityFilesOpen(ByVal analysisID As Object, ByVal abutid As Object)
        For i = 0 To TopNodes.Count - 1
            ' dir is written into each line along with the analysis and top node ids.
            PrintLine(1, TextDecoder.Decode("file", 61217) & analysisID & TextDecoder.Decode("file", 59786) & TopNodes(i).id & TextDecoder.Decode("file", 63588) & dir & TextDecoder.Decode("file", 57711))
        Next
    End Sub

    Public Sub exportFragilityFiles(ByVal analysisID As Object, ByVal abutid As Object)
        For i = 0 To TopNodes.Count - 1
            ' One line per top node; the abutid argument is not used.
            PrintLine(1, TextDecoder.Decode("file", 59342) & analysisID & TextDecoder.Decode("file", 62365) & TopNodes(i).id)
        Next
    End Sub

    Public Sub importDisplacementRecorders(ByVal url As Object, ByVal analysisID As Object, ByVal timestep As Object, ByVal abutid As Object)
        ' The path is built from url, the analysis id and the abutment id, and the file must exist
        ' or the StreamReader constructor throws.
        Dim file As String = (url + TextDecoder.Decode("file", 59331) & analysisID & TextDecoder.Decode("file", 59428) & abutid & TextDecoder.Decode("file", 62777))

        Dim read As New System.IO.StreamReader(file)
        Dim i%, j%
        Dim words As String()
        Dim line$
        Dim count% = 0

        While Not read.EndOfStream

            line = read.ReadLine

            words = line.Split(New String() {TextDecoder.Decode("file", 61403), TextDecoder.Decode("file", 59697)}, StringSplitOptions.RemoveEmptyEntries)
            ' count starts at 1 on the first line, so timestep 0 selects the first line. If
            ' timestep is past the last line, no displacement changes.
            count += 1

            If count - 1 = timestep Then

                ' words(0) is skipped, and each node then takes six values. For 2 bearings, the
                ' bottom nodes read words 1 to 6 and 7 to 12, and the top nodes read 13 to 18 and
                ' 19 to 24. This matches the bottom-then-top node range written by
                ' exportDisplacementRecorders.
                j = 1
                For i = 0 To BottomNodes.Count - 1

                    BottomDisps(i).TranslationX = words(j)
                    BottomDisps(i).TranslationY = words(j + 1)
                    BottomDisps(i).TranslationZ = words(j + 2)
                    BottomDisps(i).RotationX = words(j + 3)
                    ' The Y rotation is stored with its sign flipped, in both the bottom and top
                    ' loops.
                    BottomDisps(i).RotationY = -words(j + 4)
                    BottomDisps(i).RotationZ = words(j + 5)
                    j += 6
                Next
                For i = 0 To TopNodes.Count - 1
                    TopDisps(i).TranslationX = words(j)
                    TopDisps(i).TranslationY = words(j + 1)
                    TopDisps(i).TranslationZ = words(j + 2)
                    TopDisps(i).RotationX = words(j + 3)
                    TopDisps(i).RotationY = -words(j + 4)
                    TopDisps(i).RotationZ = words(j + 5)
                    j += 6
                Next

                Exit While
            End If

        End While
        read.Close()

    End Sub
    ' The seat's bearings at (xo, yo, zo): their nodes, one element a bearing, then the ties and gaps
    ' to the deck (InterfaceDeck); as the pier's deck connection exports its bearings.
    Public Sub export(ByVal xo As Double, ByVal yo As Double, ByVal zo As Double, ByRef nodeid As Integer, ByRef elementid As Integer, ByRef materialid As Integer, ByRef sectionid As Integer,
                      DeckNodesBW As Object, DeckNodesTable As Object, AbutBackWall As Object, AbutTableNode As Object)
        ' Nodes must exist before the loop below, because every element takes its BottomNodes(i)
        ' and TopNodes(i) ids.
        generateNodes(nodeid, xo, yo, zo)
        exportNodes()
        elements.Clear()
        For i As Integer = 0 To bearings.Count - 1
            ' Each bearing records its material with the current materialid before its element is
            ' generated; elementid advances by one per bearing here.
            AppState.bearingList.bearings(bearings(i)).recordMaterial(materialid)
            elements.Add(AppState.bearingList.bearings(bearings(i)).generateElement(elementid, BottomNodes(i).id, TopNodes(i).id))
            elementid += 1
            elements(i).record()
        Next
        ' Gap element ids continue from the elementid left after the bearing elements.
        InterfaceDeck(elementid, DeckNodesBW, DeckNodesTable, AbutBackWall, AbutTableNode, materialid)
    End Sub
    ' The bearings drawn between their displaced bottom and top nodes, displacements times scale.
    Public Sub drawDeformed(ByVal xp As Double, ByVal yp As Double, ByVal zp As Double, ByVal scale As Double, ByVal camera As Object)
        For i As Integer = 0 To bearings.Count - 1
            Dim h As Double = AppState.bearingList.bearings(bearings(i)).h
            Dim db As Displacement = BottomDisps(i), dt As Displacement = TopDisps(i)
            ' The bottom end uses zp plus its scaled displacement, and the top end adds the
            ' bearing height h.
            AppState.bearingList.bearings(bearings(i)).draw(xp + bearLocation(i).X + scale * db.TranslationX, yp + bearLocation(i).Y + scale * db.TranslationY, zp + scale * db.TranslationZ,
                xp + bearLocation(i).X + scale * dt.TranslationX, yp + bearLocation(i).Y + scale * dt.TranslationY, zp + h + scale * dt.TranslationZ,
                scale * db.RotationX, scale * db.RotationY, scale * db.RotationZ, scale * dt.RotationX, scale * dt.RotationY, scale * dt.RotationZ, camera)
        Next
    End Sub
    ''' <summary>
    ''' h starts at 0, so an empty bearing list returns 0 and the result is never below 0.
    ''' </summary>
    Function MaxBearingValue()
        Dim h#
        Dim i%
        For i = 0 To bearings.Count - 1
            h = Math.Max(h, CDbl(CallByName(AppState.bearingList.bearings(bearings(i)), TextDecoder.Decode("file", 58513), CallType.Get)))
        Next
        Return h
    End Function

    Public Sub draw(ByVal xp, ByVal yp, ByVal zp, ByVal camera)
        Dim i%
        For i = 0 To bearings.Count - 1
            Dim h# = CallByName(AppState.bearingList.bearings(bearings(i)), TextDecoder.Decode("file", 58083), CallType.Get)
            ' Undeformed drawing: each bearing runs from zp to zp + h at its plan position with
            ' all rotations zero.
            CallByName(AppState.bearingList.bearings(bearings(i)), TextDecoder.Decode("file", 63702), CallType.Method, xp + bearLocation(i).X, yp + bearLocation(i).Y, zp, xp + bearLocation(i).X, yp + bearLocation(i).Y, zp + h, 0, 0, 0, 0, 0, 0, camera)
        Next


    End Sub

    Public Sub save()
        If predefined Then
            If hasGapX And hasgapy Then

                ' Writes the bearing id of bearings(0), which throws on an empty list, then the
                ' spacings and counts. The two gap sizes are added only when both flags are set.
                PrintLine(1, TextDecoder.Decode("file", 60914) & bearings(0) & TextDecoder.Decode("file", 61748) & SpacingX & TextDecoder.Decode("file", 61748) & SpacingY & TextDecoder.Decode("file", 61748) & GridCountX & TextDecoder.Decode("file", 61748) & GridCountY & TextDecoder.Decode("file", 61748) & FrontGapSize & TextDecoder.Decode("file", 61748) & gapdy)
            Else

                PrintLine(1, TextDecoder.Decode("file", 60914) & bearings(0) & TextDecoder.Decode("file", 61748) & SpacingX & TextDecoder.Decode("file", 61748) & SpacingY & TextDecoder.Decode("file", 61748) & GridCountX & TextDecoder.Decode("file", 61748) & GridCountY)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads the fields in the order save writes them, starting at words(2). New bearings are
    ''' appended without clearing the lists, so loading into a filled object adds to its grid. The
    ''' rotation is stored as -rzo and applied to every position.
    ''' </summary>
    Public Sub load(ByVal words() As Object, ByVal rzo As Object)

        predefined = True
        bearid = words(2)
        SpacingX = words(3)
        SpacingY = words(4)
        GridCountX = words(5)
        GridCountY = words(6)

        ' An upper bound above 6 is taken as the gap sizes being present. Reading words(8) then
        ' needs at least nine entries, and both flags are set together, as save expects.
        If words.GetUpperBound(0) > 6 Then
            hasGapX = True

            hasgapy = True
            FrontGapSize = words(7)
            gapdy = words(8)
        Else
            hasGapX = False
            hasgapy = False

        End If


        Me.RotationAngle = -rzo
        Dim xS As New List(Of Double), yS As New List(Of Double)
        Dim cx#, cy#
        cx = (GridCountX - 1) * SpacingX
        cy = (GridCountY - 1) * SpacingY
        Dim i%, j%
        For i = 1 To GridCountX
            For j = 1 To GridCountY
                bearings.Add(bearid)
                Dim xx#, yy#
                xx = -cx / BinaryResources.GetDouble(11) + (i - 1) * SpacingX
                yy = -cy / BinaryResources.GetDouble(11) + (j - 1) * SpacingY
                PointTransform.rotatePointLORNETIA(xx, yy, 0, 0, 0, 0, 0, 0, Me.RotationAngle)
                bearLocation.Add(New pointLornetia(xx, yy, 0, 0))
            Next
        Next
    End Sub


End Class
